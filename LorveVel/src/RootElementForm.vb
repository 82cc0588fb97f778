' Modal picker for a list of names: the caller fills it through InitializeList, shows it, and then
' reads DialogResult and the selected item. OK is enabled only while an item is selected, and
' double-clicking an item accepts it the same way OK does.
Option Strict Off
Option Explicit On

Public Class RootElementForm
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Public Sub InitializeList(ByVal xlist As ArrayList)
        LBGlobalElements.BeginUpdate()
        LBGlobalElements.Items.Clear()
        ' Sorts the caller's list in place, so the caller also sees the new order; each element
        ' must convert to String or the loop throws.
        xlist.Sort()
        Dim sElem As String
        For Each sElem In xlist
            LBGlobalElements.Items.Add(sElem)
        Next
        LBGlobalElements.EndUpdate()
    End Sub

    Private Sub LBGlobalElements_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBGlobalElements.DoubleClick
        ' A double-click with nothing selected leaves the dialog open.
        If LBGlobalElements.SelectedItem IsNot Nothing Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub LBGlobalElements_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBGlobalElements.SelectedIndexChanged
        If LBGlobalElements.SelectedItem Is Nothing Then
            BtnOK.Enabled = False
        Else
            BtnOK.Enabled = True
        End If
    End Sub
End Class
