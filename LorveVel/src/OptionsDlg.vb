' Shows the application's options: on Load it reads settings from the registry root key and its
' ScriptEditor, SpellChecking and AutoSave subkeys into the controls, and on OK it validates the
' input and writes the settings back. Load calls InitializePreferences first, so the
' comma-separated BackgroundResolutions list always has a value to parse, and OK rebuilds that
' list from the resolution check boxes. After saving, g_spell saves and reloads spell-check state
' so the new settings apply. The feature level decides which tabs and editor options stay
' available.
Imports Microsoft.Win32
Imports TalroVel.MiForms

Public Class OptionsDlg


  Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    HandleAppRebrand()

  End Sub

  Private Sub HandleAppRebrand()
  End Sub


  Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
    ' Setting DialogResult closes the modal dialog and writes nothing to the registry.
    DialogResult = Windows.Forms.DialogResult.Cancel
  End Sub

  ''' <summary>
  ''' Shared, so it can run without a dialog instance. GetValue's "" default covers both a missing
  ''' and an empty value, and either case is seeded with "125" so at least one resolution is stored.
  ''' </summary>
  Shared Sub InitializePreferences()
    Dim key As RegistryKey
    Dim bgres As String

    key = RegMgr.OpenOrCreateMFDSubKey("")
    bgres = CStr(key.GetValue("BackgroundResolutions", ""))
    If bgres = "" Then
      key.SetValue("BackgroundResolutions", "125")
    End If


  End Sub

  ''' <summary>
  ''' Debug and EmptyPDFs are stored as the strings "1" or "0".
  ''' </summary>
  Private Function BoolToZeroOne(ByVal xbool As Boolean) As String
    If xbool Then
      Return "1"
    Else
      Return "0"
    End If

  End Function

  Private Function ZeroOneToBool(ByVal xstr As String) As Boolean
    If xstr = "1" Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Saves only when validation passes. On failure a message is shown and DialogResult stays unset,
  ''' so the dialog remains open for correction.
  ''' </summary>
  Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
    Dim key As RegistryKey
    Dim arBGs As ArrayList = New ArrayList
    Dim strBGs As String

    If CBBGRes72.Checked Then
      arBGs.Add("72")
    End If

    If CBBGRes96.Checked Then
      arBGs.Add("96")
    End If

    If CBBGRes125.Checked Then
      arBGs.Add("125")
    End If

    If CBBGRes150.Checked Then
      arBGs.Add("150")
    End If

    If CBBGRes200.Checked Then
      arBGs.Add("200")
    End If

    If CBBGRes300.Checked Then
      arBGs.Add("300")
    End If

    If CBBGRes600.Checked Then
      arBGs.Add("600")
    End If

    ' Entries are joined in ascending check-box order. For example, checking 96 and 300 gives
    ' "96,300", and checking none gives "", which the next test rejects.
    strBGs = String.Join(",", CType(arBGs.ToArray(GetType(String)), String()))

    If strBGs = "" Then
      MFDMsgBox(rm.GetString("Err_NoBGRes"), _
        MsgBoxStyle.Exclamation)
    ElseIf cbAutoSave.Checked And (Val(tbAutoSaveInterval.Text) = 0) Then
      MFDMsgBox(rm.GetString("Err_NoAutoSaveInterval"), _
        MsgBoxStyle.Exclamation)
    Else

      key = RegMgr.OpenOrCreateMFDSubKey("")
      key.SetValue("BackgroundResolutions", strBGs)

      key.SetValue("Debug", BoolToZeroOne(CBDebug.Checked))

      key.SetValue("EmptyPDFs", BoolToZeroOne(CBEmptyPDFs.Checked))
      key.SetValue("HTMLFormAction", TBHTMLFormAction.Text)

      key = RegMgr.OpenOrCreateMFDSubKey("ScriptEditor")
      ' Internal is written as an integer, but the flags below are passed as Booleans, which
      ' RegistryKey.SetValue stores as the strings "True" or "False"; Load reads both forms back
      ' through CBool.
      If rbInternal.Checked Then
        key.SetValue("Internal", 1)
      Else
        key.SetValue("Internal", 0)
      End If
      key.SetValue("LineNumbers", CBLineNumbers.Checked)
      key.SetValue("IndentationGuides", CBIndentationGuides.Checked)
      key.SetValue("LineEnds", CBWSLineEnds.Checked)
      key.SetValue("Spaces", CBWSSpaces.Checked)
      key.SetValue("Tabs", CBWSTabs.Checked)
      key.SetValue("LineMod", CBLineMod.Checked)
      key.SetValue("BracketHighlighting", CBBracketHighlighting.Checked)

      key = RegMgr.OpenOrCreateMFDSubKey("SpellChecking")
      key.SetValue("Spell_IgnoreUppercase", CBIgnoreUppercase.Checked)
      key.SetValue("Spell_IgnoreInternet", CBIgnoreInternet.Checked)
      key.SetValue("Spell_IgnoreNumbers", CBIgnoreNumbers.Checked)
      key.SetValue("AutoCorrect", CBAutoCorrect.Checked)
      key.SetValue("AutoCorrect_2Caps", CBCorrect2InitialCaps.Checked)
      key.SetValue("AutoCorrect_CapFirstLetter", CBCapitalizeFirstLetter.Checked)
      key.SetValue("AutoCorrect_CapsLock", CBCorrectCapsLock.Checked)
      key.SetValue("AutoCorrect_AutoExceptions", CBAutoExceptions.Checked)

      key = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
      key.SetValue("AutoSave", cbAutoSave.Checked)
      key.SetValue("AutoSave_Interval", tbAutoSaveInterval.Text)

      ' Saves the spell checker's state and then re-initializes it so the options just written
      ' take effect.
      g_spell.SaveSpellCheckState()
      g_spell.InitializeSpellCheck()

      DialogResult = Windows.Forms.DialogResult.OK
    End If

  End Sub

  Private Sub OptionsDlg_Load(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles Me.Load

    Dim key As RegistryKey
    Dim bgres As String, arBGs As ArrayList = New ArrayList, strBG As String


    ' A maximum length of 2 keeps the interval between 0 and 99.
    tbAutoSaveInterval.MaxLength = 2
    tbAutoSaveInterval.PositiveOnly = True

    ' Seeds the default background resolution before it is read, so a first run checks 125.
    InitializePreferences()
    key = RegMgr.OpenOrCreateMFDSubKey("")
    bgres = CStr(key.GetValue("BackgroundResolutions", ""))

    ' Values that are not in the list are ignored, and a box whose value is absent keeps its
    ' designer state.
    For Each strBG In bgres.Split(","c)
      Select Case strBG
        Case "72"
          CBBGRes72.Checked = True
        Case "96"
          CBBGRes96.Checked = True
        Case "125"
          CBBGRes125.Checked = True
        Case "150"
          CBBGRes150.Checked = True
        Case "200"
          CBBGRes200.Checked = True
        Case "300"
          CBBGRes300.Checked = True
        Case "600"
          CBBGRes600.Checked = True
      End Select
    Next


    ' A stored "1" becomes True, then "1", then True again, so the box mirrors the stored flag,
    ' and a missing value gives "0", i.e. False.
    CBDebug.Checked = CBool(BoolToZeroOne(CBool(key.GetValue("Debug", "0"))))
    CBEmptyPDFs.Checked = CBool(BoolToZeroOne(CBool(key.GetValue("EmptyPDFs", "0"))))

    TBHTMLFormAction.Text = CStr(key.GetValue("HTMLFormAction", ""))

    key = RegMgr.OpenOrCreateMFDSubKey("ScriptEditor")
    ' A missing value defaults to 1, which selects the internal editor. The else branch checks
    ' rbVSNet explicitly so that one radio button is always selected.
    rbInternal.Checked = CBool(key.GetValue("Internal", 1))

    If rbInternal.Checked = False Then
      rbVSNet.Checked = True
    End If

    ' These reads have no default, so a missing value returns Nothing, which CBool turns into
    ' False.
    CBLineNumbers.Checked = CBool(key.GetValue("LineNumbers"))
    CBIndentationGuides.Checked = CBool(key.GetValue("IndentationGuides"))
    CBWSLineEnds.Checked = CBool(key.GetValue("LineEnds"))
    CBWSSpaces.Checked = CBool(key.GetValue("Spaces"))
    CBWSTabs.Checked = CBool(key.GetValue("Tabs"))
    CBLineMod.Checked = CBool(key.GetValue("LineMod"))
    CBBracketHighlighting.Checked = CBool(key.GetValue("BracketHighlighting"))
    ' Called directly because CheckedChanged does not fire when loading leaves the radio state
    ' unchanged, and the enabled state of the boxes below must still match it.
    UpdateInternalVSNetSettings()

    key = RegMgr.OpenOrCreateMFDSubKey("SpellChecking")


    ' All spell-checking and autocorrect options default to on when no value is stored.
    CBIgnoreUppercase.Checked = CBool(key.GetValue("Spell_IgnoreUppercase", True))
    CBIgnoreInternet.Checked = CBool(key.GetValue("Spell_IgnoreInternet", True))
    CBIgnoreNumbers.Checked = CBool(key.GetValue("Spell_IgnoreNumbers", True))
    CBAutoCorrect.Checked = CBool(key.GetValue("AutoCorrect", True))
    CBCorrect2InitialCaps.Checked = CBool(key.GetValue("AutoCorrect_2Caps", True))
    CBCapitalizeFirstLetter.Checked = CBool(key.GetValue("AutoCorrect_CapFirstLetter", True))
    CBCorrectCapsLock.Checked = CBool(key.GetValue("AutoCorrect_CapsLock", True))
    CBAutoExceptions.Checked = CBool(key.GetValue("AutoCorrect_AutoExceptions", True))

    key = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
    cbAutoSave.Checked = CBool(key.GetValue("AutoSave", True))
    ' The interval is read back as text and defaults to "5".
    tbAutoSaveInterval.Text = CStr(key.GetValue("AutoSave_Interval", "5"))

    lblPODPrinter.Text = RegMgr.ReadStrValue("EPSPrinter", "")

    ' Runs after every value is loaded, so removed tabs still had their controls filled.
    DisableFeatures()

  End Sub

  Private Sub DisableFeatures()

    ' Only the Express level is restricted: it cannot pick rbVSNet and loses two tabs; any other
    ' level keeps everything.
    Select Case Globals.FeatureLevel

      Case LicenseLevel.Express
        rbVSNet.Enabled = False
        TabControl1.TabPages.Remove(TabPage3)
        TabControl1.TabPages.Remove(TabPage5)


    End Select
  End Sub

  ''' <summary>
  ''' The editor display check boxes and their label are usable only while rbInternal is checked.
  ''' </summary>
  Private Sub UpdateInternalVSNetSettings()


    Dim bInternal As Boolean

    bInternal = rbInternal.Checked


    CBLineNumbers.Enabled = bInternal
    CBIndentationGuides.Enabled = bInternal
    CBWSLineEnds.Enabled = bInternal
    CBWSSpaces.Enabled = bInternal
    CBWSTabs.Enabled = bInternal
    CBLineMod.Enabled = bInternal
    CBBracketHighlighting.Enabled = bInternal
    LBWhitespace.Enabled = bInternal


  End Sub

  ''' <summary>
  ''' Maps the selected tab to a help topic. TabPage5 has no entry, so no help opens while it is
  ''' selected.
  ''' </summary>
  Private Sub OptionsDlg_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

    If TabControl1.SelectedTab Is TabPage1 Then
      Help.ShowHelp(Me, Globals.GetHelpFile, HelpNavigator.Topic, "mn_tools.htm#mntl_options_miforms")
    ElseIf TabControl1.SelectedTab Is TabPage2 Then
      Help.ShowHelp(Me, Globals.GetHelpFile, HelpNavigator.Topic, "mn_tools.htm#mntl_options_export")
    ElseIf TabControl1.SelectedTab Is TabPage3 Then
      Help.ShowHelp(Me, Globals.GetHelpFile, HelpNavigator.Topic, "mn_tools.htm#mntl_options_script")
    ElseIf TabControl1.SelectedTab Is TabPage4 Then
      Help.ShowHelp(Me, Globals.GetHelpFile, HelpNavigator.Topic, "mn_tools.htm#mntl_options_spell")
    End If

  End Sub


  ''' <summary>
  ''' The interval box is editable only while autosave is checked.
  ''' </summary>
  Private Sub cbAutoSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoSave.CheckedChanged

    If cbAutoSave.Checked Then
      tbAutoSaveInterval.Enabled = True
    Else
      tbAutoSaveInterval.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' Both radio handlers refresh the editor options, because either button's change flips the
  ''' internal selection.
  ''' </summary>
  Private Sub rbInternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInternal.CheckedChanged
    UpdateInternalVSNetSettings()
  End Sub

  Private Sub rbVSNet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVSNet.CheckedChanged
    UpdateInternalVSNetSettings()
  End Sub

  Private Sub btnChangePODPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangePODPrinter.Click

    Dim oDlg As New EPSSelectorFrm

    If oDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' The chosen printer is written to the registry immediately, independent of whether the
      ' options dialog later ends with OK or Cancel.
      RegMgr.WriteStrValue("EPSPrinter", oDlg.m_strPrinterName, "")
      lblPODPrinter.Text = oDlg.m_strPrinterName

    Else

    End If
    ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
    oDlg.Dispose()


  End Sub
End Class
