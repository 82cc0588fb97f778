' Lets the user reorder a list of MFFormControl objects in a list box. LoadControlList must be
' called first. It shows each control's name, adds a " - locked" suffix to tab-order-locked
' controls, and records each row's position in the loaded list in m_aryControlIdx. The up, down
' and sort actions rearrange the rows and those indices together, so SaveControlList can rebuild
' the caller's list in the displayed order. UpdateButtons re-evaluates which actions are allowed
' after each selection change or move.
Imports AxPOLARDRAW20Lib

Public Class UCTabOrder
    ''' <summary>
    ''' Parallel to the list box rows: entry r is the index, in the list given to LoadControlList,
    ''' of the control shown at row r.
    ''' </summary>
    Dim m_aryControlIdx As New ArrayList
    Dim m_aryFormControls As ArrayList
    Dim _xpd As AxPOLARDraw

    ''' <summary>
    ''' Orders control indices by the top-left corner of each control's bounding box, comparing Y
    ''' first and then X, so rows read top to bottom and left to right.
    ''' </summary>
    Public Class PositionSorter
        Implements IComparer

        Private _xControls As ArrayList
        ''' <summary>
        ''' Bounding-box locations keyed by control, filled once in the constructor so Compare does
        ''' not recompute boxes on every comparison.
        ''' </summary>
        Private _xpositions As New Hashtable

        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xpos As Drawing.Point
            Dim ypos As Drawing.Point
            Dim tempval As Integer

            ' x and y are indices into _xControls, not controls. Example: locations (10,20) and
            ' (5,20) tie on Y, so X decides and the second one sorts first.
            xpos = DirectCast(_xpositions(_xControls(x)), Drawing.Point)
            ypos = DirectCast(_xpositions(_xControls(y)), Drawing.Point)
            tempval = xpos.Y.CompareTo(ypos.Y)

            If tempval = 0 Then
                tempval = xpos.X.CompareTo(ypos.X)

            End If
            Return tempval
        End Function

        Private Sub GetPositions(xpd As AxPOLARDraw)
            Dim xlist As MFFormControl
            Dim br As System.Drawing.Rectangle

            For Each xlist In _xControls
                br = xlist.GetBoundingBox(xpd)
                _xpositions(xlist) = br.Location
            Next
        End Sub

        Public Sub New(xary As ArrayList, xpd As AxPOLARDraw)
            _xControls = xary
            GetPositions(xpd)
        End Sub

    End Class

    Public Sub LoadControlList(ByRef xlist As ArrayList, xpd As AxPOLARDraw)
        Dim xControl As MFFormControl
        Dim i As Integer

        ' The list is kept so that sorting can look controls up later; the indices start as
        ' 0..n-1, and moves and sorts permute them.
        m_aryFormControls = xlist
        _xpd = xpd

        m_aryControlIdx.Clear()
        LBControls.BeginUpdate()
        LBControls.Items.Clear()
        For i = 0 To xlist.Count - 1 Step 1
            xControl = xlist(i)
            ' UpdateButtons recognises locked rows only by this suffix.
            If xControl.FormLock_LockTabOrder Then
                LBControls.Items.Add(xControl.Name + " - locked")
            Else
                LBControls.Items.Add(xControl.Name)
            End If
            m_aryControlIdx.Add(i)
        Next
        LBControls.EndUpdate()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' xlist must hold the controls in the order given to LoadControlList, because the stored
    ''' indices point into that order. Items are gathered in aryTemp first, since refilling xlist in
    ''' place would overwrite entries that are still to be read.
    ''' </summary>
    Public Sub SaveControlList(ByRef xlist As ArrayList)
        Dim aryTemp As New ArrayList
        Dim i As Integer
        Dim tempidx As Integer

        For i = 0 To LBControls.Items.Count - 1 Step 1
            tempidx = m_aryControlIdx(i)
            aryTemp.Add(xlist(tempidx))
        Next
        xlist.Clear()
        For i = 0 To aryTemp.Count - 1 Step 1
            xlist.Add(aryTemp.Item(i))
        Next
    End Sub

    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        Dim xlist As New ArrayList
        Dim xSelIndexes As ListBox.SelectedIndexCollection
        Dim i As Integer
        Dim tempidx As Integer

        xSelIndexes = LBControls.SelectedIndices
        ' SelectedIndices are ascending, so the topmost selected row moves first. With A,B,C,D and
        ' C,D selected, C moves to row 1 and then D to row 2, giving A,C,D,B with the block
        ' intact.
        For i = 0 To xSelIndexes.Count - 1 Step 1
            xlist.Add(xSelIndexes.Item(i))
        Next

        Do While (xlist.Count <> 0)
            ' UpdateButtons keeps the first selection below row 0, so xlist(0) - 1 is never
            ' negative here. The row is deselected first: Mono keeps selected indices where they
            ' are as rows are inserted and removed, so its selection would pass to another row.
            LBControls.SetSelected(xlist(0), False)
            LBControls.Items.Insert(xlist(0) - 1, LBControls.Items.Item(xlist(0)))
            LBControls.SetSelected(xlist(0) - 1, True)
            LBControls.Items.RemoveAt(xlist(0) + 1)

            ' The swap mirrors the row swap so that m_aryControlIdx stays in step with the list
            ' box.
            tempidx = m_aryControlIdx(xlist(0) - 1)
            m_aryControlIdx(xlist(0) - 1) = m_aryControlIdx(xlist(0))
            m_aryControlIdx(xlist(0)) = tempidx

            xlist.RemoveAt(0)
        Loop
        LBControls.EndUpdate()
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Up is allowed only when a row exists above the first selected row and is unlocked; Down
    ''' follows the same rule for the row below the last. The span check also blocks both when an
    ''' unselected locked row lies between the first and last selection.
    ''' </summary>
    Private Sub UpdateButtons()
        Dim xSelIndexes As ListBox.SelectedIndexCollection
        Dim firstIdx As Integer
        Dim lastIdx As Integer
        Dim ext As String
        Dim i As Integer
        Dim xCtrlName As String

        xSelIndexes = LBControls.SelectedIndices
        If xSelIndexes.Count > 0 Then
            firstIdx = xSelIndexes.Item(0)
            lastIdx = xSelIndexes(xSelIndexes.Count - 1)
            If firstIdx > 0 Then
                BtnUp.Enabled = True
                ext = CStr(LBControls.Items(firstIdx - 1))
                If ext.EndsWith(" - locked") Then
                    BtnUp.Enabled = False
                End If
            Else
                BtnUp.Enabled = False
            End If
            If lastIdx < LBControls.Items.Count - 1 Then
                BtnDown.Enabled = True
                ext = CStr(LBControls.Items(lastIdx + 1))
                If ext.EndsWith(" - locked") Then
                    BtnDown.Enabled = False
                End If
            Else
                BtnDown.Enabled = False
            End If

            'do not enable buttons if (locked) controls are selected
            For i = firstIdx To lastIdx
                xCtrlName = CStr(LBControls.Items(i))
                If xCtrlName.EndsWith(" - locked") Then
                    BtnDown.Enabled = False
                    BtnUp.Enabled = False
                End If
            Next i
        Else
            BtnUp.Enabled = False
            BtnDown.Enabled = False
        End If
        ' Sorting would also move locked rows, so it is offered only while no row carries the
        ' locked suffix.
        BtnSortByPosition.Enabled = True
        For i = 0 To LBControls.Items.Count - 1
            xCtrlName = CStr(LBControls.Items(i))
            If xCtrlName.EndsWith(" - locked") Then
                BtnSortByPosition.Enabled = False
            End If
        Next i
    End Sub

    Private Sub LBControls_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBControls.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        Dim xlist As New ArrayList
        Dim xSelIndexes As ListBox.SelectedIndexCollection
        Dim i As Integer
        Dim tempidx As Integer

        xSelIndexes = LBControls.SelectedIndices
        ' Indices are taken bottom row first, so a moved row never lands on a selected row that is
        ' still waiting to move. With B,C selected in A,B,C,D, C moves to row 3 and then B to row
        ' 2, giving A,D,B,C.
        For i = xSelIndexes.Count - 1 To 0 Step -1
            xlist.Add(xSelIndexes.Item(i))
        Next i

        Do While (xlist.Count <> 0)
            ' Inserting at +2 puts the copy after the next row, and removing the original leaves
            ' it at +1. It is selected there only after the removal, since Mono doesn't shift
            ' selected indices when rows are inserted or removed.
            LBControls.SetSelected(xlist(0), False)
            LBControls.Items.Insert(xlist(0) + 2, LBControls.Items.Item(xlist(0)))
            LBControls.Items.RemoveAt(xlist(0))
            LBControls.SetSelected(xlist(0) + 1, True)

            tempidx = m_aryControlIdx(xlist(0))
            m_aryControlIdx(xlist(0)) = m_aryControlIdx(xlist(0) + 1)
            m_aryControlIdx(xlist(0) + 1) = tempidx

            xlist.RemoveAt(0)
        Loop
        LBControls.EndUpdate()
        UpdateButtons()
    End Sub

    Private Sub BtnSortByPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSortByPosition.Click
        Dim i As Integer
        Dim xControl As MFFormControl
        ' The row indices are sorted, not the controls, so the caller's list stays untouched until
        ' SaveControlList. The rows are rebuilt without the locked suffix, which is correct
        ' because this button is disabled whenever a locked row exists.
        m_aryControlIdx.Sort(New PositionSorter(m_aryFormControls, _xpd))

        LBControls.BeginUpdate()
        LBControls.Items.Clear()
        For Each i In m_aryControlIdx
            xControl = m_aryFormControls(i)
            LBControls.Items.Add(xControl.Name)
        Next
        LBControls.EndUpdate()
    End Sub
End Class
