' Loads one MFDatapath into the control's tabs and datamap grid, checks the user's edits, and
' writes them back. LoadSelectedDatapath takes the datapath at the list box's selected index from
' m_aryDatapaths and records that index in m_nSelectedDP. It then calls LoadDatapath, which
' rebuilds the m_dtDatamap table and fills every control from the object. SaveDatapath runs
' ValidateDatapath, copies the controls and grid rows into the datapath at m_nSelectedDP, then
' rebuilds the list box and reselects an entry. GetDatapathType and SetDPTypeSelIndex convert
' between DPType values and type-combo indices through _xTypesToIndices, and picklist mode offers
' a smaller set of types.
Option Explicit On
Option Strict Off

Imports System.Resources
Imports System.Windows.Forms
Imports System.Xml

Imports TalroVel.ElroVel


Imports System.IO


Partial Public Class UCDatapath
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#Region " Private vars "


#End Region

#End Region

#Region " Get/set data "
    ''' <summary>
    ''' Replaces whatever the control was showing with the contents of xdp. The grid table is
    ''' rebuilt from scratch on every call, so its name and columns always follow the current type
    ''' and picklist mode. The reference is kept in m_dp so the lock checks below can use it.
    ''' </summary>
    Public Sub LoadDatapath(ByRef xdp As MFDatapath)
        'Set reference
        Me.m_dp = xdp

        Dim i As Integer
        Dim nm As MFDatamap

        ' BeginLoadData suspends notifications, index upkeep and constraints while the rows are
        ' loaded. EndLoadData after the loop turns them back on, so the two calls must stay
        ' paired.
        m_dtDatamap.BeginLoadData()

        'Wipe out any previous data
        m_dtDatamap.Clear()

        ' -1 means no imagemap is selected. The index is reset because an index from the
        ' previously shown datapath would not apply to this one.
        m_nSelectedIM = -1

        'Load new data

        'Toggle "delete datapath" button depending on type
        If xdp.Type = MFDatapath.DPType.WorkplaceForms Then
            'Can't delete Workplace Point-Up Forms datapath
            BtnDPDelete.Enabled = False
            ' The type combo is locked as well, so a Workplace datapath cannot be switched to
            ' another type.
            CBDPType.Enabled = False
        Else
            'Enabled for all but Workplace datpaths
            BtnDPDelete.Enabled = True
            CBDPType.Enabled = True

            ' Delete is disabled only when both the datapath's delete-lock flag and the form lock
            ' are on. Either one alone leaves the button enabled.
            If m_dp IsNot Nothing AndAlso (m_dp.FormLock_LockDelete And m_form.FormLock.IsLocked()) Then
                'make it read-only
                BtnDPDelete.Enabled = False
            End If

        End If

        'Set datamap table name
        Select Case xdp.Type
            ' The table name depends on the type and the picklist mode. For example, ODBC gives
            ' "Datamap2p" in picklist mode and "Datamap2" otherwise, and CSV in picklist mode also
            ' gives "Datamap2p". MSJet gives "Datamap3" in either mode, and every other type falls
            ' through to Case Else.
            Case MFDatapath.DPType.ODBC
                If m_bPicklistMode Then
                    m_dtDatamap.TableName = "Datamap2p"
                Else
                    m_dtDatamap.TableName = "Datamap2"
                End If

            Case MFDatapath.DPType.MSJet
                m_dtDatamap.TableName = "Datamap3"
            Case MFDatapath.DPType.CSV
                If m_bPicklistMode Then
                    m_dtDatamap.TableName = "Datamap2p"
                Else
                    m_dtDatamap.TableName = "Datamap1"
                End If

            Case Else
                If m_bPicklistMode Then
                    m_dtDatamap.TableName = "Datamap1p"
                Else
                    m_dtDatamap.TableName = "Datamap1"
                End If
        End Select

        'Setup columns
        m_dtDatamap.Columns.Clear()
        ' The columns are added in a fixed order, and the loop below plus ValidateDatapath and
        ' SaveDatapath read them by position: 0 MiField, 1 CustField, 2 Unique, 3 Type, 4 Size, 5
        ' Value. Reordering them breaks all three.
        Dim cFld As DataColumn

        'MiField / CustField columns
        cFld = m_dtDatamap.Columns.Add("MiField")
        cFld.DefaultValue = ""

        cFld = m_dtDatamap.Columns.Add("CustField")
        cFld.DefaultValue = ""

        ' Unique is the only typed column; the rest hold strings, which is why Size defaults to
        ' the text "0".
        cFld = m_dtDatamap.Columns.Add("Unique", Type.GetType("System.Boolean"))
        cFld.DefaultValue = False

        'New picklist columns
        cFld = m_dtDatamap.Columns.Add("Type")
        cFld.DefaultValue = ""

        cFld = m_dtDatamap.Columns.Add("Size")
        cFld.DefaultValue = "0"

        cFld = m_dtDatamap.Columns.Add("Value")
        cFld.DefaultValue = ""


        'populate datamap table
        Dim sRow(5) As String

        ' All six slots of sRow are assigned on every pass, including an empty Type for unknown
        ' values, so nothing from the previous datamap carries over into the next row.
        For i = 0 To xdp.Datamaps.Count - 1
            nm = DirectCast(xdp.Datamaps.Item(i), MFDatamap)

            'MiField / CustField columns
            sRow(0) = nm.MiField
            sRow(1) = nm.CustField
            ' With Option Strict Off the Boolean is stored as the text "True" or "False", and the
            ' Boolean Unique column converts it back when the row is loaded.
            sRow(2) = nm.Unique

            'New picklist columns
            Select Case nm.Type
                'Replace enumerated value with relevent datamap string resource
                Case MFDatamap.DMType.Bit
                    ' The grid shows the localized resource text, not the enum name. SaveDatapath
                    ' maps the text back by comparing it with these same four resource strings, so
                    ' the two lists must stay in step.
                    sRow(3) = rm.GetString("DMType_Bit") '"Bit (String 0/1)"
                Case MFDatamap.DMType.Int
                    sRow(3) = rm.GetString("DMType_Integer") '"Integer"
                Case MFDatamap.DMType.Memo
                    sRow(3) = rm.GetString("DMType_Memo") '"Memo (Blob)"
                Case MFDatamap.DMType.Text
                    sRow(3) = rm.GetString("DMType_Text") '"Text (String)"
                Case Else
                    sRow(3) = ""
            End Select

            sRow(4) = nm.Size
            sRow(5) = nm.Value

            ' Passing True accepts each new row, so every loaded row starts Unchanged. The table
            ' has no primary key, so each call appends a row.
            m_dtDatamap.LoadDataRow(sRow, True)
        Next

        m_dtDatamap.EndLoadData()

        'Need to reassign the dgrid to make sure everything's OK.
        DGDatamap.DataSource = Nothing
        ' Setting the source to Nothing before reassigning it forces the grid to rebind to the
        ' newly rebuilt columns, not keep the old layout.
        DGDatamap.DataSource = m_dtDatamap

        'General tab
        TBDPName.Text = xdp.Name
        ' A type with no entry for the current mode, such as XML in picklist mode, leaves the
        ' combo's previous selection in place.
        SetDPTypeSelIndex(xdp.Type)
        ' Scope and the PDF settings are stored as plain combo indices, so the order of the combo
        ' items must match the stored numbers. A value outside the item range makes the
        ' SelectedIndex setter throw.
        Me.CBDPScope.SelectedIndex = xdp.Scope

        'SQL tab
        TBDPDatabase.Text = xdp.DatabaseName
        Me.CBDPExtension.SelectedItem = xdp.Extension
        TBDPHostname.Text = xdp.HostName
        TBDPTable.Text = xdp.Table
        TBDPUsername.Text = xdp.Username
        TBDPPassword.Text = xdp.Password
        TBDPKeyQuery.Text = xdp.KeyQuery
        TBDPWhere.Text = xdp.Where
        TBDPOrderBy.Text = xdp.OrderBy

        'Options tab
        Me.cbBackgroundImages.Checked = xdp.IncludeBackgroundImages
        Me.cbCSVHeaders.Checked = xdp.IncludeCSVHeaders
        Me.cbAllFields.Checked = xdp.IncludeAllFields
        Me.cbSubforms.Checked = xdp.IncludeSubformData

        'PDF tab
        Me.CBPDFType.SelectedIndex = xdp.PDFType
        Me.CBPDFCTextRenderType.SelectedIndex = xdp.PDFCTextRenderType
        Me.CBPDFFreeformRenderType.SelectedIndex = xdp.PDFFreeformRenderType
        Me.CBPDFCheckboxRenderType.SelectedIndex = xdp.PDFCheckboxRenderType
        Me.CBPDFRegionRenderType.SelectedIndex = xdp.PDFRegionRenderType
        Me.CBPDFPageRenderType.SelectedIndex = xdp.PDFPageRenderType
        Me.TBPDFPageRange.Text = xdp.PDFPageRange
        ' The PDF tab's subform checkbox is filled from the same IncludeSubformData flag as the
        ' Options tab checkbox.
        Me.cbPDFSubforms.Checked = xdp.IncludeSubformData


        LoadImagemaps(xdp.Imagemaps)

        'XPath tab
        tbImpsUsername.Text = xdp.ImpersonationUsername
        tbImpsDomain.Text = xdp.ImpersonationDomain
        tbImpsPassword.Text = xdp.ImpersonationPassword


        ' Every datapath control is disabled only when both the edit-lock flag and the form lock
        ' are on; otherwise all of them are re-enabled.
        If m_dp IsNot Nothing Then
            If m_dp.FormLock_LockEdit And m_form.FormLock.IsLocked() Then
                EnableDatapathControls(False)
            Else
                EnableDatapathControls(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' This assumes the list has a selection, because SelectedIndex -1 would be out of range for
    ''' m_aryDatapaths. m_nSelectedDP is the index SaveDatapath later writes back to.
    ''' </summary>
    Private Sub LoadSelectedDatapath()
        Dim xdp As MFDatapath

        xdp = DirectCast(m_aryDatapaths.Item(LBDatapaths.SelectedIndex), MFDatapath)
        m_nSelectedDP = LBDatapaths.SelectedIndex
        Me.LoadDatapath(xdp)

    End Sub

    ''' <summary>
    ''' Does the reverse of SetDPTypeSelIndex. In picklist mode only Static, CSV and ODBC are
    ''' recognized. An index that matches no entry leaves nType at the enum's zero value.
    ''' </summary>
    Private Function GetDatapathType() As MFDatapath.DPType
        Dim nType As MFDatapath.DPType

        If m_bPicklistMode Then
            Select Case CBDPType.SelectedIndex
                ' The Case expressions are not constants, so each one is looked up and tested in
                ' order and the first match wins.
                Case Convert.ToInt32(_xTypesToIndices("DPType_Static"))
                    nType = MFDatapath.DPType.DPStatic
                Case Convert.ToInt32(_xTypesToIndices("DPType_CSV"))
                    nType = MFDatapath.DPType.CSV
                Case Convert.ToInt32(_xTypesToIndices("DPType_ODBC"))
                    nType = MFDatapath.DPType.ODBC
            End Select
        Else
            Select Case CBDPType.SelectedIndex
                Case Convert.ToInt32(_xTypesToIndices("DPType_CSV"))
                    nType = MFDatapath.DPType.CSV
                Case Convert.ToInt32(_xTypesToIndices("DPType_XML"))
                    nType = MFDatapath.DPType.XML
                Case Convert.ToInt32(_xTypesToIndices("DPType_MSJet"))
                    nType = MFDatapath.DPType.MSJet
                Case Convert.ToInt32(_xTypesToIndices("DPType_ODBC"))
                    nType = MFDatapath.DPType.ODBC
                Case Convert.ToInt32(_xTypesToIndices("DPType_Image"))
                    nType = MFDatapath.DPType.Image
                Case Convert.ToInt32(_xTypesToIndices("DPType_InkML"))
                    nType = MFDatapath.DPType.InkML
                Case Convert.ToInt32(_xTypesToIndices("DPType_SendToServer"))
                    nType = MFDatapath.DPType.SendToServer
                Case Convert.ToInt32(_xTypesToIndices("DPType_SessionExport"))
                    nType = MFDatapath.DPType.Session_Export
                Case Convert.ToInt32(_xTypesToIndices("DPType_Extension"))
                    nType = MFDatapath.DPType.Extension
                Case Convert.ToInt32(_xTypesToIndices("DPType_Outlook_Task"))
                    nType = MFDatapath.DPType.Outlook_Task
                Case Convert.ToInt32(_xTypesToIndices("DPType_Outlook_Mail"))
                    nType = MFDatapath.DPType.Outlook_Mail
                Case Convert.ToInt32(_xTypesToIndices("DPType_Outlook_Contact"))
                    nType = MFDatapath.DPType.Outlook_Contact
                Case Convert.ToInt32(_xTypesToIndices("DPType_Outlook_Appointment"))
                    nType = MFDatapath.DPType.Outlook_Appointment
                Case Convert.ToInt32(_xTypesToIndices("DPType_PDF"))
                    nType = MFDatapath.DPType.PDF
                Case Convert.ToInt32(_xTypesToIndices("DPType_XPath"))
                    nType = MFDatapath.DPType.XPath
                Case Convert.ToInt32(_xTypesToIndices("DPType_WorkplaceForms"))
                    nType = MFDatapath.DPType.WorkplaceForms
            End Select
        End If

        Return nType
    End Function
    ''' <summary>
    ''' Mirrors GetDatapathType; both methods must use the same _xTypesToIndices keys for each type,
    ''' or a saved type would load into the wrong combo entry.
    ''' </summary>
    Private Sub SetDPTypeSelIndex(ByVal n As MFDatapath.DPType)


        If m_bPicklistMode Then
            Select Case n
                Case MFDatapath.DPType.DPStatic
                    ' Under Option Strict Off the dictionary value is converted to Integer
                    ' implicitly when it is assigned to SelectedIndex.
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Static")
                Case MFDatapath.DPType.CSV
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_CSV")
                Case MFDatapath.DPType.ODBC
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_ODBC")
            End Select
        Else
            Select Case n
                Case MFDatapath.DPType.CSV
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_CSV")
                Case MFDatapath.DPType.XML
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_XML")
                Case MFDatapath.DPType.MSJet
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_MSJet")
                Case MFDatapath.DPType.ODBC
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_ODBC")
                Case MFDatapath.DPType.Image
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Image")
                Case MFDatapath.DPType.InkML
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_InkML")
                Case MFDatapath.DPType.SendToServer
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_SendToServer")
                Case MFDatapath.DPType.Session_Export
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_SessionExport")
                Case MFDatapath.DPType.Extension
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Extension")
                Case MFDatapath.DPType.Outlook_Task
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Outlook_Task")
                Case MFDatapath.DPType.Outlook_Mail
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Outlook_Mail")
                Case MFDatapath.DPType.Outlook_Contact
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Outlook_Contact")
                Case MFDatapath.DPType.Outlook_Appointment
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_Outlook_Appointment")
                Case MFDatapath.DPType.PDF
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_PDF")
                Case MFDatapath.DPType.XPath
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_XPath")
                Case MFDatapath.DPType.WorkplaceForms
                    CBDPType.SelectedIndex = _xTypesToIndices.Item("DPType_WorkplaceForms")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, showing one message box and
    ''' returning False. It reads the controls and the grid, not the datapath object, so it judges
    ''' unsaved edits. It may also append ".mdb" to the database box and commits the grid table's
    ''' row states.
    ''' </summary>
    Public Function ValidateDatapath() As Boolean
        Dim i As Integer
        Dim nDPType As MFDatapath.DPType

        ' The type comes from the combo, so the checks follow a type change the user has not saved
        ' yet.
        nDPType = GetDatapathType()

        'Validate general data
        If TBDPName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_NameRequired"), MsgBoxStyle.Exclamation)
            Return False
        End If

        Dim sPath As String = TBDPDatabase.Text

        'Ensure the db extension appears for an MSJet type datapath
        If nDPType = MFDatapath.DPType.MSJet Then
            ' For example, "orders" becomes "orders.mdb", while "Orders.MDB" is left alone because
            ' the test is lowercased. The appended text stays in the box even if a later check
            ' fails.
            If Not (sPath.ToLower.EndsWith(".mdb")) Then
                'Make sure there's an ".mdb" extension on the file otherwise blow up later on
                TBDPDatabase.Text &= ".mdb"
                sPath = TBDPDatabase.Text
            End If
        End If

        If Not (sPath = "") Then
            ' Rejects a path containing any of * ? < > |. An empty path skips this check. The
            ' message differs depending on whether the path names a database (MSJet or ODBC) or a
            ' file.
            If System.Text.RegularExpressions.Regex.Match(sPath, "[\*\?<>\|]").Success Then

                If nDPType = MFDatapath.DPType.MSJet Or _
                    nDPType = MFDatapath.DPType.ODBC Then

                    MFDMsgBox(rm.GetString("ValErr_InvalidDBNameChars"), MsgBoxStyle.Exclamation)
                Else
                    MFDMsgBox(rm.GetString("ValErr_InvalidFileNameChars"), MsgBoxStyle.Exclamation)
                End If
                Return False

            End If
        End If

        'Validate file extension
        If nDPType = MFDatapath.DPType.Extension And CBDPExtension.SelectedItem = Nothing Then
            ' Extension-type datapaths must have an item chosen in the extension combo.
            MFDMsgBox(rm.GetString("ValErr_ExtRequired"), MsgBoxStyle.Exclamation)
            Return False
        End If

        'Validate SQL datapath params
        If (nDPType = MFDatapath.DPType.ODBC) Or (nDPType = MFDatapath.DPType.MSJet) Then
            ' Both SQL-backed types require a table name; other types may leave it empty.
            If TBDPTable.Text = "" Then
                MFDMsgBox(rm.GetString("ValErr_TableRequired"), MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        ' A PDF page range must be non-empty and must parse. The parser returns its error text
        ' through strErrMsg. The parsed list is thrown away here, because SaveDatapath parses the
        ' range again to store it.
        If nDPType = MFDatapath.DPType.PDF Then
            If TBPDFPageRange.Text = "" Then
                MFDMsgBox(rm.GetString("ValErr_PageRangeRequired"), MsgBoxStyle.Exclamation)
                Return False
            End If

            Dim lstPageList As System.Collections.ArrayList = Nothing
            Dim strErrMsg As String = ""

            If Not MFDatapath.ValidatePDFPageRange(TBPDFPageRange.Text, m_form, lstPageList, strErrMsg) Then
                MFDMsgBox(strErrMsg, MsgBoxStyle.Exclamation)
                Return False
            End If

        End If


        'Validate datamap/imagemap
        Select Case nDPType
            'Datapaths which need at least one datamap if there is no imagemap
            Case MFDatapath.DPType.ODBC, _
            MFDatapath.DPType.Outlook_Task, _
            MFDatapath.DPType.Outlook_Mail, _
            MFDatapath.DPType.Outlook_Contact, _
            MFDatapath.DPType.Outlook_Appointment, _
            MFDatapath.DPType.MSJet, _
            MFDatapath.DPType.DPStatic
                ' These types pass if there is at least one datamap row or at least one imagemap.
                ' For example, zero rows with one imagemap passes, while zero of both fails.
                If m_dtDatamap.Rows.Count < 1 AndAlso m_aryImagemaps.Count < 1 Then
                    MFDMsgBox(rm.GetString("ValErr_DatamapsRequired"), MsgBoxStyle.Exclamation)
                    Return False
                End If

            Case MFDatapath.DPType.CSV, MFDatapath.DPType.XML
                ' CSV and XML also pass with no maps at all when "all fields" is checked. Types
                ' not listed in this Select have no map-count requirement.
                If Not Me.cbAllFields.Checked AndAlso Me.m_dtDatamap.Rows.Count < 1 AndAlso Me.m_aryImagemaps.Count < 1 Then
                    MFDMsgBox(rm.GetString("ValErr_DatamapsRequired"), MsgBoxStyle.Exclamation)
                    Return False
                End If
        End Select


        'Validate datamap
        Dim row As DataRow
        Dim sMsg As String

        ' AcceptChanges finishes rows still being edited and removes rows marked deleted. This way
        ' the loop sees the grid's current values, and Rows.Count counts only the remaining rows.
        m_dtDatamap.AcceptChanges()

        For i = 0 To m_dtDatamap.Rows.Count - 1
            row = m_dtDatamap.Rows(i)

            ' Every row needs a MiField. The message is built with the branded product-family
            ' name.
            If row(0) = "" Then
                MFDMsgBox(String.Format(rm.GetString("ValErr_DMMiFieldRequired"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.Exclamation)

                Return False
            End If

            If m_bPicklistMode Then
                sMsg = rm.GetString("ValErr_PLDMCustFieldRequired")
            Else
                sMsg = rm.GetString("ValErr_DMCustFieldRequired")
            End If

            ' CustField is required for every type except Static, and both null and empty values
            ' are rejected. Picklist mode uses its own message text.
            If Not (nDPType = MFDatapath.DPType.DPStatic) Then
                If (row.IsNull(1)) Then
                    MFDMsgBox(sMsg, MsgBoxStyle.Exclamation)
                    Return False
                ElseIf row(1) = "" Then
                    MFDMsgBox(sMsg, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            ' Only MSJet datapaths have their Size column checked.
            If nDPType = MFDatapath.DPType.MSJet Then
                If Not (row.IsNull(4)) Then
                    'This eventually gets converted to Anydata, which is 255 chars MAX
                    Dim sFldLen As String = CType(row(4), String)
                    If Not (sFldLen = "") Then
                        ' The limit is inclusive: a size of 255 passes and 256 fails. An empty
                        ' size cell is not checked, and a non-numeric size is rejected.
                        If Not IsNumeric(sFldLen) OrElse CDbl(sFldLen) > 255 Then
                            MFDMsgBox(rm.GetString("ValErr_DMBadTextFieldSize"), MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                End If
            End If

        Next


        'validate XPath impersonation.
        If Not tbImpsUsername.Text = String.Empty AndAlso tbImpsPassword.Text = String.Empty Then
            ' A username without a password is rejected. A password with no username, or a domain
            ' on its own, is allowed.
            MFDMsgBox(rm.GetString("ValErr_ImperPWReq"), MsgBoxStyle.Exclamation)
            Return False
        End If

        'Passed it all!
        Return True

    End Function
    ''' <summary>
    ''' The optional nNewSel lets the caller choose which list entry is selected after saving; -1
    ''' reselects the datapath just saved. Returns False when the imagemap save or validation fails,
    ''' before any field of the datapath has been assigned.
    ''' </summary>
    Public Function SaveDatapath(Optional ByVal nNewSel As Integer = -1) As Boolean
        LogLine("SaveDatapath: index=" & LBDatapaths.SelectedIndex)

        'Check to be sure we HAVE a currently selected datapath.
        'This can happen if no datapaths exist (e.g. after a picklist conversion to a form)
        If m_nSelectedDP < 0 Then
            ' With no datapath selected there is nothing to write, and returning True lets callers
            ' carry on as if the save succeeded.
            Return True
        End If


        'Save any pending imagemap changes
        If Not Me.SaveImageMap(-1) Then
            Return False
        End If

        ' Validation runs before anything is written, so a failure leaves the datapath object
        ' unchanged apart from the ".mdb" suffix that may have been added to the text box.
        If Not (ValidateDatapath()) Then Return False

        Dim i As Integer
        Dim xdp As MFDatapath
        Dim xdm As MFDatamap

        ' The fields are written into the object held in m_aryDatapaths itself, so any other code
        ' holding that same object sees the changes.
        xdp = DirectCast(m_aryDatapaths.Item(m_nSelectedDP), MFDatapath)

        'Set props from data
        'General tab
        xdp.Name = TBDPName.Text
        ' The type comes from the combo; in picklist mode it can only be Static, CSV or ODBC.
        xdp.Type = GetDatapathType()
        xdp.Scope = Me.CBDPScope.SelectedIndex

        'SQL tab
        xdp.DatabaseName = TBDPDatabase.Text
        ' When no extension item is selected, the cast yields Nothing and that is what gets
        ' stored.
        xdp.Extension = CType(CBDPExtension.SelectedItem, String)
        xdp.HostName = TBDPHostname.Text
        xdp.Table = TBDPTable.Text
        xdp.Username = TBDPUsername.Text
        xdp.Password = TBDPPassword.Text
        xdp.KeyQuery = TBDPKeyQuery.Text
        xdp.Where = TBDPWhere.Text
        xdp.OrderBy = TBDPOrderBy.Text

        'Options tab
        xdp.IncludeBackgroundImages = cbBackgroundImages.Checked
        xdp.IncludeCSVHeaders = cbCSVHeaders.Checked
        xdp.IncludeAllFields = cbAllFields.Checked
        xdp.IncludeSubformData = cbSubforms.Checked

        'PDF tab
        xdp.PDFType = CBPDFType.SelectedIndex
        xdp.PDFCTextRenderType = CBPDFCTextRenderType.SelectedIndex
        xdp.PDFFreeformRenderType = CBPDFFreeformRenderType.SelectedIndex
        xdp.PDFCheckboxRenderType = CBPDFCheckboxRenderType.SelectedIndex
        xdp.PDFRegionRenderType = CBPDFRegionRenderType.SelectedIndex
        xdp.PDFPageRenderType = CBPDFPageRenderType.SelectedIndex
        xdp.PDFPageRange = TBPDFPageRange.Text

        'Parse the PageRange into a logical page list with which SendToServer can work
        Dim lstPageList As System.Collections.ArrayList = Nothing
        Dim strErrMsg As String = ""
        ' The return value is ignored. For PDF datapaths ValidateDatapath has already run the same
        ' parse successfully. For other types the range was never checked, and whatever list the
        ' call leaves in lstPageList is stored anyway.
        MFDatapath.ValidatePDFPageRange(xdp.PDFPageRange, m_form, lstPageList, strErrMsg)
        xdp.PDFPageList = lstPageList

        'Datamap
        xdp.Datamaps.Clear()

        ' The datamaps are rebuilt from scratch, one new MFDatamap per grid row in grid order.
        ' AcceptChanges first commits pending edits and drops deleted rows.
        m_dtDatamap.AcceptChanges()
        For i = 0 To m_dtDatamap.Rows.Count - 1
            xdm = New MFDatamap
            Dim row As DataRow = m_dtDatamap.Rows(i)

            'MiField / CustField columns

            If IsDBNull(row(0)) Then
                xdm.MiField = ""
            Else
                xdm.MiField = CType(row(0), String)
            End If

            If IsDBNull(row(1)) Then
                xdm.CustField = ""
            Else
                xdm.CustField = CType(row(1), String)
            End If

            ' Unique defaults to False, so new rows always have a Boolean to cast. The Type text
            ' after it is matched against the same four resource strings LoadDatapath used, and
            ' text that matches none of them leaves Type as the new MFDatamap was built.
            xdm.Unique = CType(row(2), Boolean)

            'New picklist columns
            'Convert from datamap string representation to enumerated value
            If row(3) = rm.GetString("DMType_Integer") Then
                'Integer
                xdm.Type = MFDatamap.DMType.Int
            ElseIf row(3) = rm.GetString("DMType_Bit") Then
                'Bit
                xdm.Type = MFDatamap.DMType.Bit
            ElseIf row(3) = rm.GetString("DMType_Text") Then
                'Text
                xdm.Type = MFDatamap.DMType.Text
            ElseIf row(3) = rm.GetString("DMType_Memo") Then
                'Memo
                xdm.Type = MFDatamap.DMType.Memo
            End If

            ' A null, empty or non-numeric size stores 0.
            If IsDBNull(row(4)) Then
                xdm.Size = 0
            ElseIf row(4) = "" Then
                'Empty textfields actually cause m_dtDatamap to write "", can blow up conversion.
                xdm.Size = 0
            ElseIf IsNumeric(row(4)) Then
                ' The numeric text is converted with rounding to the nearest even integer. For
                ' example, "12" gives 12, "2.5" gives 2 and "3.5" gives 4.
                xdm.Size = CType(row(4), Integer)
            Else
                xdm.Size = 0
            End If

            If IsDBNull(row(5)) Then
                xdm.Value = ""
            Else
                xdm.Value = CType(row(5), String)
            End If

            xdp.Datamaps.Add(xdm)
        Next

        'Save Imagemaps
        xdp.Imagemaps.Clear()
        ' The datapath's imagemap list is cleared and refilled in m_aryImagemaps order.
        For i = 0 To m_aryImagemaps.Count - 1
            xdp.Imagemaps.Add(m_aryImagemaps.Item(i))
        Next

        ' The flag is set before the two steps here that change the list box's selection: clearing
        ' and refilling the list, and then reselecting an entry.
        m_bIgnoreDPChange = True
        Me.LoadDatapathList()
        m_bIgnoreDPChange = True
        ' Rebuilding the list clears its selection, so an entry is selected again here.
        ' m_nSelectedDP itself is not updated here, even when nNewSel picks a different entry.
        If nNewSel > -1 Then
            LBDatapaths.SelectedIndex = nNewSel
        Else
            LBDatapaths.SelectedIndex = m_nSelectedDP
        End If

        'Save impersonation info
        xdp.ImpersonationUsername = tbImpsUsername.Text
        ' The impersonation fields are written after the list is rebuilt. They do not affect the
        ' names shown in the list.
        xdp.ImpersonationDomain = tbImpsDomain.Text
        xdp.ImpersonationPassword = tbImpsPassword.Text

        Return True

    End Function

    ''' <summary>
    ''' Adds the names in m_aryDatapaths order, so list index i always refers to datapath i.
    ''' LoadSelectedDatapath and SaveDatapath both rely on this. BeginUpdate and EndUpdate stop
    ''' repainting while the list is refilled.
    ''' </summary>
    Private Sub LoadDatapathList()
        Dim i As Integer
        Dim dp As MFDatapath

        LBDatapaths.BeginUpdate()
        LBDatapaths.Items.Clear()

        For i = 0 To m_aryDatapaths.Count - 1
            dp = m_aryDatapaths.Item(i)
            LBDatapaths.Items.Add(dp.Name)
        Next

        LBDatapaths.EndUpdate()
    End Sub


#End Region

End Class
