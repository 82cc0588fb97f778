''' <summary>
''' Shows a dialog that lists the installed printers in sorted order and hands the chosen name back
''' to the caller through m_strPrinterName. On load, the printer names are copied into an ArrayList,
''' sorted, and added to ListBox1. OK accepts only when an item is selected and then sets
''' DialogResult, which closes the dialog.
''' </summary>
Public Class EPSSelectorFrm

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the selected printer name after OK and is set to an empty string by Cancel.
    ''' </summary>
    Public m_strPrinterName As String

    Private Sub EPSSelectorFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim count As Integer
        Dim sr As System.Drawing.Printing.PrinterSettings.StringCollection
        Dim s As String

        Dim m_alPrinters As New System.Collections.ArrayList

        ' Retrieve the installed printers.
        sr = System.Drawing.Printing.PrinterSettings.InstalledPrinters

        ' Collect the printer names.
        For count = 0 To sr.Count - 1

            s = CStr(sr.Item(count))
            m_alPrinters.Add(s)
        Next
        ' Sorting is done on the ArrayList before filling the list box, so items appear in the
        ' default comparer's string order.
        m_alPrinters.Sort()
        For count = 0 To m_alPrinters.Count - 1
            ListBox1.Items.Add(m_alPrinters.Item(count))
        Next

    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' SelectedIndex is -1 when nothing is picked. In that case DialogResult stays unset and
        ' the dialog remains open after the message.
        If (ListBox1.SelectedIndex > -1) Then
            m_strPrinterName = CStr(ListBox1.SelectedItem)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MFDMsgBox(rm.GetString("Err_NoPrinterSelected"), MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        m_strPrinterName = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
