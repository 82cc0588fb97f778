Public Delegate Sub OnRefreshJSSynchronizationEventHandler(e As JSEditorEventArgs)

' Passed between a form view and its JavaScript editor: the one that raised the event.
Public Class JSEditorEventArgs
    Inherits EventArgs
    Public ReadOnly Property ParentForm As FormView
    Public ReadOnly Property JSIDE As FrmScriptJSEditor

    Public Sub New(parentForm As FormView)
        Me.ParentForm = parentForm
    End Sub

    Public Sub New(jside As FrmScriptJSEditor)
        Me.JSIDE = jside
    End Sub
End Class
