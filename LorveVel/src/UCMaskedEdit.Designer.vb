Partial Class UCMaskedEdit
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TextBox.Name = "TextBox"
        Me.TextBox.Size = New System.Drawing.Size(128, 20)
        Me.TextBox.TabIndex = 0
        Me.TextBox.Text = ""
        '
        'UCMaskedEdit
        '
        Me.Controls.Add(Me.TextBox)
        Me.Name = "UCMaskedEdit"
        Me.Size = New System.Drawing.Size(120, 24)
        Me.ResumeLayout(False)

        Me.m_bIgnoreNextTextEdit = False
    End Sub

#End Region

End Class
