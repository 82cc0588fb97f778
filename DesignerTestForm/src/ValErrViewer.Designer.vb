<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValErrViewer
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
           Me.components = New System.ComponentModel.Container()
           Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ValErrViewer))
           Me.TreeView1 = New System.Windows.Forms.TreeView()
           Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
           Me.SuspendLayout()
           '
           'TreeView1
           '
           Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                       Or System.Windows.Forms.AnchorStyles.Left) _
                       Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
           Me.TreeView1.ImageList = Me.ImageList1
           Me.TreeView1.Location = New System.Drawing.Point(0, 0)
           Me.TreeView1.Name = "TreeView1"
           Me.TreeView1.Size = New System.Drawing.Size(600, 440)
           Me.TreeView1.TabIndex = 0
           '
           'ImageList1
           '
           Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
           Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
           Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
           Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
           '
           'ValErrViewer
           '
           Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
           Me.ClientSize = New System.Drawing.Size(600, 438)
           Me.Controls.Add(Me.TreeView1)
           Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
           Me.Name = "ValErrViewer"
           Me.Text = "Validation Errors"
           Me.ResumeLayout(False)

       End Sub

   End Class
