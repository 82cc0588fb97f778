' Manages the script editor's assembly references. UpdateReferenceList rebuilds the reference list
' view and recreates the script engine and its app domain. It writes each embedded reference
' binary into a per-session temp folder, then registers every reference with both the engine and
' dotNetProjectResolver. On its first call it creates the session folder and runs
' SetupActiproCache, which points the resolver's cache at a temp RefCache folder. ResolveCache
' fills that folder with prebuilt .dat files under hashed names from GetHash. GetAssemblyFilePath
' and FindAssemblyFile supply the file paths that the loading steps use.
Imports System
Imports TalroVel.MiForms.Scripting
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Data
Imports System.Collections.Generic
Imports System.Text

Imports ActiproSoftware.Text.Implementation
Imports System.Windows.Forms

Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Disposes both timers and sets them to Nothing before compiling, so later checks for Nothing
    ''' treat them as absent. It then calls CompileScript with False and then with True; what the
    ''' flag selects is decided inside CompileScript.
    ''' </summary>
    Private Sub miCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCompile.Click
        If Not compileTimer Is Nothing Then
            compileTimer.Dispose()
            compileTimer = Nothing
        End If

        If Not syntaxCheckTimer Is Nothing Then
            syntaxCheckTimer.Dispose()
            syntaxCheckTimer = Nothing
        End If

        CompileScript(False)
        CompileScript(True)
    End Sub

    ''' <summary>
    ''' Builds &lt;temp&gt;\MFD\RefCache, adding a WM subfolder when _bMobile is True, and makes it
    ''' the resolver's cache path. This must match the folder ResolveCache copies into. If anything
    ''' throws, the exception is swallowed and the resolver keeps whatever cache path it had before.
    ''' </summary>
    Private Sub SetupActiproCache()

        Try


            Dim strAppDataPath As String = Path.Combine(Path.GetTempPath(), "MFD")
            strAppDataPath = Path.Combine(strAppDataPath, "RefCache")
            If _bMobile = True Then
                strAppDataPath = Path.Combine(strAppDataPath, "WM")
            End If

            ' Make sure the cache folders exist.
            System.IO.Directory.CreateDirectory(strAppDataPath)


            dotNetProjectResolver.CachePath = strAppDataPath
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' Makes a hex key by XORing three hash codes: the name's, the location's (0 when location is
    ''' Nothing) and the file length's. Example: name hash &amp;H10, location hash &amp;H3 and a
    ''' 1-byte file (whose Long hash is 1) give &amp;H12, returned as "12".
    ''' </summary>
    Private Function GetHash(assemblyName As String, assemblyLocation As String) As String
        Dim HashedAsmName As String
        Dim fi As FileInfo
        Dim ticks As Long
        fi = New FileInfo(assemblyLocation)
        ' Despite its name, ticks holds the file size in bytes, so a file whose size changes gets
        ' a different key.
        ticks = fi.Length

        HashedAsmName = CInt((assemblyName.GetHashCode() Xor IIf(Not assemblyLocation Is Nothing, assemblyLocation.GetHashCode(), 0)) Xor ticks.GetHashCode()).ToString("x")
        Return HashedAsmName
    End Function

    ''' <summary>
    ''' Uses the same XOR formula as the other overload, applied to the assembly's full name, its
    ''' Location and the length of the file at that location. The result names the per-assembly
    ''' cache files in ResolveCache.
    ''' </summary>
    Private Function GetHash(asm As Assembly) As String
        Dim asmName As String
        Dim pos As Integer
        Dim HashedAsmName As String
        Dim fi As FileInfo
        Dim ticks As Long
        asmName = asm.FullName
        pos = asmName.IndexOf(",")

        If pos <> -1 Then
            asmName = asmName.Substring(0, pos)
        End If
        fi = New FileInfo(asm.Location)
        ticks = fi.Length

        HashedAsmName = CInt((asm.FullName.GetHashCode() Xor IIf(Not asm.Location Is Nothing, asm.Location.GetHashCode(), 0)) Xor ticks.GetHashCode()).ToString("x")
        Return HashedAsmName
    End Function


    ''' <summary>
    ''' Copies only when the target is missing, so an existing cache file is never refreshed in
    ''' place; new content arrives only under a new hashed name. A missing source throws to the
    ''' caller.
    ''' </summary>
    Private Sub CopyFile(sourceFile As String, targetFile As String)
        If File.Exists(targetFile) = False Then
            File.Copy(sourceFile, targetFile, True)
        End If

    End Sub

    ''' <summary>
    ''' Copies the prebuilt Documentation and Reflection .dat pair for a known assembly family from
    ''' RefCache beside the executable into the temp cache, inserting the hash into each name. Any
    ''' failure, including a missing source file, ends the copy silently. If the first copy of a
    ''' pair fails, the second is skipped.
    ''' </summary>
    Private Sub ResolveCache(asm As Assembly)
        Dim RefCacheSourcePath As String
        Dim RefCache As String
        Try


            Dim HashedAsmName As String = GetHash(asm)

            RefCache = Path.Combine(Path.GetTempPath(), "MFD")

            RefCache = Path.Combine(RefCache, "RefCache")
            If _bMobile = True Then
                RefCache = Path.Combine(RefCache, "WM")
            End If

            ' Make sure the cache folders exist.
            System.IO.Directory.CreateDirectory(RefCache)
            ' The source folder is next to the running executable, with the same optional WM
            ' subfolder as the target.
            RefCacheSourcePath = Path.GetDirectoryName(Application.ExecutablePath.ToString())
            RefCacheSourcePath = Path.Combine(RefCacheSourcePath, "RefCache")
            If _bMobile = True Then
                RefCacheSourcePath = Path.Combine(RefCacheSourcePath, "WM")
            End If

            ' The prefixes are tested in order, and the more specific System.* names must come
            ' before plain "System". Example: "System.Xml, Version=…" would also match "System",
            ' so it has to be caught by the System.Xml test first.
            If asm.FullName.StartsWith("System.Data") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Data.Documentation.dat"), Path.Combine(RefCache, "System.Data." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Data.Reflection.dat"), Path.Combine(RefCache, "System.Data." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("System.Drawing") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Drawing.Documentation.dat"), Path.Combine(RefCache, "System.Drawing." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Drawing.Reflection.dat"), Path.Combine(RefCache, "System.Drawing." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("System.Windows.Forms") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Windows.Forms.Documentation.dat"), Path.Combine(RefCache, "System.Windows.Forms." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Windows.Forms.Reflection.dat"), Path.Combine(RefCache, "System.Windows.Forms." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("System.Xml") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Xml.Documentation.dat"), Path.Combine(RefCache, "System.Xml." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Xml.Reflection.dat"), Path.Combine(RefCache, "System.Xml." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("System") Then
                ' Any other name beginning with "System", such as "System.Core", lands here and
                ' gets the System .dat pair under its own hash.
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Documentation.dat"), Path.Combine(RefCache, "System." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "System.Reflection.dat"), Path.Combine(RefCache, "System." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("mscorlib") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "mscorlib.Documentation.dat"), Path.Combine(RefCache, "mscorlib." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "mscorlib.Reflection.dat"), Path.Combine(RefCache, "mscorlib." + HashedAsmName + ".Reflection.dat"))
            ElseIf asm.FullName.StartsWith("TalroVel.MiForms.MiFormsComponent") Then
                CopyFile(Path.Combine(RefCacheSourcePath, "TalroVel.MiForms.MiFormsComponent.Documentation.dat"), Path.Combine(RefCache, "TalroVel.MiForms.MiFormsComponent." + HashedAsmName + ".Documentation.dat"))
                CopyFile(Path.Combine(RefCacheSourcePath, "TalroVel.MiForms.MiFormsComponent.Reflection.dat"), Path.Combine(RefCache, "TalroVel.MiForms.MiFormsComponent." + HashedAsmName + ".Reflection.dat"))
            End If
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds references in three passes over m_xScript.References. The first pass rewrites
    ''' references flagged UpdateFromFullPath. The second writes embedded binaries into the session
    ''' folder. The third registers every reference with the engine and the resolver, fills the list
    ''' view and collects assemblies into m_aryAssemblies. It compiles at the end unless
    ''' doScriptCompile is False.
    ''' </summary>
    Private Sub UpdateReferenceList(Optional doScriptCompile As Boolean = True)
        _AssemblyNameHash.Clear()

        '////////////////////////////////////////////////////////////////////////////////////
        ' compile the script so we can load the main script type
        '////////////////////////////////////////////////////////////////////////////////////

        If m_strAssemblyPath = "" Then
            ' The session folder <temp>\MFD\MFDS_<new guid> is created once; later calls see
            ' m_strAssemblyPath set and reuse it.
            m_strAssemblyPath = Path.Combine(Path.GetTempPath(), "MFD")
            m_strAssemblyPath = Path.Combine(m_strAssemblyPath, "MFDS_" + System.Guid.NewGuid.ToString())

            ' Make sure the cache folders exist.
            Try
                System.IO.Directory.CreateDirectory(m_strAssemblyPath)
            Catch ex As System.Exception
                Globals.LogLine(ex.Message)
                Exit Sub
            End Try
            SetupActiproCache()
        End If

        ' Keys are simple assembly names, and the first assembly seen for a name wins. Normally
        ' loaded assemblies are enumerated before reflection-only ones, so they take precedence.
        ' An assembly that throws while being read is skipped.
        Dim hshLoadedAssemblies As Hashtable = New Hashtable()
        For Each asm As Assembly In System.AppDomain.CurrentDomain.GetAssemblies()
            Try
                If Not hshLoadedAssemblies.Contains(asm.GetName().Name) Then
                    hshLoadedAssemblies.Add(asm.GetName().Name, asm)
                End If
            Catch ex As System.Exception
            End Try

        Next

        For Each asm As Assembly In System.AppDomain.CurrentDomain.ReflectionOnlyGetAssemblies()
            Try
                If Not hshLoadedAssemblies.Contains(asm.GetName().Name) Then
                    hshLoadedAssemblies.Add(asm.GetName().Name, asm)
                End If
            Catch ex As System.Exception
            End Try

        Next

        ' Repainting of the list stays suspended until EndUpdate near the end of this method.
        lstViewReferences.BeginUpdate()
        lstViewReferences.Items.Clear()

        Dim aryAssemblies As New ArrayList
        Dim i As Integer

        ' The later ReflectionOnlyLoadFrom calls that use bare file names resolve against this
        ' current directory.
        System.IO.Directory.SetCurrentDirectory(m_strAppPath)

        ' need to create an appdomain here or the added references won't work or display properly on redesign
        If Not m_engine Is Nothing Then
            m_engine.UnloadAppDomain()
            m_engine.Release()
        End If


        ' First pass: a reference flagged UpdateFromFullPath has its embedded bytes written over
        ' the session copy. Its DLL bytes must not be Nothing here. On failure a message box is
        ' shown, the exception is logged and the loop continues.
        For Each xref As MFScriptReference In m_xScript.References

            Try
                ' Only write newer versions of files to disk.  In the event an older file
                ' is embedded in the form, we do not want to overwrite the new age file 
                ' by moving the currently used file out of the way and replacing it
                If xref.UpdateFromFullPath = True Then
                    Globals.LogLine("Latest version of " + xref.AssemblyName + " will be used.")
                    Dim strTargetPath As String = GetAssemblyFilePath(xref.DLLName)
                    If System.IO.File.Exists(strTargetPath) Then
                        Dim FileInUse As String
                        ' The old file gets the current tick count appended as a suffix, for
                        ' example "Foo.dll" becomes "Foo.dll12345". That new name is recorded in
                        ' m_strTempPath.
                        FileInUse = strTargetPath + DateTime.Now.Ticks.ToString()
                        ' This file is locked and it must be replaced.
                        ' The system does not allow itself to lock a file with
                        ' another name.  Therefore, we must move the locked file
                        ' one time.
                        xref.m_strTempPath = FileInUse
                        File.Move(strTargetPath, FileInUse)
                    End If
                    Using FileStrm As FileStream = New FileStream(strTargetPath, FileMode.Create, FileAccess.Write)
                        FileStrm.Write(xref.DLL, 0, xref.DLL.Length)
                        FileStrm.Close()
                    End Using
                End If
            Catch ex As System.Exception
                Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_Update_Reference"), xref.DLLName, ex.Message), MsgBoxStyle.Exclamation)
                Globals.Logger.LogException(ex)
            End Try

        Next
        ' The class name is "FormBehavior_" plus the form ID; for example, ID "42" gives
        ' "FormBehavior_42".
        m_engine = New ScriptEngine("VB", True)

        m_engine.cAssemblyNamespace = ""
        m_engine.cClassName = "FormBehavior_" + Me.m_xform.FormID
        m_engine.CreateAppDomain("MFD", Me.m_xform.Name, m_strAppPath, m_strAssemblyPath, Me.m_xform.Script.PrivateBinPath)

        ' The component assembly chosen here depends on the script's WindowsMobile property, while
        ' the rest of the method branches on _bMobile.
        If m_xScript.WindowsMobile = True Then
            Try
                m_engine.AddAssembly(m_strAppPath + "\TalroVel.MiForms.MiFormsComponentWM.dll")

                dotNetProjectResolver.AddExternalReference(m_strAppPath + "\TalroVel.MiForms.MiFormsComponentWM.dll")
            Catch ex As System.Exception
                Globals.Logger.LogException(ex)
            End Try
        Else
            Try
                m_engine.AddAssembly(m_strAppPath + "\TalroVel.MiForms.MiFormsComponent.dll")

                Dim RefCache As String

                RefCache = Path.Combine(m_strAssemblyPath, "Cache")

                ' It is loaded reflection-only so ResolveCache can read its FullName and Location.
                Dim asm As Assembly = Assembly.ReflectionOnlyLoadFrom(Path.Combine(m_strAppPath, "TalroVel.MiForms.MiFormsComponent.dll"))
                ResolveCache(asm)
                dotNetProjectResolver.AddExternalReference(m_strAppPath + "\TalroVel.MiForms.MiFormsComponent.dll")

                m_engine.AddAssembly(m_strAppPath + "\TalroVel.MiApp.Server.ServerInterface.dll")
                RefCache = Path.Combine(m_strAssemblyPath, "Cache")

                asm = Assembly.ReflectionOnlyLoadFrom(Path.Combine(m_strAppPath, "TalroVel.MiApp.Server.ServerInterface.dll"))
                ResolveCache(asm)
                dotNetProjectResolver.AddExternalReference(m_strAppPath + "\TalroVel.MiApp.Server.ServerInterface.dll")
            Catch ex As System.Exception
                Globals.Logger.LogException(ex)
            End Try
        End If

        ' The form component assembly is always the first entry in aryAssemblies. An already
        ' loaded copy is reused; otherwise it is loaded by bare file name from the current
        ' directory set earlier.
        If _bMobile = True Then
            If hshLoadedAssemblies.Contains("TalroVel.MiForms.MiFormsComponentWM") Then
                aryAssemblies.Add(hshLoadedAssemblies("TalroVel.MiForms.MiFormsComponentWM"))
            Else
                aryAssemblies.Add(System.Reflection.Assembly.ReflectionOnlyLoadFrom("TalroVel.MiForms.MiFormsComponentWM.dll"))
            End If
        Else
            If hshLoadedAssemblies.Contains("TalroVel.MiForms.MiFormsComponent") Then
                aryAssemblies.Add(hshLoadedAssemblies("TalroVel.MiForms.MiFormsComponent"))

            Else
                aryAssemblies.Add(System.Reflection.Assembly.ReflectionOnlyLoadFrom("TalroVel.MiForms.MiFormsComponent.dll"))
            End If
        End If

        'make sure references are in both the private bin and the location of the mffile
        Dim domaininfo As AppDomainSetup = New AppDomainSetup()
        domaininfo.ApplicationBase = m_strAssemblyPath
        Dim strPrivateBinPath As String
        strPrivateBinPath = domaininfo.PrivateBinPath
        domaininfo.PrivateBinPath = strPrivateBinPath + ";" + m_xScript.PrivateBinPath


        Globals.LogLine("Saving reference files to disk.")
        ' first write out all references to disk if embedded 
        For Each xref As MFScriptReference In m_xScript.References

            Dim asm As Assembly = Nothing

            ' Second pass: each embedded reference (non-empty DLLName and non-Nothing DLL) is
            ' written to the session folder. Any existing file is first renamed with a tick
            ' suffix, so OpenOrCreate always starts a new file. A failure is logged and listed
            ' with its error, and the reference still goes through the third pass.
            If xref.DLLName <> "" AndAlso Not xref.DLL Is Nothing Then

                Dim strAssemblyPath As String = String.Empty

                If _bMobile = True Then
                    Try
                        Globals.LogLine("Saving reference to " + xref.AssemblyName + " for WM")
                        strAssemblyPath = GetAssemblyFilePath(xref.DLLName)

                        xref.FullPath = strAssemblyPath
                        If System.IO.File.Exists(strAssemblyPath) Then
                            System.IO.File.Move(strAssemblyPath, strAssemblyPath + DateTime.Now.Ticks.ToString())
                        End If

                        Using fs As New FileStream(strAssemblyPath, FileMode.OpenOrCreate, FileAccess.Write)

                            Globals.LogLine("Writing " + xref.AssemblyName + " to " + strAssemblyPath)
                            fs.Write(xref.DLL, 0, xref.DLL.Length)
                            fs.Close()
                        End Using

                    Catch ex As System.Exception
                        Globals.LogLine("Could not write " + xref.AssemblyName + " to disk, " + strAssemblyPath + ". Details: " + GetInnerExceptionMessage(ex))
                        AddNewListViewReferenceItem(lstViewReferences, xref, "Could not write " + xref.AssemblyName + " to disk, " + strAssemblyPath + ". Details: " + GetInnerExceptionMessage(ex))
                    End Try
                Else
                    Try
                        Globals.LogLine("Loading reference to " + xref.AssemblyName)
                        strAssemblyPath = GetAssemblyFilePath(xref.DLLName)
                        If System.IO.File.Exists(strAssemblyPath) Then
                            System.IO.File.Move(strAssemblyPath, strAssemblyPath + DateTime.Now.Ticks.ToString())
                        End If

                        Using fs As New FileStream(strAssemblyPath, FileMode.OpenOrCreate, FileAccess.Write)

                            Globals.LogLine("Writing " + xref.AssemblyName + " to " + strAssemblyPath)
                            fs.Write(xref.DLL, 0, xref.DLL.Length)
                            fs.Close()
                        End Using

                    Catch ex As System.Exception
                        Globals.LogLine("Could not write " + xref.AssemblyName + " to disk, " + strAssemblyPath + ". Details: " + GetInnerExceptionMessage(ex))
                        AddNewListViewReferenceItem(lstViewReferences, xref, "Could not write " + xref.AssemblyName + " to disk, " + strAssemblyPath + ". Details: " + GetInnerExceptionMessage(ex))
                    End Try
                End If
            End If
        Next

        Globals.LogLine("Loading reference files.")
        ' Third pass: each reference with a DLLName is registered. There are four paths: not
        ' embedded or embedded, each split by _bMobile.
        For Each xref As MFScriptReference In m_xScript.References


            Dim asm As Assembly = Nothing

            If xref.DLLName <> "" Then
                ' If the reference is not embedded or we already wrote it to disk then add it to the list
                If xref.DLL Is Nothing Then
                    If _bMobile = True Then
                        Try

                            Globals.LogLine("Loading non-embedded reference to " + xref.AssemblyName + " for WM")

                            Dim strAssemblyPath As String

                            ' The ${WM_SYSTEM_DIR} token is replaced with the engine's system
                            ' folder. Otherwise the file is searched for with bWM True, which
                            ' skips the GAC folders.
                            If xref.DLLName.Contains("${WM_SYSTEM_DIR}") Then
                                strAssemblyPath = xref.DLLName.Replace("${WM_SYSTEM_DIR}", ScriptEngine.GetWMSystemDir())
                            Else
                                strAssemblyPath = FindAssemblyFile(xref, True)
                            End If

                            m_engine.AddAssembly(strAssemblyPath)

                            ' mscorlib gets its own resolver call; the name is compared in lower
                            ' case, so "MsCorLib" also matches.
                            If xref.AssemblyName.ToLower = "mscorlib" Then
                                dotNetProjectResolver.AddExternalReferenceForMSCorLib()
                            Else
                                dotNetProjectResolver.AddExternalReference(strAssemblyPath)
                            End If


                            xref.FullPath = strAssemblyPath

                            AddNewListViewReferenceItem(lstViewReferences, xref, String.Empty)
                        Catch ex As System.Exception
                            AddNewListViewReferenceItem(lstViewReferences, xref, GetInnerExceptionMessage(ex))
                        End Try
                    Else
                        Try

                            Globals.LogLine("Loading non-embedded reference to " + xref.AssemblyName + ".")

                            Dim strAssemblyPath As String = String.Empty

                            ' An empty FullPath is treated as an installed system assembly: the
                            ' engine gets the bare DLLName and the resolver is given the assembly
                            ' name.
                            If String.IsNullOrEmpty(xref.FullPath) = True Then
                                Globals.LogLine("Loading non-embedded reference to " + xref.AssemblyName + " from the GAC.")
                                m_engine.AddAssembly(xref.DLLName)
                                asm = GetAssembly(xref.AssemblyName, xref.FullPath, hshLoadedAssemblies)
                                dotNetProjectResolver.AddExternalReferenceForSystemAssembly(xref.AssemblyName)
                            Else
                                strAssemblyPath = FindAssemblyFile(xref, False)
                                If String.IsNullOrEmpty(strAssemblyPath) = False Then
                                    Globals.LogLine("Loading non-embedded reference to " + xref.AssemblyName + " from " + strAssemblyPath)

                                    m_engine.AddAssembly(strAssemblyPath)


                                    asm = GetAssembly(xref.AssemblyName, strAssemblyPath, hshLoadedAssemblies)
                                    dotNetProjectResolver.AddExternalReference(DirectCast(asm, Assembly))

                                Else
                                    Globals.LogLine("Could not find assembly file for non-embedded reference " + xref.AssemblyName)
                                End If
                            End If

                            ' Only on this path is a found assembly given ResolveCache and added
                            ' to aryAssemblies, and duplicates are filtered out. If no assembly is
                            ' found, the list item reports "Could not find".
                            If Not asm Is Nothing Then
                                AddNewListViewReferenceItem(lstViewReferences, asm, xref, String.Empty)
                                ResolveCache(asm)
                                If aryAssemblies.Contains(asm) = False Then
                                    aryAssemblies.Add(asm)
                                End If
                            Else
                                AddNewListViewReferenceItem(lstViewReferences, xref, "Could not find " + xref.DLLName)
                            End If
                        Catch ex As System.Exception
                            AddNewListViewReferenceItem(lstViewReferences, xref, GetInnerExceptionMessage(ex))
                        End Try
                    End If
                Else
                    ' Embedded references were written to the session folder in the second pass,
                    ' so their path there is recomputed rather than searched for.
                    Dim strAssemblyPath As String = String.Empty

                    If _bMobile = True Then
                        Try
                            Globals.LogLine("Loading reference to " + xref.AssemblyName + " for WM")
                            strAssemblyPath = GetAssemblyFilePath(xref.DLLName)
                            xref.FullPath = strAssemblyPath
                            dotNetProjectResolver.AddExternalReference(strAssemblyPath)

                            m_engine.AddAssembly(strAssemblyPath)

                            AddNewListViewReferenceItem(lstViewReferences, xref, String.Empty)
                        Catch ex As System.Exception
                            AddNewListViewReferenceItem(lstViewReferences, xref, GetInnerExceptionMessage(ex))
                        End Try
                    Else
                        Try
                            Globals.LogLine("Loading reference to " + xref.AssemblyName)
                            strAssemblyPath = GetAssemblyFilePath(xref.DLLName)
                            asm = GetAssembly(xref.AssemblyName, strAssemblyPath, hshLoadedAssemblies)
                            dotNetProjectResolver.AddExternalReference(strAssemblyPath)
                            ' Maps the reference name to the loaded assembly's full name. The
                            ' table was cleared at the top of the method, so it only holds
                            ' references from this branch.
                            _AssemblyNameHash.Add(xref.AssemblyName, asm.FullName)

                            m_engine.AddAssembly(strAssemblyPath)
                            aryAssemblies.Add(DirectCast(asm, System.Reflection.Assembly))
                            AddNewListViewReferenceItem(lstViewReferences, asm, xref, String.Empty)
                            asm = Nothing
                        Catch ex As System.Exception
                            Globals.LogLine("Failed to write to " + strAssemblyPath + ": " + GetInnerExceptionMessage(ex))
                            AddNewListViewReferenceItem(lstViewReferences, xref, GetInnerExceptionMessage(ex))
                        End Try
                    End If
                End If
            End If
        Next

        ' For n collected assemblies this gives indices 0 to n-1. Index 0 always holds the
        ' component assembly added earlier.
        ReDim m_aryAssemblies(aryAssemblies.Count - 1)

        For i = 0 To aryAssemblies.Count - 1
            Dim asm As Assembly = DirectCast(aryAssemblies(i), Assembly)
            Globals.LogLine("adding " + asm.GetName().Name + " to intellisense list")
            m_aryAssemblies(i) = DirectCast(aryAssemblies(i), System.Reflection.Assembly)
        Next

        lstViewReferences.EndUpdate()

        ' With the default of True, the script is compiled against the refreshed references.
        If doScriptCompile Then
            CompileScript(True)
        End If
    End Sub
    ''' <summary>
    ''' Joins the session folder and a file name, then requires the fully resolved path to start
    ''' with the session folder plus a separator, ignoring case; otherwise it throws IOException.
    ''' Example: with folder "C:\t\S", "a.dll" passes. "..\x.dll" resolves to "C:\t\x.dll" and
    ''' throws. The trailing separator stops "C:\t\S2\a.dll" from passing. The unnormalized joined
    ''' path is returned.
    ''' </summary>
    Private Function GetAssemblyFilePath(dllName As String) As String
        Dim strPath As String = m_strAssemblyPath + "\" + dllName
        Dim strBase As String = Path.GetFullPath(m_strAssemblyPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
        If Not Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Reference file name " + dllName + " is not inside " + m_strAssemblyPath + ".")
        End If
        Return strPath
    End Function

    ''' <summary>
    ''' Joins the messages of the exception and each inner exception with "; ", recursing down the
    ''' chain. Example: outer "A" with inner "B" gives "A; B".
    ''' </summary>
    Private Function GetInnerExceptionMessage(ByRef Exc As System.Exception) As String
        Dim ExceptionMessage As String = String.Empty

        ExceptionMessage = Exc.Message

        If Exc.InnerException Is Nothing = False Then
            ExceptionMessage = ExceptionMessage & "; " & GetInnerExceptionMessage(Exc.InnerException)
        End If
        Return ExceptionMessage
    End Function

    ''' <summary>
    ''' Search order: the stored FullPath, then the application folder, then the application folder
    ''' combined with PrivateBinPath, then (desktop only) the name and version subfolders of the
    ''' GAC, GAC_MSIL and GAC_32 roots. The
    ''' first existing file wins. Returns an empty string when none exists.
    ''' </summary>
    Private Function FindAssemblyFile(xref As MFScriptReference, bWM As Boolean) As String


        Dim strAssemblyPath As String = String.Empty

        ' File.Exists returns False for a Nothing or empty path, so a reference without a stored
        ' FullPath falls through to the folder searches.
        If File.Exists(xref.FullPath) Then
            Return xref.FullPath
        Else

            Dim strFile As String = xref.DLLName


            strAssemblyPath = Path.Combine(m_strAppPath, strFile)


            If File.Exists(strAssemblyPath) Then
                Return strAssemblyPath
            Else
                ' Path.Combine returns PrivateBinPath unchanged when it is absolute, so either a
                ' relative or an absolute private bin path works here.
                strAssemblyPath = Path.Combine(m_strAppPath, m_xScript.PrivateBinPath)
                strAssemblyPath = Path.Combine(strAssemblyPath, strFile)
                If File.Exists(strAssemblyPath) Then
                    Return strAssemblyPath
                Else

                    If bWM = False Then
                        ' The GAC roots are reached from the system folder's parent, which is the
                        ' Windows folder's assembly directory.
                        strAssemblyPath = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC"
                        strAssemblyPath = FindInGacRoot(strAssemblyPath, strFile)
                        ' FindInGacRoot returns an empty string on a miss, and File.Exists("") is
                        ' False, so the search goes on to the next root.
                        If File.Exists(strAssemblyPath) Then
                            Return strAssemblyPath
                        End If

                        strAssemblyPath = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC_MSIL"
                        strAssemblyPath = FindInGacRoot(strAssemblyPath, strFile)
                        If File.Exists(strAssemblyPath) Then
                            Return strAssemblyPath
                        End If

                        strAssemblyPath = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\..\assembly\GAC_32"
                        strAssemblyPath = FindInGacRoot(strAssemblyPath, strFile)
                        If File.Exists(strAssemblyPath) Then
                            Return strAssemblyPath
                        End If
                    End If

                    Return String.Empty
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks for a subfolder named after the file without its extension, for example "Foo.dll"
    ''' looks in &lt;root&gt;\Foo. It searches all nested version folders for that exact file name
    ''' and returns the first hit in GetFiles order, which is not necessarily the highest version.
    ''' It returns an empty string when nothing is found.
    ''' </summary>
    Private Function FindInGacRoot(strRoot As String, strFile As String) As String
        Dim strDir As String = Path.Combine(strRoot, Path.GetFileNameWithoutExtension(strFile))
        If Directory.Exists(strDir) Then
            Dim aryFiles As String() = Directory.GetFiles(strDir, strFile, SearchOption.AllDirectories)
            If aryFiles.Length > 0 Then
                Return aryFiles(0)
            End If
        End If
        Return String.Empty
    End Function


End Class
