' Interfaces of the outside PDF application's automation library, kept by the designer and built with its stand-in.
Imports LorveVel
Namespace Global.Acrobat
''' <summary>
''' Members are called through IDispatch by DispId, so each number must match the library's
''' regardless of property name.
''' </summary>
<System.Runtime.InteropServices.ComImport(), _
    System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), _
    System.Runtime.InteropServices.GuidAttribute("9B4CD3ED-4981-101B-9CA8-9240CE2738AE")> _
Public Interface CAcroRect
    <System.Runtime.InteropServices.DispIdAttribute(1)> Property Left() As Short
    <System.Runtime.InteropServices.DispIdAttribute(2)> Property Top() As Short
    <System.Runtime.InteropServices.DispIdAttribute(3)> Property right() As Short
    <System.Runtime.InteropServices.DispIdAttribute(4)> Property bottom() As Short
End Interface
End Namespace
