Partial Public Class MiJSBuiltInFunctions
    ' The built-in item whose signature text (as "function MFAfterOpen()") is ItemString, or Nothing.
    Public Shared Function GetDefaultItemFromString(ItemString As String) As DefaultItems?
        For Each item In _defaultItemMap
            If item.Value.ToString = ItemString?.Trim() Then Return item.Key
        Next
        Return Nothing
    End Function
End Class
