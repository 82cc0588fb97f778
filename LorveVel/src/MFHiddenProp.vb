''' <summary>
''' Property dialog for hidden controls: on load it removes the TPDatapath, TPFeedback, TPBizrules
''' and TPWebLayout tabs, hides the web-key panel, and sets the localized title and help topic.
''' </summary>
Public Class MFHiddenProp
    Inherits MFFormControlProp

    Private Sub MFHiddenProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.TabControl1.TabPages.Remove(Me.TPDatapath)
        Me.TabControl1.TabPages.Remove(Me.TPFeedback)
        Me.TabControl1.TabPages.Remove(Me.TPBizrules)
        Me.TabControl1.TabPages.Remove(Me.TPWebLayout)

        Me.PNLWebKeys.Visible = False

        Me.Text = rm.GetString("FS_Hidden")
        Me.m_strHelpTopic = "ft_hidden.htm"
    End Sub

End Class
