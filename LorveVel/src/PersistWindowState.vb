Imports Microsoft.Win32

''' <summary>
''' Keeps a form's size, position and window state under HKCU\RegistryPath: read on the form's
''' Load, written when it closes.
''' </summary>
Public Class PersistWindowState
    Private m_parent As Form

    Public Property RegistryPath As String

    Public Property Parent As Form
        Get
            Return m_parent
        End Get
        Set(value As Form)
            ' Assigning a form hooks its Load and FormClosing; RegistryPath must be set before
            ' Load fires, since both handlers exit while it is empty.
            m_parent = value
            AddHandler m_parent.Load, AddressOf Parent_Load
            AddHandler m_parent.FormClosing, AddressOf Parent_FormClosing
        End Set
    End Property

    Private Sub Parent_Load(sender As Object, e As EventArgs)
        If String.IsNullOrEmpty(RegistryPath) Then Exit Sub
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
            ' With no saved Width, as on a first run, the form keeps its own layout.
            If key Is Nothing OrElse key.GetValue("Width") Is Nothing Then Exit Sub
            Dim bounds As New Rectangle(CInt(key.GetValue("Left")), CInt(key.GetValue("Top")), CInt(key.GetValue("Width")), CInt(key.GetValue("Height")))
            ' A saved rectangle that is no longer on any screen is ignored.
            If Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(bounds)) Then
                ' Manual start position makes the form use the assigned Bounds location rather
                ' than placing itself.
                m_parent.StartPosition = FormStartPosition.Manual
                m_parent.Bounds = bounds
            End If
            ' Maximized is restored even if the rectangle was rejected; the default 0 is
            ' FormWindowState.Normal.
            If CInt(key.GetValue("WindowState", 0)) = FormWindowState.Maximized Then m_parent.WindowState = FormWindowState.Maximized
        End Using
    End Sub

    Private Sub Parent_FormClosing(sender As Object, e As FormClosingEventArgs)
        If String.IsNullOrEmpty(RegistryPath) Then Exit Sub
        ' Bounds of a minimized or maximized window is not its normal size, so RestoreBounds is
        ' saved instead.
        Dim bounds As Rectangle = If(m_parent.WindowState = FormWindowState.Normal, m_parent.Bounds, m_parent.RestoreBounds)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
            key.SetValue("Left", bounds.Left)
            key.SetValue("Top", bounds.Top)
            key.SetValue("Width", bounds.Width)
            key.SetValue("Height", bounds.Height)
            ' A minimized window is stored as Normal, so it never reopens minimized.
            key.SetValue("WindowState", If(m_parent.WindowState = FormWindowState.Maximized, CInt(FormWindowState.Maximized), CInt(FormWindowState.Normal)))
        End Using
    End Sub
End Class
