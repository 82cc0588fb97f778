''' <summary>
''' Edits a GPS field's settings in a property dialog built on MFFormControlProp. Loading hides the
''' carryover box, data path tab, prefill fields and web keys panel, then copies the field's Format
''' into CBFormat; saving writes CBFormat's text back after the base class saves its values.
''' </summary>
Public Class MFGPSProp
    Inherits LorveVel.MFFormControlProp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub MFGPSProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CBCarryover.Visible = False
        ' Hide non-applicable controls
        TabControl1.TabPages.Remove(TPDatapath)
        TBPrefill.Visible = False
        LBPrefill.Visible = False

        Me.Text = rm.GetString("FS_GPS")
        ' Set/adjust help file parameters
        m_strHelpTopic = "ft_gps.htm"
    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        PNLWebKeys.Visible = False
        ' The assignment converts xctl to MFGPS and throws if it is another control type.
        Dim gps As MFGPS = xctl
        CBFormat.Text = gps.Format
    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim gps As MFGPS = xctl
        gps.Format = CBFormat.Text

    End Sub

    ''' <summary>
    ''' Pressing F1 in the format box opens the dialog's GPS help topic.
    ''' </summary>
    Private Sub CBFormat_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles CBFormat.HelpRequested
        ' Use the standard html help for this topic.
        Help.ShowHelp(Me, GetHelpFile, HelpNavigator.Topic, m_strHelpTopic)
    End Sub

End Class
