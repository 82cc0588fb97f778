' Stand-in for the outside library Acrobat (Adobe Acrobat IAC, AFormAut and Distiller COM automation), which can't be had here.
' Under Mono, CreateObject finds these classes by their ProgId. The PD document work goes to
' PDFsharp, the distiller to Ghostscript; the form fields added become AcroForm fields of the front document
' (name, type, page, rectangle, export values and list items); their look (font, border, colours) is kept on the Field only.
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace Acrobat

    Public Interface CAcroApp
        Function CloseAllDocs() As Boolean
        Function [Exit]() As Boolean
        Function Show() As Boolean
    End Interface

    Public Interface CAcroAVDoc
        Function Open(szFullPath As String, szTempTitle As String) As Boolean
        Function GetPDDoc() As Object
        Function BringToFront() As Boolean
        Function Close(bNoSave As Integer) As Boolean
    End Interface

    Public Interface CAcroPDAnnot
        Function GetSubtype() As String
        Function GetContents() As String
        Function SetContents(szContents As String) As Boolean
        Function GetTitle() As String
        Function SetTitle(szTitle As String) As Boolean
    End Interface

    <ProgId("AcroExch.App")> Public Class AcroApp
        Implements CAcroApp
        Public Shared Property Visible As Boolean

        ''' <summary>
        ''' CloseAllDocs only empties the front-document list, and each AcroAVDoc keeps its PDF,
        ''' whereas Acrobat closes every open document.
        ''' </summary>
        Public Function CloseAllDocs() As Boolean Implements CAcroApp.CloseAllDocs
            AcroAVDoc.OpenDocs.Clear()
            Return True
        End Function
        ''' <summary>
        ''' Exit only clears Visible and shuts nothing down, unlike Acrobat, which quits the
        ''' application.
        ''' </summary>
        Public Function [Exit]() As Boolean Implements CAcroApp.Exit
            Visible = False
            Return True
        End Function
        Public Function Show() As Boolean Implements CAcroApp.Show
            Visible = True
            Return True
        End Function
    End Class

    <ProgId("AcroExch.AVDoc")> Public Class AcroAVDoc
        Implements CAcroAVDoc
        ' The open documents, the front one last: the one the forms plug-in (AFormAut) works on.
        Friend Shared ReadOnly OpenDocs As New List(Of AcroAVDoc)
        Private _doc As AcroPDDoc

        Public Function Open(szFullPath As String, szTempTitle As String) As Boolean Implements CAcroAVDoc.Open
            _doc = New AcroPDDoc()
            _doc.Open(szFullPath)
            Return BringToFront()
        End Function
        Public Function GetPDDoc() As Object Implements CAcroAVDoc.GetPDDoc
            Return _doc
        End Function
        Public Function BringToFront() As Boolean Implements CAcroAVDoc.BringToFront
            OpenDocs.Remove(Me)
            If _doc IsNot Nothing Then OpenDocs.Add(Me)
            Return _doc IsNot Nothing
        End Function
        ''' <summary>
        ''' bNoSave is ignored and changes are never saved, whereas Acrobat asks whether to save a
        ''' changed document when bNoSave is 0.
        ''' </summary>
        Public Function Close(bNoSave As Integer) As Boolean Implements CAcroAVDoc.Close
            OpenDocs.Remove(Me)
            _doc = Nothing
            Return True
        End Function
    End Class

    ' Page numbers are 0-based; the Integer results are 0 on success.
    <ProgId("AcroExch.PDDoc")> Public Class AcroPDDoc
        Implements CAcroPDDoc
        Friend Doc As PdfDocument
        Private _path As String

        Public Function Open(path As String) As Boolean
            _path = path
            Doc = PdfReader.Open(path, PdfDocumentOpenMode.Modify)
            Return True
        End Function

        Public Function GetNumPages() As Integer Implements CAcroPDDoc.GetNumPages
            Return Doc.PageCount
        End Function

        ''' <summary>
        ''' bBookmarks is ignored, so no bookmarks are copied, and this stub returns 0 where
        ''' Acrobat's InsertPages returns -1 on success.
        ''' </summary>
        Public Function InsertPages(nInsertPageAfter As Integer, iPDDocSource As Object, nStartPage As Integer, nNumPages As Integer, bBookmarks As Integer) As Integer Implements CAcroPDDoc.InsertPages
            Dim src As PdfDocument = PdfReader.Open(CType(iPDDocSource, AcroPDDoc)._path, PdfDocumentOpenMode.Import)
            For i As Integer = 0 To nNumPages - 1
                Doc.InsertPage(nInsertPageAfter + 1 + i, src.Pages(nStartPage + i))
            Next
            Return 0
        End Function

        ' Deletes pages nStartPage to nEndPage, both included.
        Public Function DeletePages(nStartPage As Integer, nEndPage As Integer) As Integer Implements CAcroPDDoc.DeletePages
            ' This stub returns 0 after deleting, where Acrobat's DeletePages returns -1 on
            ' success.
            For i As Integer = Math.Min(nEndPage, Doc.PageCount - 1) To nStartPage Step -1
                Doc.Pages.RemoveAt(i)
            Next
            Return 0
        End Function

        Public Function AcquirePage(nPage As Integer) As Object Implements CAcroPDDoc.AcquirePage
            Return New AcroPDPage(Doc.Pages(nPage))
        End Function

        ''' <summary>
        ''' nType is ignored, so every call is a full save to szFullPath, and this stub returns 0
        ''' where Acrobat returns -1 on success.
        ''' </summary>
        Public Function Save(nType As Short, szFullPath As String) As Integer Implements CAcroPDDoc.Save
            Doc.Save(szFullPath)
            Doc = PdfReader.Open(szFullPath, PdfDocumentOpenMode.Modify)
            _path = szFullPath
            Return 0
        End Function
    End Class

    ' Works on the page's /Annots array.
    Public Class AcroPDPage
        Implements CAcroPDPage
        Private ReadOnly _page As PdfPage

        Public Sub New(page As PdfPage)
            _page = page
        End Sub

        Private Function Annots() As PdfArray
            Dim a As PdfArray = _page.Elements.GetArray("/Annots")
            If a Is Nothing Then
                a = New PdfArray(_page.Owner)
                _page.Elements("/Annots") = a
            End If
            Return a
        End Function

        Public Function GetNumAnnots() As Integer Implements CAcroPDPage.GetNumAnnots
            Return Annots().Elements.Count
        End Function

        Public Function GetAnnot(nIndex As Integer) As Object Implements CAcroPDPage.GetAnnot
            Return New AcroPDAnnot(CType(Annots().Elements.GetObject(nIndex), PdfDictionary))
        End Function

        Public Function AddNewAnnot(nIndexAddAfter As Integer, szSubType As String, rect As Object) As Object Implements CAcroPDPage.AddNewAnnot
            Dim r As CAcroRect = rect
            Dim d As New PdfDictionary(_page.Owner)
            d.Elements.SetName("/Type", "/Annot")
            d.Elements.SetName("/Subtype", "/" & szSubType)
            d.Elements("/Rect") = New PdfArray(_page.Owner, New PdfInteger(r.Left), New PdfInteger(r.bottom), New PdfInteger(r.right), New PdfInteger(r.Top))
            Insert(nIndexAddAfter, d)
            Return New AcroPDAnnot(d)
        End Function

        Public Function AddAnnot(nIndexAddAfter As Integer, i As Object) As Integer Implements CAcroPDPage.AddAnnot
            Insert(nIndexAddAfter, CType(i, AcroPDAnnot).Dict)
            Return 0
        End Function

        Private Sub Insert(after As Integer, d As PdfDictionary)
            If d.Reference Is Nothing Then _page.Owner.Internals.AddObject(d)
            Dim a As PdfArray = Annots()
            a.Elements.Insert(Math.Max(0, Math.Min(after + 1, a.Elements.Count)), d.Reference)
        End Sub
    End Class

    Public Class AcroPDAnnot
        Implements CAcroPDAnnot
        Friend ReadOnly Dict As PdfDictionary

        Public Sub New(d As PdfDictionary)
            Dict = d
        End Sub

        Public Function GetSubtype() As String Implements CAcroPDAnnot.GetSubtype
            Return Dict.Elements.GetName("/Subtype").TrimStart("/"c)
        End Function
        Public Function GetContents() As String Implements CAcroPDAnnot.GetContents
            Return Dict.Elements.GetString("/Contents")
        End Function
        Public Function SetContents(szContents As String) As Boolean Implements CAcroPDAnnot.SetContents
            Dict.Elements.SetString("/Contents", szContents)
            Return True
        End Function
        Public Function GetTitle() As String Implements CAcroPDAnnot.GetTitle
            Return Dict.Elements.GetString("/T")
        End Function
        Public Function SetTitle(szTitle As String) As Boolean Implements CAcroPDAnnot.SetTitle
            Dict.Elements.SetString("/T", szTitle)
            Return True
        End Function
    End Class

    <ProgId("AcroExch.Rect")> Public Class AcroRect
        Implements CAcroRect
        Public Property Left As Short Implements CAcroRect.Left
        Public Property Top As Short Implements CAcroRect.Top
        Public Property right As Short Implements CAcroRect.right
        Public Property bottom As Short Implements CAcroRect.bottom
    End Class

