' Stand-in for the outside library TalroVel.MiForms, which can't be had here.
Imports System.Globalization
Imports System.IO

Namespace TalroVel.MiForms

    Public Enum LicenseLevel
        Standard
        Lite
        FieldEntry
        Viewer
        Basic
        Professional
        Enterprise
        Department
        Express
        Business
        DesignerOnly
        Admin
    End Enum

    Public Enum DescriptionDisplay
        Above = 0
        Below = 1
    End Enum

    Public Enum CaptionDisplay
        Display = 0
        Hide = 1
    End Enum

    ' The licence check: without the vendor's signing key no licence can be verified, so none is
    ' ever valid and every detail answers as for no licence.
    Public Class License
        Private ReadOnly _xml As String

        Public Sub New()
        End Sub

        Public Sub New(xml As String)
            _xml = xml
        End Sub

        ' The folder a licence file would be kept in.
        Public Shared ReadOnly Property DefaultLicensePath As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TalroVel", "MiForms")
            End Get
        End Property

        Public Function GetLicenseFromPath(path As String, product As String, version As String) As Boolean
            Return False
        End Function

        Public Function GetLicenseFromRegistry(product As String) As Boolean
            Return False
        End Function

        Public Sub ValidateLicense()
        End Sub

        Public ReadOnly Property Valid As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property Demo As Boolean
        Public ReadOnly Property Expires As Boolean
        Public ReadOnly Property InGracePeriod As Boolean
        Public ReadOnly Property DaysRemaining As Integer
        Public ReadOnly Property Seats As Integer
        Public ReadOnly Property Expiration As Date
        Public ReadOnly Property Signature As String = ""
        Public ReadOnly Property Licensee As String = ""

        Public Function GetApplicationParameter(name As String) As String
            Return ""
        End Function
    End Class

    ' Number formatting that always uses the invariant culture ("." as decimal symbol).
    Public NotInheritable Class Culture
        Public Shared Function SingleToString(value As Single, format As String) As String
            Return value.ToString(format, CultureInfo.InvariantCulture)
        End Function

        Public Shared Function ConvertToDouble(text As String) As Double
            Return Double.Parse(text, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace

Namespace TalroVel.MiForms.Storage

    ' Appends time-stamped lines to a log file.
    Public Class Logger
        Private ReadOnly _path As String

        Public Sub New(path As String)
            _path = path
        End Sub

        Public Sub LogMessage(message As String)
            SyncLock Me
                Dim dir As String = Path.GetDirectoryName(_path)
                If dir <> "" Then Directory.CreateDirectory(dir)
                File.AppendAllText(_path, Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "  " & message & Environment.NewLine)
            End SyncLock
        End Sub

        Public Sub LogException(ex As Exception)
            LogMessage(ex.GetType().FullName & ": " & ex.Message & Environment.NewLine & ex.StackTrace)
        End Sub
    End Class

End Namespace
