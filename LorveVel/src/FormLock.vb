''' <summary>
''' Holds a serializable set of lock settings: a password string, a master IsLocked flag and 32
''' further Boolean flags named for form details, datapaths, pattern ranges, tabs, pages, fields,
''' scripting and validation. Every property is a plain read/write wrapper over its backing field,
''' with no validation, side effects or rules between properties. Setting IsLocked does not change
''' any other flag, and changing a flag does not touch the password. A new instance has every flag
''' False and an empty password, and how the flags combine is left entirely to callers.
''' </summary>
<Serializable()>
Public Class FormLock
	''' <summary>
	''' Starts as String.Empty rather than Nothing, so reading Password on a fresh instance returns
	''' a zero-length string and string methods called on it will not throw.
	''' </summary>
	Private _Password As String = String.Empty
	''' <summary>
	''' Kept apart from the per-area flags below: the class never derives it from them or them from
	''' it, so a lock with IsLocked False can still carry True area flags.
	''' </summary>
	Private _IsLocked As Boolean = False
	''' <summary>
	''' Because the class is marked Serializable, formatter-based serialization records these
	''' private fields by name. Renaming or removing one changes how previously stored lock data
	''' maps back onto an instance.
	''' </summary>
	Private _FormIDLocked As Boolean = False
	Private _FormNameLocked As Boolean = False
	Private _FormDescriptionLocked As Boolean = False
	Private _FormDescriptorLocked As Boolean = False
	Private _FormRevisionLocked As Boolean = False
	Private _FormCustomPageSizeLocked As Boolean = False
	Private _FormBGImageResolutionsLocked As Boolean = False
	''' <summary>
	''' Adding, removing and editing datapaths are three separate flags, so FormAddDatapathLocked
	''' True with FormEditCurrentDatapathsLocked False blocks new datapaths while still allowing
	''' existing ones to be changed.
	''' </summary>
	Private _FormAddDatapathLocked As Boolean = False
	Private _FormRemoveDatapathLocked As Boolean = False
	Private _FormEditCurrentDatapathsLocked As Boolean = False
	Private _FormAddPADFileLocked As Boolean = False
	Private _FormDeletePatternRangeLocked As Boolean = False
	Private _FormEditCurrentPatternRangesLocked As Boolean = False
	Private _FormPODFunctionalityLocked As Boolean = False
	''' <summary>
	''' The six tab flags from here through FormLexicaTabLocked are independent, so locking one tab
	''' has no bearing on the others.
	''' </summary>
	Private _FormSubFormsTabLocked As Boolean = False
	Private _FormSessionsTabLocked As Boolean = False
	Private _FormSecurityTabLocked As Boolean = False
	Private _FormAttachmentsTabLocked As Boolean = False
	Private _FormAdvancedTabLocked As Boolean = False
	Private _FormLexicaTabLocked As Boolean = False
	''' <summary>
	''' The four page flags split ordering, adding, editing and deleting, so any mix of them can be
	''' set.
	''' </summary>
	Private _PageOrderLocked As Boolean = False
	Private _PageAddNewLocked As Boolean = False
	Private _PageEditCurrentLocked As Boolean = False
	Private _PageDeleteCurrentLocked As Boolean = False
	''' <summary>
	''' The six field flags from here through FieldTabOrderCurrentFieldsLocked separate moving,
	''' resizing, editing, deleting and tab order. With FieldMoveCurrentFieldsLocked True and
	''' FieldResizeCurrentFieldsLocked False, a field can be resized but not moved.
	''' </summary>
	Private _FieldAddNewFieldsLocked As Boolean = False
	Private _FieldMoveCurrentFieldsLocked As Boolean = False
	Private _FieldResizeCurrentFieldsLocked As Boolean = False
	Private _FieldEditCurrentFieldsLocked As Boolean = False
	Private _FieldDeleteCurrentFieldsLocked As Boolean = False
	Private _FieldTabOrderCurrentFieldsLocked As Boolean = False
	''' <summary>
	''' Scripting and validation each have a single flag rather than separate add, edit and delete
	''' flags.
	''' </summary>
	Private _ScriptingModifyLocked As Boolean = False
	Private _ValidationModifyLocked As Boolean = False

	''' <summary>
	''' The setter stores the value as given, including Nothing. This class does no length check,
	''' hashing or comparison on it.
	''' </summary>
	Public Property Password() As String
		Get
			Return _Password
		End Get
		Set(value As String)
			_Password = value
		End Set
	End Property

	''' <summary>
	''' Setting IsLocked True leaves each area flag at its own value, so a caller wanting every area
	''' locked has to set those flags one by one.
	''' </summary>
	Public Property IsLocked() As Boolean
		Get
			Return _IsLocked
		End Get
		Set(value As Boolean)
			_IsLocked = value
		End Set
	End Property

	''' <summary>
	''' This and each Boolean property after it reads and writes only its same-named underscore
	''' field and raises no change event, so anything displaying these values has to re-read them
	''' after a change.
	''' </summary>
	Public Property FormIDLocked() As Boolean
		Get
			Return _FormIDLocked
		End Get
		Set(value As Boolean)
			_FormIDLocked = value
		End Set
	End Property

	Public Property FormNameLocked() As Boolean
		Get
			Return _FormNameLocked
		End Get
		Set(value As Boolean)
			_FormNameLocked = value
		End Set
	End Property

	Public Property FormDescriptionLocked() As Boolean
		Get
			Return _FormDescriptionLocked
		End Get
		Set(value As Boolean)
			_FormDescriptionLocked = value
		End Set
	End Property

	Public Property FormDescriptorLocked() As Boolean
		Get
			Return _FormDescriptorLocked
		End Get
		Set(value As Boolean)
			_FormDescriptorLocked = value
		End Set
	End Property

	Public Property FormRevisionLocked() As Boolean
		Get
			Return _FormRevisionLocked
		End Get
		Set(value As Boolean)
			_FormRevisionLocked = value
		End Set
	End Property

	Public Property FormCustomPageSizeLocked() As Boolean
		Get
			Return _FormCustomPageSizeLocked
		End Get
		Set(value As Boolean)
			_FormCustomPageSizeLocked = value
		End Set
	End Property

	Public Property FormBGImageResolutionsLocked() As Boolean
		Get
			Return _FormBGImageResolutionsLocked
		End Get
		Set(value As Boolean)
			_FormBGImageResolutionsLocked = value
		End Set
	End Property

	Public Property FormAddDatapathLocked() As Boolean
		Get
			Return _FormAddDatapathLocked
		End Get
		Set(value As Boolean)
			_FormAddDatapathLocked = value
		End Set
	End Property

	Public Property FormRemoveDatapathLocked() As Boolean
		Get
			Return _FormRemoveDatapathLocked
		End Get
		Set(value As Boolean)
			_FormRemoveDatapathLocked = value
		End Set
	End Property

	Public Property FormEditCurrentDatapathsLocked() As Boolean
		Get
			Return _FormEditCurrentDatapathsLocked
		End Get
		Set(value As Boolean)
			_FormEditCurrentDatapathsLocked = value
		End Set
	End Property

	Public Property FormAddPADFileLocked() As Boolean
		Get
			Return _FormAddPADFileLocked
		End Get
		Set(value As Boolean)
			_FormAddPADFileLocked = value
		End Set
	End Property

	Public Property FormDeletePatternRangeLocked() As Boolean
		Get
			Return _FormDeletePatternRangeLocked
		End Get
		Set(value As Boolean)
			_FormDeletePatternRangeLocked = value
		End Set
	End Property

	Public Property FormEditCurrentPatternRangesLocked() As Boolean
		Get
			Return _FormEditCurrentPatternRangesLocked
		End Get
		Set(value As Boolean)
			_FormEditCurrentPatternRangesLocked = value
		End Set
	End Property

	Public Property FormPODFunctionalityLocked() As Boolean
		Get
			Return _FormPODFunctionalityLocked
		End Get
		Set(value As Boolean)
			_FormPODFunctionalityLocked = value
		End Set
	End Property

	Public Property FormSubFormsTabLocked() As Boolean
		Get
			Return _FormSubFormsTabLocked
		End Get
		Set(value As Boolean)
			_FormSubFormsTabLocked = value
		End Set
	End Property

	Public Property FormSessionsTabLocked() As Boolean
		Get
			Return _FormSessionsTabLocked
		End Get
		Set(value As Boolean)
			_FormSessionsTabLocked = value
		End Set
	End Property

	Public Property FormSecurityTabLocked() As Boolean
		Get
			Return _FormSecurityTabLocked
		End Get
		Set(value As Boolean)
			_FormSecurityTabLocked = value
		End Set
	End Property

	Public Property FormAttachmentsTabLocked() As Boolean
		Get
			Return _FormAttachmentsTabLocked
		End Get
		Set(value As Boolean)
			_FormAttachmentsTabLocked = value
		End Set
	End Property

	Public Property FormAdvancedTabLocked() As Boolean
		Get
			Return _FormAdvancedTabLocked
		End Get
		Set(value As Boolean)
			_FormAdvancedTabLocked = value
		End Set
	End Property

	Public Property FormLexicaTabLocked() As Boolean
		Get
			Return _FormLexicaTabLocked
		End Get
		Set(value As Boolean)
			_FormLexicaTabLocked = value
		End Set
	End Property

	''' <summary>
	''' Page flags are stored independently of the form-level flags above, so locking form details
	''' does not lock pages.
	''' </summary>
	Public Property PageOrderLocked() As Boolean
		Get
			Return _PageOrderLocked
		End Get
		Set(value As Boolean)
			_PageOrderLocked = value
		End Set
	End Property

	Public Property PageAddNewLocked() As Boolean
		Get
			Return _PageAddNewLocked
		End Get
		Set(value As Boolean)
			_PageAddNewLocked = value
		End Set
	End Property

	Public Property PageEditCurrentLocked() As Boolean
		Get
			Return _PageEditCurrentLocked
		End Get
		Set(value As Boolean)
			_PageEditCurrentLocked = value
		End Set
	End Property

	Public Property PageDeleteCurrentLocked() As Boolean
		Get
			Return _PageDeleteCurrentLocked
		End Get
		Set(value As Boolean)
			_PageDeleteCurrentLocked = value
		End Set
	End Property

	Public Property FieldAddNewFieldsLocked() As Boolean
		Get
			Return _FieldAddNewFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldAddNewFieldsLocked = value
		End Set
	End Property

	Public Property FieldMoveCurrentFieldsLocked() As Boolean
		Get
			Return _FieldMoveCurrentFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldMoveCurrentFieldsLocked = value
		End Set
	End Property

	Public Property FieldResizeCurrentFieldsLocked() As Boolean
		Get
			Return _FieldResizeCurrentFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldResizeCurrentFieldsLocked = value
		End Set
	End Property

	Public Property FieldEditCurrentFieldsLocked() As Boolean
		Get
			Return _FieldEditCurrentFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldEditCurrentFieldsLocked = value
		End Set
	End Property

	Public Property FieldDeleteCurrentFieldsLocked() As Boolean
		Get
			Return _FieldDeleteCurrentFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldDeleteCurrentFieldsLocked = value
		End Set
	End Property

	Public Property FieldTabOrderCurrentFieldsLocked() As Boolean
		Get
			Return _FieldTabOrderCurrentFieldsLocked
		End Get
		Set(value As Boolean)
			_FieldTabOrderCurrentFieldsLocked = value
		End Set
	End Property

	Public Property ScriptingModifyLocked() As Boolean
		Get
			Return _ScriptingModifyLocked
		End Get
		Set(value As Boolean)
			_ScriptingModifyLocked = value
		End Set
	End Property

	''' <summary>
	''' Last flag in the class. A new flag follows the same field-plus-property pattern, and the
	''' field is what formatter serialization stores.
	''' </summary>
	Public Property ValidationModifyLocked() As Boolean
		Get
			Return _ValidationModifyLocked
		End Get
		Set(value As Boolean)
			_ValidationModifyLocked = value
		End Set
	End Property
End Class
