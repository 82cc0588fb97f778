Option Explicit On

Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib

Public Class TabOrder

    ''' <summary>
    ''' Holds one ArrayList per page, indexed like xForm.Pages. The controls are shared, but each
    ''' list is a copy, so order changes reach the pages only through SaveFormValues.
    ''' </summary>
    Private m_aryFormControls As New ArrayList
    Private m_nCurrPage As Integer = 0
    Private m_nNumPages As Integer = 0

    Private _xForm As MFForm    ' form reference, set when form is loaded
    Private _xpd As AxPOLARDRAW20Lib.AxPOLARDraw

    ' <summary>
    ' Clicking on the OK button, sets the DialogResult to
    ' 'OK', so that calling process knows that there may be
    ' changes in the tab order.
    ' </summary>
    Private Sub BtnOK_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs _
    ) Handles BtnOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    ' <summary>
    ' In this routine we do the exact opposite of what is done in
    ' BtnOK_Click(). Set the dialogue result to CANCEL. This tells
    ' the calling routine that no changes were made.
    ' </summary>
    Private Sub BtnCancel_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs _
    ) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub


    Private Sub UpdateCurrPage()
        ' The page number is shown one-based, e.g. index 0 of 3 pages reads as page 1 of 3.
        STPage.Text = System.String.Format(rm.GetString("PageXofY"), m_nCurrPage + 1, m_nNumPages)

        Dim xp As MFFormPage = CType(_xForm.Pages(m_nCurrPage), MFFormPage)
        xp.LoadVectorRepresentation(_xpd)

        CType(CType(_xpd.ActivePage, IPDPage).Shapes, IPDShapes).SelectAll()
        CType(CType(CType(_xpd.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Ungroup(True)

        UcTabOrder1.LoadControlList(m_aryFormControls(m_nCurrPage), _xpd)

        ' A page locked for editing is shown but its order cannot be changed.
        UcTabOrder1.Enabled = Not xp.FormLock_LockEdit
    End Sub

    Public Sub LoadFormValues(ByRef xform As MFForm, ByVal xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        _xForm = xform
        _xpd = xpd

        Dim xp As MFFormPage
        Dim xC1, xc2 As ArrayList
        Dim i, j As Integer

        cbPages.BeginUpdate()

        For i = 0 To xform.Pages.Count - 1
            xp = CType(xform.Pages(i), MFFormPage)
            cbPages.Items.Add(xp.Name)
            'add a copy of the list to our own array list in case
            'user cancels out...
            xC1 = xp.ControlList
            ' Copies the list itself, not the controls, so a cancelled dialog leaves each page's
            ' order untouched.
            xc2 = New ArrayList
            For j = 0 To xC1.Count - 1
                xc2.Add(xC1(j))
            Next
            m_aryFormControls.Add(xc2)
        Next i
        cbPages.EndUpdate()

        m_nNumPages = xform.PageCount
        m_nCurrPage = 0

        ' The form needs at least one page. Setting SelectedIndex raises SelectedIndexChanged,
        ' which saves the list for m_nCurrPage, so page 0 must already be loaded first.
        UpdateCurrPage()
        cbPages.SelectedIndex = 0

    End Sub

    Public Sub SaveFormValues(ByRef xform As MFForm)
        Dim xp As MFFormPage
        Dim xC1, xc2 As ArrayList
        Dim i, j As Integer

        ' The page on view is only written to its copy on a page switch, so it is flushed here
        ' first.
        UcTabOrder1.SaveControlList(m_aryFormControls(m_nCurrPage))


        For i = 0 To xform.Pages.Count - 1
            xp = CType(xform.Pages(i), MFFormPage)
            xC1 = CType(m_aryFormControls(i), System.Collections.ArrayList)
            xc2 = xp.ControlList
            ' The page's existing list is cleared and refilled in place rather than replaced.
            xc2.Clear()
            For j = 0 To xC1.Count - 1
                xc2.Add(xC1(j))
            Next

        Next i

    End Sub

    Private Sub TabOrder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, GetHelpFile, HelpNavigator.Topic, "taborder.htm")
    End Sub

    Private Sub cbPages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPages.SelectedIndexChanged
        ' Must run before m_nCurrPage changes, or the edits are saved under the newly chosen page.
        UcTabOrder1.SaveControlList(m_aryFormControls(m_nCurrPage))
        m_nCurrPage = cbPages.SelectedIndex
        UpdateCurrPage()
    End Sub
End Class
