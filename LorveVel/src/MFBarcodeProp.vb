' Property dialog for a barcode control that hides the inherited carryover and prefill fields and
' the datapath tab. LoadFormValues copies the multiple-input flag and data separator into the
' dialog after the base load, and SaveFormValues copies them back after the base save.
Imports TalroVel.ElroVel

Public Class MFBarcodeProp
    Inherits MFFormControlProp

    Private Sub MFBarcodeProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CBCarryover.Visible = False
        TabControl1.TabPages.Remove(TPDatapath)
        TBPrefill.Visible = False
        LBPrefill.Visible = False
        Me.Text = rm.GetString("FS_Barcode")
        m_strHelpTopic = "ft_barcode.htm"
    End Sub
    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        ' CType throws InvalidCastException if xctl is not an MFBarcode.
        Dim bc As MFBarcode = CType(xctl, MFBarcode)
        CBMultInput.Checked = bc.MultipleInput
        ' The mask is set before the text so the separator is applied under it.
        MEDataSeparator.SetMask("*")
        MEDataSeparator.Text = bc.DataSeparator
    End Sub
    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim bc As MFBarcode = CType(xctl, MFBarcode)
        bc.MultipleInput = CBMultInput.Checked
        bc.DataSeparator = MEDataSeparator.Text
    End Sub
End Class
