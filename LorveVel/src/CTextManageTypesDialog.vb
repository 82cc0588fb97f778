Imports System.IO

Partial Public Class CTextManageTypesDialog

    ''' <summary>
    ''' Full lines of the type file in file order, matching the list box positions. OK writes them
    ''' back.
    ''' </summary>
    Private m_xTypeList As System.Collections.ArrayList

    Public Sub New()
        MyBase.New()
        m_xTypeList = New ArrayList

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim xFile As TextReader
        Dim xFilePath As String
        Dim xType As String
        Dim xLine As String
        Dim iPos As Integer

        'get the path to the appropriate file in the common app data directory
        xFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextType_FileName")

        'open the text file in read mode
        xFile = File.OpenText(xFilePath)

        'read the first line
        xType = xFile.ReadLine()

        'add the geometries to the dialog's list box
        While (Not xType Is Nothing)

            'find the index of the first tab character
            'Get the type to add to the list by taking the string up to the first tab character
            iPos = xType.IndexOf(ControlChars.Tab)

            ' Lines without a name before the first tab are listed as they stand, so LBTypes
            ' positions match m_xTypeList for every line.
            If (iPos > 0) Then
                xLine = xType.Substring(0, iPos)
                Me.LBTypes.Items.Add(xLine)
            Else
                Me.LBTypes.Items.Add(xType)
            End If

            'This list holds the complete geometry data which will be
            'written out on OK (in case the names order is changed)
            m_xTypeList.Add(xType)
            xType = xFile.ReadLine
        End While

        xFile.Close()
    End Sub
    ''' <summary>
    ''' Up is enabled only when SelectedIndex is above 0, so iIndex - 1 is a valid position.
    ''' </summary>
    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        'only available when a singular item is selected
        Dim iIndex As Integer
        Dim xTemp As String
        Dim xTempType As String

        iIndex = Me.LBTypes.SelectedIndex

        'swap this item with the one previous to it

        xTemp = Me.LBTypes.Items(iIndex)
        xTempType = Me.LBTypes.Items(iIndex - 1)

        ' Removing iIndex before iIndex - 1 keeps the lower index pointing at the right item.
        Me.LBTypes.Items.RemoveAt(iIndex)
        Me.LBTypes.Items.RemoveAt(iIndex - 1)

        Me.LBTypes.Items.Insert(iIndex - 1, xTemp)
        Me.LBTypes.Items.Insert(iIndex, xTempType)

        'select the item
        Me.LBTypes.SelectedIndex = iIndex - 1

        'Swap the items in the geometry list
        xTemp = m_xTypeList(iIndex)
        xTempType = m_xTypeList(iIndex - 1)
        m_xTypeList(iIndex) = xTempType
        m_xTypeList(iIndex - 1) = xTemp

    End Sub
    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        'almost the exact same as the up, with different desitination
        Dim iIndex As Integer
        Dim xTemp As String
        Dim xTempType As String

        iIndex = Me.LBTypes.SelectedIndex


        xTemp = Me.LBTypes.Items(iIndex)
        xTempType = Me.LBTypes.Items(iIndex + 1)


        ' After the first RemoveAt, the item from iIndex + 1 sits at iIndex. For example, A,B,C
        ' with A selected gives C, then B,A,C.
        Me.LBTypes.Items.RemoveAt(iIndex)
        Me.LBTypes.Items.RemoveAt(iIndex)


        Me.LBTypes.Items.Insert(iIndex, xTempType)
        Me.LBTypes.Items.Insert(iIndex + 1, xTemp)

        Me.LBTypes.SelectedIndex = iIndex + 1

        'Swap the items in the geometry list
        xTemp = m_xTypeList(iIndex)
        xTempType = m_xTypeList(iIndex + 1)
        m_xTypeList(iIndex) = xTempType
        m_xTypeList(iIndex + 1) = xTemp
    End Sub
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click

        If (Me.LBTypes.SelectedIndex > -1) Then
            ' This must come before the list box removal, which changes SelectedIndex.
            m_xTypeList.RemoveAt(Me.LBTypes.SelectedIndex)
            Me.LBTypes.Items.RemoveAt(Me.LBTypes.SelectedIndex)
        End If
    End Sub
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        'same as manage material
        Dim iIndex As Integer
        Dim xFilePath As String


        xFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextType_FileName")

        ' This is the same path as in OnLoad. CreateText truncates the file, so every stored line,
        ' including the text after the tab, is rewritten.
        Dim xFile As StreamWriter = File.CreateText(xFilePath)

        For iIndex = 0 To m_xTypeList.Count - 1
            xFile.WriteLine(m_xTypeList(iIndex))
        Next

        xFile.Close()
        ' BtnOK has no DialogResult of its own, so the dialog closes here, after the write.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub LBTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBTypes.SelectedIndexChanged
        'same as manageMaterial
        If (Me.LBTypes.SelectedIndex > 0) Then
            Me.BtnUp.Enabled = True
        Else
            Me.BtnUp.Enabled = False
        End If

        ' Down needs a next item. With 4 items, that means indexes 0 to 2.
        If (Me.LBTypes.SelectedIndex > -1 AndAlso Me.LBTypes.SelectedIndex < Me.LBTypes.Items.Count - 1) Then
            Me.BtnDown.Enabled = True
        Else
            Me.BtnDown.Enabled = False
        End If

    End Sub
End Class
