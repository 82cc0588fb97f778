<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFImageAnnotationProp
    Inherits MFFormControlProp

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CBShowButtons As System.Windows.Forms.CheckBox
    Friend WithEvents TBMaxWidth As TextBoxNumeric
    Friend WithEvents TBMaxHeight As TextBoxNumeric
    Friend WithEvents lblMaxDim As System.Windows.Forms.Label
    Friend WithEvents lblPixels As System.Windows.Forms.Label
    Friend WithEvents cbMultiple As System.Windows.Forms.CheckBox
    Friend WithEvents btnImgPreview As System.Windows.Forms.Button
    Friend WithEvents btnSelectImage As System.Windows.Forms.Button
    Friend WithEvents lblSelectedImg As System.Windows.Forms.Label
    Friend WithEvents cbPhotoAlbum As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxDimBy As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CBShowButtons = New System.Windows.Forms.CheckBox()
        Me.TBMaxWidth = New LorveVel.TextBoxNumeric()
        Me.TBMaxHeight = New LorveVel.TextBoxNumeric()
        Me.lblMaxDim = New System.Windows.Forms.Label()
        Me.lblPixels = New System.Windows.Forms.Label()
        Me.lblMaxDimBy = New System.Windows.Forms.Label()
        Me.cbMultiple = New System.Windows.Forms.CheckBox()
        Me.lblSelectedImg = New System.Windows.Forms.Label()
        Me.btnSelectImage = New System.Windows.Forms.Button()
        Me.btnImgPreview = New System.Windows.Forms.Button()
        Me.cbPhotoAlbum = New System.Windows.Forms.CheckBox()
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.cbPhotoAlbum)
        Me.Field.Controls.Add(Me.btnImgPreview)
        Me.Field.Controls.Add(Me.btnSelectImage)
        Me.Field.Controls.Add(Me.lblSelectedImg)
        Me.Field.Controls.Add(Me.cbMultiple)
        Me.Field.Controls.Add(Me.lblMaxDimBy)
        Me.Field.Controls.Add(Me.lblPixels)
        Me.Field.Controls.Add(Me.lblMaxDim)
        Me.Field.Controls.Add(Me.TBMaxHeight)
        Me.Field.Controls.Add(Me.TBMaxWidth)
        Me.Field.Controls.Add(Me.CBShowButtons)
        Me.Field.Controls.SetChildIndex(Me.CBShowButtons, 0)
        Me.Field.Controls.SetChildIndex(Me.TBMaxWidth, 0)
        Me.Field.Controls.SetChildIndex(Me.TBMaxHeight, 0)
        Me.Field.Controls.SetChildIndex(Me.lblMaxDim, 0)
        Me.Field.Controls.SetChildIndex(Me.lblPixels, 0)
        Me.Field.Controls.SetChildIndex(Me.lblMaxDimBy, 0)
        Me.Field.Controls.SetChildIndex(Me.cbMultiple, 0)
        Me.Field.Controls.SetChildIndex(Me.lblSelectedImg, 0)
        Me.Field.Controls.SetChildIndex(Me.btnSelectImage, 0)
        Me.Field.Controls.SetChildIndex(Me.btnImgPreview, 0)
        Me.Field.Controls.SetChildIndex(Me.cbPhotoAlbum, 0)
        '
        'CBShowButtons
        '
        Me.CBShowButtons.Location = New System.Drawing.Point(80, 137)
        Me.CBShowButtons.Name = "CBShowButtons"
        Me.CBShowButtons.Size = New System.Drawing.Size(200, 24)
        Me.CBShowButtons.TabIndex = 9
        Me.CBShowButtons.Text = "Show Buttons"
        '
        'TBMaxWidth
        '
        Me.TBMaxWidth.Location = New System.Drawing.Point(79, 358)
        Me.TBMaxWidth.Name = "TBMaxWidth"
        Me.TBMaxWidth.Size = New System.Drawing.Size(64, 20)
        Me.TBMaxWidth.TabIndex = 10
        '
        'TBMaxHeight
        '
        Me.TBMaxHeight.Location = New System.Drawing.Point(167, 358)
        Me.TBMaxHeight.Name = "TBMaxHeight"
        Me.TBMaxHeight.Size = New System.Drawing.Size(64, 20)
        Me.TBMaxHeight.TabIndex = 12
        '
        'lblMaxDim
        '
        Me.lblMaxDim.Location = New System.Drawing.Point(7, 358)
        Me.lblMaxDim.Name = "lblMaxDim"
        Me.lblMaxDim.Size = New System.Drawing.Size(64, 24)
        Me.lblMaxDim.TabIndex = 46
        Me.lblMaxDim.Text = "Max Dim."
        '
        'lblPixels
        '
        Me.lblPixels.Location = New System.Drawing.Point(239, 358)
        Me.lblPixels.Name = "lblPixels"
        Me.lblPixels.Size = New System.Drawing.Size(64, 24)
        Me.lblPixels.TabIndex = 13
        Me.lblPixels.Text = "pixels"
        '
        'lblMaxDimBy
        '
        Me.lblMaxDimBy.Location = New System.Drawing.Point(151, 358)
        Me.lblMaxDimBy.Name = "lblMaxDimBy"
        Me.lblMaxDimBy.Size = New System.Drawing.Size(16, 24)
        Me.lblMaxDimBy.TabIndex = 11
        Me.lblMaxDimBy.Text = "x"
        '
        'cbMultiple
        '
        Me.cbMultiple.Location = New System.Drawing.Point(80, 190)
        Me.cbMultiple.Name = "cbMultiple"
        Me.cbMultiple.Size = New System.Drawing.Size(200, 24)
        Me.cbMultiple.TabIndex = 47
        Me.cbMultiple.Text = "Allow Multiple Images"
        '
        'lblSelectedImg
        '
        Me.lblSelectedImg.Location = New System.Drawing.Point(82, 193)
        Me.lblSelectedImg.Name = "lblSelectedImg"
        Me.lblSelectedImg.Size = New System.Drawing.Size(131, 109)
        Me.lblSelectedImg.TabIndex = 48
        Me.lblSelectedImg.Text = "Select an image..."
        Me.lblSelectedImg.Visible = False
        '
        'btnSelectImage
        '
        Me.btnSelectImage.Location = New System.Drawing.Point(80, 167)
        Me.btnSelectImage.Name = "btnSelectImage"
        Me.btnSelectImage.Size = New System.Drawing.Size(88, 23)
        Me.btnSelectImage.TabIndex = 49
        Me.btnSelectImage.Text = "Select Image"
        Me.btnSelectImage.UseVisualStyleBackColor = True
        Me.btnSelectImage.Visible = False
        '
        'btnImgPreview
        '
        Me.btnImgPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImgPreview.Location = New System.Drawing.Point(219, 167)
        Me.btnImgPreview.Name = "btnImgPreview"
        Me.btnImgPreview.Size = New System.Drawing.Size(140, 140)
        Me.btnImgPreview.TabIndex = 50
        Me.btnImgPreview.UseVisualStyleBackColor = True
        Me.btnImgPreview.Visible = False
        '
        'cbPhotoAlbum
        '
        Me.cbPhotoAlbum.AutoSize = True
        Me.cbPhotoAlbum.Location = New System.Drawing.Point(80, 220)
        Me.cbPhotoAlbum.Name = "cbPhotoAlbum"
        Me.cbPhotoAlbum.Size = New System.Drawing.Size(202, 17)
        Me.cbPhotoAlbum.TabIndex = 51
        Me.cbPhotoAlbum.Text = "Save Camera Images to Photo Album"
        Me.cbPhotoAlbum.UseVisualStyleBackColor = True
        '
        'MFImageAnnotationProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFImageAnnotationProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
