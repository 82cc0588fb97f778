Imports ActiproSoftware.SyntaxEditor

''' <summary>
''' Fills the script editor's document outline from a parsed compilation unit. Each tree node's
''' Tag holds the IAstNode it stands for.
''' </summary>
Public Class DocumentOutlineUpdater
    Private ReadOnly m_tree As TreeView

    Public Sub New(documentGuid As Guid, tree As TreeView)
        m_tree = tree
    End Sub

    Public Sub Process(unit As ICompilationUnit)
        m_tree.BeginUpdate()
        m_tree.Nodes.Clear()
        m_tree.Nodes.Add(New TreeNode(unit.ToString()) With {.Tag = unit})
        m_tree.EndUpdate()
    End Sub
End Class
