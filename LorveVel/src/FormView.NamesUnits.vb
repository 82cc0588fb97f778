' Applies form-lock settings to a page's drawing control, switches the drawing tool mode, builds
' and checks control names, converts between ruler units and twips, and adds plain text,
' hidden/GPS fields and checkbox groups. New managed fields are built first in the scratch control
' m_scratchPD, then cut and pasted into PDCtl. The pasted shapes come out selected, so the first
' shape of PDCtl's selection supplies the ID handed to AddManagedShape. Name generation depends on
' m_controlNames holding each existing control name in lower case with the value 1, and
' RebuildNameHash refills it from every page.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib
Imports TalroVel.MiForms.Storage
Imports TalroVel.MiForms.Schema

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

    'set of PolarDraw controls, one per page of form

    'A stable polardraw control used to instantiate objects so they can be cut and
    'pasted into specific locations.

    'This is a hashtable of the lower-case control names in use.
    'Used to generate a unique name for a control.

    Public Sub FormLock_LockPageItems(ByVal iPage As Integer)
        ' All five flags start False, so an unlocked form, or a page with neither lock option,
        ' leaves every edit operation allowed and restores the default page colours below.
        Dim bLockMove As Boolean = False
        Dim bLockResize As Boolean = False
        Dim bLockDelete As Boolean = False
        Dim bLockRotate As Boolean = False
        Dim bLockColors As Boolean = False
        ' m_PDCtls is looked up by page index, so a page with no drawing control yet is skipped
        ' without touching any state.
        If Not m_PDCtls.Contains(iPage) Then Exit Sub
        Dim ppage As MFFormPage = CType(m_form.Pages(iPage), MFFormPage)
        If m_form.FormLock.IsLocked Then
            ' Move and delete are blocked by either LockDelete or LockEdit. Resize, rotate and the
            ' locked colour scheme below need LockEdit.
            If ppage.FormLock_LockDelete Or ppage.FormLock_LockEdit Then
                bLockMove = True
            End If
            If ppage.FormLock_LockEdit Then
                bLockResize = True
            End If
            If ppage.FormLock_LockDelete Or ppage.FormLock_LockEdit Then
                bLockDelete = True
            End If
            If ppage.FormLock_LockEdit Then
                bLockRotate = True
            End If
            If ppage.FormLock_LockEdit Then
                bLockColors = True
            End If
        End If
        ' The Allow* switches and colours are set on this page's own control, not on PDCtl.
        Dim axPD As AxPOLARDraw = CType(m_PDCtls.Item(iPage), AxPOLARDraw)
        With axPD
            .AllowDelete = Not bLockDelete
            .AllowMove = Not bLockMove
            .AllowResize = Not bLockResize
            .AllowRotate = Not bLockRotate
            If bLockColors Then
                ' Before the locked colour is applied, the current colour is saved as the default
                ' so the unlocked branch can restore it. The inequality test keeps a second lock
                ' call from saving the locked colour as the default.
                If DirectCast(.ActivePage, IPDPage).BackgroudColor <> m_LockedPageBackgroundColor Then
                    m_DefaultPageBackgroundColor = DirectCast(.ActivePage, IPDPage).BackgroudColor
                    DirectCast(.ActivePage, IPDPage).BackgroudColor = m_LockedPageBackgroundColor
                End If
                If DirectCast(.ActivePage, IPDPage).PaperColor <> m_LockedPagePaperColor Then
                    m_DefaultPagePaperColor = DirectCast(.ActivePage, IPDPage).PaperColor
                    DirectCast(.ActivePage, IPDPage).PaperColor = m_LockedPagePaperColor
                End If
            Else
                ' set pane back color to default
                If DirectCast(.ActivePage, IPDPage).BackgroudColor <> m_DefaultPageBackgroundColor Then
                    DirectCast(.ActivePage, IPDPage).BackgroudColor = m_DefaultPageBackgroundColor
                End If
                If DirectCast(.ActivePage, IPDPage).PaperColor <> m_DefaultPagePaperColor Then
                    DirectCast(.ActivePage, IPDPage).PaperColor = m_DefaultPagePaperColor
                End If
            End If
        End With
    End Sub

    Public Sub FormLock_LockShapeItem(ByVal iPage As Integer, ByRef xCtrl As MFFormControl)

    End Sub

    Public Sub SetDefaultFont(ByRef xdprefs As DrawingPrefs)
        PDCtl.DefaultFontName = xdprefs.FontTypeface
        PDCtl.DefaultFontSize = xdprefs.FontSize

        ' FontStyle is a flag set, so And isolates each bit. With Option Strict Off, a nonzero
        ' result counts as True. For example, Bold Or Italic sets both defaults True.
        If (xdprefs.FontStyle And Drawing.FontStyle.Bold) Then
            PDCtl.DefaultFontBold = True
        Else
            PDCtl.DefaultFontBold = False
        End If
        If (xdprefs.FontStyle And Drawing.FontStyle.Italic) Then
            PDCtl.DefaultFontItalic = True
        Else
            PDCtl.DefaultFontItalic = False
        End If

        ' FontColorInt is read as a packed ARGB integer.
        Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(xdprefs.FontColorInt)
        PDCtl.DefaultFontColor = c
    End Sub

    Public Sub SetMode(ByVal m As FPMode)
        ' View controls are re-enabled before the mode is applied, whatever mode is chosen.
        DisableViewControls(False)
        Select Case m
            ' Selection and rotation only change the edit mode and leave CurrentShapeType as it
            ' was. Every other mode switches to add mode with a shape type.
            Case FPMode.Sel
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeNormal
            Case FPMode.AddLine
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeLine
            Case FPMode.AddRectangle
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeRectangle
            Case FPMode.AddRoundRectangle
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeRoundRectangle
            Case FPMode.AddEllipse
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeElipse
            Case FPMode.AddPolygon
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeFreeDraw
            Case FPMode.AddTextBox
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeTextBox
            Case FPMode.Rotate
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeRotating
            ' These field kinds all draw as plain text while the user places them. Any mode not
            ' listed falls to the CTGHolder shape type.
            Case FPMode.AddCTextGroup, FPMode.AddCheckboxGroup, FPMode.AddPicture, FPMode.AddHidden, FPMode.AddGPS, FPMode.AddText
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypePlaintext

            Case Else
                DirectCast(PDCtl.ActiveWindow, IPDWindow).Environment.EditMode = polEditMode.polEditModeAdd
                PDCtl.CurrentShapeType = polShapeType.polShapeTypeCTGHolder
        End Select
        ' m_mode is updated only after the drawing control has been switched.
        m_mode = m

    End Sub

    Public Function TestName(basename As String) As String
        'Test if name is a reserved word
        'Returns the name if OK, or the name prefixed with x_ if it is reserved
        Try
            ' Both reserved-word tables are checked against the lower-cased name, so "Dim" and
            ' "dim" are both caught.
            Dim lbasename As String = basename.ToLower
            If m_hashVBResWords.Contains(lbasename) Or m_hashCSResWords.Contains(lbasename) Then
                Globals.MFDMsgBox(String.Format(rm.GetString("Err_ReservedName"), basename), MsgBoxStyle.OkOnly)
                ' The prefixed name is returned without being checked against existing control
                ' names.
                Return "x_" & basename
            End If
        Catch ex As Exception
            ' Any exception, such as a null basename failing ToLower, is logged, and the name is
            ' returned unchanged.
            DumpException(ex)
        End Try
        Return basename
    End Function

    ''' <summary>
    ''' Reuses the existing table when there is one. Clear drops names of controls that have been
    ''' removed before every page's ControlList is added again.
    ''' </summary>
    Private Sub RebuildNameHash()
        If m_controlNames Is Nothing Then
            m_controlNames = New Hashtable
        Else
            m_controlNames.Clear()
        End If
        Dim p As MFFormPage
        Dim c As MFFormControl
        For Each p In m_form.Pages
            For Each c In p.ControlList
                ' The value 1 is the marker FindUniqueName tests for. Names differing only in case
                ' collapse to one key.
                m_controlNames(c.Name.ToLower) = 1
            Next c
        Next p
    End Sub

    ''' <summary>
    ''' Builds an identifier by skipping everything before the first letter. After that, letters,
    ''' digits and underscores are kept and every other character becomes "_". Example: "2nd Field!"
    ''' drops the leading 2 and gives "nd_Field_".
    ''' </summary>
    Public Function ValidateName(ByVal strname As String) As String
        Dim sb As New Text.StringBuilder
        Dim bstarted As Boolean = False
        For i As Integer = 0 To strname.Length - 1
            Dim ch As Char = strname.Chars(i)
            If Char.IsLetterOrDigit(ch) Or ch = "_" Then
                If Char.IsLetter(ch) Then
                    ' start collecting chars when first letter is found
                    bstarted = True
                End If
                If bstarted Then
                    sb.Append(ch)
                End If
            Else
                ' any non-letter-digit-underscore char is converted to an underscore
                ' once collection has started
                If bstarted Then
                    sb.Append("_")
                End If
            End If
        Next i
        ' max name length is 30 chars
        Dim res As String = sb.ToString
        ' Truncation happens after conversion, so the 30 characters count the inserted
        ' underscores.
        If res.Length > 30 Then res = res.Substring(0, 30)
        ' Input with no letters at all, such as "123" or "", yields "x", so callers always get a
        ' non-empty name.
        If res = "" Then
            Return "x"
        Else
            Return res
        End If
    End Function

    ''' <summary>
    ''' The base name is first made valid, then suffixed until it is free. Example: if "Field" is
    ''' taken it becomes "Field_2", and if that is taken too, the trailing number is bumped to
    ''' "Field_3".
    ''' </summary>
    Public Function FindUniqueName(ByVal basename As String) As String
        basename = ValidateName(basename)
        ' With Option Strict Off, a missing key returns Nothing, which compares as not equal to 1,
        ' so the loop ends at the first unused name. The chosen name is not added to
        ' m_controlNames here.
        Do While m_controlNames(basename.ToLower) = 1
            Dim re As New System.Text.RegularExpressions.Regex("_(\d+)$")
            Dim m As System.Text.RegularExpressions.Match = re.Match(basename)
            ' A name already ending in "_digits" has its number incremented instead of getting a
            ' second suffix. For example, "Box_9" becomes "Box_10".
            If m.Success Then
                Dim g As System.Text.RegularExpressions.Group = m.Groups(1)
                Dim num As Integer = CInt(g.Value)
                num += 1
                basename = System.Text.RegularExpressions.Regex.Replace(basename, "\d+$", num.ToString)
            Else
                basename += "_2"
            End If
        Loop
        Return basename
    End Function

    ''' <summary>
    ''' Snaps a point to the nearest grid line when SnappingGrid is on. Coordinates are scaled by
    ''' 10000 to compare with the grid spacings, and the result is scaled back.
    ''' </summary>
    Private Function SnapPoint(ByVal xpt As Drawing.Point) As Drawing.Point
        If Not SnappingGrid Then
            Return xpt
        End If

        ' snap the X value
        xpt.X = xpt.X * 10000
        Dim hz As Integer = PDCtl.HorizontalGrid
        ' Example: X=3 with a spacing of 5000 gives 30000/5000=6, so vx1=30000 and vx2=35000.
        ' 30000 is nearer, so pt.X=3.
        Dim vx1 As Integer = CInt(xpt.X / hz) * hz
        Dim vx2 As Integer = vx1 + hz
        Dim pt As Drawing.Point

        ' Ties go to the lower grid line, vx1. The divisions back by 10000 are Doubles stored into
        ' Integer fields, which Option Strict Off allows with rounding.
        If (xpt.X - vx1) > (vx2 - xpt.X) Then
            pt.X = vx2 / 10000
        Else
            pt.X = vx1 / 10000
        End If

        ' snap the Y value
        xpt.Y = xpt.Y * 10000
        ' Y is snapped with the VerticalGrid spacing.
        Dim vt As Integer = PDCtl.VerticalGrid
        Dim vy1 As Integer = CInt(xpt.Y / vt) * vt
        Dim vy2 As Integer = vy1 + vt

        If (xpt.Y - vy1) > (vy2 - xpt.Y) Then
            pt.Y = vy2 / 10000
        Else
            pt.Y = vy1 / 10000
        End If
        Return pt
    End Function

    ''' <summary>
    ''' Returns the localized display name of PDCtl's current ruler unit, or "" for any unit not
    ''' listed.
    ''' </summary>
    Public Function GetRulerUnitsName() As String
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitCentimeters) Then
            Return (rm.GetString("Units_cm"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitDecimalInches) Then
            Return (rm.GetString("Units_inches1000"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitHundredthsMillimeters) Then
            Return (rm.GetString("Units_mm100"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitInches) Then
            Return (rm.GetString("Units_inches"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitMillimeters) Then
            Return (rm.GetString("Units_mm"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitPicas) Then
            Return (rm.GetString("Units_picas"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitPixels) Then
            Return (rm.GetString("Units_pixels"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitPoints) Then
            Return (rm.GetString("Units_points"))
        End If
        If (PDCtl.RulerMeasurementUnits = polMeasurementUnits.polMeasurementUnitTwips) Then
            Return (rm.GetString("Units_twips"))
        End If
        Return ("")
    End Function

    ''' <summary>
    ''' These wrappers convert using PDCtl's current ruler unit. ConvertFromTwipsToCM always targets
    ''' centimetres, whatever the ruler unit.
    ''' </summary>
    Public Function ConvertToTwips(ByVal val As Double) As Double
        Return ConvertToTwips(PDCtl.RulerMeasurementUnits, val)
    End Function

    Public Function ConvertFromTwips(ByVal val As Double) As Double
        Return ConvertFromTwips(PDCtl.RulerMeasurementUnits, val)
    End Function

    Public Function ConvertFromTwipsToCM(ByVal val As Double) As Double
        Return ConvertFromTwips(polMeasurementUnits.polMeasurementUnitCentimeters, val)
    End Function

    ''' <summary>
    ''' Each unit maps to a fixed twips factor based on 1440 twips per inch. Centimetres use
    ''' 1440/2.54 ≈ 566.929, so 2.54 cm gives about 1440. Decimal inches use 1440/1000 = 1.44, and
    ''' picas use 240, which is 1440/6.
    ''' </summary>
    Public Shared Function ConvertToTwips(ByVal mu As polMeasurementUnits, ByVal val As Double) As Double
        If (mu = polMeasurementUnits.polMeasurementUnitCentimeters) Then
            Return (val * 566.92913)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitDecimalInches) Then
            Return (val * 1.44)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitHundredthsMillimeters) Then
            Return (val * 0.56692913)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitInches) Then
            Return (val * 1440)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitMillimeters) Then
            Return (val * 56.692913)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitPicas) Then
            Return (val * 240)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitPoints) Then
            Return (val * TwipsPerPoint)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitTwips) Then
            Return (val)
        End If
    End Function

    ''' <summary>
    ''' Divides by the same per-unit factors as ConvertToTwips. For example, 2880 twips in inches
    ''' gives 2.
    ''' </summary>
    Public Shared Function ConvertFromTwips(ByVal mu As polMeasurementUnits, ByVal val As Double) As Double
        If (mu = polMeasurementUnits.polMeasurementUnitCentimeters) Then
            Return (val / 566.929)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitDecimalInches) Then
            Return (val / 1.44)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitHundredthsMillimeters) Then
            Return (val / 0.567)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitInches) Then
            Return (val / 1440)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitMillimeters) Then
            Return (val / 56.693)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitPicas) Then
            Return (val / 240)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitPoints) Then
            Return (val / TwipsPerPoint)
        End If
        If (mu = polMeasurementUnits.polMeasurementUnitTwips) Then
            Return (val)
        End If
    End Function

    ''' <summary>
    ''' Formats a newly added text shape from the form's drawing preferences. Resizing is locked and
    ''' simple text format is on. The text colour is stored in the shape's Line colour as an OLE
    ''' colour converted to UInt32.
    ''' </summary>
    Private Sub InitPlainText(ByVal xshape As Shape)
        With xshape
            DirectCast(.Lock, IPDLock).AgainstResize = True
            .SimpleTextFormat = True
            DirectCast(.Text, IPDText).Font.Name = m_form.DPrefs.FontTypeface
            DirectCast(.Text, IPDText).Font.Size = m_form.DPrefs.FontSize
            If (m_form.DPrefs.FontStyle And Drawing.FontStyle.Bold) Then
                DirectCast(.Text, IPDText).Font.Bold = True
            Else
                DirectCast(.Text, IPDText).Font.Bold = False
            End If
            If (m_form.DPrefs.FontStyle And Drawing.FontStyle.Italic) Then
                DirectCast(.Text, IPDText).Font.Italic = True
            Else
                DirectCast(.Text, IPDText).Font.Italic = False
            End If
            Dim clr As Drawing.Color = Drawing.Color.FromArgb(m_form.DPrefs.FontColorInt)
            DirectCast(.Line, IPDLine).Color = System.Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(clr))
        End With
    End Sub

    ''' <summary>
    ''' The text comes from a FrmPlainText dialog. Cancelling disposes it and adds nothing.
    ''' </summary>
    Private Sub AddPlainText(ByVal x As Long, ByVal y As Long)
        Dim frmpt As New FrmPlainText
        If (frmpt.ShowDialog() <> System.Windows.Forms.DialogResult.OK) Then
            frmpt.Dispose()
            Exit Sub
        End If
        ' Rendering is paused while the shape is added and formatted, so it is drawn once in its
        ' final font and colour by the Render call.
        PDCtl.EnableRendering = False
        ' EditString is read before frmpt is disposed on the next line, so this order must be
        ' kept.
        Dim axShape As Shape = DirectCast(PDCtl.ActivePage, IPDPage).Shapes.AddText(frmpt.EditString, x, y)
        frmpt.Dispose()
        InitPlainText(axShape)
        PDCtl.EnableRendering = True
        'render
        PDCtl.Render()
    End Sub

    ''' <summary>
    ''' Creates a hidden or GPS field through its property dialog. The name gets a unique form and
    ''' the caption-label option is checked by default. Cancel returns False with nothing added, and
    ''' True means the shape was placed and registered.
    ''' </summary>
    Private Function AddOffscreenControl(ByVal xctl As MFFormControl, ByVal strBaseName As String) As Boolean
        'infer that this control is currently offscreen!
        xctl.SetForm(m_form)
        xctl.Name = FindUniqueName(strBaseName)

        Dim xctlprop As MFFormControlProp
        If xctl.ShapeType = MFForm.ShapeType.GPS Then
            xctlprop = New MFGPSProp()
        Else
            xctlprop = New MFHiddenProp()
        End If
        xctl.Caption = xctl.Name
        xctlprop.LoadFormValues(xctl, m_form, Me)
        xctlprop.CBCreateCapLabel.Visible = True
        xctlprop.CBCreateCapLabel.Checked = True

        If xctlprop.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            xctlprop.Dispose()
            Return False
        End If
        xctlprop.SaveFormValues(xctl)

        'INSPECTION ROUTINE: Search the form to find the next available space.
        Dim intShapeCount As Integer = 0
        ' Every hidden and GPS control on every page is counted to pick this field's slot in the
        ' off-page layout.
        For i As Integer = 0 To m_form.Pages.Count - 1
            Dim page As MFFormPage = CType(m_form.Pages(i), MFFormPage)
            For j As Integer = 0 To page.ControlList.Count - 1
                Dim ctl As MFFormControl = CType(page.ControlList(j), MFFormControl)
                If ctl.ShapeType = MFForm.ShapeType.Hidden Or ctl.ShapeType = MFForm.ShapeType.GPS Then
                    intShapeCount = intShapeCount + 1
                End If
            Next
        Next

        Dim freeX As Integer
        Dim freeY As Integer
        ' Slots start 1000 to the right of the page's width, so the fields sit outside the
        ' printable page. Each column of 15 moves 2500 further right. Example: 17 existing fields
        ' leave a count of 2 after one pass, so freeX = width+3500 and freeY = 2200.
        freeX = PDCtl.ActivePage.Width + 1000
        Do While intShapeCount >= 15
            intShapeCount = intShapeCount - 15
            freeX = freeX + 2500
        Loop
        freeY = intShapeCount * 1000
        freeY = freeY + 200

        ' The shape is built 1000 wide by 500 high in the scratch control, not on PDCtl.
        xctl.InstantiateManagedObjects(m_scratchPD, freeX, freeY, freeX + 1000, freeY + 500, _
            xctlprop.CBCreateCapLabel.Checked, m_form.DPrefs, False, True, 9639167UI)
        ' Cut and Paste move the new shapes into PDCtl, where they arrive selected. That is why
        ' ShapeRange(1), which is 1-based, gives the ID to register.
        m_scratchPD.Cut(True)
        PDCtl.Paste(True)

        Dim newshape As IPDShape = PDCtl.ActivePage.Selection.ShapeRange(1)
        Dim newid As Integer = newshape.ID
        AddManagedShape(xctl, newid)
        xctlprop.Dispose()

        Return True
    End Function
    ''' <summary>
    ''' Same placement as the function above, but the property dialog is never shown. Its defaults
    ''' are saved straight into xctl, with the caption label enabled.
    ''' </summary>
    Private Sub AddOffscreenControl(ByVal xctl As MFFormControl, ByVal strBaseName As String, ByVal PopUpPropForm As Boolean)
        'infer that this control is currently offscreen!
        xctl.SetForm(m_form)
        xctl.Name = FindUniqueName(strBaseName)

        Dim xctlprop As MFFormControlProp
        If xctl.ShapeType = MFForm.ShapeType.GPS Then
            xctlprop = New MFGPSProp()
        Else
            xctlprop = New MFHiddenProp()
        End If
        xctl.Caption = xctl.Name
        xctlprop.LoadFormValues(xctl, m_form, Me)
        xctlprop.CBCreateCapLabel.Visible = True
        xctlprop.CBCreateCapLabel.Checked = True
        xctlprop.DialogResult = System.Windows.Forms.DialogResult.OK
        xctlprop.SaveFormValues(xctl)

        'INSPECTION ROUTINE: Search the form to find the next available space.
        Dim intShapeCount As Integer = 0
        For i As Integer = 0 To m_form.Pages.Count - 1
            Dim page As MFFormPage = CType(m_form.Pages(i), MFFormPage)
            For j As Integer = 0 To page.ControlList.Count - 1
                Dim ctl As MFFormControl = CType(page.ControlList(j), MFFormControl)
                If ctl.ShapeType = MFForm.ShapeType.Hidden Or ctl.ShapeType = MFForm.ShapeType.GPS Then
                    intShapeCount = intShapeCount + 1
                End If
            Next
        Next

        Dim freeX As Integer
        Dim freeY As Integer
        freeX = PDCtl.ActivePage.Width + 1000
        Do While intShapeCount >= 15
            intShapeCount = intShapeCount - 15
            freeX = freeX + 2500
        Loop
        freeY = intShapeCount * 1000
        freeY = freeY + 200

        xctl.InstantiateManagedObjects(m_scratchPD, freeX, freeY, freeX + 1000, freeY + 500, _
            xctlprop.CBCreateCapLabel.Checked, m_form.DPrefs, False, True, 9639167UI)
        m_scratchPD.Cut(True)
        PDCtl.Paste(True)

        Dim newshape As IPDShape = PDCtl.ActivePage.Selection.ShapeRange(1)
        Dim newid As Integer = newshape.ID
        AddManagedShape(xctl, newid)
    End Sub

    ''' <summary>
    ''' Adds a ReadGPS call for this GPS control to the form script's AfterOpen handler, creating
    ''' the handler first when the script lacks one.
    ''' </summary>
    Private Sub AddGPSScriptCode(xctl As MFGPS)
        Dim strAttach As String = "        _component.GetGPSDevice().ReadGPS(_" & xctl.Name & ", _" & xctl.Name & ".Format, 1, 0, False)" & vbCrLf
        Dim eventsig As ScriptSignature = Nothing
        ' If several signatures are named AfterOpen, the last one wins. The code below assumes at
        ' least one exists.
        For Each sig As ScriptSignature In ScriptSignature.GetFormEventSigs(False)
            If sig.EventName = "AfterOpen" Then
                eventsig = sig
            End If
        Next
        ' The attribute signature is escaped so it is matched literally. Singleline lets the
        ' search span the whole multi-line script.
        If Not System.Text.RegularExpressions.Regex.Match(m_form.Script.Source, _
                System.Text.RegularExpressions.Regex.Escape(eventsig.AttributeSig), _
                System.Text.RegularExpressions.RegexOptions.Singleline).Success Then
            Dim strNewEventFunc As String = vbCrLf & "    " & eventsig.AttributeSig & " _ " & vbCrLf & _
                "    " & eventsig.FunctionSig & vbCrLf & _
                "        " & vbCrLf & _
                "    End Sub" & vbCrLf & vbCrLf
            ' An empty handler is placed before "End Class" so the next step has a body to insert
            ' into.
            m_form.Script.Source = System.Text.RegularExpressions.Regex.Replace(m_form.Script.Source, "End Class", strNewEventFunc & vbCrLf & "End Class")
        End If

        ' The lazy ".+?" stops at the first "End Sub" after the AfterOpen attribute. The call is
        ' appended at the end of that handler, after any code already in it, and $1 keeps the
        ' existing body.
        Dim strMatch As String = "(" & System.Text.RegularExpressions.Regex.Escape(eventsig.AttributeSig) & ".+?)End Sub"
        m_form.Script.Source = System.Text.RegularExpressions.Regex.Replace(m_form.Script.Source, strMatch, "$1" & strAttach & vbCrLf & "    End Sub", System.Text.RegularExpressions.RegexOptions.Singleline)
    End Sub

    ''' <summary>
    ''' Builds the group's shapes at (x, y) in the scratch control and returns the scratch page's
    ''' selection. Build errors are only logged, so the returned selection may not hold the group.
    ''' </summary>
    Private Function CreateCheckboxGroup(ByVal x As Long, ByVal y As Long, _
             Optional ByRef xcbg As MFCheckboxGroup = Nothing, Optional ByVal bCreateCaption As Boolean = False, _
            Optional nCols As Integer = 1, Optional nRows As Integer = 0, _
            Optional bDownThenAcross As Boolean = True) As Selection
        Dim g As Drawing.Graphics = CreateGraphics()
        Try
            xcbg.InstantiateManagedObjects(m_scratchPD, g, x, y, bCreateCaption, m_form.DPrefs, nCols, nRows, bDownThenAcross, Nothing)
        Catch ex As Exception
            DumpException(ex)
        End Try
        Return DirectCast(m_scratchPD.ActivePage, IPDPage).Selection
    End Function
    ''' <summary>
    ''' Builds the group at the origin and returns a rectangle from (0,0) to the largest right and
    ''' bottom edge among its shapes, so Width and Height equal the group's extent. The shapes are
    ''' left in the scratch control.
    ''' </summary>
    Public Function GetCheckboxGroupGeometry(xcbg As MFCheckboxGroup, _
            bCreateCaption As Boolean, _
            Optional ByVal nCols As Integer = 1, Optional ByVal nRows As Integer = 0, _
            Optional ByVal bDownThenAcross As Boolean = True) As Drawing.Rectangle

        Dim scbg As Selection = CreateCheckboxGroup(0, 0, xcbg, bCreateCaption, nCols, nRows, bDownThenAcross)

        Dim nMaxRight As Integer
        Dim nMaxBottom As Integer
        For si As Integer = 1 To scbg.ShapeRange.Count
            Dim sx As Shape = scbg.ShapeRange.Item(si)
            nMaxRight = Math.Max(sx.Right, nMaxRight)
            nMaxBottom = Math.Max(sx.Bottom, nMaxBottom)
        Next
        Dim rx As New Drawing.Rectangle(0, 0, nMaxRight, nMaxBottom)
        Return rx
    End Function
    Public Function AddCheckboxGroup(ByVal x As Long, ByVal y As Long, _
        Optional ByRef xcbg As MFCheckboxGroup = Nothing, _
        Optional ByVal bCreateCaption As Boolean = False, _
        Optional ByVal nCols As Integer = 1, Optional ByVal nRows As Integer = 0, _
        Optional ByVal bDownThenAcross As Boolean = True, _
        Optional ByVal bShowDialog As Boolean = False) As DialogResult
        Dim xcbgx As MFCheckboxGroup
        Dim shpx As Polardraw20Lib.Shape
        ' The property dialog runs when no group is supplied or bShowDialog is set. A supplied
        ' group without the dialog is only renamed to a unique name.
        If xcbg Is Nothing Or bShowDialog Then
            Dim xcbgp As New MFCheckboxGroupProp
            'Create the checkbox group holder now so that the prop form can edit it
            If xcbg Is Nothing Then
                xcbgx = New MFCheckboxGroup
                xcbgx.SetForm(m_form)
                xcbgx.Name = FindUniqueName(rm.GetString("FN_CheckboxGroup"))
                xcbgx.Caption = xcbgx.Name
            Else
                xcbgx = xcbg
            End If
            xcbgp.LoadFormValues(xcbgx, m_form, Me)
            xcbgp.Units = GetRulerUnitsName()
            xcbgp.SetupForNewField(m_form.DPrefs)
            ' Cancel returns None, while confirming with no checkboxes returns Cancel, so callers
            ' can tell the two apart. Nothing is placed in either case.
            If xcbgp.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                xcbgp.Dispose()
                Return (Windows.Forms.DialogResult.None)
            End If
            xcbgp.SaveFormValues(xcbgx)
            If xcbgx.Checkboxes.Count = 0 Then
                xcbgp.Dispose()
                Return (Windows.Forms.DialogResult.Cancel)
            End If
            bCreateCaption = xcbgp.CBCreateCapLabel.Checked
            ' A numeric column count wins over the row count. The other dimension is set to 0 so
            ' that the rows or columns are fixed only by the one entered. If neither box is
            ' numeric, the passed-in values are kept.
            If IsNumeric(xcbgp.TBCols.Text) Then
                nCols = CInt(xcbgp.TBCols.Text)
                nRows = 0
            ElseIf IsNumeric(xcbgp.TBRows.Text) Then
                nRows = CInt(xcbgp.TBRows.Text)
                nCols = 0
            End If
            bDownThenAcross = xcbgp.CBDownThenAcross.Checked
            xcbgp.Dispose()
        Else
            xcbg.Name = FindUniqueName(xcbg.Name)
            xcbgx = xcbg
        End If
        ' The returned selection is not needed here. The group is moved by Cut and Paste, and the
        ' first shape of PDCtl's new selection is marked managed and registered as the group's
        ' shape.
        CreateCheckboxGroup(x, y, xcbgx, bCreateCaption, nCols, nRows, bDownThenAcross)
        m_scratchPD.Cut(True)
        PDCtl.Paste(True) 'paste
        shpx = PDCtl.ActivePage.Selection.ShapeRange(1)
        shpx.Managed = True
        Dim shpxid As Integer = shpx.ID

        AddManagedShape(xcbgx, shpxid)
        Return (Windows.Forms.DialogResult.OK)
    End Function

End Class
