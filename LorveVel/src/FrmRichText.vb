' Provides a modal rich-text editor: a toolbar with a typeface combo, a size combo, a color
' picker, style toggles and paragraph alignment buttons formats the text, and right-clicking a
' word offers spelling suggestions. Formatting goes to the control's Font while its Rtf is empty,
' and to SelectionFont otherwise. UpdateToolbar copies the selection's formatting back into the
' toolbar, and it sets m_bIgnoreComboBoxes while doing so, so that the change handlers this raises
' do not reformat the text. Custom colors are copied from DrawingPrefs into the picker in the
' constructor and written back only on OK. Paired fields pass state between events: the
' right-click word range goes to the chosen suggestion, and the Tab KeyDown flag goes to the next
' KeyPress.
Imports TD.SandBar

Public Class FrmRichText
	''' <summary>
	''' Together with _nReplaceEnd, holds the range of the right-clicked word, filled by reference
	''' in MouseUp and read by SpellSuggestionSelected; the end is inclusive, so start 4 and end 8
	''' cover five characters.
	''' </summary>
	Private _nReplaceStart As Integer
	Private _nReplaceEnd As Integer
	''' <summary>
	''' Its CustomColors seed the picker's color dialog when the form is built, and BtnOK_Click
	''' replaces them.
	''' </summary>
	Private _xdprefs As DrawingPrefs
	''' <summary>
	''' True only while UpdateToolbar runs; the typeface, size and color handlers return at once, so
	''' syncing the toolbar from the selection never writes a font back into the text.
	''' </summary>
	Private m_bIgnoreComboBoxes As Boolean = False

	''' <summary>
	''' Set by KeyDown when Tab is pressed without Ctrl and cleared by the next KeyPress, which lets
	''' exactly that one tab character through.
	''' </summary>
	Private _bAllowTab As Boolean = False

	Public Property Typeface As String
		Get
			' Returns Nothing when no typeface is selected.
			Return CType(CBITypeface.ComboBox.SelectedItem, String)
		End Get
		Set(ByVal Value As String)
			CBITypeface.ComboBox.SelectedItem = Value
		End Set
	End Property

	Public Property FontSize As Single
		Get
			Return CType(CBIFontSize.ComboBox.SelectedItem, Single)
		End Get
		Set(ByVal Value As Single)
			' Only whole values are shown, as their integer string: 12.0 selects "12", while 10.5
			' leaves the combo unchanged.
			If CType(Value, Int32) = Value Then
				CBIFontSize.ComboBox.SelectedItem = CType(Value, Int32).ToString
			End If
		End Set
	End Property

	Public Property FontStyle As FontStyle
		Get
			' Reads the four toolbar toggles, not the text, so it reports what the buttons show.
			Return BuildStyle()
		End Get
		Set(ByVal Value As FontStyle)
			' The buttons are updated first; if GetFont returns Nothing (no typeface selected, or
			' a non-numeric size), only the buttons change.
			SetFontStyle(Value)
			Dim xfont As Font = GetFont()
			If xfont Is Nothing Then Return
			Dim xfontNew As New Font(xfont, Value)
            ' The empty-Rtf test recurs in every formatting path: with no content the whole
            ' control's Font is set; otherwise only the selection changes.
            If SpellCheckRichText1.Rtf = "" Then
                SpellCheckRichText1.Font = xfontNew
            Else
                SpellCheckRichText1.SelectionFont = xfontNew
            End If
		End Set
	End Property

	Public Property EditString As String
		Get
            ' Returns "" when there is no plain text, even though Rtf would still hold a header,
            ' so callers can test for empty input.
            If SpellCheckRichText1.Text = "" Then Return ""
			Return SpellCheckRichText1.Rtf
		End Get
		Set(ByVal Value As String)
            SpellCheckRichText1.Rtf = Value
            ' Selecting everything after loading makes later formatting calls apply to the whole
            ' text.
            SpellCheckRichText1.SelectAll()
		End Set
	End Property

	Public Sub New(ByVal xprefs As DrawingPrefs)
		MyBase.New()

		InitializeComponent()
		' The combos and the color picker are hosted inside toolbar items, so their events are
		' wired here by hand; Leave and the Enter key both route to OnFontSizeChanged, so a typed
		' size is applied.
		AddHandler Me.CBITypeface.ComboBox.SelectedIndexChanged, AddressOf OnTypefaceChanged
		AddHandler Me.CBIFontSize.ComboBox.SelectedIndexChanged, AddressOf OnFontSizeChanged
		AddHandler Me.CBIFontSize.ComboBox.KeyDown, AddressOf OnFontSizeKeyDown
		AddHandler Me.CBIFontSize.ComboBox.Leave, AddressOf OnFontSizeChanged
		AddHandler CType(Me.CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).ColorChanged, AddressOf Me.OnColorChanged

		_xdprefs = xprefs
		CType(Me.CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).CustomColors.Initialize()
		' With zero saved colors this declares xarray(-1), an empty array, and the loop does not
		' run.
		Dim xarray(_xdprefs.CustomColors.Count - 1) As Int32
		For i As Int32 = 0 To _xdprefs.CustomColors.Count - 1
			xarray(i) = CType(_xdprefs.CustomColors(i), Int32)
		Next
		CType(Me.CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).ColorDlgCustomColors = xarray

		' Device Fonts
		With Me.CBITypeface.ComboBox
			.BeginUpdate()
			' The typeface list holds the names of the installed families, which UpdateToolbar
			' later matches against the selection's family name.
			For Each xfamily As FontFamily In FontFamily.Families
				.Items.Add(xfamily.Name)
			Next
			.EndUpdate()
		End With
		Me.CBITypeface.ComboBox.MaxDropDownItems = 32
		Me.CBIFontSize.ComboBox.MaxDropDownItems = 32

        ' Links the shared spell checker to this editor's text box.
        Globals.g_spell.LinkedTextControl = SpellCheckRichText1
	End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Copies the picker's custom colors back into the preferences, replacing all previous
        ' entries; Cancel leaves the preferences untouched.
        Dim cust_color() As Int32 = CType(CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).ColorDlgCustomColors

        _xdprefs.CustomColors.Clear()
        For i As Int32 = 0 To CType(cust_color.Length - 1, Int32)
            _xdprefs.CustomColors.Add(cust_color(i))
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Mirrors each flag onto its toggle by bitwise test: Bold Or Underline (1 Or 4 = 5) checks
    ''' BIBold and BIUnderline and clears the other two.
    ''' </summary>
    Private Sub SetFontStyle(ByVal xstyle As System.Drawing.FontStyle)
        If (xstyle And FontStyle.Bold) Then
            Me.BIBold.Checked = True
        Else
            Me.BIBold.Checked = False
        End If
        If (xstyle And FontStyle.Italic) Then
            Me.BIItalic.Checked = True
        Else
            Me.BIItalic.Checked = False
        End If
        If (xstyle And FontStyle.Underline) Then
            Me.BIUnderline.Checked = True
        Else
            Me.BIUnderline.Checked = False
        End If
        If (xstyle And FontStyle.Strikeout) Then
            Me.BIStrikeout.Checked = True
        Else
            Me.BIStrikeout.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Inverse of SetFontStyle; with no toggle checked the result is 0, which is FontStyle.Regular.
    ''' </summary>
    Private Function BuildStyle() As System.Drawing.FontStyle
        Dim xstyle As System.Drawing.FontStyle
        xstyle = 0
        If Me.BIBold.Checked Then
            xstyle = xstyle Or FontStyle.Bold
        End If
        If Me.BIItalic.Checked Then
            xstyle = xstyle Or FontStyle.Italic
        End If
        If Me.BIUnderline.Checked Then
            xstyle = xstyle Or FontStyle.Underline
        End If
        If Me.BIStrikeout.Checked Then
            xstyle = xstyle Or FontStyle.Strikeout
        End If
        Return xstyle
    End Function

    ''' <summary>
    ''' Returns Nothing when no typeface is selected or the size text is not numeric, even if the
    ''' text already has a font. A new font is built from the combos only when the control gives
    ''' none, as SelectionFont does for a selection with mixed fonts.
    ''' </summary>
    Private Function GetFont() As System.Drawing.Font
        Dim xfont As Font
        If SpellCheckRichText1.Rtf = "" Then
            xfont = SpellCheckRichText1.Font
        Else
            xfont = SpellCheckRichText1.SelectionFont
        End If
        If Me.CBITypeface.ComboBox.SelectedItem Is Nothing Then Return Nothing
        If Not IsNumeric(Me.CBIFontSize.ComboBox.Text) Then Return Nothing
        If xfont Is Nothing Then
            xfont = New System.Drawing.Font(CType(Me.CBITypeface.ComboBox.SelectedItem, String), CType(Me.CBIFontSize.ComboBox.Text, Single), BuildStyle)
        End If
        Return xfont
    End Function

    ''' <summary>
    ''' Tries the requested style, then Bold flipped, then Italic flipped, then both flipped, and
    ''' falls back to the request if the family has none of them. For example, Bold|Italic on a
    ''' family whose only style is Italic fails at 3, then at 2 (Bold removed), which succeeds and
    ''' returns Italic.
    ''' </summary>
    Private Function GetBestStyleMatch(ByVal strFontName As String, ByVal xstyle As System.Drawing.FontStyle) As System.Drawing.FontStyle
        Using xfontfamily As New FontFamily(strFontName)
        If xfontfamily.IsStyleAvailable(xstyle) Then Return xstyle

        Dim xstyleTest As System.Drawing.FontStyle
        xstyleTest = xstyle
        If (xstyleTest And FontStyle.Bold) Then
            ' Subtracting or adding acts as a toggle only because the flag was tested first.
            xstyleTest = xstyleTest - FontStyle.Bold
        Else
            xstyleTest = xstyleTest + FontStyle.Bold
        End If
        If xfontfamily.IsStyleAvailable(xstyleTest) Then Return xstyleTest

        xstyleTest = xstyle
        If (xstyleTest And FontStyle.Italic) Then
            xstyleTest = xstyleTest - FontStyle.Italic
        Else
            xstyleTest = xstyleTest + FontStyle.Italic
        End If
        If xfontfamily.IsStyleAvailable(xstyleTest) Then Return xstyleTest

        ' This continues from the Italic-flipped value, so this check has both Bold and Italic
        ' flipped.
        If (xstyleTest And FontStyle.Bold) Then
            xstyleTest = xstyleTest - FontStyle.Bold
        Else
            xstyleTest = xstyleTest + FontStyle.Bold
        End If

        If xfontfamily.IsStyleAvailable(xstyleTest) Then Return xstyleTest
        End Using
        Return xstyle
    End Function

    ''' <summary>
    ''' Keeps the current size and adapts the style to faces the new family has; for non-empty text,
    ''' the picker color is also reapplied to the selection.
    ''' </summary>
    Private Sub OnTypefaceChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_bIgnoreComboBoxes Then Return
        Dim xf As Font = GetFont()
        If xf Is Nothing Then Exit Sub
        Dim xstyleNew As System.Drawing.FontStyle
        xstyleNew = GetBestStyleMatch(CType(Me.CBITypeface.ComboBox.SelectedItem, String), xf.Style)
        Dim xfNew As New Font(CType(Me.CBITypeface.ComboBox.SelectedItem, String), xf.SizeInPoints, xstyleNew)
        If SpellCheckRichText1.Rtf = "" Then
            SpellCheckRichText1.Font = xfNew
        Else
            SpellCheckRichText1.SelectionFont = xfNew
            SpellCheckRichText1.SelectionColor = CType(Me.CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).Color
        End If
        ' The toolbar is refreshed only when the style had to change, so the toggles show the
        ' adjusted flags.
        If xf.Style <> xstyleNew Then
            Me.UpdateToolbar()
        End If
    End Sub

    Private Sub OnFontSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_bIgnoreComboBoxes Then Return
        ' Reads the combo's text rather than SelectedItem, so a typed size that is not in the
        ' list, such as 13, also works.
        If Not IsNumeric(Me.CBIFontSize.ComboBox.Text) Then Return
        Dim xf As Font = GetFont()
        If xf Is Nothing Then Exit Sub
        Dim xfNew As New Font(xf.FontFamily.Name, CType(Me.CBIFontSize.ComboBox.Text, Single), xf.Style)
        If SpellCheckRichText1.Rtf = "" Then
            SpellCheckRichText1.Font = xfNew
        Else
            SpellCheckRichText1.SelectionFont = xfNew
            SpellCheckRichText1.SelectionColor = CType(Me.CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).Color
        End If
    End Sub

    Private Sub OnColorChanged(ByVal sender As Object, ByVal e As TalroVel.MiForms.Utilities.ColorChangedEventArgs)
        If m_bIgnoreComboBoxes Then Return
        Dim xf As Font = GetFont()
        If xf Is Nothing Then Exit Sub
        ' The font is rebuilt unchanged in family, size and style, so only the color really
        ' changes.
        Dim xfNew As New Font(xf.FontFamily.Name, xf.SizeInPoints, xf.Style)
        If SpellCheckRichText1.Rtf = "" Then
            SpellCheckRichText1.Font = xfNew
            ' With empty content the color goes to SelectionColor, which is the insertion point.
            SpellCheckRichText1.SelectionColor = e.Color
        Else
            SpellCheckRichText1.SelectionFont = xfNew
            SpellCheckRichText1.SelectionColor = e.Color
        End If
    End Sub

    Private Sub FormatToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As TD.SandBar.ToolBarItemEventArgs) Handles FormatToolbar.ButtonClick
        Dim xbuttonItem As ButtonItem
        Dim xfont As System.Drawing.Font
        Dim xfontNew As System.Drawing.Font
        Dim xstyle As System.Drawing.FontStyle

        xbuttonItem = CType(e.Item, ButtonItem)
        ' Dispatches on the item's Tag string; the Ctrl shortcuts in KeyDown pass the toggle items
        ' here directly.
        Select Case xbuttonItem.Tag.ToString
            Case "btnBold"
                xfont = GetFont()
                If xfont Is Nothing Then Return
                ' A checked toggle means the flag is removed; otherwise it is added. Bold and
                ' Italic go through GetBestStyleMatch, so the applied style can differ from the
                ' request.
                If xbuttonItem.Checked Then
                    xstyle = GetBestStyleMatch(xfont.Name, xfont.Style And Not System.Drawing.FontStyle.Bold)
                Else
                    xstyle = GetBestStyleMatch(xfont.Name, xfont.Style Or System.Drawing.FontStyle.Bold)
                End If
                xfontNew = New Font(xfont, xstyle)
                If SpellCheckRichText1.Rtf = "" Then
                    SpellCheckRichText1.Font = xfontNew
                Else
                    SpellCheckRichText1.SelectionFont = xfontNew
                End If
            Case "btnItalic"
                xfont = GetFont()
                If xfont Is Nothing Then Return
                If xbuttonItem.Checked Then
                    xstyle = GetBestStyleMatch(xfont.Name, xfont.Style And Not System.Drawing.FontStyle.Italic)
                Else
                    xstyle = GetBestStyleMatch(xfont.Name, xfont.Style Or System.Drawing.FontStyle.Italic)
                End If
                xfontNew = New Font(xfont, xstyle)
                If SpellCheckRichText1.Rtf = "" Then
                    SpellCheckRichText1.Font = xfontNew
                Else
                    SpellCheckRichText1.SelectionFont = xfontNew
                End If
            Case "btnUnderline"
                xfont = GetFont()
                If xfont Is Nothing Then Return
                If xbuttonItem.Checked Then
                    ' Underline and Strikeout are toggled directly, with no face lookup.
                    xfontNew = New System.Drawing.Font(xfont, xfont.Style And Not System.Drawing.FontStyle.Underline)
                Else
                    xfontNew = New System.Drawing.Font(xfont, xfont.Style Or System.Drawing.FontStyle.Underline)
                End If
                If SpellCheckRichText1.Rtf = "" Then
                    SpellCheckRichText1.Font = xfontNew
                Else
                    SpellCheckRichText1.SelectionFont = xfontNew
                End If
            Case "btnStrikeout"
                xfont = GetFont()
                If xfont Is Nothing Then Return
                If xbuttonItem.Checked Then
                    xfontNew = New System.Drawing.Font(xfont, xfont.Style And Not System.Drawing.FontStyle.Strikeout)
                Else
                    xfontNew = New System.Drawing.Font(xfont, xfont.Style Or System.Drawing.FontStyle.Strikeout)
                End If
                If SpellCheckRichText1.Rtf = "" Then
                    SpellCheckRichText1.Font = xfontNew
                Else
                    SpellCheckRichText1.SelectionFont = xfontNew
                End If
            Case "btnParaLeft"
                ' Alignment applies to the paragraphs covered by the selection, and Refresh
                ' repaints them.
                SpellCheckRichText1.SelectionAlignment = HorizontalAlignment.Left
                SpellCheckRichText1.Refresh()
            Case "btnParaCenter"
                SpellCheckRichText1.SelectionAlignment = HorizontalAlignment.Center
                SpellCheckRichText1.Refresh()
            Case "btnParaRight"
                SpellCheckRichText1.SelectionAlignment = HorizontalAlignment.Right
                SpellCheckRichText1.Refresh()
        End Select
        ' Resyncs the toggles with the result actually applied, so a style fallback is visible on
        ' the buttons.
        Me.UpdateToolbar()
    End Sub

    Private Sub UpdateToolbar()
        Dim xf As Font = SpellCheckRichText1.SelectionFont
        ' A mixed-font selection gives Nothing, and the toolbar then keeps its previous state.
        If xf Is Nothing Then Exit Sub
        m_bIgnoreComboBoxes = True
        Try
            Dim ip As Int32
            Dim xp As HorizontalAlignment
            With Me
                Try
                    ' Linear search by family name; if the name is not listed, the typeface combo
                    ' keeps its previous selection.
                    For ip = 0 To .CBITypeface.ComboBox.Items.Count - 1
                        If .CBITypeface.ComboBox.Items(ip) = xf.FontFamily.Name Then
                            .CBITypeface.ComboBox.SelectedIndex = ip
                            Exit For
                        End If
                    Next
                    ' Shows the exact point size, so 10.5 appears as "10.5" even though the
                    ' FontSize setter accepts whole sizes only.
                    .CBIFontSize.ComboBox.Text = xf.SizeInPoints
                    CType(CPIColor.ContainedControl, TalroVel.MiForms.Utilities.ColorPicker).Color = SpellCheckRichText1.SelectionColor
                    SetFontStyle(xf.Style)
                    xp = SpellCheckRichText1.SelectionAlignment
                    ' Checks exactly one of ButtonItem4, ButtonItem5 and ButtonItem6, for left,
                    ' center and right.
                    Select Case xp
                        Case HorizontalAlignment.Left
                            ButtonItem4.Checked = True
                            ButtonItem5.Checked = False
                            ButtonItem6.Checked = False
                        Case HorizontalAlignment.Center
                            ButtonItem4.Checked = False
                            ButtonItem5.Checked = True
                            ButtonItem6.Checked = False
                        Case HorizontalAlignment.Right
                            ButtonItem4.Checked = False
                            ButtonItem5.Checked = False
                            ButtonItem6.Checked = True
                    End Select

                Catch ex As Exception
                    Utils.DumpException(ex)
                End Try
            End With
        Finally
            ' The Finally clears the guard even if the sync throws; the inner Catch only logs.
            m_bIgnoreComboBoxes = False
        End Try
    End Sub

    Private Sub SpellCheckRichText1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpellCheckRichText1.SelectionChanged
        UpdateToolbar()
    End Sub

    Private Sub SpellCheckRichText1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SpellCheckRichText1.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Right Then Return

        ' Suggestions are always inserted at the top, so removing from index 0 until three items
        ' remain clears those from the previous opening and keeps the menu's three fixed items.
        While CMBISpellSuggestions.Items.Count > 3
            CMBISpellSuggestions.Items.RemoveAt(0)
        End While

        Dim ci As Int32
        ci = SpellCheckRichText1.GetCharIndexFromPosition(New System.Drawing.Point(e.X, e.Y))

        Dim strOriginalWord As String
        strOriginalWord = ""
        Try
            ' Fills the word and its range by reference; on an exception the word stays "", and
            ' the menu opens without suggestions.
            Globals.g_spell.GetWordAtCharIndex(SpellCheckRichText1.Text, ci, strOriginalWord, _nReplaceStart, _nReplaceEnd)
        Catch excpt As Exception
            Globals.LogLine(excpt.Message)
        End Try

        If strOriginalWord = "" Then
            CMBISpellSuggestions.Show(SpellCheckRichText1, SpellCheckRichText1.PointToClient(Cursor.Position))
            Exit Sub
        End If

        ' At most five suggestions are inserted, in list order. The "No_suggestions" item gets no
        ' Activate handler, so choosing it does nothing.
        Dim xList As ArrayList = Globals.g_spell.GetSuggestions(strOriginalWord)
        If xList.Count = 0 Then
            Dim xbutton As New MenuButtonItem(Globals.rm.GetString("No_suggestions"))
            CMBISpellSuggestions.Items.Insert(0, xbutton)
        Else
            Dim ic As Int32 = 0
            For Each xs As String In xList
                Dim xbutton As New MenuButtonItem(xs)
                xbutton.Tag = xs
                AddHandler xbutton.Activate, AddressOf SpellSuggestionSelected
                CMBISpellSuggestions.Items.Insert(0 + ic, xbutton)
                ic += 1
                If ic >= 5 Then Exit For
            Next
        End If
        CMBISpellSuggestions.Show(SpellCheckRichText1, SpellCheckRichText1.PointToClient(Cursor.Position))
    End Sub
    Private Sub SpellSuggestionSelected(ByVal sender As Object, ByVal e As EventArgs)
        Dim xbutton As MenuButtonItem = CType(sender, MenuButtonItem)
        ' Converts the inclusive range to a length: start 10 and end 14 give Select(10, 5), and
        ' the chosen suggestion (its Tag) replaces that text.
        SpellCheckRichText1.Select(_nReplaceStart, _nReplaceEnd - _nReplaceStart + 1)
        SpellCheckRichText1.SelectedText = xbutton.Tag
    End Sub
    Private Sub OnFontSizeKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter in the size combo applies the typed size at once; Nothing is passed because the
        ' handler ignores its event arguments.
        If e.KeyCode = Keys.Enter Then
            OnFontSizeChanged(sender, Nothing)
        End If
    End Sub

    Private Sub SpellCheckRichText1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpellCheckRichText1.KeyDown
        ' Paste is intercepted so the clipboard can be filtered. RTF containing the \object\objemb
        ' control words (an embedded object), or data with neither RTF nor text, is replaced by an
        ' empty string before pasting, so such content never reaches the editor.
        If (e.Control And e.KeyCode = Keys.V) Or (e.Shift And e.KeyCode = Keys.Insert) Then
            Dim xdo As System.Windows.Forms.IDataObject
            Dim xs As String
            Dim bclear As Boolean = False
            xdo = Globals.SafeGetClipboardObject(5)
            If Not xdo Is Nothing Then
                If xdo.GetDataPresent(DataFormats.Rtf) Then
                    Dim temp As System.Object = xdo.GetData(DataFormats.Rtf)
                    xs = temp.ToString
                    If xs.IndexOf("\object\objemb") > -1 Then
                        bclear = True
                    End If
                Else
                    If Not xdo.GetDataPresent(DataFormats.Text) Then
                        bclear = True
                    End If
                End If
                If bclear = True Then
                    Globals.SafeSetClipboardObject("", False, 5)
                End If
                MBIPaste_Activate(Me, Nothing)
            End If
            ' The key is marked handled even when the clipboard read returned Nothing, in which
            ' case nothing is pasted.
            e.Handled = True
            Exit Sub
        End If
        ' Ctrl+C and Ctrl+Insert go to Copy and Ctrl+X to Cut, through the same methods the menu
        ' items use.
        If (e.Control And e.KeyCode = Keys.C) Or (e.Control And e.KeyCode = Keys.Insert) Then
            MBICopy_Activate(Me, Nothing)
            e.Handled = True
            Exit Sub
        End If
        If (e.Control And e.KeyCode = Keys.X) Then
            MBICut_Activate(Me, Nothing)
            e.Handled = True
            Exit Sub
        End If
        ' Ctrl+B, I, U and S reuse the toolbar handler, passing the toggle item whose Tag selects
        ' the case, so shortcuts and buttons behave the same.
        If e.Control Then
            If e.KeyCode = Keys.B Then
                Dim xargs As TD.SandBar.ToolBarItemEventArgs
                xargs = New TD.SandBar.ToolBarItemEventArgs(BIBold)
                FormatToolBar_ButtonClick(Me, xargs)

                e.Handled = True
            ElseIf e.KeyCode = Keys.I Then
                Dim xargs As TD.SandBar.ToolBarItemEventArgs
                xargs = New TD.SandBar.ToolBarItemEventArgs(BIItalic)
                FormatToolBar_ButtonClick(Me, xargs)
                e.Handled = True
            ElseIf e.KeyCode = Keys.U Then
                Dim xargs As TD.SandBar.ToolBarItemEventArgs
                xargs = New TD.SandBar.ToolBarItemEventArgs(BIUnderline)
                FormatToolBar_ButtonClick(Me, xargs)
                e.Handled = True
            ElseIf e.KeyCode = Keys.S Then
                Dim xargs As TD.SandBar.ToolBarItemEventArgs
                xargs = New TD.SandBar.ToolBarItemEventArgs(BIStrikeout)
                FormatToolBar_ButtonClick(Me, xargs)
                e.Handled = True
            End If
        Else
            ' Only a plain Tab sets the flag; with Ctrl held this branch is skipped.
            If e.KeyCode = Keys.Tab Then
                _bAllowTab = True
            End If
        End If
    End Sub

    Private Sub SpellCheckRichText1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SpellCheckRichText1.KeyPress
        If _bAllowTab Then
            _bAllowTab = False
            Exit Sub
        End If
        ' Tab characters not announced by a plain Tab KeyDown are swallowed. Ctrl+I, for example,
        ' produces character 9 in KeyPress; dropping it keeps the italic shortcut from also
        ' inserting a tab.
        If e.KeyChar = vbTab Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Cut, Copy and Paste are shared by the menu items and the keyboard shortcuts in KeyDown.
    ''' </summary>
    Private Sub MBICut_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MBICut.Activate
        SpellCheckRichText1.Cut()
    End Sub

    Private Sub MBICopy_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MBICopy.Activate
        SpellCheckRichText1.Copy()
    End Sub

    ''' <summary>
    ''' Called from KeyDown after the clipboard filter, as well as from the menu item.
    ''' </summary>
    Private Sub MBIPaste_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MBIPaste.Activate
        SpellCheckRichText1.Paste()
    End Sub

    Private Sub FrmRichText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

    End Sub

End Class
