Namespace DataGridTextBoxCombo
    ''' <summary>
    ''' A DataGrid text column whose cells are edited with a NoKeyUpCombo (ColumnComboBox) laid
    ''' over the cell; the chosen text is committed back to the cell.
    ''' </summary>
    Public Class DataGridComboBoxColumn
        Inherits System.Windows.Forms.DataGridTextBoxColumn

        ''' <summary>
        ''' One combo serves every cell of the column and stays hidden except while a cell is
        ''' edited.
        ''' </summary>
        Public ColumnComboBox As New NoKeyUpCombo

        Public Sub New()
            ColumnComboBox.Visible = False
        End Sub

        Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal bReadOnly As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
            ' The base call runs first because it places the TextBox on the cell, and the combo
            ' copies that TextBox's position, width and text. Read-only or off-screen cells keep
            ' the plain TextBox.
            MyBase.Edit(source, rowNum, bounds, bReadOnly, instantText, cellIsVisible)
            If bReadOnly OrElse Not cellIsVisible Then Return
            ColumnComboBox.Parent = Me.TextBox.Parent
            ColumnComboBox.Bounds = New Rectangle(Me.TextBox.Left, Me.TextBox.Top, Me.TextBox.Width, ColumnComboBox.Height)
            ColumnComboBox.Text = Me.TextBox.Text
            Me.TextBox.Visible = False
            ColumnComboBox.Visible = True
            ColumnComboBox.BringToFront()
            ColumnComboBox.Focus()
        End Sub

        Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
            If ColumnComboBox.Visible Then
                ' The base Commit saves the TextBox text, so the combo's text has to be copied
                ' there first.
                Me.TextBox.Text = ColumnComboBox.Text
                ColumnComboBox.Visible = False
            End If
            Return MyBase.Commit(dataSource, rowNum)
        End Function

        Protected Overrides Sub ConcedeFocus()
            ' Hiding the combo here drops its text when focus leaves without a commit.
            ColumnComboBox.Visible = False
            MyBase.ConcedeFocus()
        End Sub
    End Class
End Namespace
