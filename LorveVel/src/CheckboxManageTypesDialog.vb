''' <summary>
''' Loads a tab-separated list of checkbox types from a lookup file under the common application
''' data folder, lets the user reorder or delete entries, and writes the list back when OK is
''' clicked. The form keeps two parallel lists: LBTypes shows only the text before each line's first
''' tab, while m_xTypeList holds the full lines. Every move and delete changes both lists at the
''' same index so they stay aligned. The file is written only in BtnOK_Click, so closing the form
''' any other way leaves it unchanged.
''' </summary>
Public Class CheckboxManageTypesDialog
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Full lines in file order, index-aligned with LBTypes; because whole lines are written back,
    ''' anything after the tab survives a reorder.
    ''' </summary>
    Private m_xTypeList As New ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' BtnOK_Click builds the path the same way, so the dialog reads and writes the same file.
        Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CheckboxType_FileName")
        Dim strType As String
        Dim strName As String
        Dim sr As System.IO.StreamReader

        sr = System.IO.File.OpenText(strFilePath)          'open the lookup file
        strType = sr.ReadLine
        Do While Not strType Is Nothing
            Dim intIndex As Integer
            ' For a line "Name" & Chr(9) & "x", intIndex is 4 and LBTypes shows "Name".
            intIndex = strType.IndexOf(Chr(9))
            ' A line with no tab, or one starting with a tab, is listed as it stands, so LBTypes
            ' positions match m_xTypeList for every line.
            If (intIndex > 0) Then
                strName = strType.Substring(0, intIndex)
                Me.LBTypes.Items.Add(strName)
            Else
                Me.LBTypes.Items.Add(strType)
            End If
            m_xTypeList.Add(strType)
            strType = sr.ReadLine
        Loop
        sr.Close()                                         'close the lookup file
    End Sub

    ''' <summary>
    ''' This relies on LBTypes_SelectedIndexChanged enabling BtnUp only when the selected index is
    ''' above 0. With selection 2, the code removes 2 and then 1, inserts the old item 2 at index 1
    ''' and the old item 1 at index 2.
    ''' </summary>
    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        Dim intSelected As Integer = Me.LBTypes.SelectedIndex
        Dim strOne As String = Me.LBTypes.Items(intSelected)
        Dim strTwo As String = Me.LBTypes.Items(intSelected - 1)

        Me.LBTypes.Items.RemoveAt(intSelected)
        Me.LBTypes.Items.RemoveAt(intSelected - 1)
        Me.LBTypes.Items.Insert(intSelected - 1, strOne)
        Me.LBTypes.Items.Insert(intSelected, strTwo)
        ' Setting SelectedIndex raises SelectedIndexChanged, which re-enables the buttons for the
        ' new position.
        Me.LBTypes.SelectedIndex = intSelected - 1

        strOne = m_xTypeList.Item(intSelected)
        strTwo = m_xTypeList.Item(intSelected - 1)
        m_xTypeList.Item(intSelected) = strTwo
        m_xTypeList.Item(intSelected - 1) = strOne
    End Sub

    ''' <summary>
    ''' Removing at intSelected twice takes out the selected item and then the one that slid into
    ''' its place. With A,B,C and B selected, the list becomes A,C,B and the selection follows B to
    ''' index 2.
    ''' </summary>
    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        Dim intSelected As Integer = Me.LBTypes.SelectedIndex
        Dim strOne As String = Me.LBTypes.Items(intSelected)
        Dim strTwo As String = Me.LBTypes.Items(intSelected + 1)

        Me.LBTypes.Items.RemoveAt(intSelected)
        Me.LBTypes.Items.RemoveAt(intSelected)
        Me.LBTypes.Items.Insert(intSelected, strTwo)
        Me.LBTypes.Items.Insert(intSelected + 1, strOne)
        Me.LBTypes.SelectedIndex = intSelected + 1

        strOne = m_xTypeList.Item(intSelected)
        strTwo = m_xTypeList.Item(intSelected + 1)
        m_xTypeList.Item(intSelected) = strTwo
        m_xTypeList.Item(intSelected + 1) = strOne
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        If Me.LBTypes.SelectedIndex > -1 Then
            ' m_xTypeList is updated first while SelectedIndex still refers to the deleted row;
            ' after the listbox removal it would no longer give that index.
            m_xTypeList.RemoveAt(Me.LBTypes.SelectedIndex)
            Me.LBTypes.Items.RemoveAt(Me.LBTypes.SelectedIndex)
        End If
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Dim strFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CheckboxType_FileName")
        Dim sw As System.IO.StreamWriter

        ' CreateText replaces the whole file, so its new contents are exactly m_xTypeList in its
        ' current order.
        sw = System.IO.File.CreateText(strFilePath)          'open the lookup file

        For i As Integer = 0 To m_xTypeList.Count() - 1
            sw.WriteLine(m_xTypeList.Item(i))
        Next
        sw.Close()                                         'close the lookup file

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LBTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBTypes.SelectedIndexChanged
        If (Me.LBTypes.SelectedIndex > 0) Then
            Me.BtnUp.Enabled = True
        Else
            Me.BtnUp.Enabled = False
        End If
        ' With three items, index 2 disables Down, and -1 (no selection) disables both buttons.
        If (Me.LBTypes.SelectedIndex > -1 And Me.LBTypes.SelectedIndex < Me.LBTypes.Items.Count - 1) Then
            Me.BtnDown.Enabled = True
        Else
            Me.BtnDown.Enabled = False
        End If
    End Sub

End Class
