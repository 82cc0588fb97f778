Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so any method of this partial class with a Handles clause naming one of
    ''' these fields is wired to its events. Assigning a different instance moves those handlers to
    ''' the new object, and assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents editMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editRedoMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editNextBookmarkMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editClearBookmarksMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editDeleteMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editCopyMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editPasteMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' Private fields are reachable from every partial file of this class, but not from outside it.
    ''' </summary>
    Private WithEvents editUndoMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editCutMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editToggleBookmarkMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editPreviousBookmarkMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' Two separate ContextMenu instances, one for undo names and one for redo names, so each list
    ''' has its own events such as Popup.
    ''' </summary>
    Private WithEvents undoNames As System.Windows.Forms.ContextMenu
    Private WithEvents redoNames As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Five fixed redo items, numbered 1 to 5, give at most five redo entries a field of their own.
    ''' </summary>
    Private WithEvents redoName1MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents redoName2MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents redoName3MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents redoName4MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents redoName5MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' The undo list mirrors the redo list with the same count of five items.
    ''' </summary>
    Private WithEvents undoName1MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents undoName2MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents undoName3MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents undoName4MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents undoName5MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' The search commands use the same OwnerDrawMenuItem type as the edit commands.
    ''' </summary>
    Private WithEvents searchFindMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents searchGoToLineMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents searchIncrementalSearchMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents searchReverseIncrementalSearchMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
End Class
