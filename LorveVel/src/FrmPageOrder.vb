' Lets the user reorder a form's pages in a list box and writes the new order back to the form
' view when OK is pressed. Load builds three hashtables keyed by each page's display text, mapping
' to the page, its PDControls entry and its m_shapeToControl entry at the same index. Up and Down
' move only list text, and the selection handler enables them so an unlocked page never passes a
' locked one. FormView must be set before the form loads.
Imports TalroVel.ElroVel

Public Class FrmPageOrder
#Region "Member Variables"
    Private _FormView As FormView
    ''' <summary>
    ''' Display text to page; Hashtable.Add throws on a duplicate key, so the display texts of the
    ''' pages must be distinct.
    ''' </summary>
    Private _PageHash As Hashtable = New Hashtable
    ''' <summary>
    ''' Display text to the PDControls value at the page's original index, filled only for pages
    ''' that had one.
    ''' </summary>
    Private _PolarHash As Hashtable = New Hashtable
    Private _MapHash As Hashtable = New Hashtable
#End Region
#Region "Properties"
    Property FormView() As FormView
        Get
            Return _FormView
        End Get
        Set(ByVal Value As FormView)
            _FormView = Value
        End Set
    End Property

#End Region
    Private Sub FrmPageOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbPages.BeginUpdate()
        Dim x As Integer = 0
        Dim pg As MFFormPage
        Dim s As String
        For Each pg In _FormView.Form.Pages
            s = pg.Name
            ' The " - locked" suffix is added only while the form lock is on, and the other
            ' handlers detect locking solely through this suffix.
            If _FormView.Form.FormLock.IsLocked Then
                If pg.FormLock_LockPageOrder Then
                    s = s & " - locked"
                End If
            End If
            _PageHash.Add(s, pg)
            If _FormView.PDControls.ContainsKey(x) Then
                _PolarHash.Add(s, _FormView.PDControls.Item(x))
                ' Assumes m_shapeToControl has key x whenever PDControls does; Item on a missing
                ' key would store Nothing.
                _MapHash.Add(s, _FormView.m_shapeToControl.Item(x))
            End If
            lbPages.Items.Add(s)
            x = x + 1
        Next pg
        lbPages.EndUpdate()
    End Sub
    Private Sub lbPages_SelectedIndexChanged(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles lbPages.SelectedIndexChanged
        btnDown.Enabled = False
        btnUp.Enabled = False
        If lbPages.SelectedIndex = -1 Then
            Exit Sub
        End If

        Dim s As String = CStr(lbPages.Items.Item(lbPages.SelectedIndex))

        ' A locked page gets neither button enabled.
        If Not s.EndsWith(" - locked") Then
            'not trying to mover locked page
            If lbPages.SelectedIndex > 0 Then 'if not first item
                btnUp.Enabled = True
                'check if preceeding page is locked
                If _FormView.Form.FormLock.IsLocked Then
                    ' Example: list "A", "B - locked", "C" with "C" selected (index 2): Up is
                    ' first enabled, then disabled because index 1 ends with " - locked"; Down
                    ' stays off since "C" is last.
                    Dim idx As Integer = lbPages.SelectedIndex - 1
                    Dim t As String = CStr(lbPages.Items.Item(idx))
                    If t.EndsWith(" - locked") Then
                        btnUp.Enabled = False
                    End If
                End If
            End If
            If lbPages.SelectedIndex < lbPages.Items.Count - 1 Then 'if not last item
                btnDown.Enabled = True
                'check if succeeding page is locked
                If _FormView.Form.FormLock.IsLocked Then
                    Dim idx As Integer = lbPages.SelectedIndex + 1
                    Dim t As String = CStr(lbPages.Items.Item(idx))
                    If t.EndsWith(" - locked") Then
                        btnDown.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnDown.Click
        lbPages.BeginUpdate()
        Dim idx As Integer = lbPages.SelectedIndex
        Dim tmp As String
        tmp = CStr(lbPages.SelectedItem)
        ' Remove drops the first matching string, which is the selected one because the texts are
        ' unique.
        lbPages.Items.Remove(tmp)
        lbPages.Items.Insert(idx + 1, tmp)
        lbPages.EndUpdate()
        ' Setting SelectedIndex raises SelectedIndexChanged, which recomputes the Up/Down state
        ' for the new position.
        lbPages.SelectedIndex = idx + 1
    End Sub
    Private Sub btnUp_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnUp.Click
        lbPages.BeginUpdate()
        Dim idx As Integer = lbPages.SelectedIndex
        Dim tmp As String
        tmp = CStr(lbPages.SelectedItem)
        lbPages.Items.Remove(tmp)
        lbPages.Items.Insert(idx - 1, tmp)
        lbPages.EndUpdate()
        lbPages.SelectedIndex = idx - 1
    End Sub
    ''' <summary>
    ''' Pages, PDControls and the views' shape-to-field maps change only here; Cancel leaves the form as it was.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        _FormView.Form.Pages.Clear()
        _FormView.PDControls.Clear()
        _FormView.m_shapeToControl.Clear()
        Dim x As Integer = 0
        Dim pg As MFFormPage
        Dim s As String
        ' x is the new list position, so a page moved from index 2 to 0 has its PDControls and
        ' shape map entries re-added under key 0.
        For Each s In lbPages.Items
            pg = CType(_PageHash.Item(s), MFFormPage)
            _FormView.Form.Pages.Add(pg)
            If _PolarHash.ContainsKey(s) Then
                _FormView.PDControls.Add(x, _PolarHash.Item(s))
                _FormView.m_shapeToControl.Add(x, _MapHash.Item(s))
            End If
            x = x + 1
        Next

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
