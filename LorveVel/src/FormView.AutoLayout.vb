' Extends the form designer window with lock checks on the current selection, hidden identifier
' controls taken from CDISC case report form data, trimming of item-group OIDs, and automatic
' web-layout values for every control. The lock helpers read the active page's selection and
' resolve managed shapes to form controls through m_shapeToControl for m_form.PageNum, so that map
' must be current for the page being edited. AutoSetColumnsAndRows first commits the open
' drawings, then reloads each page into m_scratchPD. There it maps each non-hidden control's shape
' bounds onto a 12-column grid and onto rows built from overlapping horizontal bands. The file
' also declares the designer's tool-mode, alignment and page-insert enums.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Resources
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib
Imports System.Web.Services.Description
Imports System.Data
Imports TalroVel.MiForms.Storage
Imports TalroVel.MiForms.Schema.MIF20
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Web.Mail
Imports System.Web
Imports System.IO.Compression
Imports System.Windows.Forms
Imports System.ComponentModel
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.Languages.JScript
Imports ActiproSoftware.Text.Languages.DotNet
Imports ActiproSoftware.Text.Languages.DotNet.CSharp
Imports ActiproSoftware.Text.Languages.VB
Imports ActiproSoftware.Text.Languages.XML
Imports ActiproSoftware.Text.Languages.CSS
Imports System.Text.RegularExpressions.Regex
Imports TalroVel.MiForms

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region "Lock Helpers"

    ''' <summary>
    ''' Returns True when the form lock is on and any managed shape in the active page's selection
    ''' maps to a control whose delete flag is set; the scan stops at the first one. Unmanaged
    ''' shapes are skipped, so a selection of plain drawing shapes or an empty selection gives
    ''' False.
    ''' </summary>
    Private Function IsFormControlDeleteLocked(ByVal bShowMessage As Boolean) As Boolean
        Dim bLocked As Boolean = False
        If m_form.FormLock.IsLocked Then
            Dim i, numShapes As Integer
            numShapes = PDCtl.ActivePage.Selection.ShapeRange.Count
            ' ShapeRange is indexed from 1, so the loop runs from 1 to Count and does nothing when
            ' the count is zero.
            For i = 1 To numShapes
                With PDCtl.ActivePage.Selection.ShapeRange.Item(i)
                    If .Managed Then
                        ' The key is the shape's ID inside the current page's map, and DirectCast
                        ' throws if the stored item is not an MFFormControl.
                        Dim xFormControl As MFFormControl = DirectCast(m_shapeToControl(m_form.PageNum).Item(.ID), MFFormControl)
                        If xFormControl.FormLock_LockDelete Then
                            bLocked = True
                            Exit For
                        End If
                    End If
                End With
            Next
        End If
        If bLocked Then
            ' The message appears only when the caller asks for it, so callers can also use this
            ' as a silent test.
            If bShowMessage Then MFDMsgBox(rm.GetString("FrmLock_DeleteCurrentControlsLocked"), MsgBoxStyle.Information, "Form control deleting locked")
        End If
        Return bLocked
    End Function

    ''' <summary>
    ''' Follows the same selection scan as IsFormControlDeleteLocked but tests each control's
    ''' tab-order lock flag.
    ''' </summary>
    Private Function IsFormControlTabOrderLocked(ByVal bShowMessage As Boolean) As Boolean
        Dim bLocked As Boolean = False
        If m_form.FormLock.IsLocked Then
            Dim i, numShapes As Integer
            numShapes = PDCtl.ActivePage.Selection.ShapeRange.Count
            For i = 1 To numShapes
                With PDCtl.ActivePage.Selection.ShapeRange.Item(i)
                    If .Managed Then
                        Dim xFormControl As MFFormControl = DirectCast(m_shapeToControl(m_form.PageNum).Item(.ID), MFFormControl)
                        If xFormControl.FormLock_LockTabOrder Then
                            bLocked = True
                            Exit For
                        End If
                    End If
                End With
            Next
        End If
        If bLocked Then
            If bShowMessage Then MFDMsgBox(rm.GetString("FrmLock_ChangeTabOrderLocked"), MsgBoxStyle.Information, "Form control tab order locked")
        End If
        Return bLocked
    End Function

    ''' <summary>
    ''' Unlike the two selection-based checks, this reads only form-level flags, so the answer does
    ''' not depend on what is selected.
    ''' </summary>
    Private Function IsAddingNewFormControlLocked(ByVal bShowMessage As Boolean) As Boolean
        Dim bLocked As Boolean = False
        If m_form.FormLock.IsLocked Then
            If m_form.FormLock.FieldAddNewFieldsLocked Then
                bLocked = True
            End If
        End If
        If bLocked Then
            If bShowMessage Then MFDMsgBox(rm.GetString("FrmLock_AddNewControlsLocked"), MsgBoxStyle.Information, "Adding form controls locked")
        End If
        Return bLocked
    End Function

