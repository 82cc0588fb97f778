''' <summary>
''' Wraps a PolarSpellChecker engine. The constructor builds it and applies dictionary, auto-correct
''' and option settings read from the SpellChecking registry key. SpellCheckForm walks every page of
''' a FormView. SpellCheckPage feeds each shape's text through one shared dialog and rich-text box,
''' writes changed text back and marks the view dirty. _dlgSpell doubles as the stop signal: once it
''' is Nothing, the remaining shapes and pages are skipped. GetWordAtCharIndex and GetSuggestions
''' serve word-level lookups against the same engine.
''' </summary>
Public Class SpellChecker

    ''' <summary>
    ''' Assigned only in New, before InitializeSpellCheck runs.
    ''' </summary>
    Private _pspell As PolarSpellChecker.SpellChecker
    ' The dialog and the text box that SpellCheckForm checks each shape's text in.
    Private _dlgSpell As Polar.MiForms.Tools.SpellChecker.SpellCheckForm
    Private _rtbSpell As RichTextBox

    Public Property LinkedTextControl() As PolarSpellChecker.SpellCheckRichText
        Get
            Dim bResult As PolarSpellChecker.SpellCheckRichText
            bResult = _pspell.LinkedTextControl
            Return bResult
        End Get
        Set(ByVal Value As PolarSpellChecker.SpellCheckRichText)
            _pspell.LinkedTextControl = Value
            ' Clearing the link with Nothing leaves UnderlineCurrentlyTypedWord as it was.
            If Not Value Is Nothing Then
                _pspell.UnderlineCurrentlyTypedWord = True
            End If
        End Set
    End Property


    Sub SaveSpellCheckState()
        Dim strFile As String

        ' Writes the engine's auto-correct state to autocorrect.cfg under the common
        ' application-data folder and the branded File_Path.
        strFile = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & "autocorrect.cfg"

        _pspell.SaveInitializationFile(strFile)
    End Sub

    Sub InitializeSpellCheck()
        Static bInitialized As Boolean = False

        Dim strFile As String
        Dim key As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("SpellChecking")
        ' Missing registry values default to True, so every option below starts switched on.
        Dim bIgnoreUppercase As Boolean = CBool(key.GetValue("Spell_IgnoreUppercase", True))

        If Not bInitialized Then
            If bIgnoreUppercase Then
                strFile = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & "dictionary.lex"
            Else
                strFile = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & "dictionary-ci.lex"
            End If
            Try
                _pspell.OpenDictionary(strFile)
            Catch ex As Exception
                MFDMsgBox(String.Format(rm.GetString("Err_DictionaryMissing"), strFile), MsgBoxStyle.OkOnly)
                System.Environment.Exit(1)
            End Try

            strFile = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), rm.GetBrandedString("File_Path"))
            strFile = System.IO.Path.Combine(strFile, "autocorrect.cfg")
            ' Auto-correct entries are optional; with no file this step is skipped and no error is
            ' shown.
            If System.IO.File.Exists(strFile) Then
                _pspell.InitializeAutoCorrection(strFile)
            End If
        End If

        ' These assignments sit outside the If block and take the current registry values each
        ' time the method runs.
        _pspell.IgnoreWordsInUppercase = bIgnoreUppercase
        _pspell.IgnoreInternetAndFileAdresses = key.GetValue("Spell_IgnoreInternet", True)
        _pspell.IgnoreWordsWithNumbers = key.GetValue("Spell_IgnoreNumbers", True)

        _pspell.AutoCorrectTextAsYouType = key.GetValue("AutoCorrect", True)
        _pspell.CorrectTwoInitCaps = key.GetValue("AutoCorrect_2Caps", True)
        _pspell.CapitalizeSentence = key.GetValue("AutoCorrect_CapFirstLetter", True)
        _pspell.CorrectCapsLock = key.GetValue("AutoCorrect_CapsLock", True)
        _pspell.AutoAddWordsToExceptionList = key.GetValue("AutoCorrect_AutoExceptions", True)
        key.Close()

    End Sub

    Public Sub New()
        _pspell = New PolarSpellChecker.SpellChecker
        InitializeSpellCheck()
    End Sub

    Sub SpellCheckForm(ByVal xfv As FormView)
        Dim nPage As Integer = 0
        Dim xpage As MFFormPage

        ' One dialog for the whole form, so Ignore All holds on every page; Cancel drops it.
        _rtbSpell = New RichTextBox
        _dlgSpell = New Polar.MiForms.Tools.SpellChecker.SpellCheckForm(_rtbSpell)
        For Each xpage In xfv.Form.Pages
            ' Stops once SpellCheckPage has cleared _dlgSpell after CheckSpelling returned False.
            If _dlgSpell Is Nothing Then Exit For
            ' The page is shown first because SpellCheckPage reads shapes from the control's
            ' ActivePage, not from xpage.
            xfv.GotoPage(nPage, False)
            SpellCheckPage(xfv, xpage)
            nPage = nPage + 1
        Next

    End Sub

    Sub SpellCheckPage(ByVal xfv As FormView, ByVal xpage As MFFormPage)
        With xfv.PDCtl
            Dim xshape As POLARDRAW20Lib.Shape
            Dim n As Integer
            For n = 1 To .ActivePage.Shapes.Count
                xshape = .ActivePage.Shapes.Item(n)
                ' Shapes with empty plain text are skipped, and so are all shapes once _dlgSpell
                ' is Nothing.
                If xshape.Text.Plain <> "" And Not _dlgSpell Is Nothing Then
                    ' Rich text is checked in a rich-text box, so a change keeps its formatting.
                    If xshape.Text.RTFText <> "" Then _rtbSpell.Rtf = xshape.Text.RTFText Else _rtbSpell.Text = xshape.Text.Plain
                    Dim strBefore As String = _rtbSpell.Text
                    Dim bGoOn As Boolean = _dlgSpell.CheckSpelling()
                    ' Only a change in the plain text counts as an edit. The shape is rewritten in
                    ' the form it came in, RTF or plain, and the view is marked dirty.
                    If _rtbSpell.Text <> strBefore Then
                        If xshape.Text.RTFText <> "" Then xshape.Text.RTFText = _rtbSpell.Rtf Else xshape.Text.Plain = _rtbSpell.Text
                        xfv.Dirty = True
                    End If
                    ' A False result ends the whole run: later shapes on this page and all later
                    ' pages are skipped.
                    If Not bGoOn Then _dlgSpell = Nothing
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Scans outward from nCharIndex to the nearest whitespace on each side; nStart and nEnd are
    ''' inclusive. For "the cat sat" at index 5, nStart=4, nEnd=6 and the word is "cat". nCharIndex
    ''' must be inside the string; on a whitespace character the word is empty.
    ''' </summary>
    Sub GetWordAtCharIndex(ByVal strText As String, ByVal nCharIndex As Integer, ByRef strWord As String, ByRef nStart As Integer, ByRef nEnd As Integer)
        Dim nTextStart As Integer = nCharIndex
        Dim nTextEnd As Integer = nCharIndex

        ' A click on whitespace gives no word, as before.
        If Char.IsWhiteSpace(strText.Chars(nCharIndex)) Then
            strWord = ""
            Return
        End If

        ' Walks left until the string's start or the character just after a whitespace; the loop
        ' below walks right the same way.
        While nTextStart > 0
            If Char.IsWhiteSpace(strText.Chars(nTextStart - 1)) Then
                Exit While
            End If
            nTextStart = nTextStart - 1
        End While

        nStart = nTextStart
        While nTextEnd < strText.Length - 1
            If Char.IsWhiteSpace(strText.Chars(nTextEnd + 1)) Then
                Exit While
            End If
            nTextEnd = nTextEnd + 1
        End While
        nEnd = nTextEnd
        strWord = strText.Substring(nStart, (nEnd - nStart + 1))

    End Sub

    Function GetSuggestions(ByVal strWord As String) As ArrayList
        Dim aryResult As New ArrayList
        Dim n As Integer
        ' Suggestions are numbered from 1; a count of 0 returns an empty list.
        Dim nCount As Integer = _pspell.GetSuggestionCount(strWord)
        For n = 1 To nCount
            aryResult.Add(_pspell.GetSuggestion(strWord, n))
        Next
        GetSuggestions = aryResult
    End Function
End Class
