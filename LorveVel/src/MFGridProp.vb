' Property dialog for grid controls, built on the shared form-control dialog. Its Load handler
' hides the carryover, prefill, required and TPDatapath controls, then sets the localized title
' and help topic. LoadFormValues and SaveFormValues each run the base version first. They then
' copy the add, delete, edit and sort flags and the descriptive column between the MFGrid and this
' dialog's check boxes and text box.
#Region " Imports "

Imports TalroVel.MiForms.MiFormsComponent


#End Region


Public Class MFGridProp
    Inherits MFFormControlProp

#Region " Properties "




#End Region

#Region " Methods "

    Private Sub MFGridProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.CBCarryover.Visible = False
        Me.TabControl1.TabPages.Remove(Me.TPDatapath)
        Me.TBPrefill.Visible = False
        Me.LBPrefill.Visible = False

        Me.Text = rm.GetString("FS_Grid")

        Me.m_strHelpTopic = "ft_grid.htm"

        Me.cbRequired.Visible = False
    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As LorveVel.MFFormControl, ByRef xform As LorveVel.MFForm, ByRef xformview As LorveVel.FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)

        Me.PNLWebKeys.Visible = False

        ' CType throws InvalidCastException unless xctl is an MFGrid, so this dialog must only be
        ' opened on grid controls.
        With CType(xctl, MFGrid)
            Me.cbAllowAdd.Checked = .AllowAdd
            Me.cbAllowDelete.Checked = .AllowDelete
            Me.cbAllowEdit.Checked = .AllowEdit
            Me.cbAllowSort.Checked = .AllowSort

            Me.tbDescriptiveColumn.Text = .DescriptiveColumn

        End With
    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As LorveVel.MFFormControl)
        MyBase.SaveFormValues(xctl)

        With CType(xctl, MFGrid)
            .AllowAdd = Me.cbAllowAdd.Checked
            .AllowDelete = Me.cbAllowDelete.Checked
            .AllowEdit = Me.cbAllowEdit.Checked
            .AllowSort = Me.cbAllowSort.Checked
            .DescriptiveColumn = Me.tbDescriptiveColumn.Text
        End With
    End Sub

#End Region

End Class
