Option Strict Off
Option Explicit On
Imports PolarSpellChecker 'Rich Text spell check control via POLAR
Public Class SpellCheckPlainText

    ''' <summary>
    ''' This registers the control with the designer's container so it is disposed with it.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' &H100 is WM_KEYDOWN and &H104 is WM_SYSKEYDOWN; key-ups and character messages are not
        ' checked.
        If ((msg.Msg = &H100 Or msg.Msg = &H104)) Then
            Select Case keyData
            Case (Keys.Control Or Keys.V)
                ' User wants to use the user required pasting method.
                ' says no paste from Word.exe allowed.
                ' blocking paste from this program for text copied from Word.exe.
                Dim dataIn As IDataObject = Globals.SafeGetClipboardObject(5)
                If (Not (dataIn) Is Nothing) Then
                    If (dataIn.GetDataPresent(DataFormats.Text, True)) Then
                        ' The clipboard is replaced with its plain-text form before the base paste
                        ' runs. Formatting is therefore lost for every application, not only this
                        ' box.
                        Globals.SafeSetClipboardObject(dataIn.GetData(DataFormats.Text, True), False, 5)
                    End If
                End If
            End Select

        End If

        ' This is always reached, so Ctrl+V still pastes, now from the text-only clipboard.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function ' ProcessCmdKey
End Class
