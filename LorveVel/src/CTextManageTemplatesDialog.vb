Imports System.IO

Partial Public Class CTextManageTemplatesDialog

    ''' <summary>
    ''' Every line of the template file, whole and in file order. OK writes these lines back.
    ''' </summary>
    Private m_xTemplateList As System.Collections.ArrayList

    Public Sub New()
        MyBase.New()
        m_xTemplateList = New ArrayList

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim xFile As TextReader
        Dim xFilePath As String
        Dim xTemplate As String
        Dim xLine As String
        Dim iPos As Integer
        'get path to template file using common app data path
        xFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextTemplate_FileName")

        'open the text file in read mode
        xFile = File.OpenText(xFilePath)

        xTemplate = xFile.ReadLine()

        'add the template lines to the dialog's list box
        While (Not xTemplate Is Nothing)

            'find the index of the first tab character
            'Get the Template to add to the list by taking the string up to the first tab character
            iPos = xTemplate.IndexOf(ControlChars.Tab)

            ' A line with no tab (-1) is listed whole and a leading tab (0) gives an empty name.
            ' The handlers use one index for both lists, so every line is listed.
            If (iPos >= 0) Then
                xLine = xTemplate.Substring(0, iPos)
            Else
                xLine = xTemplate
            End If
            Me.LBTemplates.Items.Add(xLine)

            'This list holds the complete template data which will be
            'written out on OK (in case the names order is changed)
            m_xTemplateList.Add(xTemplate)
            xTemplate = xFile.ReadLine
        End While

        xFile.Close()
    End Sub
    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        Dim iIndex As Integer
        Dim xTemp As String
        Dim xTempTemplate As String

        iIndex = Me.LBTemplates.SelectedIndex

        'swap current item with item above it
        xTemp = Me.LBTemplates.Items(iIndex)
        xTempTemplate = Me.LBTemplates.Items(iIndex - 1)
        ' The higher index is removed first so the lower one has not shifted. For example, A,B,C
        ' with C selected becomes A, then A,C,B.
        Me.LBTemplates.Items.RemoveAt(iIndex)
        Me.LBTemplates.Items.RemoveAt(iIndex - 1)
        Me.LBTemplates.Items.Insert(iIndex - 1, xTemp)
        Me.LBTemplates.Items.Insert(iIndex, xTempTemplate)

        'select the new item in the list
        Me.LBTemplates.SelectedIndex = iIndex - 1

        'Swap the items in the template list
        xTemp = m_xTemplateList(iIndex)
        xTempTemplate = m_xTemplateList(iIndex - 1)
        m_xTemplateList(iIndex) = xTempTemplate
        m_xTemplateList(iIndex - 1) = xTemp

    End Sub
    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        Dim iIndex As Integer
        Dim xTemp As String, xTempTemplate As String
        'same as up
        iIndex = Me.LBTemplates.SelectedIndex

        xTemp = Me.LBTemplates.Items(iIndex)
        xTempTemplate = Me.LBTemplates.Items(iIndex + 1)
        Me.LBTemplates.Items.RemoveAt(iIndex)
        ' The first removal moves the next item down into iIndex, so the same index is removed
        ' twice.
        Me.LBTemplates.Items.RemoveAt(iIndex)
        Me.LBTemplates.Items.Insert(iIndex, xTempTemplate)
        Me.LBTemplates.Items.Insert(iIndex + 1, xTemp)

        Me.LBTemplates.SelectedIndex = iIndex + 1

        'Swap the items in the template list
        xTemp = m_xTemplateList(iIndex)
        xTempTemplate = m_xTemplateList(iIndex + 1)
        m_xTemplateList(iIndex) = xTempTemplate
        m_xTemplateList(iIndex + 1) = xTemp
    End Sub
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click


        If (Me.LBTemplates.SelectedIndex > -1) Then
            ' This must run before the list box removal, which changes SelectedIndex.
            m_xTemplateList.RemoveAt(Me.LBTemplates.SelectedIndex)
            Me.LBTemplates.Items.RemoveAt(Me.LBTemplates.SelectedIndex)
        End If
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Dim iIndex As Integer
        Dim xFilePath As String
        'same method as materials
        xFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CTextTemplate_FileName")
        ' CreateText replaces the whole file with the current order. Cancel writes nothing.
        Dim xFile As StreamWriter = File.CreateText(xFilePath)

        For iIndex = 0 To m_xTemplateList.Count - 1
            xFile.WriteLine(m_xTemplateList(iIndex))
        Next

        xFile.Close()
        ' This is set only after the write, so a failed write leaves the dialog open.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub LBTemplates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBTemplates.SelectedIndexChanged
        'same as in managematerials
        If (Me.LBTemplates.SelectedIndex > 0) Then
            Me.BtnUp.Enabled = True
        Else
            Me.BtnUp.Enabled = False
        End If

        ' With 3 items, Down is enabled only for indexes 0 and 1, so BtnDown_Click always has an
        ' item below.
        If (Me.LBTemplates.SelectedIndex > -1 AndAlso Me.LBTemplates.SelectedIndex < Me.LBTemplates.Items.Count - 1) Then
            Me.BtnDown.Enabled = True
        Else
            Me.BtnDown.Enabled = False
        End If
    End Sub
End Class
