' Property dialog for an image annotation form control. The Load handler hides the fields and tabs
' that do not apply. LoadFormValues copies the control's settings into the dialog and draws a
' preview from the stored base64 image. SaveFormValues writes the settings back and embeds the
' chosen image file as base64. The select button lets the user pick a file, and its full path in
' lblSelectedImg is what SaveFormValues reads later.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.String
Imports System.Windows.Forms

Public Class MFImageAnnotationProp

    Inherits MFFormControlProp

    ''' <summary>
    ''' CBShowButtons is hidden here, so its checked state only ever comes from LoadFormValues and
    ''' is saved back unchanged.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        CBShowButtons.Visible = False

    End Sub

    Private Sub MFImageAnnotationProp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        CBCarryover.Visible = False
        ' annotation does not submit to database and cannot be validated
        TabControl1.TabPages.Remove(TPDatapath)
        TabControl1.TabPages.Remove(TPFeedback)
        TabControl1.TabPages.Remove(TPBizrules)

        ' annotation does not submit to database, thus no default
        TBPrefill.Visible = False
        LBPrefill.Visible = False
        cbRequired.Visible = False

        Me.Text = rm.GetString("FS_ImageAnnotation")
        Me.m_strHelpTopic = "ft_imageannotation.htm"

        ' web control has loaddisplaytext capabilities
        lblWebDisplayTextBox.Enabled = True
        CBWebDisplayTextBox.Enabled = True

    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)

        MyBase.LoadFormValues(xctl, xform, xformview)
        ' The implicit conversion throws InvalidCastException if xctl is not an MFImageAnnotation.
        Dim xcontrol As MFImageAnnotation = xctl
        CBShowButtons.Checked = xcontrol.ShowButtons
        cbMultiple.Checked = xcontrol.AllowMultiple
        TBMaxWidth.Text = xcontrol.MaxWidth
        TBMaxHeight.Text = xcontrol.MaxHeight
        lblSelectedImg.Text = xcontrol.StaticImageName
        cbPhotoAlbum.Checked = xcontrol.SaveToPhotoAlbum
        ' The preview is rebuilt from the stored base64 content, not from the file name, so it
        ' still shows when the original file no longer exists.
        UpdateSelectedButton(xcontrol.StaticImageContent)

        CBShowButtons_CheckedChanged(Nothing, Nothing)

    End Sub

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)

        MyBase.SaveFormValues(xctl)
        Dim xcontrol As MFImageAnnotation = xctl
        xcontrol.ShowButtons = CBShowButtons.Checked
        xcontrol.AllowMultiple = cbMultiple.Checked
        xcontrol.MaxWidth = TBMaxWidth.Text
        xcontrol.MaxHeight = TBMaxHeight.Text
        xcontrol.SaveToPhotoAlbum = cbPhotoAlbum.Checked
        ' If lblSelectedImg holds a path that no longer exists, the previously stored
        ' StaticImageContent is kept and only the name is updated.
        If Not xcontrol.ShowButtons Then
            xcontrol.StaticImageName = lblSelectedImg.Text
            If System.IO.File.Exists(xcontrol.StaticImageName) Then
                xcontrol.StaticImageContent = System.Convert.ToBase64String(System.IO.File.ReadAllBytes(xcontrol.StaticImageName))
            End If
        Else
            ' With buttons shown there is no static image, so both the name and the embedded
            ' content are cleared.
            xcontrol.StaticImageName = ""
            xcontrol.StaticImageContent = ""
        End If


    End Sub

    Private Sub CBShowButtons_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBShowButtons.CheckedChanged


    End Sub

    ''' <summary>
    ''' Fits the image inside btnImgPreview while keeping its aspect ratio. For example, a 100x50
    ''' preview and a 400x100 image give width 100 and height 100/400*100 = 25. A smaller 40x80
    ''' image is scaled up to height 50 and width 50/80*40 = 25. The Double results are rounded when
    ''' assigned to Integer.
    ''' </summary>
    Private Sub UpdateSelectedButton(imgContent As String)
        'need set btn.content

        If (Not String.IsNullOrEmpty(imgContent)) Then

            Using ms = New MemoryStream(System.Convert.FromBase64String(imgContent))
                Using img = New Bitmap(ms)
                Dim btnHeight, btnWidth As Integer
                If img.Width > btnImgPreview.Width Then

                    btnWidth = btnImgPreview.Width
                    btnHeight = btnWidth / img.Width * img.Height

                    If btnHeight > btnImgPreview.Height Then
                        btnHeight = btnImgPreview.Height
                        btnWidth = btnHeight / img.Height * img.Width
                    End If

                Else
                    btnHeight = btnImgPreview.Height
                    btnWidth = btnHeight / img.Height * img.Width

                    If btnWidth > btnImgPreview.Width Then
                        btnWidth = btnImgPreview.Width
                        btnHeight = btnWidth / img.Width * img.Height
                    End If
                End If

                ' The thumbnail is a separate bitmap, so disposing img and the stream afterwards
                ' is fine. The old preview image is disposed only after it has been replaced.
                Dim thumb = New Bitmap(img, btnWidth, btnHeight)
                Dim oldImg = btnImgPreview.Image
                btnImgPreview.Image = thumb
                If oldImg IsNot Nothing Then oldImg.Dispose()
                End Using

            End Using

        End If

    End Sub

    Private Sub btnSelectImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectImage.Click
        Using dialog = New OpenFileDialog

        dialog.Filter = "Image Files|*.jpg;*.png"
        dialog.Title = "Select Image"
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblSelectedImg.Text = dialog.FileName
            ' The whole file is read into memory to build the preview. SaveFormValues reads it
            ' again from the path in the label.
            UpdateSelectedButton(System.Convert.ToBase64String(System.IO.File.ReadAllBytes(dialog.FileName)))
        End If
        End Using
    End Sub

End Class
