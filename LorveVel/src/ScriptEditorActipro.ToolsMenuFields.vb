Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each menu item here is a WithEvents field. In Visual Basic, any Handles clause that names
    ''' one of these fields follows whatever instance is assigned to it, and detaches from the
    ''' previous instance. Swapping an item object therefore moves its handlers along with it.
    ''' </summary>
    Private WithEvents outliningToggleOutliningExpansionMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents outliningStopHidingCurrentMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents outliningStartAutomaticOutliningMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' None of these fields is initialized at its declaration, so each stays Nothing until
    ''' something assigns it. Reading a member through one before then raises a
    ''' NullReferenceException.
    ''' </summary>
    Private WithEvents toolsTextStatisticsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsDebugUsingVSMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsMacrosRunMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsMacrosRecordMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsMacrosPauseMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsMacrosCancelMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents toolsSpellCheckMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editHighlightCurrentLineMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editEnableBookmarkMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editInsertCodeSnippetMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editShowColumnGuideMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' The TreeView and ListView are standard Windows Forms controls. Because they are WithEvents,
    ''' their selection and click events can be handled through Handles clauses instead of
    ''' AddHandler calls.
    ''' </summary>
    Private WithEvents documentOutlineTreeView As System.Windows.Forms.TreeView
    Private WithEvents errorsListView As System.Windows.Forms.ListView
    ''' <summary>
    ''' Radio buttons clear one another only when they share a parent container. The fields
    ''' themselves do not tie these two together; each raises its own CheckedChanged event.
    ''' </summary>
    Private WithEvents rendererPropertiesRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents syntaxEditorPropertiesRadioButton As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The drop-down list type comes from the SyntaxEditor .NET Dom add-on. It is held WithEvents
    ''' like the surrounding fields, so it is also Nothing until assigned.
    ''' </summary>
    Private WithEvents typeMemberDropDownList As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList
    Private WithEvents editInsertFileAsTextMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editCutAndAppendMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editCopyAndAppendMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' The CheckBox raises CheckedChanged whenever its Checked value flips, whether by the user or
    ''' by code.
    ''' </summary>
    Private WithEvents documentOutlineEnabledCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents editTrimTrailingWhitespaceMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editDuplicateLineMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editToggleCaseMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editCapitalizeMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editDeleteLineMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editTransposeLinesMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editTransposeWordsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editTransposeCharactersMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editDeleteBlankLinesMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editConvertTabsToSpacesMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editConvertSpacesToTabsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editTabifySelectedLinesMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private WithEvents editUntabifySelectedLinesMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    ''' <summary>
    ''' ImageList is a Component, not a Control. It is never placed in a Controls collection and has
    ''' no position on the form.
    ''' </summary>
    Private WithEvents imageList As System.Windows.Forms.ImageList

End Class
