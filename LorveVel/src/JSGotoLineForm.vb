Imports W = System.Windows.Controls

' Go To Line dialog of the JavaScript editor: a line number from 1 to the line count.
Public Class JSGotoLineForm
    Inherits System.Windows.Window
    Private ReadOnly _lineBox As New W.TextBox
    ''' <summary>
    ''' This is the upper bound that OkClick checks the typed number against.
    ''' </summary>
    Private ReadOnly _totalLines As Integer

    ''' <summary>
    ''' One-based. It is set only when OK accepts a valid number; otherwise it stays 0.
    ''' </summary>
    Public Property SelectedLineNumber As Integer

    Public Sub New(totalLines As Integer, currentLine As Integer)
        _totalLines = totalLines
        Title = "Go To Line"
        SizeToContent = System.Windows.SizeToContent.WidthAndHeight
        ResizeMode = System.Windows.ResizeMode.NoResize
        WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner
        ' The current line is shown as given; it is checked against the range only when OK is
        ' pressed.
        _lineBox.Text = currentLine.ToString()
        Dim ok As New W.Button With {.Content = "OK", .IsDefault = True, .Width = 75, .Margin = New System.Windows.Thickness(4)}
        ' IsCancel lets Esc or this button close the window with a False result; only OK needs a
        ' handler.
        Dim cancel As New W.Button With {.Content = "Cancel", .IsCancel = True, .Width = 75, .Margin = New System.Windows.Thickness(4)}
        AddHandler ok.Click, AddressOf OkClick
        Dim buttons As New W.StackPanel With {.Orientation = W.Orientation.Horizontal, .HorizontalAlignment = System.Windows.HorizontalAlignment.Right}
        buttons.Children.Add(ok)
        buttons.Children.Add(cancel)
        Dim panel As New W.StackPanel With {.Margin = New System.Windows.Thickness(8)}
        panel.Children.Add(New W.Label With {.Content = String.Format("Line number (1 - {0}):", totalLines)})
        panel.Children.Add(_lineBox)
        panel.Children.Add(buttons)
        Content = panel
        ' Selection and focus wait for Loaded, when the text box is part of a displayed window.
        AddHandler Loaded, AddressOf SelectLine
    End Sub

    Private Sub SelectLine()
        _lineBox.SelectAll()
        _lineBox.Focus()
    End Sub

    Private Sub OkClick()
        Dim line As Integer
        ' Surrounding spaces are allowed. With 120 lines, "0", "121" and "abc" all fail, so the
        ' text is reselected and the window stays open.
        If Integer.TryParse(_lineBox.Text.Trim(), line) AndAlso line >= 1 AndAlso line <= _totalLines Then
            SelectedLineNumber = line
            ' Setting DialogResult closes the window, and ShowDialog returns True.
            DialogResult = True
        Else
            SelectLine()
        End If
    End Sub
End Class
