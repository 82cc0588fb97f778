Partial Class UCDatapath
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Because the field is declared WithEvents, any method with a Handles clause naming it is
    ''' attached to whichever column object is assigned here, and assigning a new object moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents DGCSMiField1p As LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
    ''' <summary>
    ''' A DataGridTableStyle styles a DataGrid only when its MappingName matches the name of the
    ''' bound table or list, and then it uses only the columns added to its GridColumnStyles.
    ''' </summary>
    Friend WithEvents DGTSDatamap2p As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DGCSMiField2p As LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
    ''' <summary>
    ''' A DataGridTextBoxColumn edits its cells as text and shows the data column named by its own
    ''' MappingName.
    ''' </summary>
    Friend WithEvents DGCSCustField2p As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents BtnBusRules As System.Windows.Forms.Button
    Friend WithEvents CBIMViewMode As System.Windows.Forms.ComboBox
    Friend WithEvents LBIMVIewMode As System.Windows.Forms.Label
    Friend WithEvents CBIMBackground As System.Windows.Forms.CheckBox
    Friend WithEvents cbBackgroundImages As System.Windows.Forms.CheckBox
    Friend WithEvents BtnAddAllTabOrder As System.Windows.Forms.Button
    Friend WithEvents CBPDFType As System.Windows.Forms.ComboBox
    Friend WithEvents PNPDFProperties As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBPDFPageRenderType As System.Windows.Forms.ComboBox
    Friend WithEvents CBPDFCheckboxRenderType As System.Windows.Forms.ComboBox
    Friend WithEvents CBPDFFreeformRenderType As System.Windows.Forms.ComboBox
    Friend WithEvents CBPDFCTextRenderType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TBPDFPageRange As System.Windows.Forms.TextBox
    Friend WithEvents cbCSVHeaders As System.Windows.Forms.CheckBox
End Class
