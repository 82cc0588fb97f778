''' <summary>
''' Holds a project package as a raw byte array. The constructor fills it from one of two embedded
''' zip resources, chosen by the Windows Mobile flag, and LoadData or the Data property can replace
''' it later. Each load sizes the array to the stream length and reads it in one call. LoadData
''' swallows any exception, so an open that fails leaves the previous bytes in place, while a
''' failure after the resize leaves the newly sized array.
''' </summary>
<Serializable()> _
Public Class MFScriptProject
    Dim m_bData() As Byte

    Public Property Data() As Byte()
        Get
            Data = m_bData
        End Get
        Set(ByVal Value As Byte())
            m_bData = Value
        End Set
    End Property

    Private Sub Initialize(Optional ByVal bWindowsMobile As Boolean = False)
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim s As IO.Stream
        If Not bWindowsMobile Then
            s = asm.GetManifestResourceStream("LorveVel.MFDProject.zip")
        Else
            s = asm.GetManifestResourceStream("LorveVel.MFDProjectWM.zip")
        End If
        ReDim m_bData(s.Length - 1)
        s.Read(m_bData, 0, s.Length)
        s.Close()
    End Sub

    Public Sub New()
        Initialize()
    End Sub

    Public Sub New(ByVal bWindowsMobile As Boolean)
        Initialize(bWindowsMobile)
    End Sub

    Public Sub LoadData(ByVal filename As String)
        Try
            Using f As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
                Dim iSize As Integer = f.Length
                ReDim m_bData(iSize - 1)
                f.Read(m_bData, 0, iSize)
            End Using
        Catch
        End Try
    End Sub

End Class
