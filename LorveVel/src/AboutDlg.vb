' Shows an about dialog describing the product and its license, and lets the user copy those
' details or load a replacement license file. A caller assigns the License property before the
' form loads, and the Load handler then fills the labels from that license, the runtime
' environment and branded resources. The copy handler builds a plain-text report mostly from those
' label texts, so it relies on the load step having run first. The update handler reads and
' validates a chosen XML license, copies it into the default license folder and refreshes the
' labels from it.
Imports TalroVel.MiForms
Public Class AboutDlg
    Inherits System.Windows.Forms.Form

    Private _xLicense As License

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be set before the form loads, because PopulateLicenseFields reads _xLicense with no
    ''' null check.
    ''' </summary>
    Public WriteOnly Property License() As License
        Set(ByVal Value As License)
            _xLicense = Value
        End Set
    End Property

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub AboutDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateLicenseFields()
    End Sub

    Private Sub PopulateLicenseFields()
        Dim s As String = ""

        Me.Text = rm.GetString("About") & " " & rm.GetBrandedString("ProductName")

        s = _xLicense.Signature
        ' Puts a dash after every full group of four characters, so "abcdefgh" becomes
        ' "abcd-efgh-" and the next step trims it to "abcd-efgh". A ten-character "abcdefghij"
        ' gives "abcd-efgh-ij", which has no trailing dash to trim.
        s = System.Text.RegularExpressions.Regex.Replace(s, "(....)", "$1-")
        ' Strip off the last "-" from the signature
        s = System.Text.RegularExpressions.Regex.Replace(s, "-$", "")
        lbLicense.Text = s.ToUpper

        lbCopyright.Text = String.Format(rm.GetBrandedString("Copyright"), DateTime.Now.ToString("yyyy"))

        s = System.Windows.Forms.Application.ProductVersion.ToString & " - "
        ' A FeatureLevel matching none of these cases leaves the text as just the version followed
        ' by " - ".
        Select Case FeatureLevel
            Case LicenseLevel.Basic
                s = s & rm.GetString("Basic")
            Case LicenseLevel.Department
                s = s & rm.GetString("Department")
            Case LicenseLevel.Enterprise
                s = s & rm.GetString("Enterprise")
            Case LicenseLevel.Professional
                s = s & rm.GetString("Professional")
        End Select

        lbVersion.Text = s
        lbNumSeats.Text = _xLicense.Seats.ToString

        With _xLicense
            ' Labels treat a single ampersand as a mnemonic marker, so each one is doubled to
            ' display literally.
            lbLicensee.Text = .Licensee.Replace("&", "&&")
            ' Print on Demand
            If .GetApplicationParameter("POD") = "1" Then
                lblPOD.Text = rm.GetString("Yes")
            Else
                lblPOD.Text = rm.GetString("No")
            End If
        End With

        ' Only an expiring license has a meaningful Expiration date; otherwise a localized "never"
        ' text is shown.
        If _xLicense.Expires Then
            lblExpires.Text = _xLicense.Expiration.ToShortDateString
        Else
            lblExpires.Text = rm.GetString("Never_Expires")
        End If

        lbOS.Text = System.Environment.OSVersion.ToString
        lbCLR.Text = System.Environment.Version.ToString

        PictureBox1.Image = rm.GetBrandedBitmap("product_logo.png")
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim s As String
        s = _xLicense.Signature
        s = System.Text.RegularExpressions.Regex.Replace(s, "(....)", "$1-")
        ' Strip off the last "-" from the signature
        s = System.Text.RegularExpressions.Regex.Replace(s, "-$", "")

        s = ""
        Dim productVersion As String = System.Windows.Forms.Application.ProductVersion.ToString & " - "
        Select Case FeatureLevel
            Case LicenseLevel.Basic
                productVersion = productVersion & rm.GetString("Basic")
            Case LicenseLevel.Department
                productVersion = productVersion & rm.GetString("Department")
            Case LicenseLevel.Enterprise
                productVersion = productVersion & rm.GetString("Enterprise")
            Case LicenseLevel.Professional
                productVersion = productVersion & rm.GetString("Professional")
        End Select
        ' The report starts with the product name and the version/level string, built the same way
        ' as in PopulateLicenseFields.
        s = s & rm.GetBrandedString("ProductName") & " Version: " & productVersion & vbCrLf

        s = s & "OS Version:                " & System.Environment.OSVersion.ToString & vbCrLf
        s = s & "CLR Version:               " & System.Environment.Version.ToString & vbCrLf

        ' These values come from the labels rather than the license, so the copy reflects whatever
        ' was last shown.
        s = s & "License:                   " & lbLicense.Text & vbCrLf
        s = s & "Licensee:                  " & lbLicensee.Text & vbCrLf
        s = s & "Number of Seats:           " & lbNumSeats.Text & vbCrLf
        s = s & "Print on Demand:           " & lblPOD.Text & vbCrLf
        s = s & "Expires:                   " & lblExpires.Text & vbCrLf
        s = s & "Demo:                      " & _xLicense.Demo.ToString & vbCrLf

        Dim dataObject As New DataObject
        dataObject.SetData(s)
        SafeSetClipboardObject(dataObject, True, 5)
    End Sub

    Private Sub btnUpdateLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLicense.Click
        ' Get file name to open
        OpenFileDialog1.Filter = rm.GetString("License_Files") & " (*.xml)|*.xml"
        ' Cancelling the dialog leaves the current license untouched.
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Open the file and read it in
            Dim filetoread As System.IO.TextReader = System.IO.File.OpenText(OpenFileDialog1.FileName)
            Dim lic As String = filetoread.ReadToEnd
            filetoread.Close()

            Dim l As New License(lic)
            l.ValidateLicense()
            If l.Valid Then
                Dim copyLicense As Boolean = True
                ' Check expiration date
                If l.Expires And (l.Expiration < _xLicense.Expiration) Then
                    If MsgBox(rm.GetString("License_Expires_Sooner_Message"), MsgBoxStyle.YesNo, rm.GetString("License_Expires_Sooner")) = MsgBoxResult.No Then
                        copyLicense = False
                    End If
                End If
                If copyLicense Then
                    ' Check path of new license against DefaultLicensePath
                    Dim newPath As String = TalroVel.MiForms.License.DefaultLicensePath
                    newPath = System.IO.Path.Combine(newPath, System.IO.Path.GetFileName(OpenFileDialog1.FileName))
                    ' The case-insensitive match means a file picked from the default license
                    ' folder itself is neither copied nor applied, and the labels keep showing the
                    ' old license.
                    If String.Compare(OpenFileDialog1.FileName, newPath, True) <> 0 Then
                        ' File is not in the DefaultLicensePath so copy it
                        System.IO.File.Copy(OpenFileDialog1.FileName, newPath, True)
                        ' Replace the current license with this one
                        _License = l
                        _xLicense = l
                        ' Refreshes the labels so a later copy reports the newly applied license.
                        PopulateLicenseFields()
                    End If
                End If
            Else
                ' Invalid license
                MsgBox(rm.GetString("License_Invalid_Message"), MsgBoxStyle.Critical, rm.GetString("License_Invalid"))
            End If

        End If
    End Sub


End Class
