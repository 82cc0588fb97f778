' Turns data palette items dragged from a palette tree into form controls, and supports editing of
' the controls already placed. UpdateDataPaletteMenu rebuilds the palette menus from
' m_form.DataPalettes and from the open _DataPaletteWindows. FormView_DragEnter accepts only items
' from this form's palettes. FormView_DragDrop converts the screen drop point into page units and
' calls CreateControlFromPaletteItem, which builds the matching control and gives its
' FormControlID back to the palette item. The remaining members move to, resize and reposition
' controls. The lock checks read m_form.FormLock and map the current selection to controls through
' m_shapeToControl.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Win32
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib
Imports LorveVel.MiScriptReferenceConverter

Imports TalroVel.MiForms.BizRules
Imports TalroVel.MiForms.CDISC
Imports TalroVel.MiForms.Designer.Utilities
Imports TalroVel.MiForms.Designer.ExpBuilder
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Storage
Imports TD.SandBar

Imports TalroVel.MiForms.Designer.Resources

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text
Imports System.Collections
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms
Imports System.Windows.Media
Imports System.Xml.Serialization
Imports TalroVel.MiForms.Server.ServerInterface

Imports TalroVel.MiForms.Designer.MarkupConverter
Imports TalroVel.MiForms.MiFormsComponent
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class FormView
    Inherits System.Windows.Forms.Form


#Region "Variables"
    'Keeps track of PD objects

    'Represents a single page of the form, and the parent form object

    'Windows related to form


#End Region

