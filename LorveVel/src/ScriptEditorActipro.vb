' Declares the controls that a script-editing form keeps as fields. These are one SyntaxEditor,
' one toolbar, and owner-drawn menu items grouped into file printing, tools, edit, help, format,
' window-split and outlining commands. Every field is declared WithEvents, so any method of this
' partial class can bind to its events with a Handles clause. Each field holds Nothing until it is
' assigned.
Imports System.IO
Imports ActiproSoftware.SyntaxEditor

Partial Public Class ScriptEditorActipro
  Inherits System.Windows.Forms.Form

#Region "Private Member Declarations"
  ''' <summary>
  ''' If this field is given a new editor, WithEvents moves the Handles-bound handlers from the old
  ''' control to the new one.
  ''' </summary>
  Private WithEvents editor As SyntaxEditor
  Private WithEvents toolBar As ToolBar

  ' ======== FILE MENU ========
  Private WithEvents filePrintPreviewMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ''' <summary>
  ''' The print-related items stay separate fields so that each one can be bound to its own handler.
  ''' </summary>
  Private WithEvents filePageSetupMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents filePrintMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== TOOLS MENU ========
  Private WithEvents toolsHighlightingStyleEditorMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== EDIT MENU ========
  ' Edit > Make Uppercase / Lowercase
  Private WithEvents editMakeUppercaseMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ''' <summary>
  ''' The case-change items come in a pair, one field for each direction.
  ''' </summary>
  Private WithEvents editMakeLowercaseMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ' Edit > Indent / Outdent
  Private WithEvents editIndentMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents editOutdentMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== HELP MENUS ========
  ' Help > Helpful Links
  Private WithEvents miHelpDevelopers As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ''' <summary>
  ''' Both link items are of the same owner-drawn type as every other menu field here.
  ''' </summary>
  Private WithEvents miObjectModel As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== FORMAT MENUS ========
  ' Format > Comment/Uncomment Selection
  Private WithEvents editCommentSelectionMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents editUncommentSelectionMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  'Format > Delete horizontal whitespace
  Private WithEvents editDeleteHorizontalWhitespaceMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== WINDOW MENUS ========
  Private WithEvents windowMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ''' <summary>
  ''' The four split choices sit beside the parent windowMenuItem, which is also WithEvents, so the
  ''' parent's events can be handled too.
  ''' </summary>
  Private WithEvents windowSplitHorizontallyMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents windowSplitVerticallyMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents windowSplitFourWayMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents windowNoSplitsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

  ' ======== OUTLINING MENUS ========
  'Edit > Advanced > Mark line modifications
  Private WithEvents editMarkLineModificationsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  '//outlines
  Private WithEvents outliningMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  ''' <summary>
  ''' The outlining commands are fields of their own, separate from the outliningMenuItem parent.
  ''' </summary>
  Private WithEvents outliningToggleAllOutliningMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents outliningStopOutliningMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
  Private WithEvents outliningHideSelectionMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem

#End Region

End Class