End Namespace

Namespace ACRODISTXLib

    ' Turns PostScript into PDF with Ghostscript's pdfwrite device.
    Public Class PdfDistiller
        ''' <summary>
        ''' strJobOptions is ignored, and a failure throws an exception instead of being reported
        ''' through the Short result as Distiller's FileToPDF does.
        ''' </summary>
        Public Function FileToPDF(strInputPostScript As String, strOutputPDF As String, strJobOptions As String) As Short
            If Not File.Exists(strInputPostScript) Then Throw New FileNotFoundException("PostScript file not found", strInputPostScript)
            Dim psi As New ProcessStartInfo("gs", "-q -dBATCH -dNOPAUSE -dSAFER -sDEVICE=pdfwrite -sOutputFile=""" & strOutputPDF & """ """ & strInputPostScript & """") With {
                .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True, .CreateNoWindow = True}
            Using p As Process = Process.Start(psi)
                Dim err As String = p.StandardError.ReadToEnd() & p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 OrElse Not File.Exists(strOutputPDF) Then Throw New Exception("Ghostscript failed (" & p.ExitCode & "): " & err)
            End Using
            Return 1
        End Function
    End Class

End Namespace

Namespace AFORMAUTLib

    <ProgId("AFormAut.App")> Public Class AFormApp
        ' The fields of the front document.
        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(CType(Acrobat.AcroAVDoc.OpenDocs.Last().GetPDDoc(), Acrobat.AcroPDDoc))
            End Get
        End Property
    End Class

    Public Class Fields
        Private ReadOnly _doc As Acrobat.AcroPDDoc
        Public ReadOnly Property Scripts As New List(Of String)

        Friend Sub New(doc As Acrobat.AcroPDDoc)
            _doc = doc
        End Sub

        ' Each call adds a widget on the page; a name already in the form gives that field one more
        ' widget, as the buttons of a radio group share one field.
        Public Function Add(bstrFieldName As String, bstrFieldType As String, pageNum As Short, left As Single, top As Single, right As Single, bottom As Single) As Field
            Dim doc As PdfDocument = _doc.Doc
            Dim form As PdfDictionary = doc.Internals.Catalog.Elements.GetDictionary("/AcroForm")
            If form Is Nothing Then
                form = New PdfDictionary(doc)
                form.Elements("/Fields") = New PdfArray(doc)
                doc.Internals.AddObject(form)
                doc.Internals.Catalog.Elements("/AcroForm") = form.Reference
            End If
            Dim list As PdfArray = form.Elements.GetArray("/Fields")
            Dim fld As PdfDictionary = Nothing
            For i As Integer = 0 To list.Elements.Count - 1
                If list.Elements.GetDictionary(i).Elements.GetString("/T") = bstrFieldName Then fld = list.Elements.GetDictionary(i)
            Next
            If fld Is Nothing Then
                fld = New PdfDictionary(doc)
                fld.Elements.SetString("/T", bstrFieldName)
                Select Case bstrFieldType
                    Case "text" : fld.Elements.SetName("/FT", "/Tx")
                    Case "checkbox" : fld.Elements.SetName("/FT", "/Btn")
                    Case "radiobutton" : fld.Elements.SetName("/FT", "/Btn") : fld.Elements.SetInteger("/Ff", 49152) ' radio, no toggle to off
                    Case "combobox" : fld.Elements.SetName("/FT", "/Ch") : fld.Elements.SetInteger("/Ff", 131072) ' combo
                End Select
                fld.Elements("/Kids") = New PdfArray(doc)
                doc.Internals.AddObject(fld)
                list.Elements.Add(fld.Reference)
            End If
            Dim page As New Acrobat.AcroPDPage(doc.Pages(pageNum))
            Dim w As New PdfDictionary(doc)
            w.Elements.SetName("/Type", "/Annot")
            w.Elements.SetName("/Subtype", "/Widget")
            w.Elements("/Rect") = New PdfArray(doc, New PdfReal(left), New PdfReal(bottom), New PdfReal(right), New PdfReal(top))
            w.Elements("/P") = doc.Pages(pageNum).Reference
            w.Elements("/Parent") = fld.Reference
            page.AddAnnot(page.GetNumAnnots() - 1, New Acrobat.AcroPDAnnot(w))
            fld.Elements.GetArray("/Kids").Elements.Add(w.Reference)
            Return New Field(fld)
        End Function

        ''' <summary>
        ''' The script is only stored in Scripts and never run, whereas Acrobat executes it.
        ''' </summary>
        Public Sub ExecuteThisJavascript(bstrScript As String)
            Scripts.Add(bstrScript)
        End Sub
    End Class

    ' Colours are kept as {colour space, c1, c2, c3, c4}.
    Public Class Field
        Private ReadOnly _dict As PdfDictionary
        Public Property Style As String
        Public Property CharLimit As Short
        Public Property TextFont As String
        Public Property TextSize As Short
        Public Property IsMultiline As Boolean
        Public Property BorderStyle As String
        Public Property BorderWidth As Short
        Public Property BorderColor As Object()
        Public Property BackgroundColor As Object()
        Public Property ForegroundColor As Object()

        Friend Sub New(dict As PdfDictionary)
            _dict = dict
        End Sub

        ' The export values of a check box or of each button of a radio group.
        Public Sub SetExportValues(arrExportVal As Object)
            _dict.Elements("/Opt") = New PdfArray(_dict.Owner, CType(arrExportVal, Array).Cast(Of Object)().Select(Function(v) New PdfString(CStr(v))).ToArray())
        End Sub
        ' Each item as [export value, text shown].
        Public Sub PopulateListOrComboBox(arrItems As Object, arrExportVal As Object)
            Dim items As Array = arrItems, values As Array = arrExportVal
            _dict.Elements("/Opt") = New PdfArray(_dict.Owner, Enumerable.Range(0, items.Length).Select(Function(i) New PdfArray(_dict.Owner, New PdfString(CStr(values.GetValue(i))), New PdfString(CStr(items.GetValue(i))))).ToArray())
        End Sub
        Public Sub SetBorderColor(bstrColorSpace As String, GorRorC As Single, GorM As Single, BorY As Single, K As Single)
            BorderColor = New Object() {bstrColorSpace, GorRorC, GorM, BorY, K}
        End Sub
        Public Sub SetBackgroundColor(bstrColorSpace As String, GorRorC As Single, GorM As Single, BorY As Single, K As Single)
            BackgroundColor = New Object() {bstrColorSpace, GorRorC, GorM, BorY, K}
        End Sub
        Public Sub SetForegroundColor(bstrColorSpace As String, GorRorC As Single, GorM As Single, BorY As Single, K As Single)
            ForegroundColor = New Object() {bstrColorSpace, GorRorC, GorM, BorY, K}
        End Sub
    End Class

End Namespace