#Region "Drag/Drop support"
    ''' <summary>
    ''' Rebuilds the data palette menu and the remove data palette menu for this form
    ''' </summary>
    Public Sub UpdateDataPaletteMenu(ByVal mbDataPalettes As MenuBarItem, ByVal mbAddDataPalette As MenuButtonItem, ByVal mbRemoveDataPalette As MenuButtonItem)
        'Preserve Add option
        mbDataPalettes.Items.Clear()
        ' Clearing removes the add and remove entries too, so both are put back first and stay at
        ' the top of the menu.
        mbDataPalettes.Items.Add(mbAddDataPalette)
        mbDataPalettes.Items.Add(mbRemoveDataPalette)


        'Clear the old menu
        mbRemoveDataPalette.Items.Clear()
        ' The remove submenu stays disabled unless the loop below finds at least one palette to
        ' list.
        mbRemoveDataPalette.Enabled = False

        'Add new menu
        For Each palette As DataPalette In m_form.DataPalettes
            'Add to remove menu
            Dim removeDataPaletteMenuItem As New MenuButtonItem(palette.Name, AddressOf HandleRemovePalette)
            ' The handler reads the palette from Tag, so each entry must carry its own palette
            ' object.
            removeDataPaletteMenuItem.Tag = palette
            mbRemoveDataPalette.Items.Add(removeDataPaletteMenuItem)
            mbRemoveDataPalette.Enabled = True
        Next


        ' Only the first palette entry starts a group, which puts one separator between the
        ' add/remove entries and the palette list.
        Dim firstItem As Boolean = True
        For Each palette As DataPalette In m_form.DataPalettes
            Dim dataPaletteMenuItem As New MenuButtonItem(palette.Name, AddressOf HandleDataPaletteMenu)
            If firstItem Then
                dataPaletteMenuItem.BeginGroup = True
                firstItem = False
            End If
            ' A palette that already has an open window gets a disabled entry. The match is by
            ' object reference, so the same palette can't be opened twice from this menu.
            For Each dlg As DataPaletteDlg In _DataPaletteWindows
                If dlg.DataPalette Is palette Then dataPaletteMenuItem.Enabled = False
            Next
            dataPaletteMenuItem.Tag = palette

            mbDataPalettes.Items.Add(dataPaletteMenuItem)

        Next
    End Sub
    ''' <summary>
    ''' Applies the settings that every control type takes from a palette item. The name is built as
    ''' page name, an underscore, then the item name, and FindUniqueName adjusts it against the
    ''' names already in use. The caption is the label if one is set, otherwise the item name.
    ''' SetForm ties the new control to m_form before it is added.
    ''' </summary>
    Private Sub SetupControlFromDataPaletteItem(ByVal control As MFFormControl, ByVal dpItem As DataPaletteItem)
        control.Name = FindUniqueName(dpItem.PageName & "_" & dpItem.Name)
        If dpItem.Label <> "" Then
            control.Caption = dpItem.Label
        Else
            control.Caption = dpItem.Name
        End If
        control.Description = dpItem.Description
        control.Prefill = dpItem.Value
        control.SetForm(m_form)
    End Sub
    ''' <summary>
    ''' Chooses a control type from the item's ControlType string, builds that control and places it
    ''' at X, Y in page units. It returns the new FormControlID. On cancel, on a failed add, or for
    ''' an unknown type it returns 0, because Nothing converts to 0 for Long and an unassigned
    ''' result also stays 0. A required item gets its validation rule before the add call, and the
    ''' rule is removed again if the add does not succeed, so no rule is left behind for a control
    ''' that was never created.
    ''' </summary>
    Private Function CreateControlFromPaletteItem(ByVal X As Integer, ByVal Y As Integer, ByVal dpItem As DataPaletteItem) As Long

        Dim valRule As MFValidationRule = Nothing

        If dpItem.TypeChosen.ControlType = "MFCTextGroup" Then

            Dim ctGroup As New MFCTextGroup
            SetupControlFromDataPaletteItem(ctGroup, dpItem)
            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(ctGroup)
                m_form.ValidationRules.Add(valRule)
            End If

            ' A palette format becomes the input template, with the template characters kept in
            ' the value. A date format is applied only together with a format.
            If dpItem.Format <> "" Then
                ctGroup.Template = dpItem.Format
                ctGroup.IncludeTemplateChars = True
                If dpItem.DateFormat <> "" Then
                    ctGroup.DateFormat = dpItem.DateFormat
                End If
            Else
                ' With no palette format, the group gets this fixed default template.
                ctGroup.Template = "20X"
            End If


            ' AddCTextGroup shows a dialog, and only OK counts as success.
            If AddCTextGroup(X, Y, ctGroup, False, True, 1) = Windows.Forms.DialogResult.OK Then
                CreateControlFromPaletteItem = ctGroup.FormControlID
            Else ' The user clicked cancel
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
                CreateControlFromPaletteItem = Nothing
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFCheckboxGroup" Then
            Dim cbGroup As New MFCheckboxGroup
            SetupControlFromDataPaletteItem(cbGroup, dpItem)
            ' The group's prefill from the shared setup is cleared. The palette value goes to the
            ' checkbox instead, below.
            cbGroup.Prefill = ""

            cbGroup.Mutex = True

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(cbGroup)
                m_form.ValidationRules.Add(valRule)
            End If

            ' A single checkbox is named with suffix "_000", the same scheme the multi-item branch
            ' uses for its first box. For a group named "P1_Smoker" that gives "P1_Smoker_000".
            If dpItem.SubItems.Count = 0 Then 'This is a single checkbox
                Dim chk As New MFCheckbox
                chk.Name = cbGroup.Name & "_000"
                If dpItem.Label <> "" Then
                    chk.Caption = dpItem.Label
                Else
                    chk.Caption = dpItem.Name
                End If

                ' The group caption is always the item name, while the checkbox shows the label
                ' when one exists.
                cbGroup.Caption = dpItem.Name
                chk.Value = dpItem.Value
                chk.ShowCaption = True
                cbGroup.Checkboxes.Add(chk)
            Else
                cbGroup.Mutex = True
                Dim itemNum As Integer = 0
                For Each sitem As DataPaletteItem In dpItem.SubItems
                    Dim chk As New MFCheckbox
                    ' Format "000" pads the index to three digits: 0 gives "_000" and 12 gives
                    ' "_012". The names follow the order of SubItems.
                    chk.Name = cbGroup.Name & "_" & itemNum.ToString("000")
                    chk.Caption = sitem.Name
                    chk.Value = sitem.Value
                    chk.ShowCaption = True
                    cbGroup.Checkboxes.Add(chk)
                    itemNum += 1
                Next
            End If
            ' As with text groups, only a DialogResult of OK keeps the control.
            If AddCheckboxGroup(X, Y, cbGroup, False, 1, 0, True, True) = Windows.Forms.DialogResult.OK Then
                CreateControlFromPaletteItem = cbGroup.FormControlID
            Else ' The user clicked cancel
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
                CreateControlFromPaletteItem = Nothing
            End If

        ElseIf dpItem.TypeChosen.ControlType = "MFFreeform" Then
            Dim control As New MFFreeform
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 100
            ' These sizes are in pixels and are converted in place into drawing units by the ByRef
            ' call below.
            Dim ctlWidth As Integer = 100
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            ' The shape rectangle runs from the drop point to the drop point plus the converted
            ' size. Any False result leaves the function's return value at 0.
            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFImageAnnotation" Then
            Dim control As New MFImageAnnotation
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 100
            Dim ctlWidth As Integer = 100
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFInkEdit" Then
            Dim control As New MFInkEdit
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 40
            ' Ink fields get a wide, short default box, 200 by 40 pixels before conversion.
            Dim ctlWidth As Integer = 200
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFBarcode" Then
            Dim control As New MFBarcode
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 40
            ' Barcodes use the same 200 by 40 pixel default box as ink fields.
            Dim ctlWidth As Integer = 200
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFHidden" Then
            Dim control As New MFHidden
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            ' Hidden controls have no shape on the page, so the drop point is ignored and only the
            ' name is passed.
            If AddOffscreenControl(control, control.Name) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If

        ElseIf dpItem.TypeChosen.ControlType = "MFPicklist" Then
            Dim control As New MFPicklist
            SetupControlFromDataPaletteItem(control, dpItem)

            If dpItem.Required Then
                valRule = MFValidationRule.NewRequiredRule(control)
                m_form.ValidationRules.Add(valRule)
            End If

            ' Each option becomes its own value tuple holding a single item whose value is the
            ' option string.
            For Each opt As String In dpItem.Options
                Dim valTuple As New MFPicklistValueTuple
                Dim tupleItem As New MFPicklistValueTupleItem
                tupleItem.Value = opt
                valTuple.Tuples.Add(tupleItem)
                control.ValueTuples.Add(valTuple)
            Next

            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 40
            ' Picklists also start as 200 by 40 pixels before conversion.
            Dim ctlWidth As Integer = 200
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        ElseIf dpItem.TypeChosen.ControlType = "MFHotspot" Then
            Dim control As New MFHotspot
            SetupControlFromDataPaletteItem(control, dpItem)
            ' The caption set up from the label or name is overwritten with the item's value, and
            ' the hotspot is made a script hotspot. No required rule is created here, so valRule
            ' stays Nothing and the removal below does nothing.
            control.Caption = dpItem.Value
            control.Type = MFHotspot.HotspotType.Script
            'Calculate appropriate height and width
            Dim ctlHeight As Integer = 100
            Dim ctlWidth As Integer = 100
            PDCtl.ActiveWindow.PixelsToUnits(ctlHeight, ctlWidth)

            If AddBasicShape(control, control.Name, X, Y, X + ctlWidth, Y + ctlHeight, False, False) Then
                CreateControlFromPaletteItem = control.FormControlID
            Else
                If valRule IsNot Nothing Then
                    m_form.ValidationRules.Remove(valRule)
                End If
            End If
        Else
            ' An unrecognised type creates nothing and returns 0, so the drop handler leaves the
            ' tree node unchanged.
            CreateControlFromPaletteItem = Nothing
        End If


    End Function

    ''' <summary>
    ''' A Move effect is offered only for a tree node whose Tag is a palette item that belongs, by
    ''' reference, to one of this form's palettes. Nodes dragged from another form's palette window
    ''' are therefore not accepted.
    ''' </summary>
    Private Sub FormView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False)) Then
            Dim node As System.Windows.Forms.TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
            If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is DataPaletteItem Then
                For Each palette As DataPalette In m_form.DataPalettes
                    For Each dpPage As DataPalettePage In palette.Pages
                        For Each dpItem As DataPaletteItem In dpPage.Items
                            If dpItem Is node.Tag Then
                                e.Effect = System.Windows.Forms.DragDropEffects.Move
                                Exit Sub
                            End If
                        Next
                    Next
                Next
                ' A palette item that is not in this form returns without setting Effect. Other
                ' data falls through to None.
                Exit Sub
            End If
        End If
        e.Effect = System.Windows.Forms.DragDropEffects.None
    End Sub
    ''' <summary>
    ''' Refuses the drop when the form lock blocks page editing or adding fields. It then converts
    ''' the drop point and creates the control.
    ''' </summary>
    Private Sub FormView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        'Get location relative to PDCtl
        Dim dropPoint As New System.Drawing.Point(e.X, e.Y)

        If m_form.FormLock.IsLocked Then
            If m_formPage.FormLock_LockEdit Then
                MFDMsgBox(rm.GetString("FrmLock_CurrentFormPageIsLocked"), MsgBoxStyle.Information, "Page editing locked")
                Exit Sub
            End If
            If m_form.FormLock.FieldAddNewFieldsLocked Then
                MFDMsgBox(rm.GetString("FrmLock_AddNewControlsLocked"), MsgBoxStyle.Information, "Adding controls locked")
                Exit Sub
            End If
        End If

        ' DragEventArgs X and Y are screen coordinates. They become client coordinates of the
        ' parent's container here (the split panes lie between it and the form), then relative to
        ' the drawing control's parent.
        dropPoint = PDCtl.Parent.Parent.PointToClient(dropPoint)
        ' The parent's offset inside its container is subtracted, which gives pixels relative to
        ' the drawing control's parent.
        Dim pdX As Long = dropPoint.X - PDCtl.Parent.Location.X
        Dim pdY As Long = dropPoint.Y - PDCtl.Parent.Location.Y
        ' When the ruler is shown, 17 pixels are removed on each axis to step past the ruler
        ' strip.
        If m_bShowRuler Then
            pdX = pdX - 17
            pdY = pdY - 17
        End If
        ' After converting to units, the scroll position (viewport origin) is added and the page
        ' origin subtracted. With a viewport origin X of 1000 and a page origin X of 200, a point
        ' at 300 units becomes 1100 on the page.
        PDCtl.ActiveWindow.PixelsToUnits(pdX, pdY)
        pdY = pdY + PDCtl.ActiveWindow.ViewportOriginY - PDCtl.ActivePage.OriginY
        pdX = pdX + PDCtl.ActiveWindow.ViewportOriginX - PDCtl.ActivePage.OriginX

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim node As System.Windows.Forms.TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode", False)
            If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is DataPaletteItem Then
                Dim paletteItem As DataPaletteItem = node.Tag
                ' The Long coordinates are narrowed with CInt, because
                ' CreateControlFromPaletteItem takes Integers.
                Dim id As Long = CreateControlFromPaletteItem(CInt(pdX), CInt(pdY), paletteItem)
                ' The ID is stored even when it is 0, which marks the item as not placed.
                paletteItem.FormControlID = id
                If paletteItem.FormControlID <> 0 Then
                    ' Sub-items map to checkboxes inside the one group control, so they share the
                    ' group's ID.
                    For Each subitem As DataPaletteItem In paletteItem.SubItems
                        subitem.FormControlID = id
                    Next
                    ' The tree view's parent is taken to be the palette dialog, which redraws the
                    ' node to show its new placement.
                    Dim diag As DataPaletteDlg = node.TreeView.Parent
                    diag.UpdateNode(node, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the control with the given ID by walking the pages in order while counting the page
    ''' index. It switches pages only when needed, then selects the control's shape on the active
    ''' page.
    ''' </summary>
    Public Sub GotoFieldByIFieldID(ByVal id As Long)
        ' This runs before the search, so selection state is settled before the selection is
        ' replaced.
        CheckForBrokenGroup()

        'Temp addition to determine page number from field id
        Dim pageIndex As Integer = 0
        For Each p As MFFormPage In m_form.Pages
            For Each control As MFFormControl In p.ControlList
                If control.FormControlID = id Then
                    If pageIndex <> m_form.PageNum Then
                        GotoPage(pageIndex, False)
                    End If

                    Dim pdShapeSelected As Shape = Nothing
                    Dim S As Shape = Nothing
                    ' The drawing library's shape collection is 1-based, so the loop runs from 1
                    ' to Count.
                    For x As Integer = 1 To DirectCast(PDCtl.ActivePage.Shapes, IPDShapes).Count
                        pdShapeSelected = DirectCast(PDCtl.ActivePage.Shapes, IPDShapes).Item(x)
                        If pdShapeSelected.ID = control.ShapeID Then
                            S = pdShapeSelected
                            Exit For
                        End If
                    Next
                    If S IsNot Nothing Then
                        ' Rendering is paused so that clearing the old selection and selecting the
                        ' new shape produce one redraw, not two.
                        PDCtl.EnableRendering = False
                        PDCtl.ActivePage.Selection.Clear()
                        pdShapeSelected.AddToSelection()
                        PDCtl.EnableRendering = True
                        PDCtl.Render()
                    End If
                End If
            Next
            pageIndex = pageIndex + 1
        Next




    End Sub

#End Region

#Region "Context menu functions"
    ''' <summary>
    ''' Shows the page order dialog. After OK the field list is rebuilt and the view returns to page
    ''' 0, because page positions may have changed.
    ''' </summary>
    Public Sub PageOrder()
        Dim FrmPageOrder As New FrmPageOrder()
        FrmPageOrder.FormView = Me
        If FrmPageOrder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            RefreshFieldList(Nothing)
            GotoPage(0, False)
            Dirty = True
        End If
    End Sub
    Private Sub MnuItmCoordinates_Activate(sender As Object, e As EventArgs) Handles MnuItmCoordinates.Activate
        ' Acts on the first shape of the selection. ShapeRange is 1-based, and the menu needs at
        ' least one selected shape.
        Dim S As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
        Dim frmCoord As New FrmCoordinates()

        ' Positions are stored in twips and shown in the current ruler units with four decimals.
        frmCoord.tbX.Text = Me.ConvertFromTwips(CDbl(S.Left)).ToString("0.0000")
        frmCoord.tbY.Text = Me.ConvertFromTwips(CDbl(S.Top)).ToString("0.0000")
        frmCoord.Label1.Text = "Specify coordinates of control in " & GetRulerUnitsName()


        If frmCoord.ShowDialog() = Windows.Forms.DialogResult.OK Then

            BeginUndoStep()
            ' Move takes offsets rather than absolute positions, so the current position is
            ' subtracted. If Left is 1440 and the entry converts to 2880 twips, the shape moves
            ' 1440 twips right. The undo step wraps the move so it can be undone as one action.
            S.Move(CInt(Me.ConvertToTwips(Convert.ToDouble(frmCoord.tbX.Text)) - S.Left), CInt(Me.ConvertToTwips(Convert.ToDouble(frmCoord.tbY.Text)) - S.Top))
            FinishUndoStep()

        End If
    End Sub
    Private Sub MnuItmSize_Activate(sender As Object, e As EventArgs) Handles MnuItmSize.Activate

        ' The size dialog also acts on the first selected shape, with values in ruler units.
        Dim S As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
        Dim frmSize As New FrmSetSize()
        Dim nscrHeight As Integer
        Dim nscrWidth As Integer

        frmSize.tbHeight.Text = Me.ConvertFromTwips(CDbl(S.Height)).ToString("0.0000")
        frmSize.tbWidth.Text = Me.ConvertFromTwips(CDbl(S.Width)).ToString("0.0000")
        frmSize.lbInstruct.Text = "Specify size of control in " & GetRulerUnitsName()

        If frmSize.ShowDialog() = Windows.Forms.DialogResult.OK Then
            BeginUndoStep()
            nscrWidth = CInt(Me.ConvertToTwips(Convert.ToDouble(frmSize.tbWidth.Text)))
            nscrHeight = CInt(Me.ConvertToTwips(Convert.ToDouble(frmSize.tbHeight.Text)))
            ' The top-left corner stays fixed and only the right and bottom edges change. A shape
            ' at Left 720 given a width of 1440 twips ends at 2160.
            S.SetPos(S.Left, S.Top, S.Left + nscrWidth, S.Top + nscrHeight)
            FinishUndoStep()
        End If
    End Sub
#End Region

#Region "Misc"
    'Handles a change in the form's page layout
    Private Sub FormPageSizeChangeEH() Handles m_form.PageSizePropertyChanged

        ' Page sizes are applied when the form uses a standard size, or a custom size whose width
        ' and height are both positive. A custom size with a zero dimension is ignored.
        If Not (Me.m_form.CustomPageSize) Or (Me.m_form.CustomPageSize And Me.m_form.CustomWidth > 0 And Me.m_form.CustomHeight > 0) Then
            Dim curPageNum As Integer = 0
            ' The current page is saved so the view can return to it after visiting every page.
            Dim FORM_PAGE_NUM As Integer = m_form.PageNum
            Dim p As MFFormPage
            For Each p In Me.m_form.Pages
                ' Each page has its own drawing control in m_PDCtls, indexed by page number, so
                ' each page is visited and resized in turn.
                GotoPage(curPageNum, False)
                SetPageSize(CType(Me.m_PDCtls.Item(curPageNum), AxPOLARDRAW20Lib.AxPOLARDraw))
                curPageNum = curPageNum + 1
            Next p
            Me.Dirty = True
            GotoPage(FORM_PAGE_NUM, False)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the form lock is active and the current page has edit locking set. A
    ''' message is shown only if requested.
    ''' </summary>
    Private Function IsFormPageEditLocked(ByVal bShowMessage As Boolean) As Boolean

        Dim result As Boolean = False

        If Me.m_form.FormLock.IsLocked Then
            If Me.m_formPage.FormLock_LockEdit Then
                result = True
            End If
        End If

        If result Then
            If bShowMessage Then
                MFDMsgBox(rm.GetString("FrmLock_CurrentFormPageIsLocked"), MsgBoxStyle.Information, "Page editing locked")
            End If
        End If

        IsFormPageEditLocked = result
    End Function
    ''' <summary>
    ''' Checks every selected shape. A managed shape is looked up in the current page's
    ''' shape-to-control map by its shape ID, and the first control with edit locking makes the
    ''' result True. Unmanaged shapes are skipped.
    ''' </summary>
    Private Function IsFormControlEditLocked(ByVal bShowMessage As Boolean) As Boolean

        Dim result As Boolean = False

        If Me.m_form.FormLock.IsLocked Then

            ' Get bounding shape and corresponding control


            For x As Integer = 1 To Me.PDCtl.ActivePage.Selection.ShapeRange.Count


                Dim bounding As Shape = Me.PDCtl.ActivePage.Selection.ShapeRange.Item(x)

                If bounding.Managed Then

                    Dim control As MFFormControl = Me.m_shapeToControl(m_form.PageNum).Item(bounding.ID)

                    If control.FormLock_LockEdit Then
                        result = True
                        Exit For
                    End If
                End If
            Next

        End If

        If result Then
            If bShowMessage Then
                MFDMsgBox(rm.GetString("FrmLock_EditCurrentControlsLocked"), MsgBoxStyle.Information, "Form control editing locked")
            End If
        End If

        IsFormControlEditLocked = result
    End Function


    ''' <summary>
    ''' Appends the controls behind the managed shapes in the current selection to the caller's
    ''' list. It does not clear the list first.
    ''' </summary>
    Private Sub GetMFControlsFromShapeRange(ByRef MFControls As List(Of MFFormControl))

        For x As Integer = 1 To Me.PDCtl.ActivePage.Selection.ShapeRange.Count


            Dim bounding As Shape = Me.PDCtl.ActivePage.Selection.ShapeRange.Item(x)

            If bounding.Managed Then

                Dim control As MFFormControl = Me.m_shapeToControl(m_form.PageNum).Item(bounding.ID)

                MFControls.Add(control)
            End If
        Next


    End Sub
    ''' <summary>
    ''' Returns True when the form is locked and any selected control has move locking set.
    ''' </summary>
    Private Function IsFormControlMoveLocked(ByVal bShowMessage As Boolean) As Boolean
        Dim result As Boolean = False
        If Me.m_form.FormLock.IsLocked Then
            Dim MFControls As New List(Of MFFormControl)
            GetMFControlsFromShapeRange(MFControls)

            For Each control As MFFormControl In MFControls
                If control.FormLock_LockMove Then
                    result = True
                    Exit For
                End If
            Next
        End If


        If result Then
            If bShowMessage Then
                MFDMsgBox(rm.GetString("FrmLock_MoveCurrentControlsLocked"), MsgBoxStyle.Information, "Form control moving locked")
            End If
        End If

        IsFormControlMoveLocked = result
    End Function
    ''' <summary>
    ''' Same check as the move lock, but for resize locking on any selected control.
    ''' </summary>
    Private Function IsFormControlResizeLocked(ByVal bShowMessage As Boolean) As Boolean

        Dim result As Boolean = False
        If Me.m_form.FormLock.IsLocked Then
            Dim MFControls As New List(Of MFFormControl)
            GetMFControlsFromShapeRange(MFControls)

            For Each control As MFFormControl In MFControls
                If control.FormLock_LockResize Then
                    result = True
                    Exit For
                End If
            Next
        End If


        If result Then
            If bShowMessage Then
                MFDMsgBox(rm.GetString("FrmLock_ResizeCurrentControlsLocked"), MsgBoxStyle.Information, "Form control resizing locked")
            End If
        End If

        IsFormControlResizeLocked = result
    End Function
#End Region


End Class
