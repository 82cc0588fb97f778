''' <summary>
''' Lists a form's extensions by name and lets the user reload each one from its executable on disk
''' when that file is newer than the stored copy. LoadExtensions fills the list box and a hash from
''' name to position in the form's ExtensionData. UpdateDetails and UpdateExtension use that hash to
''' reach the entry behind a listed name. LoadExtensions must run before any selection or button
''' click, since those read m_form.
''' </summary>
Public Class UCExtensions
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private m_form As MFForm
    ''' <summary>
    ''' Maps each extension name to its index in m_form.ExtensionData; Hashtable.Add throws if two
    ''' extensions share a name.
    ''' </summary>
    Private m_xLookupHash As New Hashtable

    Public Sub LoadExtensions(ByRef xform As MFForm)

        m_form = xform

        ' Both are cleared so a second load replaces, rather than adds to, the earlier entries.
        m_xLookupHash.Clear()
        lstExtensions.Items.Clear()

        Dim x As Integer
        For x = 0 To xform.ExtensionData.Count - 1
            Dim xData As MFExtensionData = CType(xform.ExtensionData.Item(x), MFExtensionData)

            Dim xExtension As String = xData.Name
            lstExtensions.Items.Add(xExtension)
            m_xLookupHash.Add(xExtension, x)
        Next

    End Sub

    Private Sub UpdateDetails()
        If (lstExtensions.SelectedIndex = -1) Then
            lblLocation.Text = ""
            lblLocation.Update()
            lblDate.Text = ""
            lblDate.Update()
            btnUpdate.Enabled = False
        Else
            ' The selected name is resolved back to the ExtensionData index recorded by
            ' LoadExtensions.
            Dim i As Integer = CType(m_xLookupHash.Item(lstExtensions.SelectedItem), Integer)
            Dim xData As MFExtensionData = CType(m_form.ExtensionData.Item(i), MFExtensionData)
            lblLocation.Text = xData.Location
            lblLocation.Update()
            lblDate.Text = xData.ModifiedDate.ToString
            lblDate.Update()
            btnUpdate.Enabled = True
        End If
    End Sub

    Private Sub lstExtensions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExtensions.SelectedIndexChanged
        UpdateDetails()
    End Sub

    Private Function UpdateExtension(ByVal strExtension As String) As Boolean

        Dim xData As MFExtensionData = CType(m_form.ExtensionData.Item(CType(m_xLookupHash.Item(strExtension), Integer)), MFExtensionData)

        Dim strFile As String = ""
        Dim bGetFile As Boolean

        If (xData.Location = "") Then
            ' Can't find the file (perhaps it came in as binary data)
            ' - so have to browse for it
            bGetFile = True
        Else
            ' Location is joined directly to Name, so it must already end with a separator, e.g.
            ' "C:\ext\" and "a.exe" give "C:\ext\a.exe".
            strFile = xData.Location & xData.Name
            If Not (System.IO.File.Exists(strFile)) Then
                ' File location has changed, so get the user to browse for the extension file
                bGetFile = True
            End If
        End If

        If (bGetFile) Then
            Dim msg As String = String.Format(rm.GetString("ExtensionBrowse_Question"), xData.Name)
            If (Globals.MFDMsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                Dim fd As New OpenFileDialog

                fd.RestoreDirectory = True
                fd.Filter = "Executable files (*.exe)|*.exe"

                'Set the fileDialog.InitialDirectory based on what this app
                'saved out in the registry last time it was run.
                Dim strDir As String = RegMgr.ReadDir("OpenExtension")
                If (strDir <> "") Then
                    fd.InitialDirectory = strDir
                End If

                If (fd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    Dim xfile As String = fd.FileName
                    ' Removes everything up to the last backslash to leave the bare file name,
                    ' e.g. "C:\tools\a.exe" becomes "a.exe"; a differently named file is refused.
                    Dim xtmp As String = System.Text.RegularExpressions.Regex.Replace(xfile, ".+\\", "")
                    If (xtmp <> xData.Name) Then
                        Globals.MFDMsgBox(rm.GetString("Err_ExtensionBrowseName"), MsgBoxStyle.Exclamation)
                    Else
                        strFile = xfile
                        ' Only an accepted browse clears bGetFile; answering No, cancelling or
                        ' picking a wrong name leaves it set, so the function returns False.
                        bGetFile = False
                    End If
                End If
            End If
        End If

        If (Not bGetFile) Then
            Dim fileDate As Date = System.IO.File.GetLastWriteTime(strFile)
            ' LoadData runs only for a strictly newer file; an equal or older write time returns
            ' False.
            If (fileDate.CompareTo(xData.ModifiedDate) > 0) Then
                If (xData.LoadData(strFile)) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        If (lstExtensions.SelectedIndex = -1) Then
            Exit Sub
        End If

        UpdateExtension(CType(lstExtensions.SelectedItem, String))
        ' Rereads the entry so the labels show whatever LoadData stored.
        UpdateDetails()

    End Sub

    Private Sub btnUpdateAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateAll.Click
        Dim i As Integer
        For i = 0 To lstExtensions.Items.Count - 1
            ' Each extension is tried in turn, so a missing file can raise its own browse prompt;
            ' the results are discarded.
            UpdateExtension(CType(lstExtensions.Items.Item(i), String))
        Next
        UpdateDetails()
    End Sub

End Class