#End Region

    ''' <summary>
    ''' Disposes the script dialog if one was created; the field itself is not set back to Nothing.
    ''' </summary>
    Public Sub Cleanup()
        If _xScriptDlg IsNot Nothing Then
            _xScriptDlg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns whatever ExportMFForm reports when called with its second argument set to True.
    ''' </summary>
    Public Function ExportWPF(ByVal fileName As String) As Boolean
        Dim bResult As Boolean = ExportMFForm(fileName, True)
        Return bResult
    End Function

    ''' <summary>
    ''' Ensures six named hidden controls exist and carry identifiers. StudyEventOID, StudyOID,
    ''' MetaDataVersionOID and FormOID come from CRF.Details, while FileOID and Description_ODM come
    ''' from the ODM root. A control that already has the name is reused and only its Prefill is
    ''' overwritten; a missing one is created and added offscreen. Calling this twice therefore does
    ''' not duplicate controls.
    ''' </summary>
    Public Sub BringRequiredODMHiddenFields(ByVal CRF As CDISC_DataPalette.CaseReportForm, ByVal odm As CDISC_DataPalette.OperationalDataModel)
        Dim xODMHidden, xFormControl As MFFormControl
        Dim m_form_ControlsCount As Short = 0
        'Count the number of controls in the form.
        For Each xPage As MFFormPage In m_form.Pages
            m_form_ControlsCount += xPage.ControlList.Count
        Next
        Dim xPage0 As MFFormPage
        ' The first page is captured before controls are added and assigned back to index 0 at the
        ' end.
        xPage0 = m_form.Pages(0)

        Dim s As MFHiddenProp = New MFHiddenProp
        s.DialogResult = DialogResult.OK



        xFormControl = New MFFormControl
        'Search and adda control of type "Hidden" and prefill it with the:

        'searching StudyEventOID
        xFormControl = m_form.GetFormControlByName("StudyEventOID")

        ' Nothing means no control has this name. Otherwise CType requires the existing control to
        ' be an MFHidden, so a same-named control of another type makes the cast throw.
        If xFormControl Is Nothing Then
            'Control hidden StudyEventOID doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "StudyEventOID"
            xODMHidden.Prefill = CRF.Details.StudyEventOID
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden StudyEventOID exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = CRF.Details.StudyEventOID
        End If

        'searching StudyOID
        xFormControl = m_form.GetFormControlByName("StudyOID")

        If xFormControl Is Nothing Then
            'Control hidden StudyOID doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "StudyOID"
            xODMHidden.Prefill = CRF.Details.StudyOID
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden StudyOID exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = CRF.Details.StudyOID
        End If

        'searching MetaDataVersionOID
        xFormControl = m_form.GetFormControlByName("MetaDataVersionOID")

        If xFormControl Is Nothing Then
            'Control hidden MetaDataVersionOID doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "MetaDataVersionOID"
            xODMHidden.Prefill = CRF.Details.MetaDataVersionOID
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden MetaDataVersionOID exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = CRF.Details.MetaDataVersionOID
        End If

        'searching FormOID
        xFormControl = m_form.GetFormControlByName("FormOID")

        If xFormControl Is Nothing Then
            'Control hidden FormOID doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "FormOID"
            xODMHidden.Prefill = CRF.Details.FormOID
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden FormOID exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = CRF.Details.FormOID
        End If

        'searching FileOID
        xFormControl = m_form.GetFormControlByName("FileOID")

        If xFormControl Is Nothing Then
            'Control hidden FileOID doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "FileOID"
            ' Unlike the four OIDs above, this value comes from the ODM object rather than from
            ' the case report form details.
            xODMHidden.Prefill = odm.FileOID.OID
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden FileOID exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = odm.FileOID.OID
        End If

        'searching ODM Description
        xFormControl = m_form.GetFormControlByName("Description_ODM")

        If xFormControl Is Nothing Then
            'Control hidden Description_ODM doesn’t exist add it.
            xODMHidden = New MFHidden
            xODMHidden.Name = "Description_ODM"
            xODMHidden.Prefill = odm.Description
            AddOffscreenControl(xODMHidden, xODMHidden.Name, True)
        Else
            'Control hidden Description_ODM exists, prefill it.
            xODMHidden = CType(xFormControl, MFHidden)
            xODMHidden.Prefill = odm.Description
        End If

        m_form.Pages(0) = xPage0

    End Sub

    ''' <summary>
    ''' When OpenClinicaXML is True, strips a trailing "-" plus the form OID from each item group
    ''' OID and copies the shortened OID into every item of that group; otherwise it returns with
    ''' nothing changed. For example, form OID "F_AE" and group OID "IG_AE-F_AE" give 10 - 4 - 1 =
    ''' 5, and Remove(5) leaves "IG_AE". Groups without that suffix, and their items, are left as
    ''' they are.
    ''' </summary>
    Public Sub TrimIG_OIDs(ByVal OpenClinicaXML As Boolean, ByRef CRF As CDISC_DataPalette.CaseReportForm)
        Dim FormOID_OIDref As String = ""
        Dim xstring As String = ""
        Dim xLength As Short = -1
        Try
            If OpenClinicaXML Then
                FormOID_OIDref = CRF.FormOID_Attr.OIDref
                For Each ig As CDISC_DataPalette.ItemGroup In CRF.ItemGroups_Ele
                    If ig.ItemGroupOID_Attr.OIDref.EndsWith("-" & FormOID_OIDref) Then
                        xLength = ig.ItemGroupOID_Attr.OIDref.Length - FormOID_OIDref.Length - 1
                        xstring = ig.ItemGroupOID_Attr.OIDref.Remove(xLength)
                        ig.ItemGroupOID_Attr.OIDref = xstring
                        For Each it As CDISC_DataPalette.Item In ig.Items_Ele
                            it.ItemGroupOID = ig.ItemGroupOID_Attr.OIDref
                        Next
                    End If
                Next
            Else
                Exit Sub
            End If

        Catch
            MessageBox.Show(rm.GetString("Err_Trim_OID"), _
                rm.GetString("Trim_OID"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub


    Private Sub FormView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Gives each control with no WebGroup the name of its page, and leaves existing groups alone.
    ''' A Nothing WebGroup also counts, because VB string equality treats Nothing as "".
    ''' </summary>
    Public Sub AutoSetSections()
        Dim xFormControl As MFFormControl

        For Each xPage As MFFormPage In m_form.Pages
            For Each xFormControl In xPage.ControlList
                If xFormControl.WebGroup = "" Then xFormControl.WebGroup = xPage.Name
            Next
        Next
    End Sub

    ''' <summary>
    ''' For every page, gives each non-hidden control a 1-based Column and a ColumnWidth equal to
    ''' the number of twelfth-width columns its shape overlaps, plus a 1-based Row. The work is done
    ''' on m_scratchPD, so the designer's own drawing is not touched.
    ''' </summary>
    Public Sub AutoSetColumnsAndRows()
        Dim iPageCount As Integer = 0
        ' The pages' stored drawings are read below, so the open pages store theirs first.
        CommitVectorRepresentations()
        For Each xWebPage As MFFormPage In m_form.Pages
            'Load the vector representation of the form
            xWebPage.LoadVectorRepresentation(m_scratchPD)
            'Select All the controls and call the Ungroup method.
            m_scratchPD.ActivePage.Shapes.SelectAll()
            m_scratchPD.ActivePage.Selection.ShapeRange.Ungroup(True)

            With m_scratchPD
                iPageCount += 1
                ' Page size is scaled by the same factor as the shape coordinates below, so
                ' columns, rows and controls are all measured in one unit.
                Dim xWidth As Single = .ActivePage.Width * 0.001764
                Dim xHeight As Single = .ActivePage.Height * 0.001764
                ' In landscape, the two scaled dimensions are swapped before the columns are
                ' built.
                If .Landscape Then
                    Dim xTemp As Single = xWidth
                    xWidth = xHeight
                    xHeight = xTemp
                End If
                Dim xColumns As New List(Of RectangleF)
                ' Example: a scaled width of 12 gives columns of width 1, so column index k spans
                ' k to k+1.
                Dim xColumnWidth As Double = xWidth / 12
                For x As Integer = 0 To 11
                    Dim xRectangle As New RectangleF(xColumnWidth * x, 0, xColumnWidth, xHeight)
                    xColumns.Add(xRectangle)
                Next
                'It's a table structure composed by all the controls
                Dim xControlsList As New List(Of RectangleF)
                For Each xFC As MFFormControl In xWebPage.ControlList
                    If TypeOf xFC Is MFHidden Then
                        Continue For
                    End If
                    Dim ColumnSpan As Integer = 1
                    Dim bColumnSet As Boolean = False
                    'The shape of the control.
                    Dim xShape As Shape = .ActivePage.Shapes.ItemFromID(xFC.ShapeID)
                    Dim xFCRectangle As New RectangleF(xShape.Left * 0.001764, _
                                                         xShape.Top * 0.001764, _
                                                         xShape.Width * 0.001764, _
                                                         xShape.Height * 0.001764)
                    ' The row band spans the full page width and only the control's vertical
                    ' extent, so row grouping ignores horizontal position.
                    xControlsList.Add(New RectangleF(0, xShape.Top * 0.001764, xWidth, xShape.Height * 0.001764))
                    ' IntersectsWith needs a true overlap, so edges that only touch do not count.
                    ' Example: with width-1 columns, a shape from x 2.5 to 5.5 meets indexes 2 to
                    ' 5, giving Column 3 and ColumnWidth 4. A shape that meets no column keeps its
                    ' old Column and gets ColumnWidth 1.
                    For iColumn As Integer = 0 To 11
                        Dim xColumnRect As RectangleF = xColumns.Item(iColumn)
                        If xColumnRect.IntersectsWith(xFCRectangle) Then
                            If bColumnSet = False Then
                                bColumnSet = True
                                xFC.Column = iColumn + 1
                            Else
                                ColumnSpan += 1
                            End If
                        End If
                    Next
                    xFC.ColumnWidth = ColumnSpan
                Next

                ' A page with no non-hidden controls skips row building, which would otherwise
                ' read item 0 of an empty list.
                If xControlsList.Count = 0 Then Continue For

                ' Sorting by Top lets the next pass merge overlapping bands from the top of the
                ' page down.
                xControlsList.Sort(AddressOf CompareRowByTop)

                'xRows remove the temporary rectangle that intersects with the same subset.
                Dim xRows As New List(Of RectangleF)
                xRows.Add(xControlsList.Item(0))
                Dim rPrevious As RectangleF = xControlsList.Item(0)
                ' Each band is compared only with the last band that started a row, and
                ' overlapping bands are dropped. Example: bands 0–2, 1–2 and 3–4 give rows 0–2 and
                ' 3–4. A band that overlaps only a dropped band still starts a new row.
                For i As Integer = 1 To xControlsList.Count - 1
                    Dim rCurrent As RectangleF = xControlsList.Item(i)
                    If Not rCurrent.IntersectsWith(rPrevious) Then
                        xRows.Add(xControlsList.Item(i))
                        rPrevious = xControlsList.Item(i)
                    End If
                Next

                For Each xFC As MFFormControl In xWebPage.ControlList
                    If TypeOf xFC Is MFHidden Then
                        Continue For
                    End If
                    Dim xShape As Shape = .ActivePage.Shapes.ItemFromID(xFC.ShapeID)
                    Dim xFCRectangle As New RectangleF(xShape.Left * 0.001764, _
                                                        xShape.Top * 0.001764, _
                                                        xShape.Width * 0.001764, _
                                                        xShape.Height * 0.001764)
                    Dim iRow As Integer
                    ' A control takes the first row, from the top down, whose rectangle overlaps
                    ' its own shape. If none overlaps, such as a shape lying horizontally off the
                    ' page, its Row keeps its previous value.
                    For iRow = 0 To xRows.Count - 1
                        Dim xRowRect As RectangleF = xRows.Item(iRow)
                        If xRowRect.IntersectsWith(xFCRectangle) Then
                            xFC.Row = iRow + 1
                            Exit For
                        End If
                    Next
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Sorts rectangles by ascending Top for List.Sort.
    ''' </summary>
    Private Shared Function CompareRowByTop(ByVal r1 As RectangleF, ByVal r2 As RectangleF) As Integer
        Return r1.Top.CompareTo(r2.Top)
    End Function

    ''' <summary>
    ''' Values fall into three ranges: 0–1, 100–113 and 200–208. Names in the 100s match
    ''' form-control types, and names in the 200s match plain drawing shapes.
    ''' </summary>
    Public Enum FPMode As Integer
        Sel = 0
        Rotate = 1
        AddCTextGroup = 100
        AddCheckboxGroup = 101
        AddFreeform = 102
        AddPicklist = 103
        AddGPS = 104
        AddBarcode = 105
        AddHotspot = 106
        AddInkEdit = 107
        AddAudioAnnotation = 108
        AddHidden = 109
        AddDynamicLabel = 110
        AddImageAnnotation = 111
        AddGrid = 112
        AddRegion = 113
        AddRectangle = 200
        AddText = 201
        AddLine = 202
        AddEllipse = 203
        AddTextBox = 204
        AddRoundRectangle = 205
        AddPolygon = 206
        AddPicture = 207
        AddRichText = 208
    End Enum

    Public Enum HorizontalAlignmentType As Integer
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum PageInsertType As Integer
        First = 0
        Last = 1
        Before = 2
        After = 3
    End Enum

    Public Delegate Sub SetWindowTitleDelegate()

    Public Enum VerticalAlignmentType As Integer
        Top = 0
        Middle = 1
        Bottom = 2
    End Enum

End Class
