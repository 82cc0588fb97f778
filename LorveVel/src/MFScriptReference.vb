' Describes an assembly reference kept with a project: its names, its DLL bytes, and whether it
' should be refreshed from a file on disk. ReadDLL loads the bytes, and UpdateFromFullPath calls
' ReadDLL on FullPath, asking the user for a new file when that fails. WriteXML emits the names
' and bytes as a REFERENCE element.
Imports System.IO
Imports System.Xml

<Serializable()> _
Public Class MFScriptReference
    Dim m_strAssemblyName As String = ""
    Dim m_strDLLName As String = ""
    Dim _strFullPath As String = ""
    Dim m_baDLL() As Byte
    ''' <summary>
    ''' When True, UpdateFromFullPath rereads the DLL from FullPath; declining its prompt turns this
    ''' off.
    ''' </summary>
    Dim m_bAutoUpdate As Boolean = False
    Dim m_strFullPath As String = ""
    Public m_strTempPath As String = ""

    Public Property AssemblyName() As String
        Get
            Return m_strAssemblyName
        End Get
        Set(ByVal Value As String)
            m_strAssemblyName = Value
        End Set
    End Property

    Public Property DLLName() As String
        Get
            Return m_strDLLName
        End Get
        Set(ByVal Value As String)
            m_strDLLName = Value
        End Set
    End Property

    Public Property DLL() As Byte()
        Get
            Return m_baDLL
        End Get
        Set(ByVal Value As Byte())
            m_baDLL = Value
        End Set
    End Property

    Public Property AutoUpdate() As Boolean
        Get
            Return m_bAutoUpdate
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoUpdate = Value
        End Set
    End Property

    Public Property FullPath() As String
        Get
            Return m_strFullPath
        End Get
        Set(ByVal Value As String)
            m_strFullPath = Value
        End Set
    End Property

    ''' <summary>
    ''' The DLL bytes go out as Base64 text content after the two attributes; AutoUpdate and
    ''' FullPath are not written.
    ''' </summary>
    Public Sub WriteXML(ByVal xfile As XmlTextWriter)
        xfile.WriteStartElement("REFERENCE")
        xfile.WriteAttributeString("ASSEMBLY_NAME", m_strAssemblyName)
        xfile.WriteAttributeString("DLL_NAME", m_strDLLName)
        If Not m_baDLL Is Nothing Then
            xfile.WriteBase64(m_baDLL, 0, m_baDLL.Length)
        End If
        xfile.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Any exception from opening or reading is logged and reported as False; the buffer is resized
    ''' before the read, so a read failure leaves the resized array.
    ''' </summary>
    Public Function ReadDLL(ByVal strFilename As String) As Boolean
        Try
            Using f As New FileStream(strFilename, FileMode.Open, FileAccess.Read)
                Dim iSize As Integer = f.Length
                ReDim m_baDLL(iSize - 1)
                f.Read(m_baDLL, 0, iSize)
            End Using
        Catch ex As Exception
            LogLine(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' With AutoUpdate off, nothing runs and the function returns False, its default value.
    ''' </summary>
    Public Function UpdateFromFullPath() As Boolean
        If AutoUpdate = True Then
            Dim bFound As Boolean = False
            If FullPath <> "" Then
                If IO.File.Exists(FullPath) Then
                    If ReadDLL(FullPath) Then
                        bFound = True
                        Return True
                    End If
                End If
            End If
            If bFound = False Then
                ' Yes opens a file picker; No disables auto-update and clears the path, so later
                ' calls do nothing.
                If MFDMsgBox(String.Format(rm.GetString("Err_ReferenceUpdate"), m_strAssemblyName), MsgBoxStyle.YesNo Or _
                              MsgBoxStyle.Question, rm.GetString("Err_CouldNotUpdateReference")) = MsgBoxResult.Yes Then
                    Dim xopen As New OpenFileDialog
                    xopen.Filter = rm.GetString("assembly_files")
                    xopen.RestoreDirectory = True
                    Dim strOpendir As String = RegMgr.ReadDir("OpenAssembly")
                    If strOpendir <> "" Then
                        xopen.InitialDirectory = strOpendir
                    End If
                    If xopen.ShowDialog() = DialogResult.OK Then
                        RegMgr.WriteDir("OpenAssembly", xopen.FileName)
                        FullPath = xopen.FileName
                        ' Recursing rechecks the chosen file, so an unreadable pick brings the
                        ' prompt back until a file reads, the user declines, or the picker is
                        ' cancelled.
                        Return UpdateFromFullPath()
                    End If
                Else
                    AutoUpdate = False
                    FullPath = ""
                End If
            End If
            ' Reached after No or a cancelled picker; only No changes AutoUpdate and FullPath.
            Return False
        End If
    End Function
End Class
