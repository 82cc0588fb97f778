' Interfaces of the outside PDF application's automation library, kept by the designer and built with its stand-in.
Imports LorveVel
Namespace Global.Acrobat
''' <summary>
'''Represents a single PDF document. Provides access to pages and bookmarks.
''' </summary>
<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), _
	System.Runtime.InteropServices.GuidAttribute("9B4CD3E7-4981-101B-9CA8-9240CE2738AE")> _
Public Interface CAcroPDDoc

	'---------- 3.0 Methods -----------

	''' <summary> 
	''' Inserts pages into the PDF document. 
	''' </summary>
	''' <param name="nInsertPageAfter">The page after which to insert (-1 for the beginning of the document).</param>
	''' <param name="iPDDocSource">A PDDoc object of the document that contains the pages to be inserted</param>
	''' <param name="nStartPage">The starting page to be inserted (0 based).</param>
	''' <param name="nNumPages">The number of pages to insert</param>
	''' <param name="bBookmarks">Flag that indicates whether or not to copy bookmarks</param>
	''' <returns>Returns 0 on success</returns>
	''' <remarks>Insert nNumPages pages starting at nStartPage (0-based) from the 
	''' source document iPDDocSource into this PDF after page nInsertPageAfter (-1 = at the beginning).</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(3)> Function InsertPages( _
	 ByVal nInsertPageAfter As Integer, _
	 <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal iPDDocSource As Object, _
	 ByVal nStartPage As Integer, _
	 ByVal nNumPages As Integer, _
	 ByVal bBookmarks As Integer) As Integer

	''' <summary>
	''' Deletes pages from the PDF document
	''' </summary>
	''' <param name="nStartPage">The starting page of the range to be deleted</param>
	''' <param name="nEndPage">The ending page plus 1 of the range to be deleted</param>
	''' <returns>Returns 0 on success, any other values NOT success.</returns>
	''' <remarks>Deletes pages from the PDF inclusive of nStartPage but exclusive of nEndPage.</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(5)> Function DeletePages( _
	 ByVal nStartPage As Integer, _
	 ByVal nEndPage As Integer) As Integer

	''' <summary>
	''' Returns the number of pages in this document.
	''' </summary>
	''' <remarks>None</remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(6)> Function GetNumPages() As Integer

	''' <include file="acrodoc.xml" path="doc/member[@name='CAcroPDDoc.AcquirePage']/*" />
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(17)> Function AcquirePage( _
	 ByVal nPage As Integer) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> Object

	''' <summary>
	''' Save the PDF to the given location.
	''' </summary>
	''' <param name="nType">PDSaveFull or PDSaveCopy.</param>
	''' <param name="szFullPath">Name of the file to save with full path.</param>
	''' <remarks>
	''' Save the PDF to the given location.  nType is one of three values: PDSaveFull, 
	''' where the file is saved the way it was opened (incremental saves are not implemented 
	''' yet), saves @ the szFullPath location; PDSaveCopy, where the doc is saved and 
	''' continues to point to the original location; PDSaveLinearized, not implemented at 
	''' this time in the the 3.0 release, which will save the doc linearized (optimized 
	''' for the web). 
	''' </remarks>
	<System.Runtime.InteropServices.PreserveSig(), System.Runtime.InteropServices.DispIdAttribute(23)> Function Save( _
	 ByVal nType As Short, _
	 <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal szFullPath As String) As Integer

End Interface
End Namespace
