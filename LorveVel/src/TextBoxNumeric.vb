''' <summary>
''' Filters keystrokes so only numeric text can be typed: digits, backspace and return always pass.
''' A minus sign passes only at the start, and the current culture's decimal separator passes at
''' most once. The IntegerOnly and PositiveOnly properties tighten these rules.
''' </summary>
Public Class TextBoxNumeric

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Public properties"

    Private m_IntegerOnly As Boolean
    <System.ComponentModel.Category("Validation")> _
    <System.ComponentModel.DefaultValueAttribute(False)> _
    <System.ComponentModel.Description("If TRUE, only integers can be entered.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property IntegerOnly() As Boolean
        Get
            IntegerOnly = m_IntegerOnly
        End Get
        Set(ByVal Value As Boolean)
            m_IntegerOnly = Value
        End Set
    End Property

    Private m_PositiveOnly As Boolean
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValueAttribute(False)> _
    <System.ComponentModel.Description("If TRUE, only positive numbers can be entered.")> _
    <System.ComponentModel.Category("Validation")> _
    Public Property PositiveOnly() As Boolean
        Get
            PositiveOnly = m_PositiveOnly
        End Get
        Set(ByVal Value As Boolean)
            m_PositiveOnly = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Clears KeyAscii to 0 to mark a rejected key, then turns that into e.Handled at the end.
    ''' </summary>
    Private Sub NumericTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim decsep As Char
        Dim KeyAscii As Integer

        ' Only the first character of the culture's separator is used, e.g. a comma under cultures
        ' that write 1,5.
        decsep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator.Chars(0)
        KeyAscii = Asc(e.KeyChar)

        Select Case KeyAscii
            ' 8 and 13 are backspace and return.
            Case 48 To 57, 8, 13
                '0-9, backspace, & return keys always allowed
            Case 45
                If PositiveOnly Then
                    KeyAscii = 0
                Else
                    '- allowed if only number in text box
                    If InStr(Text, "-") Then
                        KeyAscii = 0
                    End If
                    ' A minus is accepted only with the caret at position 0.
                    If SelectionStart <> 0 Then
                        KeyAscii = 0
                    End If
                End If
            Case Asc(decsep)
                '. allowed if not already present in text box
                '(also don't allow decseps if IntegerOnly is true)
                If IntegerOnly Then
                    KeyAscii = 0
                ElseIf InStr(Text, decsep) AndAlso _
                  InStr(SelectedText, decsep) = 0 Then
                    KeyAscii = 0
                End If
            Case Else
                ' Letters, spaces and any other character are rejected.
                KeyAscii = 0
        End Select

        ' Setting Handled to True stops the character from reaching the text.
        If KeyAscii = 0 Then
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub

End Class
