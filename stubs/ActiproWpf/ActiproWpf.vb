' Stand-in for the WPF syntax editor library (ActiproSoftware.*.Wpf), which can't be had here. Compile-only.
Namespace ActiproSoftware.Windows.Controls.SyntaxEditor
    Public Class SyntaxEditor
        Inherits System.Windows.Controls.Control
    End Class
End Namespace

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor.Primitives
    Public Class EditorSearchView
        Inherits System.Windows.Controls.Control
    End Class
End Namespace
