' Hosts a user control for editing datapaths. It holds the datapath and imagemap lists, a
' DataTable for the datamap, and flags for which entries are selected and which changes are
' ignored. A picklist mode removes the Imagemap tab from the tab control. The constructor sets the
' field-selection and type columns to accept only listed items, and Dispose releases the designer
' component container.
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Imports Microsoft.Win32

Imports TalroVel.MiForms.CDISC
Imports TalroVel.MiForms.MiFormsComponent

Partial Public Class UCDatapath
    Inherits System.Windows.Forms.UserControl
    '=========================================================================================
    '== Declarations
    Private m_aryDatapaths As New ArrayList 'Collection of MFDatapath/CDS_Datapath objects
    Private m_aryImagemaps As New ArrayList 'Collection of Imagemap objects
    ''' <summary>
    ''' Declared WithEvents, so handlers on this DataTable can be bound with Handles clauses; it
    ''' exists from construction, so the reference is never Nothing.
    ''' </summary>
    Friend WithEvents m_dtDatamap As New DataTable 'DatatTable to hold the datamap definition
    Private m_dp As MFDatapath 'MFDatapath object of the selected Datapath
    Private m_xListTabOrder As New ArrayList

    '-- State flags
    Private m_bIMChanged As Boolean = False
    Private m_bIgnoreIMChange As Boolean = False
    Private m_bIgnoreDPChange As Boolean = False
    ''' <summary>
    ''' Both selection indexes start at -1, which lies outside any zero-based list index, so no
    ''' datapath or imagemap counts as selected yet.
    ''' </summary>
    Private m_nSelectedDP As Integer = -1
    Private m_nSelectedIM As Integer = -1
    Private m_strValidationError As String

    '-- Picklist related properties
    Private m_bPicklistMode As Boolean = False 'We are designing a Picklist
    Private m_strPicklistName As String = ""
    Private m_strPicklistOrigName As String = ""

    Public Property PicklistMode() As Boolean
        Get
            PicklistMode = m_bPicklistMode
        End Get
        Set(ByVal Value As Boolean)
            m_bPicklistMode = Value
            ' Only turning the mode on changes the tabs. Setting it back to False leaves the
            ' Imagemap tab removed.
            If m_bPicklistMode Then
                'Remove the Imagemap tab
                Me.TabControl1.TabPages.Remove(Me.TPImagemap)
                ' Moves the view off the removed page onto the first remaining tab, which assumes
                ' the control still has at least one other page.
                Me.TabControl1.SelectedTab = TabControl1.TabPages(0)
            End If
        End Set
    End Property
    Public Property PicklistName() As String
        Get
            PicklistName = Me.m_strPicklistName
        End Get
        Set(ByVal Value As String)
            m_strPicklistName = Value
        End Set
    End Property
    Public Property PicklistOrigName() As String
        Get
            PicklistOrigName = m_strPicklistOrigName
        End Get
        Set(ByVal Value As String)
            m_strPicklistOrigName = Value
        End Set
    End Property

#Region "Combo Box Data Types"
    Private _xIndicesToTypes As New Hashtable
    Private _xTypesToIndices As New Hashtable
#End Region

    ''' <summary>
    ''' Returns the control's own list instance, so items that callers add or remove change the
    ''' datapaths this control holds.
    ''' </summary>
    Public ReadOnly Property Datapaths() As ArrayList
        Get
            Return Me.m_aryDatapaths
        End Get
    End Property

#Region " Windows Form Designer generated code "

    Private m_form As MFForm
    Private m_nComboCol As Integer = 0
#Region " Windows Form Designer generated code "

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Placed after InitializeComponent so the designer-created columns exist when their style
        ' is set. DropDownList restricts each cell to the items in the combo list, with no free
        ' typing.
        Me.DGCSMiField1.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.DGCSMiField2.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.DGCSMiField3.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.DGCSType3.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        'Add any initialization after the InitializeComponent() call

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the explicit Dispose path releases the component container. During finalization,
        ' managed objects may already be gone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base UserControl still runs its own cleanup on both paths.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TPImpersonation As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbImpsUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbImpsPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbImpsDomain As System.Windows.Forms.TextBox
    Friend WithEvents cbSubforms As System.Windows.Forms.CheckBox
    Friend WithEvents cbAllFields As System.Windows.Forms.CheckBox
    Friend WithEvents cbPDFSubforms As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CBPDFRegionRenderType As System.Windows.Forms.ComboBox

#End Region
    Public ds As New DataSet
    Friend WithEvents BtnDPDelete As System.Windows.Forms.Button
    Friend WithEvents BtnDPAddNew As System.Windows.Forms.Button
    Friend WithEvents BtnDPDown As System.Windows.Forms.Button
    Friend WithEvents BtnDPUp As System.Windows.Forms.Button
    Friend WithEvents LBDatapaths As System.Windows.Forms.ListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TPProperties As System.Windows.Forms.TabPage
    Friend WithEvents TPDatamap As System.Windows.Forms.TabPage
    Friend WithEvents LBDPOrderBy As System.Windows.Forms.Label
#End Region
End Class
