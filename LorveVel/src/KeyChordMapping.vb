Imports System.Windows.Input

' Keyboard shortcuts of a WPF window, of one chord (Ctrl+F) or two (Ctrl+K, Ctrl+C), and the menu
' items that run the same actions. A key's action decides by its result whether the key is consumed.
Public Class KeyChordMapping
    Public Delegate Function KeySequenceAction(sender As Object) As Boolean

    ' First chord, second chord (-1 for none), action.
    Private ReadOnly _maps As New List(Of Tuple(Of Integer, Integer, KeySequenceAction))
    Private _pending As Integer = -1

    Public Sub New(owner As System.Windows.Window)
        AddHandler owner.PreviewKeyDown, AddressOf OnPreviewKeyDown
    End Sub

    Private Shared Function Chord(k As Key, m As ModifierKeys) As Integer
        Return CInt(k) * 16 + CInt(m)
    End Function

    Public Sub AddMapping(key1 As Key, mods1 As ModifierKeys, key2 As Key, mods2 As ModifierKeys, action As KeySequenceAction, Optional item As System.Windows.Controls.MenuItem = Nothing)
        _maps.Add(Tuple.Create(Chord(key1, mods1), Chord(key2, mods2), action))
        AddMenuMappingWithoutKeys(action, item)
    End Sub

    Public Sub AddMapping(key1 As Key, mods1 As ModifierKeys, action As KeySequenceAction, Optional item As System.Windows.Controls.MenuItem = Nothing)
        _maps.Add(Tuple.Create(Chord(key1, mods1), -1, action))
        AddMenuMappingWithoutKeys(action, item)
    End Sub

    Public Sub AddMenuMappingWithoutKeys(action As KeySequenceAction, item As System.Windows.Controls.MenuItem)
        If item IsNot Nothing Then AddHandler item.Click, Sub(s As Object, e As System.Windows.RoutedEventArgs) action(s)
    End Sub

    Private Sub OnPreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
        Dim k = If(e.Key = Key.System, e.SystemKey, e.Key)
        Select Case k
            Case Key.LeftCtrl, Key.RightCtrl, Key.LeftShift, Key.RightShift, Key.LeftAlt, Key.RightAlt, Key.LWin, Key.RWin
                Return
        End Select
        Dim c = Chord(k, Keyboard.Modifiers)
        If _pending >= 0 Then
            ' A started sequence swallows its second chord, whether it matches or not.
            Dim first = _pending
            _pending = -1
            e.Handled = True
            Dim seq = _maps.FirstOrDefault(Function(x) x.Item1 = first AndAlso x.Item2 = c)
            If seq IsNot Nothing Then seq.Item3.Invoke(sender)
        ElseIf _maps.Any(Function(x) x.Item1 = c AndAlso x.Item2 >= 0) Then
            _pending = c
            e.Handled = True
        Else
            Dim one = _maps.FirstOrDefault(Function(x) x.Item1 = c AndAlso x.Item2 < 0)
            If one IsNot Nothing Then e.Handled = one.Item3.Invoke(sender)
        End If
    End Sub
End Class
