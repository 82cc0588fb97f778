' Builds a dialog for choosing a .NET assembly and fills it with every readable DLL found in a set
' of folders, sorted by name. On load, InitializeListView picks the folders according to
' WindowsMobile, and ReadAssembliesFromDir turns each DLL into an AsmRef held in m_aryAssemblies.
' FillListView then rebuilds the list from that array, so any later addition shows up by calling
' it again. The Browse button adds or replaces one entry and reselects it, and Add or Cancel
' closes the dialog with the matching DialogResult.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports TalroVel.MiForms.Scripting

Public Class AssemblyPicker

    ''' <summary>
    ''' Holds AsmRef entries and outlives each FillListView call, so files added through Browse join
    ''' the scanned ones.
    ''' </summary>
    Private m_aryAssemblies As ArrayList = New ArrayList()

    ''' <summary>
    ''' Must be set before the form loads, because Load reads it once to choose which folders to
    ''' scan.
    ''' </summary>
    Public Property WindowsMobile() As Boolean
        Get
            Return _WindowsMobile
        End Get
        Set(value As Boolean)
            _WindowsMobile = value
        End Set
    End Property

    Private _WindowsMobile As Boolean

    ''' <summary>
    ''' Orders AsmRef entries by name, ignoring case, so "mscorlib" sorts before "System".
    ''' </summary>
    Public Class AsmRefSort
        Implements IComparer

        Public Function Compare(x As Object, y As Object) As Integer _
          Implements IComparer.Compare
            ' CType throws InvalidCastException if either item is not an AsmRef.
            Return Compare(CType(x, AsmRef), CType(y, AsmRef))
        End Function

        Public Function Compare(x As AsmRef, y As AsmRef) As Integer
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If
            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If
            Return [String].Compare(x.Name.ToLower(), y.Name.ToLower())
        End Function
    End Class

    ''' <summary>
    ''' _Global is True when a matching name and version folder exists in one of the GAC
    ''' directories; scanned entries then get an empty FullPath.
    ''' </summary>
    Public Class AsmRef
        Public Name As [String]
        Public Version As [String]
        Public FullPath As [String]
        Public DLL As [String]
        Public _Global As Boolean = False
    End Class

    Private Sub AssemblyPicker_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Scans only while the list is empty, so showing the same form instance again does not
        ' rescan the disk.
        If ListView1.Items.Count = 0 Then

            Cursor.Current = Cursors.WaitCursor

            InitializeListView(_WindowsMobile)

            Cursor.Current = Cursors.Default

        End If
    End Sub

    Private Sub InitializeListView(windowsMobile As Boolean)
        If Not windowsMobile Then
            ' GetSystemVersion returns the runtime folder name, such as "v4.0.30319", which gives
            ' the path %windir%\Microsoft.NET\Framework\v4.0.30319.
            Dim version = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion
            Dim pathToDotNetFolder As String = Environment.GetEnvironmentVariable("windir") + "\" + "Microsoft.NET\Framework\" + version
            ReadAssembliesFromDir(pathToDotNetFolder)

            Dim AssemblyFolders As RegistryKey = Registry.LocalMachine. _
                          OpenSubKey("SOFTWARE\Microsoft\.NETFramework\AssemblyFolders")

            ' If the AssemblyFolders key is missing, the empty array makes the loop run zero
            ' times.
            For Each subKeyName As String In If(AssemblyFolders?.GetSubKeyNames(), {}) ' the key is Windows' own
                Dim subKey As RegistryKey = Registry.LocalMachine. _
                          OpenSubKey("SOFTWARE\Microsoft\.NETFramework\AssemblyFolders\" + subKeyName)
                ' Each subkey's default value names a folder; if it is Nothing or not an existing
                ' directory, ReadAssembliesFromDir simply returns.
                ReadAssembliesFromDir(subKey.GetValue(""))
            Next

            AssemblyFolders?.Close()
        Else
            ReadAssembliesFromDir(ScriptEngine.GetWMSystemDir())
        End If
        FillListView()
    End Sub

    Private Sub FillListView()
        ListView1.BeginUpdate()
        ListView1.Items.Clear()

        ' The list is sorted again before every rebuild, so an entry appended by Browse lands in
        ' name order.
        m_aryAssemblies.Sort(New AsmRefSort())
        Dim lvi As ListViewItem
        Dim info As AsmRef

        For Each info In m_aryAssemblies
            lvi = New ListViewItem(info.Name)
            lvi.SubItems.Add(info.Version)
            lvi.SubItems.Add(info.FullPath)
            ' The Tag keeps the AsmRef so the caller and the reselect loop in Browse can get the
            ' full record back from a row.
            lvi.Tag = info
            ListView1.Items.Add(lvi)
        Next

        ListView1.EndUpdate()
    End Sub

    Private Sub ReadGAC()
        Dim DirInfo As New DirectoryInfo(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & "\assembly\GAC")
        Dim Files() As FileInfo = DirInfo.GetFiles
        Dim File As FileInfo
        Dim AsmName As AssemblyName
        For Each File In Files
            AsmName = New AssemblyName
            AsmName.Name = File.Name
            m_aryAssemblies.Add(AsmName)
        Next
    End Sub

    'For 32-bit installations
    Private Function IsAssemblyInGAC_for32BitOnly(strName As String, strVersion As String) As Boolean

        'GAC_32
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC_32"
        path = System.IO.Path.Combine(path, strName)

        If System.IO.Directory.Exists(path) Then
            Dim folderInfo As New System.IO.DirectoryInfo(path)

            For Each folder In folderInfo.GetDirectories()
                If folder.Name.StartsWith(strVersion) Then
                    Return True
                End If
            Next
        End If

        'GAC_MSIL
        path = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC_MSIL"
        path = System.IO.Path.Combine(path, strName)

        If System.IO.Directory.Exists(path) Then
            Dim folderInfo As New System.IO.DirectoryInfo(path)

            For Each folder In folderInfo.GetDirectories()
                If folder.Name.StartsWith(strVersion) Then
                    Return True
                End If
            Next
        End If

        'GAC
        path = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC"
        path = System.IO.Path.Combine(path, strName)

        If System.IO.Directory.Exists(path) Then
            Dim folderInfo As New System.IO.DirectoryInfo(path)

            For Each folder In folderInfo.GetDirectories()
                If folder.Name.StartsWith(strVersion) Then
                    Return True
                End If
            Next
        End If

        Return False ' The sub directory was not found.
    End Function

    Private Sub ReadAssembliesFromDir(strPath As [String])
        If Not Directory.Exists(strPath) Then
            Return
        End If

        Dim DirInfo As New DirectoryInfo(strPath)
        Dim Files() As FileInfo = DirInfo.GetFiles
        Dim File As FileInfo
        Dim AsmName As AsmRef
        Dim Name As AssemblyName

        For Each File In Files
            ' The extension test ignores case, so "Foo.DLL" is also read.
            If File.Extension.ToLower() = ".dll" Then
                Try
                    ' Throws for native DLLs and unreadable files; the Catch logs the path and
                    ' skips the file.
                    Name = AssemblyName.GetAssemblyName(File.FullName)
                    AsmName = New AsmRef()
                    AsmName.Name = Name.Name
                    AsmName.Version = Name.Version.ToString()
                    AsmName.FullPath = File.FullName
                    AsmName.DLL = System.IO.Path.GetFileName(File.FullName)
                    AsmName._Global = IsAssemblyInGAC_for32BitOnly(AsmName.Name, AsmName.Version)

                    If AsmName._Global Then
                        ' GAC assemblies are shown without a path, which leaves the third column
                        ' blank.
                        AsmName.FullPath = [String].Empty
                    End If

                    m_aryAssemblies.Add(AsmName)
                Catch ex As Exception
                    ' No valid assembly so don't add it.
                    Globals.LogLine("Could not open '" + File.FullName + "'")
                End Try
            End If
        Next
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnAdd.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBrowse.Click
        Dim ofd As New System.Windows.Forms.OpenFileDialog() ' the WinForms dialog: the WPF one can't run everywhere
        ofd.Filter = Globals.rm.GetString("assembly_files")

        ofd.RestoreDirectory = True
        Dim strLastFile As String = RegMgr.ReadDir("OpenAssembly")
        If strLastFile <> "" Then
            ofd.InitialDirectory = strLastFile
        End If
        If ofd.ShowDialog() = DialogResult.OK Then
            Try
                ' A file picked again replaces its old entry instead of adding a duplicate; Exit
                ' For is needed because changing the list and then moving to the next item would
                ' throw.
                For Each info As AsmRef In m_aryAssemblies
                    If info.FullPath = ofd.FileName Then
                        m_aryAssemblies.Remove(info)
                        Exit For
                    End If
                Next
                Dim Name As AssemblyName = AssemblyName.GetAssemblyName(ofd.FileName)
                Dim AsmName As AsmRef = New AsmRef()
                AsmName.Name = Name.Name
                AsmName.Version = Name.Version.ToString()
                AsmName.FullPath = ofd.FileName
                AsmName.DLL = System.IO.Path.GetFileName(ofd.FileName)
                ' FullPath is kept even for GAC assemblies, since the loop below finds the new row
                ' by comparing it with the chosen file name.
                AsmName._Global = IsAssemblyInGAC_for32BitOnly(AsmName.Name, AsmName.Version)
                m_aryAssemblies.Add(AsmName)
                FillListView()
                ' Selects only the new row and scrolls to it, and clears any earlier selection.
                For Each lvi As ListViewItem In ListView1.Items
                    If DirectCast(lvi.Tag, AsmRef).FullPath = ofd.FileName Then
                        lvi.Selected = True
                        lvi.EnsureVisible()
                    Else
                        lvi.Selected = False
                    End If
                Next
            Catch ex As Exception
                Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_InvalidAssembly"), ofd.FileName), MsgBoxStyle.OkOnly)
            End Try
            ' Stores the chosen path even when loading failed, so the next Browse opens in the
            ' same folder.
            RegMgr.WriteDir("OpenAssembly", ofd.FileName)
        End If
    End Sub

    Private Sub CBEmbed_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CBEmbed.CheckedChanged
        ' Embedding and automatic update are exclusive: checking Embed clears and disables
        ' automatic update, and unchecking it only enables the box again.
        cbAutomaticUpdate.Enabled = Not CBEmbed.Checked
        If CBEmbed.Checked Then
            cbAutomaticUpdate.Checked = False
        End If
    End Sub
End Class
