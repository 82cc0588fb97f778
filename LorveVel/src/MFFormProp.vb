' Holds the state and controls of a Windows Forms property dialog for an MFForm. The state covers
' the selected datapath and lexicon indexes, untyped lists of datapaths, custom lexica, Anoto
' entries and lexicon name changes, and a page count. The controls belong to the general,
' datapath, Anoto, page, field, scripting, validation, subform and form-lock tabs. Being Partial,
' the class merges with any other MFFormProp declarations into one type, so these fields are
' visible to all of its parts.
Partial Public Class MFFormProp
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' An Integer without an initializer starts at 0, which is already the index of the first
    ''' datapath before any selection is stored.
    ''' </summary>
    Private m_nSelectedDP As Integer
    ''' <summary>
    ''' ArrayList stores Object items, so each element read back must be cast, and the field stays
    ''' Nothing until a list is assigned.
    ''' </summary>
    Private m_aryDatapaths As ArrayList
    Private m_aryCustomLexica As ArrayList
    Private m_nSelectedLexicon As Integer
    ''' <summary>
    ''' Without an initializer this flag is False when the dialog is created.
    ''' </summary>
    Private m_bIgnoreLexChange As Boolean
    Private m_strPadData As String
    Private m_AnotoInfo As ArrayList
    Private m_strFlushPattern As String
    ''' <summary>
    ''' Starts at 0 until a page count is stored.
    ''' </summary>
    Private m_nNumPages As Integer
    ''' <summary>
    ''' MFForm also declares the SystemVersions enum that keys FormVersionPropertyVersionMapping.
    ''' </summary>
    Private m_xForm As MFForm
    Private m_FormView As FormView
    Private m_aryLexiconNameChanges As ArrayList 'Used to store changes to lexicon names. Not all changes are propagated instantly so there is a need to store changes for updating the fields later.

    ''' <summary>
    ''' Contains the version of the property window
    ''' </summary>
    Private ReadOnly FormVersionPropertyVersionMapping As Dictionary(Of MFForm.SystemVersions, Integer)

    ''' <summary>
    ''' A flag to prevent lose of computing power when the user is checking/unchecking multiple selected listbox items
    ''' </summary>
    Private m_bIgnoreLBAnotoChange As Boolean

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and assigning a
    ''' different control to such a field moves those attachments to the new control.
    ''' </summary>
    Friend WithEvents cbPOD As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecompile As CheckBox

    Friend WithEvents pbFormLock As PictureBox
    Friend WithEvents tbFormLock As TextBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents tpFormLock As TabPage
    Friend WithEvents btnEditPassword As Button
    Friend WithEvents cbLockFormID As CheckBox
    Friend WithEvents cbLockFormName As CheckBox
    Friend WithEvents cbLockForm As CheckBox
    Friend WithEvents btnConfirmPassword As Button
    Friend WithEvents lblPassword As Label
    Friend WithEvents tbPassword As TextBox
    Friend WithEvents cbLockFormDescription As CheckBox
    Friend WithEvents cbLockFormDescriptor As CheckBox
    Friend WithEvents cbLockFormRevision As CheckBox
    Friend WithEvents cbLockCustomPageSize As CheckBox
    Friend WithEvents cbLockBGImageResolutions As CheckBox
    Friend WithEvents cbLockEditCurrentDatapaths As CheckBox
    Friend WithEvents cbLockRemoveDatapath As CheckBox
    Friend WithEvents cbLockAddDatapath As CheckBox
    Friend WithEvents cbLockEditCurrentPatternRanges As CheckBox
    Friend WithEvents cbLockDeletePatternRange As CheckBox
    Friend WithEvents cbLockAddPADFile As CheckBox
    Friend WithEvents cbLockPrintOnDemandFunctionality As CheckBox
    Friend WithEvents cbLockDeleteCurrentFields As CheckBox
    Friend WithEvents cbLockEditCurrentFields As CheckBox
    Friend WithEvents cbLockMoveCurrentFields As CheckBox
    Friend WithEvents cbLockAddNewFields As CheckBox
    Friend WithEvents cbLockAttachmentsTab As CheckBox
    Friend WithEvents cbLockLexicaTab As CheckBox
    Friend WithEvents cbLockSecurityTab As CheckBox
    Friend WithEvents cbLockSessionsTab As CheckBox
    Friend WithEvents cbLockAdvancedTab As CheckBox
    Friend WithEvents cbLockCurrentPageOrder As CheckBox
    Friend WithEvents cbLockCurrentTabOrder As CheckBox
    Friend WithEvents tcFormLock As TabControl
    Friend WithEvents tpFormGeneral As TabPage
    Friend WithEvents tpFormDatapath As TabPage
    Friend WithEvents tpFormAnoto As TabPage
    Friend WithEvents Label14 As Label
    Friend WithEvents tpFormOther As TabPage
    Friend WithEvents tpPage As TabPage
    Friend WithEvents tpFields As TabPage
    Friend WithEvents cbLockDeleteCurrentPages As CheckBox
    Friend WithEvents cbLockAddNewPage As CheckBox
    Friend WithEvents tpScripting As TabPage
    Friend WithEvents cbLockEditCurrentPages As CheckBox
    Friend WithEvents tpSubforms As TabPage
    Friend WithEvents ucSubForms As UCSubForms
    Friend WithEvents cbLockSubFormsTab As CheckBox
    Friend WithEvents cbLockResizeCurrentFields As CheckBox
    Friend WithEvents cbLockScriptingModify As CheckBox
    Friend WithEvents tpValidation As TabPage
    Friend WithEvents cbLockValidationModify As CheckBox
    Friend WithEvents btnAddOALFile As System.Windows.Forms.Button
    Friend WithEvents cbWebSVG As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Starts False, like the other Boolean flags declared without an initializer.
    ''' </summary>
    Private m_bIgnoreInstancesChange As Boolean

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TPGeneral As System.Windows.Forms.TabPage
    Friend WithEvents CBDescriptor As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MEFormID As UCMaskedEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TBVersion As TextBoxNumeric
    Friend WithEvents Label11 As System.Windows.Forms.Label

    ''' <summary>
    ''' This field and the bWait flags after it are Booleans without initializers, so every one of
    ''' them starts False.
    ''' </summary>
    Private bSkipFormLockFormPropertiesCheck As Boolean
    ''' <summary>
    ''' Hashtable keys and values are typed as Object, so lookups need casting, and the table is
    ''' Nothing until one is created and assigned.
    ''' </summary>
    Private _xUsedLex As Hashtable
    Private bWaitFormLockRemoveDP As Boolean
    Private bWaitFormLockEditDP As Boolean
    Private bWaitLockDeletePatternRange As Boolean
    Private bWaitLockEditCurrentPatternRanges As Boolean
    Private bWaitLockEditCurrentPages As Boolean
    Private bWaitLockDeleteCurrentPages As Boolean
    Private bWaitLockPageOrderCurrentPages As Boolean
    Private bWaitLockMoveCurrentFields As Boolean
    Private bWaitLockResizeCurrentFields As Boolean
    Private bWaitLockEditCurrentFields As Boolean
    Private bWaitLockDeleteCurrentFields As Boolean
    Private bWaitLockTabOrderCurrentFields As Boolean
End Class
