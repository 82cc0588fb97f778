' Tagger type the JavaScript editor registers to highlight the word at the caret. The editor
' creates its taggers itself; nothing here calls a member of it.
Public Class WordHighlightTagger
End Class
