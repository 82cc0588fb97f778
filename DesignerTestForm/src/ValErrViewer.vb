' Shows a validator's errors in a tree when the form loads, with one top-level node per error, its
' icon set by whether the error is critical, and a child node for each field the error names. The
' Validator property has to be set before loading, because the load handler reads it directly.
Imports TalroVel.MiForms

Public Class ValErrViewer
    Private m_xValidator As Validator

    Public Property Validator() As Validator
        Get
            Return Me.m_xValidator
        End Get
        Set(ByVal value As Validator)
            Me.m_xValidator = value
        End Set
    End Property

    Private Sub ValErrViewer_Load(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load
        ' Drawing is deferred until EndUpdate, so the tree repaints once after every node is
        ' added.
        Me.TreeView1.BeginUpdate()
        Me.TreeView1.Nodes.Clear()

        Dim oNode As System.Windows.Forms.TreeNode
        For Each oVE As ValidationError In Me.m_xValidator.ValidationErrors
            oNode = Nothing
            Try
                oNode = Me.TreeView1.Nodes.Add(oVE.DescriptionShort)
            Catch oEx As System.Exception
                Call DumpException(oEx)
            End Try

            ' Image 0 marks critical errors, 1 other errors and 2 field children; the selected
            ' image matches, so the icon stays the same when a node is clicked.
            If oVE.Critical Then
                oNode.ImageIndex = 0
                oNode.SelectedImageIndex = 0
            Else
                oNode.ImageIndex = 1
                oNode.SelectedImageIndex = 1
            End If

            Dim oChild As System.Windows.Forms.TreeNode
            For Each sTag As String In oVE.RelevantFields
                oChild = oNode.Nodes.Add(sTag)
                oChild.ImageIndex = 2
                oChild.SelectedImageIndex = 2
            Next
        Next
        Me.TreeView1.ExpandAll()
        Me.TreeView1.EndUpdate()
    End Sub
End Class
