''' <summary>
''' A user control that lists a form's subform templates, shows the selected template's details, and
''' lets the user add a template from an .mft file, refresh one or all templates from their files,
''' or remove one. LoadSubforms must run first: it sets m_form, which every handler uses, and it
''' fills the list in collection order, so list index n always means SubformTemplates(n). Selection
''' changes pass through the m_nCurSel guard into UpdateDetails. Adding and refreshing both read the
''' file's text, parse it with Form.Load, copy its name, ID and write time into the template, and
''' load the file into attachment data. After any change the list is rebuilt and the previous
''' selection is restored.
''' </summary>
Public Class UCSubForms
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' The form whose SubformTemplates mirror lstSubForms entry for entry; it is null until
    ''' LoadSubforms runs.
    ''' </summary>
    Private m_form As MFForm
    Private m_strOldName As String
    ''' <summary>
    ''' The last selection index handled, so UpdateDetails runs only when the index really changes;
    ''' -1 means no selection.
    ''' </summary>
    Private m_nCurSel As Integer = -1
    ''' <summary>
    ''' Raised while add and remove change the list selection from code, and lowered again at the
    ''' end of those handlers.
    ''' </summary>
    Private m_bSkipNameUpdate As Boolean = False

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Each entry shows the name and then the ID in brackets, so a template named Intake with ID 7
    ''' is listed as "Intake (7)".
    ''' </summary>
    Public Sub LoadSubforms(ByRef xform As MFForm)
        Dim strName As String
        Dim subform As MFSubformTemplate
        Dim nCount As Integer

        m_form = xform
        lstSubForms.Items.Clear()
        For nCount = 0 To xform.SubformTemplates.Count - 1
            subform = xform.SubformTemplates(nCount)
            strName = (subform.FormName & " (" & subform.FormID & ")")
            lstSubForms.Items.Add(strName)
        Next
    End Sub

    Private Sub UpdateDetails()
        Dim nIndex As Integer
        Dim subform As MFSubformTemplate

        ' With no selection the labels are cleared and Update is disabled, so btnUpdate_Click
        ' never acts on a missing template.
        If lstSubForms.SelectedIndex = -1 Then
            lblLocation.Text = ""
            ' Update repaints the label at once, before the handler returns.
            lblLocation.Update()
            lblDate.Text = ""
            lblDate.Update()
            lblFormID.Text = ""
            lblFormName.Text = ""
            btnUpdate.Enabled = False
            Exit Sub
        End If

        nIndex = lstSubForms.SelectedIndex
        subform = m_form.SubformTemplates(nIndex)

        lblLocation.Text = subform.FileName
        lblLocation.Update()
        lblDate.Text = subform.UpdateDate.ToString
        lblDate.Update()
        m_strOldName = lstSubForms.SelectedItem
        lblFormID.Text = subform.FormID
        lblFormName.Text = subform.FormName

        btnUpdate.Enabled = True
        btnRemove.Enabled = True
    End Sub

    Private Sub lstSubForms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSubForms.SelectedIndexChanged, lstSubForms.SelectedIndexChanged
        ' Setting SelectedIndex from code fires this event too, and the guard stops the details
        ' being refilled twice for the same index.
        If m_nCurSel <> lstSubForms.SelectedIndex Then
            UpdateDetails()
            m_nCurSel = lstSubForms.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the template was refreshed and its attachment data reloaded. If the
    ''' stored file exists, the template is refreshed only when the file is newer than UpdateDate.
    ''' If the file is missing, the user is asked to browse for a replacement; a browsed file is
    ''' always loaded, and its path is stored in FileName.
    ''' </summary>
    Private Function UpdateSubform(ByVal nSubform As Integer) As Boolean
        Dim strFile As String
        Dim subform As MFSubformTemplate
        Dim bShowDialog As Boolean = False
        Dim dtLastWrite As DateTime

        subform = m_form.SubformTemplates(nSubform)
        strFile = ""
        strFile = subform.FileName

        ' bShowDialog also marks the file as browsed, which later chooses the branch that stores
        ' the new path.
        If System.IO.File.Exists(strFile) Then
            bShowDialog = False
        Else
            bShowDialog = True
        End If

        If bShowDialog = True Then
            If MFDMsgBox(System.String.Format(Globals.rm.GetString("SubformBrowse_Question"), subform.FormName), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Dim opendlg As New OpenFileDialog
                opendlg.RestoreDirectory = True
                opendlg.Filter = Globals.rm.GetBrandedString("ProductFamily") & " Template files (*.mft)|*.mft"
                Dim sDir As String = RegMgr.ReadDir("OpenSubform")
                ' An empty directory from RegMgr leaves the dialog's own starting directory.
                If sDir <> "" Then
                    opendlg.InitialDirectory = sDir
                End If
                If opendlg.ShowDialog = DialogResult.OK Then
                    strFile = opendlg.FileName
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If

        ' The write time is read once, so both branches store the same timestamp.
        dtLastWrite = System.IO.File.GetLastWriteTime(strFile)

        If bShowDialog = False Then
            ' Example: UpdateDate 10:00 and a file written at 10:05 causes a reload; a write time
            ' of 10:00 or earlier returns False with nothing changed.
            If dtLastWrite > subform.UpdateDate Then
                Dim form As New TalroVel.MiForms.Form
                Dim strReader As System.IO.TextReader
                Dim strBuffer As String
                Dim attachdata As MFAttachmentData

                strReader = System.IO.File.OpenText(strFile)
                strBuffer = strReader.ReadToEnd
                strReader.Close()

                If form.Load(strBuffer) = True Then
                    subform.FormName = form.Name
                    subform.FormID = form.FormID
                    subform.UpdateDate = dtLastWrite
                    ' The template's existing attachment record is reloaded in place from the
                    ' file, and its ID is written back.
                    attachdata = m_form.GetAttachmentDataByID(subform.AttachmentID)
                    If attachdata.LoadData(strFile) = True Then
                        subform.AttachmentID = attachdata.ID
                        Return True
                    End If
                End If

            End If
        Else
            Dim form As New TalroVel.MiForms.Form
            Dim strReader As System.IO.TextReader
            Dim strBuffer As String
            Dim attachdata As MFAttachmentData

            strReader = System.IO.File.OpenText(strFile)
            strBuffer = strReader.ReadToEnd
            strReader.Close()

            If form.Load(strBuffer) = True Then
                subform.FormName = form.Name
                subform.FormID = form.FormID
                subform.UpdateDate = dtLastWrite
                subform.FileName = strFile

                attachdata = m_form.GetAttachmentDataByID(subform.AttachmentID)
                If attachdata.LoadData(strFile) = True Then
                    subform.AttachmentID = attachdata.ID
                    Return True
                End If
            End If
        End If

        Return False
    End Function


    ''' <summary>
    ''' Rebuilding the list clears the selection, so the index is set again afterwards. The final
    ''' UpdateDetails refreshes the labels even when the selection guard skipped them.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If lstSubForms.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim nIndex As Integer = lstSubForms.SelectedIndex
        If UpdateSubform(nIndex) = True Then
            LoadSubforms(m_form)
            lstSubForms.SelectedIndex = nIndex
        End If
        UpdateDetails()
    End Sub

    ''' <summary>
    ''' Every template is tried in order. The list is rebuilt only if at least one template changed,
    ''' and the earlier selection, possibly -1, is then restored.
    ''' </summary>
    Private Sub btnUpdateAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateAll.Click
        Dim nCount As Integer
        Dim nIndex As Integer = lstSubForms.SelectedIndex
        Dim bUpdated As Boolean = False

        ' Items.Count equals the template count because the list is built from that collection.
        For nCount = 0 To lstSubForms.Items.Count - 1
            If UpdateSubform(nCount) = True Then bUpdated = True
        Next
        If bUpdated Then
            LoadSubforms(m_form)
            lstSubForms.SelectedIndex = nIndex
        End If
        UpdateDetails()
    End Sub

    ''' <summary>
    ''' Clears the selection first. It then parses the chosen file and loads it into new attachment
    ''' data marked Locked and Internal. A template pointing at that attachment's ID is created, and
    ''' both are added to the form.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        m_bSkipNameUpdate = True
        lstSubForms.SelectedIndex = -1
        m_nCurSel = -1

        Dim newdata As New MFAttachmentData
        Dim opendlg As New OpenFileDialog
        opendlg.RestoreDirectory = True
        opendlg.Filter = Globals.rm.GetBrandedString("ProductFamily") & " Templates (*.mft)|*.mft"
        Dim sDir As String = RegMgr.ReadDir("OpenSubform")
        If sDir <> "" Then
            opendlg.InitialDirectory = sDir
        End If
        If opendlg.ShowDialog = DialogResult.OK Then
            newdata.Location = opendlg.FileName

            Dim form As New TalroVel.MiForms.Form
            Dim strReader As System.IO.TextReader
            Dim strBuffer As String

            strReader = System.IO.File.OpenText(opendlg.FileName)
            strBuffer = strReader.ReadToEnd
            strReader.Close()

            If form.Load(strBuffer) = False Then
                MFDMsgBox(Globals.rm.GetString("Specified file is not a valid " & Globals.rm.GetBrandedString("ProductFamily") & " Template"), MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            If newdata.LoadData(newdata.Location) = True Then
                newdata.Locked = True
                newdata.Internal = True

                Dim subform As New MFSubformTemplate
                subform.FormID = form.FormID
                subform.FormName = form.Name
                subform.AttachmentID = newdata.ID
                ' Storing the file's write time lets a later update compare against it and skip
                ' files that have not changed.
                subform.UpdateDate = System.IO.File.GetLastWriteTime(opendlg.FileName)
                subform.FileName = opendlg.FileName

                m_form.AddSubformTemplate(subform)
                m_form.AddAttachmentData(newdata)
                LoadSubforms(m_form)
            Else
                MFDMsgBox(Globals.rm.GetString("Could not open form template file."), MsgBoxStyle.OkOnly)
            End If

        End If
        m_bSkipNameUpdate = False
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim subform As MFSubformTemplate
        ' The index is captured before the selection is cleared; clearing it would set
        ' SelectedIndex to -1.
        Dim nIndex As Integer = lstSubForms.SelectedIndex
        m_bSkipNameUpdate = True
        m_nCurSel = -1
        If lstSubForms.SelectedIndex > -1 Then
            lstSubForms.SelectedIndex = -1
            subform = m_form.SubformTemplates(nIndex)
            ' The attachment is removed by the template's AttachmentID, and then the template
            ' itself, so neither is left behind.
            m_form.RemoveAttachmentData(subform.AttachmentID)
            m_form.RemoveSubformTemplate(subform)
            LoadSubforms(m_form)
            UpdateDetails()
        End If
        m_bSkipNameUpdate = False
    End Sub

End Class
