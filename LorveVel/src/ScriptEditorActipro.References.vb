' Manages the assemblies a script references inside the script editor form. GetAssembly resolves a
' name to a reflection-only Assembly by probing several locations, and the two
' AddNewListViewReferenceItem overloads turn a reference into a list row with the same seven
' columns. The add and delete menu handlers edit m_xScript.References and then rebuild the list
' through UpdateReferenceList. OnClosing tears down the engine and hands the editor text back to
' the script. handleCompileTimer brings timer-driven compiles back onto the form's thread.
Option Strict On
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports TalroVel.BaseTypes
Imports TalroVel.DataStore
Imports TalroVel.Debugging
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Forms
Imports TalroVel.MiForms.Storage
Imports TalroVel.Universal
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports System.Threading


Partial Public Class ScriptEditorActipro
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' CompileDelegate has the same signature as CompileFromDelegate, so handleCompileTimer can pass
  ''' it to Invoke with a single Boolean in the argument array.
  ''' </summary>
  Public Delegate Sub CompileDelegate(realCompile As Boolean)
  Public Delegate Sub AddEventDelegate()
  Public Delegate Sub ehStartVisualStudio(sender As Object, e As EventArgs)

  Private Enum AppAction
    FilePrint
    FilePageSetup
    FilePrintPreview
    EditCut
    EditCutAndAppend
    EditCopy
    EditCopyAndAppend
    EditPaste
    EditDelete
    EditUndo
    EditRedo
    EditIndent
    EditOutdent
    EditConvertTabsToSpaces
    EditConvertSpacesToTabs
    EditTabifySelectedLines
    EditUntabifySelectedLines
    EditCommentSelection
    EditUncommentSelection
    EditMakeLowercase
    EditMakeUppercase
    EditToggleCase
    EditCapitalize
    EditDeleteHorizontalWhitespace
    EditTrimTrailingWhitespace
    EditDeleteLine
    EditDuplicateLine
    EditDeleteBlankLines
    EditTransposeLines
    EditTransposeWords
    EditTransposeCharacters
    EditToggleBookmark
    EditEnableBookmark
    EditNextBookmark
    EditPreviousBookmark
    EditClearBookmarks
    EditInsertFile
    EditListMembers
    EditParameterInfo
    EditQuickInfo
    EditCompleteWord
    OutliningHideSelection
    OutliningToggleOutliningExpansion
    OutliningToggleAllOutlining
    OutliningStopOutlining
    OutliningStopHidingCurrent
    OutliningStartAutomaticOutlining
    SearchFindReplace
    ToolsCompile
    ToolsHighlightingStyleEditor
    ToolsMacrosCancel
    ToolsMacrosPause
    ToolsMacrosRecord
    ToolsMacrosRun
    ToolsTextStatistics
    ToolsSpellCheck
    ToolsDebugUsingVisualStudio
    WindowNoSplits
    WindowSplitFourWay
    WindowSplitHorizontally
    WindowSplitVertically
  End Enum

  Private Enum Language
    None
    CSharpAddon
    VBAddon
    SimpleAddon
    XMLAddon
    CustomAddon
    Assembly
    BatchFile
    CSharp
    CSS
    HTML
    INIFile
    Java
    JScript
    Lua
    MSIL
    Pascal
    Perl
    PHP
    PowerShell
    Python
    SQL
    VBDotNet
    VBScript
    XAML
    XML
    CustomDynamic
  End Enum

  ''' <summary>
  ''' Returns the first assembly found, or Nothing. An explicit strFilename is tried first. Next
  ''' comes the hshDesignerAsm entry for the name. Only when that entry is missing does it probe
  ''' m_strAppPath, then PrivateBinPath, then GAC_32, GAC_MSIL and GAC. Every load is
  ''' reflection-only, so its types can be inspected but not executed, and a failed load falls
  ''' through to the next location.
  ''' </summary>
  Private Function GetAssembly(strAssembly As String, strFilename As String, hshDesignerAsm As Hashtable) As System.Reflection.Assembly
    Dim strPathToCheck As String
    Dim theAsm As Assembly = Nothing

    strPathToCheck = strFilename
    ' A load failure here is swallowed. The method then carries on with the name-based lookup
    ' instead of returning.
    If Not String.IsNullOrEmpty(strPathToCheck) Then
      Try
        theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
        Return theAsm
      Catch
      End Try
    End If

    ' The Hashtable indexer yields Nothing for an absent key. That Nothing is what sends control
    ' into the file-system probing below.
    theAsm = CType(hshDesignerAsm(strAssembly), Assembly)
    If theAsm Is Nothing Then
      'Did not find the assembly
      strPathToCheck = System.IO.Path.Combine(m_strAppPath, strAssembly & ".dll")
      If File.Exists(strPathToCheck) Then
        Try
          theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
          Return theAsm
        Catch
        End Try
      End If

      ' The file name is always strAssembly plus ".dll". For example, "Foo" is looked for as
      ' "<PrivateBinPath>\Foo.dll".
      strPathToCheck = System.IO.Path.Combine(m_xScript.PrivateBinPath, strAssembly & ".dll")
      If File.Exists(strPathToCheck) Then
        Try
          theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
          Return theAsm
        Catch
        End Try
      End If

      Dim xDir As System.IO.DirectoryInfo
      Dim xSubDirs() As IO.DirectoryInfo
      Dim xLatestSubDir As IO.DirectoryInfo
      Dim strLatestVersion As String

      'Look for the assembly in the GAC
      strPathToCheck = System.Environment.GetFolderPath(Environment.SpecialFolder.System) & "\..\assembly\GAC_32"
      strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly)
      ' The Length check guarantees the array is non-empty. That makes the index GetLength(0) - 1
      ' valid on the next lines.
      If Directory.Exists(strPathToCheck) AndAlso Directory.GetDirectories(strPathToCheck).Length > 0 Then
        xDir = New DirectoryInfo(strPathToCheck)
        xSubDirs = xDir.GetDirectories
        xLatestSubDir = xSubDirs(xSubDirs.GetLength(0) - 1)
        strLatestVersion = xLatestSubDir.Name
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strLatestVersion)
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly & ".dll")

        Try
          theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
          Return theAsm
        Catch
        End Try
      End If

      'Look for the assembly in the GAC_MSIL
      strPathToCheck = System.Environment.GetFolderPath(Environment.SpecialFolder.System) & "\..\assembly\GAC_MSIL"
      strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly)
      If Directory.Exists(strPathToCheck) AndAlso Directory.GetDirectories(strPathToCheck).Length > 0 Then
        xDir = New DirectoryInfo(strPathToCheck)
        xSubDirs = xDir.GetDirectories
        xLatestSubDir = xSubDirs(xSubDirs.GetLength(0) - 1)
        strLatestVersion = xLatestSubDir.Name
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strLatestVersion)
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly & ".dll")

        Try
          theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
          Return theAsm
        Catch
        End Try
      End If

      'Look for the assembly in the GAC
      strPathToCheck = System.Environment.GetFolderPath(Environment.SpecialFolder.System) & "\..\assembly\GAC"
      strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly)
      If Directory.Exists(strPathToCheck) AndAlso Directory.GetDirectories(strPathToCheck).Length > 0 Then
        xDir = New DirectoryInfo(strPathToCheck)
        xSubDirs = xDir.GetDirectories
        xLatestSubDir = xSubDirs(xSubDirs.GetLength(0) - 1)
        strLatestVersion = xLatestSubDir.Name
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strLatestVersion)
        strPathToCheck = System.IO.Path.Combine(strPathToCheck, strAssembly & ".dll")

        Try
          theAsm = Assembly.ReflectionOnlyLoadFrom(strPathToCheck)
          Return theAsm
        Catch
        End Try
      End If
    End If

    Return theAsm
  End Function

  ''' <summary>
  ''' Builds one row from a loaded assembly. The text and subitem order must match the list view's
  ''' columns: name, version, embedded, auto-update, last write time, path, comment. The other
  ''' overload keeps the same order.
  ''' </summary>
  Private Sub AddNewListViewReferenceItem(ByRef LV As ListView, xasm As Assembly, xRef As MFScriptReference, strComment As String)
    Dim xFi As FileInfo
    Dim LVSI As ListViewItem.ListViewSubItem
    Dim LVI As New ListViewItem
    Dim strEmbedded As String
    Dim strAutoUpdate As String

    xFi = New FileInfo(xasm.CodeBase.Replace("file:///", ""))
    strEmbedded = String.Empty
    strAutoUpdate = String.Empty

    ' The Embedded column reads "Yes" whenever the reference carries DLL data, whatever its
    ' AutoUpdate setting is.
    If xRef.DLL Is Nothing Then
      strEmbedded = "No"
    Else
      strEmbedded = "Yes"
    End If

    If xRef.AutoUpdate Then
      strAutoUpdate = "Yes"
    Else
      strAutoUpdate = "No"
    End If

    LVI.ToolTipText = xRef.AssemblyName & vbCrLf & "v" & xasm.GetName.Version.ToString &
                        vbCrLf & "Embedded: " & strEmbedded &
                        vbCrLf & "Auto-Update on compile: " & strAutoUpdate &
                        vbCrLf & xasm.CodeBase.Replace("file:///", "") &
                        vbCrLf & xFi.LastWriteTime.ToString &
                        vbCrLf & strComment

    LVI.Text = xasm.GetName.Name
    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = xasm.GetName.Version.ToString
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strEmbedded
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strAutoUpdate
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = xFi.LastWriteTime.ToString
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = xasm.CodeBase.Replace("file:///", "")
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strComment
    LVI.SubItems.Add(LVSI)

    LV.Items.Add(LVI)

    xFi = Nothing
  End Sub

  ''' <summary>
  ''' Builds the same row when no Assembly object is at hand. It reads the name and version straight
  ''' from the file at xRef.FullPath, and falls back to "n/a" values when that file is absent.
  ''' </summary>
  Private Sub AddNewListViewReferenceItem(ByRef LV As ListView, xRef As MFScriptReference, strComment As String)
    Dim xFi As FileInfo
    Dim objASM As AssemblyName
    Dim LVSI As ListViewItem.ListViewSubItem
    Dim LVI As New ListViewItem
    Dim strName As String = String.Empty
    Dim strVersion As String
    Dim strEmbedded As String
    Dim strAutoUpdate As String
    Dim strFullPath As String
    Dim strWriteTime As String

    strVersion = String.Empty
    strFullPath = String.Empty
    strWriteTime = String.Empty
    strEmbedded = String.Empty
    strAutoUpdate = String.Empty

    If xRef.DLL Is Nothing Then
      strEmbedded = "No"
    Else
      strEmbedded = "Yes"
    End If

    If xRef.AutoUpdate Then
      strAutoUpdate = "Yes"
    Else
      strAutoUpdate = "No"
    End If

    If (System.IO.File.Exists(xRef.FullPath)) Then
      xFi = New FileInfo(xRef.FullPath)
      ' AssemblyName.GetAssemblyName reads only the assembly's metadata. It does not load the
      ' assembly into the current domain.
      objASM = AssemblyName.GetAssemblyName(xRef.FullPath)
      strName = objASM.Name
      strVersion = objASM.Version.ToString
      strFullPath = xRef.FullPath
      strWriteTime = xFi.LastWriteTime.ToString
    Else
      strName = xRef.AssemblyName
      strVersion = "n/a"
      ' The mobile message leaves out the GAC, because only the app folder and the private bin
      ' folder are named there.
      If _bMobile Then
        strFullPath = xRef.DLLName & " - file not located in " & m_strAppPath & " or " & m_xScript.PrivateBinPath & " folders."
      Else
        strFullPath = xRef.DLLName & " - file not located in " & m_strAppPath & ", " & m_xScript.PrivateBinPath & ", or the GAC folders."
      End If
      strWriteTime = "n/a"
    End If

    LVI.ToolTipText = strName & vbCrLf & "Version: " & strVersion &
                        vbCrLf & "Embedded: " & strEmbedded &
                        vbCrLf & "Auto-Update on compile: " & strAutoUpdate &
                        vbCrLf & strFullPath &
                        vbCrLf & strWriteTime &
                        vbCrLf & strComment

    LVI.Text = strName
    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strVersion
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strEmbedded
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strAutoUpdate
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strWriteTime
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strFullPath
    LVI.SubItems.Add(LVSI)

    LVSI = New ListViewItem.ListViewSubItem
    LVSI.Text = strComment
    LVI.SubItems.Add(LVSI)

    LV.Items.Add(LVI)

    xFi = Nothing
    objASM = Nothing
  End Sub

  ''' <summary>
  ''' The engine is unloaded and released before anything else. The editor text is then stored back
  ''' into the script, so the current buffer is kept on close.
  ''' </summary>
  Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
    If Not (m_engine Is Nothing) Then
      m_engine.UnloadAppDomain()
      m_engine.Release()
    End If
    m_xScript.Source = editor.Document.GetText(CType(2, ActiproSoftware.SyntaxEditor.LineTerminator))

    'remove external references from the engine
    Dim xN As String
    ' Each value in _AssemblyNameHash is handed back to the resolver. This drops the external
    ' references that were registered for IntelliSense while the editor was open.
    For Each xN In _AssemblyNameHash.Keys
      dotNetProjectResolver.RemoveExternalReference(CStr(_AssemblyNameHash(xN)))
    Next

    MyBase.OnClosing(e)
  End Sub


  ''' <summary>
  ''' The picker is created on demand and cleared after each use, whether the user confirmed or
  ''' cancelled, so every invocation starts with a fresh dialog.
  ''' </summary>
  Private Sub MnuBtnAddReference_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuBtnAddReference.Activate
    If m_dlgAsmPicker Is Nothing Then m_dlgAsmPicker = New AssemblyPicker
    m_dlgAsmPicker.WindowsMobile = m_xScript.WindowsMobile

    If m_dlgAsmPicker.ShowDialog <> DialogResult.OK Then
      m_dlgAsmPicker = Nothing
      Exit Sub
    End If

    Dim hshAsm As New Hashtable
    Dim xRef As MFScriptReference

    ' Hashtable.Add throws on a duplicate key. This lookup set therefore assumes that no two
    ' existing references share an AssemblyName.
    For Each xRef In m_xScript.References
      hshAsm.Add(xRef.AssemblyName, 1)
    Next

    Dim xLVi As ListViewItem
    For Each xLVi In m_dlgAsmPicker.ListView1.SelectedItems
      Dim xAsmRef As AssemblyPicker.AsmRef
      xAsmRef = DirectCast(xLVi.Tag, AssemblyPicker.AsmRef)

      ' For Windows Mobile, global assemblies get their system directory replaced by the
      ' ${WM_SYSTEM_DIR} token, in both the path and the DLL name. This keeps the stored reference
      ' independent of the device path.
      If m_xScript.WindowsMobile AndAlso xAsmRef._Global Then
        xAsmRef.FullPath = xAsmRef.FullPath.Replace(TalroVel.MiForms.Scripting.ScriptEngine.GetWMSystemDir, "${WM_SYSTEM_DIR}")
        xAsmRef.DLL = "${WM_SYSTEM_DIR}\" & xAsmRef.DLL
      End If

      If hshAsm.Contains(xAsmRef.Name) Then
        'Assembly is already in script
        'remove it and re-add
        'if not global
        Dim xSRemoval As New MFScriptReference
        xSRemoval.AssemblyName = xAsmRef.Name
        xSRemoval.DLLName = xAsmRef.DLL
        xSRemoval.FullPath = xAsmRef.FullPath

        ' An already-present global assembly is left untouched. Only non-global ones are replaced.
        If xAsmRef._Global = False Then

          ' When CBEmbed is checked, the old entry is swapped out without calling ReadDLL.
          ' Otherwise the swap happens only if ReadDLL returns True, so a failed read keeps the
          ' existing reference.
          If m_dlgAsmPicker.CBEmbed.Checked Then
            For Each xRef In m_xScript.References
              If xRef.AssemblyName = xAsmRef.Name Then
                ' The loop exits right after Remove, so enumeration never continues over the
                ' collection it just changed.
                m_xScript.References.Remove(xRef)
                Exit For
              End If
            Next
            m_xScript.AddReference(xSRemoval)
          Else
            If xSRemoval.ReadDLL(xAsmRef.FullPath) Then
              For Each xRef In m_xScript.References
                If xRef.AssemblyName = xAsmRef.Name Then
                  m_xScript.References.Remove(xRef)
                  Exit For
                End If
              Next
              m_xScript.AddReference(xSRemoval)
            End If
          End If
        End If

      Else
        'Assembly is NOT already in script
        Dim xSAdd As New MFScriptReference
        xSAdd.AssemblyName = xAsmRef.Name
        xSAdd.DLLName = xAsmRef.DLL
        xSAdd.FullPath = xAsmRef.FullPath

        If m_dlgAsmPicker.CBEmbed.Checked Then
          m_xScript.AddReference(xSAdd)

        Else
          ' AutoUpdate is taken from the dialog only on this non-embed path. Here ReadDLL's result
          ' is not checked, so the reference is added even when the read fails.
          xSAdd.AutoUpdate = m_dlgAsmPicker.cbAutomaticUpdate.Checked

          xSAdd.ReadDLL(xAsmRef.FullPath)
          m_xScript.AddReference(xSAdd)
        End If
      End If
    Next

    ' The list is rebuilt once, after all selected items have been processed, rather than once per
    ' item.
    UpdateReferenceList(True)
    m_dlgAsmPicker = Nothing
  End Sub


  ''' <summary>
  ''' Matches selected rows to references by the row text, which holds the assembly name. For each
  ''' match it removes the first reference with that name and unregisters its resolver reference.
  ''' </summary>
  Private Sub MnuBtnDelReference_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuBtnDelReference.Activate
    If Not (lstViewReferences.SelectedItems.Count > 0) Then Exit Sub
    Dim bChange As Boolean

    bChange = False
    Cursor.Current = Cursors.WaitCursor

    For Each xLvi As ListViewItem In lstViewReferences.SelectedItems
      Dim strAsmName As String
      strAsmName = xLvi.Text

      Dim xRef As MFScriptReference
      For Each xRef In m_xScript.References
        If xRef.AssemblyName = strAsmName Then
          m_xScript.References.Remove(xRef)
          ' The resolver key comes from _AssemblyNameHash under the removed reference's name. This
          ' mirrors the cleanup that OnClosing does for all references.
          dotNetProjectResolver.RemoveExternalReference(CStr(_AssemblyNameHash(xRef.AssemblyName)))
          bChange = True
          Exit For
        End If
      Next
    Next

    ' The list is refreshed only if at least one reference was actually removed.
    If bChange Then UpdateReferenceList(True)

    Cursor.Current = Cursors.Default
  End Sub


  ''' <summary>
  ''' This is the target that handleCompileTimer reaches through Invoke. It therefore runs on the
  ''' form's thread.
  ''' </summary>
  Public Sub CompileFromDelegate(realCompile As Boolean)
    CompileScript(realCompile)
  End Sub

  ''' <summary>
  ''' Runs on a thread-pool thread. state tells which one-shot timer fired: True for
  ''' compileTimer, False for syntaxCheckTimer. That timer is disposed and cleared so a new one can
  ''' be created for the next compile.
  ''' </summary>
  Private Sub handleCompileTimer(state As Object)
    Try
      If CBool(state) = False Then
        syntaxCheckTimer.Dispose()
        syntaxCheckTimer = Nothing
      Else
        compileTimer.Dispose()
        compileTimer = Nothing
      End If
      Dim handler As New CompileDelegate(AddressOf CompileFromDelegate)
      compileHandler = handler
      ' now call the delegate on this thread
      Dim args(0) As Object
      args(0) = state
      ' Invoke is synchronous. compileHandler holds the delegate only while CompileScript runs and
      ' is cleared afterwards. Any exception, including one from Invoke after the form is gone, is
      ' swallowed by the Catch below.
      Invoke(handler, args)
      compileHandler = Nothing
    Catch ex As Exception
    End Try
  End Sub

End Class
