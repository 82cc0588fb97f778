' Interfaces of the outside PDF application's automation library, kept by the designer and built with its stand-in.
Imports LorveVel
Namespace Global.Acrobat
''' <summary>
'''Represents a page of PDF. Provides manipulating method for the annotations of this page.
''' </summary>
<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), _
	System.Runtime.InteropServices.GuidAttribute("9B4CD3EA-4981-101B-9CA8-9240CE2738AE")> _
Public Interface CAcroPDPage

	'----------CAcroPDPage---------------------------------

	''' <summary>
	''' Get a specific annotation of this page.
	''' </summary>
	''' <param name="nIndex">The index of the annotation.</param>
	''' <returns>Annotation object</returns>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(2)> Function GetAnnot(ByVal nIndex As Integer) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> Object

	''' <summary>
	''' Create a new annotation.
	''' </summary>
	''' <param name="nIndexAddAfter">The index of annotation info </param>
	''' <param name="szSubType">The word of annotation subtype</param>
	''' <remarks>None</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(3)> Function AddNewAnnot(ByVal nIndexAddAfter As Integer, _
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal szSubType As String, _
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal rect As Object) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> Object

	''' <summary>
	''' Add an existing annotation to this page.
	''' </summary>
	''' <returns>Returns 0 on success</returns>
	''' <remarks>None</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(4)> Function AddAnnot(ByVal nIndexAddAfter As Integer, _
	<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal i As Object) As Integer

	''' <summary>
	''' Get the number of Annotation object for this page.
	''' </summary>
	''' <remarks>Important:Call number when a"AcqurePage"</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(7)> Function GetNumAnnots() As Integer

End Interface
End Namespace
