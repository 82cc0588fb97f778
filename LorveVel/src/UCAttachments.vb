' A user control that lists the attachments of an MFForm and lets the user rename them, toggle
' their locked flag, refresh them from disk, add new files and remove entries. LoadAttachments
' must run first, because it stores the form that every other member reads. List position i always
' mirrors AttachmentData index i. Edits in the name box and locked check box are not saved at
' once; they are written back to the entry recorded in m_nCurSel when the selection moves, or
' before an add or remove. m_bSkipNameUpdate stops the list reloads and selection resets made by
' the code itself from writing those edits back again.
Option Explicit On 

Public Class UCAttachments

   Private m_form As MFForm
   Private m_strOldName As String
   ''' <summary>
   ''' Index of the attachment whose pending name and locked edits belong to the text box and check
   ''' box; -1 means there is nothing to save.
   ''' </summary>
   Private m_nCurSel As Integer = -1
   ''' <summary>
   ''' True while the code itself reloads the list or changes its selection, so UpdateNameAndLocked
   ''' does nothing during that time.
   ''' </summary>
   Private m_bSkipNameUpdate As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

      HandleAppRebrand()
    End Sub

  Private Sub HandleAppRebrand()

  End Sub

   Public Sub LoadAttachments(ByRef xform As MFForm)
      Dim i As Integer
      Dim strName As String
      Dim curData As MFAttachmentData

      m_form = xform

      ' Clearing the list drops the selection and can raise SelectedIndexChanged, which is why
      ' callers set m_bSkipNameUpdate before reloading.
      lstAttachments.Items.Clear()
      For i = 0 To xform.AttachmentData.Count - 1
         curData = xform.AttachmentData.Item(i)
         strName = curData.Name
         lstAttachments.Items.Add(strName)
      Next i

   End Sub

   Private Sub UpdateDetails()
      Dim nIndex As Integer
      Dim CurData As MFAttachmentData

      ' With nothing selected, every detail field is blanked and disabled, so no stale values can
      ' be edited.
      If lstAttachments.SelectedIndex = -1 Then
         lblLocation.Text = ""
         lblLocation.Update()
         lblDate.Text = ""
         lblDate.Update()
         tbName.Text = ""
         tbName.Enabled = False
         btnUpdate.Enabled = False
         cbLocked.Checked = False
         cbLocked.Enabled = False
      Else
         nIndex = lstAttachments.SelectedIndex
         CurData = m_form.AttachmentData.Item(nIndex)
         lblLocation.Text = CurData.Location
         lblLocation.Update()
         lblDate.Text = CurData.ModifiedDate.ToString()
         lblDate.Update()
         m_strOldName = lstAttachments.SelectedItem
         tbName.Text = lstAttachments.SelectedItem
         tbName.Enabled = True
         btnUpdate.Enabled = True
         cbLocked.Enabled = True
         cbLocked.Checked = CurData.Locked
         ' Internal attachments can't be removed, refreshed or locked; these lines override the
         ' enabling done just above.
         btnRemove.Enabled = Not CurData.Internal
         btnUpdate.Enabled = Not CurData.Internal
         cbLocked.Enabled = Not CurData.Internal
      End If
   End Sub

   ''' <summary>
   ''' Writes the check box state into the pending entry every time, but reloads the list only when
   ''' the name really changed. The reload clears the selection, so the new index is saved first and
   ''' then restored, with the skip flag set so this method is not entered again.
   ''' </summary>
   Public Sub UpdateNameAndLocked()
      If m_bSkipNameUpdate = False Then
         If m_nCurSel >= 0 Then
            Dim CurData As MFAttachmentData
            CurData = m_form.AttachmentData.Item(m_nCurSel)
            CurData.Locked = cbLocked.Checked
            If CurData.Name <> tbName.Text Then
               CurData.Name = tbName.Text
               ' Example: entry 0 is renamed, then entry 2 is clicked. SelectedIndex is 2 and
               ' m_nCurSel is still 0, so entry 0 takes the new name, the list reloads, and 2 is
               ' selected again.
               Dim nNewSel As Integer = lstAttachments.SelectedIndex
               m_bSkipNameUpdate = True
               LoadAttachments(m_form)
               lstAttachments.SelectedIndex = nNewSel
               m_bSkipNameUpdate = False
            End If
         Else
            m_nCurSel = lstAttachments.SelectedIndex
         End If
      End If
   End Sub

   Private Sub lstAttachments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAttachments.SelectedIndexChanged
      ' The old selection's edits are saved before the details are replaced with the new
      ' selection's data; only then is the new index recorded.
      If m_nCurSel <> lstAttachments.SelectedIndex Then
         UpdateNameAndLocked()
         UpdateDetails()
         m_nCurSel = lstAttachments.SelectedIndex
      End If
   End Sub

   ''' <summary>
   ''' Returns True only when the attachment data was reloaded. Internal entries never reload.
   ''' </summary>
   Private Function UpdateAttachment(ByVal nAttachment As Integer) As Boolean
      Dim bUpdate As Boolean
      Dim strInFile As String = ""
      Dim CurData As MFAttachmentData

      CurData = m_form.AttachmentData.Item(nAttachment)

      If CurData.Internal Then
         Return False
      End If

      ' bUpdate True means there is no usable file on disk, so the user is asked to browse for
      ' one.
      If CurData.Location = "" Then
         'No file location is stored for this attachment.
         bUpdate = True
      Else
         'Check to see if the file exists.
         strInFile = CType(CurData.Location, String)
         If IO.File.Exists(strInFile) Then
            bUpdate = False
         Else
            bUpdate = True
         End If
      End If

      If bUpdate Then
         ' If the user declines or cancels, strInFile stays empty or keeps the missing path, so
         ' the File.Exists check below fails and False is returned.
         If Globals.MFDMsgBox(String.Format(Globals.rm.GetString("AttachmentBrowse_Question"), CurData.Name), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            Dim dlg As New OpenFileDialog
            dlg.RestoreDirectory = True
            dlg.Filter = "All files (*.*)|*.*"
            Dim strFolder As String
            strFolder = RegMgr.ReadDir("OpenAttachment")
            If strFolder <> "" Then
               dlg.InitialDirectory = strFolder
            End If
            If dlg.ShowDialog() = DialogResult.OK Then
               strInFile = dlg.FileName
            End If
         End If
      End If

      If bUpdate = False Then
         Dim dtFile As Date
         dtFile = IO.File.GetLastWriteTime(strInFile)
         ' An existing file is reloaded only when it is newer. For example, a file written at
         ' 10:05 against a stored 10:00 is reloaded; one written at 09:55 is not.
         If dtFile > CurData.ModifiedDate Then
            If CurData.LoadData(strInFile) Then
               Return True
            End If
         End If
      Else
         ' A file the user browsed to is loaded no matter what its date is.
         If IO.File.Exists(strInFile) AndAlso CurData.LoadData(strInFile) Then
            Return True
         End If
      End If

      Return False
   End Function

   Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
      If lstAttachments.SelectedIndex <> -1 Then
         UpdateAttachment(lstAttachments.SelectedIndex)
         UpdateDetails()
      End If
   End Sub

   Private Sub btnUpdateAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateAll.Click
      Dim i As Integer
      ' The list count equals the AttachmentData count, because the list is always filled from it.
      For i = 0 To lstAttachments.Items.Count - 1
         UpdateAttachment(i)
      Next
      UpdateDetails()
   End Sub

   Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
      ' Pending edits are saved first; the skip flag then keeps the selection reset from saving
      ' them again.
      UpdateNameAndLocked()
      m_bSkipNameUpdate = True
      lstAttachments.SelectedIndex = -1
      m_nCurSel = -1
      Dim AttachmentData As New MFAttachmentData
      Dim dlg As New OpenFileDialog
      dlg.RestoreDirectory = True
      dlg.Filter = "All files (*.*)|*.*"
      Dim strFolder As String
      strFolder = RegMgr.ReadDir("OpenAttachment")
      If strFolder <> "" Then
         dlg.InitialDirectory = strFolder
      End If
      If dlg.ShowDialog() = DialogResult.OK Then
         AttachmentData.Location = dlg.FileName
         ' The file is added to the form only if its data loads.
         If AttachmentData.LoadData(AttachmentData.Location) Then
            m_form.AddAttachmentData(AttachmentData)
            LoadAttachments(m_form)
         Else
            Globals.MFDMsgBox(Globals.rm.GetString("Could not open attachment file."), MsgBoxStyle.OkOnly)
         End If
      End If
      m_bSkipNameUpdate = False
   End Sub

   Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
      ' The index is taken before the selection is cleared below.
      Dim nSel As Integer = lstAttachments.SelectedIndex

      UpdateNameAndLocked()

      m_bSkipNameUpdate = True
      m_nCurSel = -1
      If lstAttachments.SelectedIndex > -1 Then
         ' Clearing the selection first makes the change handler blank the details instead of
         ' reading the entry that is about to be removed.
         lstAttachments.SelectedIndex = -1
         m_form.RemoveAttachmentData(nSel)
         LoadAttachments(m_form)
         UpdateDetails()
      End If
      m_bSkipNameUpdate = False
   End Sub
End Class
