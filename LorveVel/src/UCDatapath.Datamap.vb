' Partial class for the datapath editor control. It reconfigures the form when the datapath type
' or scope changes, adds extensions, opens the business-rules dialog, edits the datamap grid, and
' validates the image map. The type-change handler sets each input's visibility first, then copies
' it onto the matching labels, then calls UpdateControlsForScope, which may override the key, host
' and where fields. m_dtDatamap backs the DGDatamap grid and is shared by the bulk-add and
' row-move handlers. After every move or grid interaction the up/down buttons are recomputed so
' they match the selection.
#Region " Imports "

Imports System
Imports System.Xml
Imports System.Collections
Imports System.Resources
Imports System.Text
Imports System.Drawing.Printing

Imports TD.SandBar

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data
Imports TalroVel.MiForms

Imports System.ComponentModel

Imports System.Globalization.CultureInfo


#End Region


Partial Public Class UCDatapath
	Inherits System.Windows.Forms.UserControl

#Region " Private Event Functions "

			''' <summary>
			''' Rebuilds the whole editor for the newly chosen datapath type. It sets the database
			''' label text, re-enables tab contents and hides the optional checkboxes. A large
			''' Select then sets each input per type, and a second Select picks the datamap table
			''' name. Next it adds or removes the datamap and image-map tabs, and finally mirrors
			''' input visibility onto the labels.
			''' </summary>
			Private Sub CBDPType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBDPType.SelectedIndexChanged
				Dim xType As MFDatapath.DPType = GetDatapathType()

				' DPStatic, SendToServer and the Outlook types have no case here, so the label
				' keeps its previous text; those types hide TBDPDatabase, and the label follows
				' that visibility further down.
				Select Case xType
					Case MFDatapath.DPType.CSV
						Me.LBDPDatabase.Text = rm.GetString("CSV_file")
					Case MFDatapath.DPType.XML
						Me.LBDPDatabase.Text = rm.GetString("XML_file")
					Case MFDatapath.DPType.ODBC
						Me.LBDPDatabase.Text = rm.GetString("ODBC_data_source")
					Case MFDatapath.DPType.Image
						Me.LBDPDatabase.Text = rm.GetString("Image_file")
					Case MFDatapath.DPType.InkML
						Me.LBDPDatabase.Text = rm.GetString("InkML_file")
					Case MFDatapath.DPType.Extension
						Me.LBDPDatabase.Text = rm.GetString("Extension")
					Case MFDatapath.DPType.MSJet
					Me.LBDPDatabase.Text = rm.GetString("MS_Jet_file")
					Case MFDatapath.DPType.Session_Export
					Me.LBDPDatabase.Text = rm.GetString("Session_File")
					Case MFDatapath.DPType.PDF
					Me.LBDPDatabase.Text = rm.GetString("PDF_File")
					Case MFDatapath.DPType.XPath
					Me.LBDPDatabase.Text = rm.GetString("XML_file")
					Case MFDatapath.DPType.WorkplaceForms
					Me.LBDPDatabase.Text = rm.GetString("XFD_file")
		End Select

				' Re-enables every control on the second, third and fourth tab pages when they
				' exist; the count guards are needed because some types remove tab pages below.
				Me.TBDPName.Enabled = True
				If Me.TabControl1.TabPages.Count > 1 Then
					For Each con As Control In Me.TabControl1.TabPages(1).Controls
						con.Enabled = True
					Next
				End If
				If Me.TabControl1.TabPages.Count > 2 Then
					For Each con As Control In Me.TabControl1.TabPages(2).Controls
						con.Enabled = True
					Next
				End If
		If Me.TabControl1.TabPages.Count > 3 Then
			For Each con As Control In Me.TabControl1.TabPages(3).Controls
				con.Enabled = True
			Next
		End If

		' Hides and disables all optional checkboxes first, so only the type cases below that need
		' one turn it back on.
		cbBackgroundImages.Enabled = False
		cbBackgroundImages.Visible = False
				cbCSVHeaders.Enabled = False
				cbCSVHeaders.Visible = False

				cbAllFields.Enabled = False
				cbAllFields.Visible = False

		cbSubforms.Enabled = False
		cbSubforms.Visible = False

				Me.TBDPDatabase.Enabled = True
				' The first case groups the non-database types. A nested Select sets their scope,
				' path and extension inputs, and then the connection and query inputs are hidden
				' for the whole group.
				Select Case xType
					Case MFDatapath.DPType.XML, MFDatapath.DPType.Image, MFDatapath.DPType.SendToServer, _
						MFDatapath.DPType.Extension, _
						MFDatapath.DPType.Outlook_Task, _
						MFDatapath.DPType.Outlook_Mail, _
						MFDatapath.DPType.Outlook_Contact, _
						MFDatapath.DPType.Outlook_Appointment, MFDatapath.DPType.InkML, _
						MFDatapath.DPType.PDF

				Select Case xType
					Case MFDatapath.DPType.PDF
						Me.PNPDFProperties.Visible = True
						Me.PNPDFProperties.Enabled = True
						Me.CBDPScope.Visible = True
						Me.CBDPScope.Enabled = True
						Me.TBDPDatabase.Visible = True
						Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False
					Case MFDatapath.DPType.SendToServer
						' SendToServer forces scope index 1 while hiding the scope box; the
						' Outlook and Extension cases below force index 0 instead.
						Me.CBDPScope.SelectedIndex = 1 : Me.CBDPScope.Visible = False
						Me.TBDPDatabase.Visible = False : Me.CBDPExtension.Visible = False
						Me.PNPDFProperties.Visible = False
					Case MFDatapath.DPType.Outlook_Task, MFDatapath.DPType.Outlook_Mail,
							 MFDatapath.DPType.Outlook_Contact, MFDatapath.DPType.Outlook_Appointment
						Me.CBDPScope.SelectedIndex = 0 : Me.CBDPScope.Visible = False
						Me.TBDPDatabase.Visible = False : Me.CBDPExtension.Visible = False
						Me.PNPDFProperties.Visible = False
					Case MFDatapath.DPType.Extension
						Me.CBDPScope.SelectedIndex = 0 : Me.CBDPScope.Visible = False
						Me.TBDPDatabase.Visible = False
						' Only Extension shows the extension combo, and BNAddExtension later
						' follows that visibility.
						Me.CBDPExtension.Visible = True : Me.CBDPExtension.Enabled = True
						Me.PNPDFProperties.Visible = False
					Case MFDatapath.DPType.XML
						Me.CBDPScope.Visible = True : Me.CBDPScope.Enabled = True
						Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False
						Me.PNPDFProperties.Visible = False
						cbAllFields.Enabled = True
						cbAllFields.Visible = True
						cbSubforms.Visible = True
					Case Else
						Me.CBDPScope.Visible = True : Me.CBDPScope.Enabled = True
						Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False : Me.PNPDFProperties.Visible = False
				End Select
				' Applies to every type in the first case group: none of them uses a host, table,
				' credentials, key query, where or order-by.
				Me.TBDPHostname.Visible = False
						Me.TBDPTable.Visible = False : Me.TBDPUsername.Visible = False
						Me.TBDPPassword.Visible = False : Me.TBDPKeyQuery.Visible = False
						Me.TBDPWhere.Visible = False : Me.TBDPOrderBy.Visible = False

				Case MFDatapath.DPType.ODBC, MFDatapath.DPType.MSJet
						' In picklist mode the scope choice is hidden for ODBC and MS Jet; MS Jet
						' also forces scope index 0 either way.
						If Me.m_bPicklistMode Then
							Me.CBDPScope.Visible = False
						Else
							Me.CBDPScope.Visible = True : Me.CBDPScope.Enabled = True
						End If
						If xType = MFDatapath.DPType.MSJet Then Me.CBDPScope.SelectedIndex = 0
						Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False
				' MS Jet needs no host or credentials. ODBC shows credentials, and shows the
				' hostname only while the scope text reads "Server"; UpdateControlsForScope runs
				' afterwards and sets hostname visibility again from the scope index.
				If xType = MFDatapath.DPType.MSJet Then
							Me.TBDPHostname.Visible = False : Me.TBDPUsername.Visible = False
							Me.TBDPPassword.Visible = False
						Else
							If Me.CBDPScope.Text = "Server" Then
								Me.TBDPHostname.Visible = True : Me.TBDPHostname.Enabled = True
							Else
								Me.TBDPHostname.Visible = False
							End If

							Me.TBDPUsername.Visible = True : Me.TBDPUsername.Enabled = True
							Me.TBDPPassword.Visible = True : Me.TBDPPassword.Enabled = True
						End If
				Me.TBDPTable.Visible = True : Me.TBDPTable.Enabled = True
						Me.TBDPWhere.Visible = True
						' The order-by field is offered only in picklist mode.
						If Me.m_bPicklistMode Then
							Me.TBDPOrderBy.Visible = True : Me.TBDPOrderBy.Enabled = True
						Else
							Me.TBDPOrderBy.Visible = False
						End If
				Me.PNPDFProperties.Visible = False

				' Session export uses the first scope and is the only type that enables the
				' background-images option.
				Case MFDatapath.DPType.Session_Export
					Me.CBDPScope.Visible = True : Me.CBDPScope.Enabled = True
					Me.CBDPScope.SelectedIndex = 0
					Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
					Me.CBDPExtension.Visible = False
					Me.TBDPHostname.Visible = False : Me.TBDPUsername.Visible = False
					Me.TBDPPassword.Visible = False : Me.TBDPTable.Visible = False
					Me.TBDPKeyQuery.Visible = False : Me.TBDPWhere.Visible = False
					Me.TBDPOrderBy.Visible = False
					Me.cbBackgroundImages.Enabled = True
					Me.cbBackgroundImages.Visible = True
					Me.PNPDFProperties.Visible = False

				' CSV shows the headers option and the all-fields option; its scope box is hidden
				' in picklist mode but always reset to index 0.
				Case MFDatapath.DPType.CSV
						Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False : Me.TBDPHostname.Visible = False
						Me.TBDPUsername.Visible = False : Me.TBDPPassword.Visible = False
						Me.TBDPTable.Visible = False : Me.TBDPKeyQuery.Visible = False
						Me.TBDPWhere.Visible = False : Me.TBDPOrderBy.Visible = False
						Me.cbCSVHeaders.Enabled = True : Me.cbCSVHeaders.Visible = True
						Me.PNPDFProperties.Visible = False
						If Me.m_bPicklistMode Then
							Me.CBDPScope.Visible = False
						Else
							Me.CBDPScope.Visible = True : Me.CBDPScope.Enabled = True
						End If
						Me.CBDPScope.SelectedIndex = 0
						Me.cbAllFields.Visible = True

				' A static datapath needs no inputs at all, so every field and panel is hidden.
				Case MFDatapath.DPType.DPStatic
						Me.CBDPScope.SelectedIndex = 0 : Me.CBDPScope.Visible = False
						Me.TBDPDatabase.Visible = False : Me.CBDPExtension.Visible = False
						Me.TBDPHostname.Visible = False : Me.TBDPUsername.Visible = False
						Me.TBDPPassword.Visible = False : Me.TBDPTable.Visible = False
						Me.TBDPKeyQuery.Visible = False : Me.TBDPWhere.Visible = False
						Me.TBDPOrderBy.Visible = False : Me.PNPDFProperties.Visible = False

				' XPath keeps the scope hidden but resets it to index 0, so a scope left from an
				' earlier type does not carry over.
				Case MFDatapath.DPType.XPath

						Me.CBDPScope.Visible = False
						Me.CBDPScope.SelectedIndex = 0

						Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
						Me.CBDPExtension.Visible = False
						Me.TBDPHostname.Visible = False : Me.TBDPUsername.Visible = False
						Me.TBDPPassword.Visible = False : Me.TBDPTable.Visible = False
						Me.TBDPKeyQuery.Visible = False : Me.TBDPWhere.Visible = False
						Me.TBDPOrderBy.Visible = False

						Me.cbBackgroundImages.Enabled = False
						Me.cbBackgroundImages.Visible = False
				Me.PNPDFProperties.Visible = False


				Case MFDatapath.DPType.WorkplaceForms

					Me.CBDPScope.Visible = False
					Me.CBDPScope.SelectedIndex = 0

					Me.TBDPDatabase.Visible = True : Me.TBDPDatabase.Enabled = True
					Me.CBDPExtension.Visible = False
					Me.TBDPHostname.Visible = False : Me.TBDPUsername.Visible = False
					Me.TBDPPassword.Visible = False : Me.TBDPTable.Visible = False
					Me.TBDPKeyQuery.Visible = False : Me.TBDPWhere.Visible = False
					Me.TBDPOrderBy.Visible = False

					Me.cbBackgroundImages.Enabled = False
					Me.cbBackgroundImages.Visible = False
				Me.PNPDFProperties.Visible = False

				' WorkplaceForms shows the file path but leaves it disabled, unlike XPath, which
				' otherwise matches it.
				Me.TBDPDatabase.Enabled = False

			End Select

		' Chooses the datamap table name from the type and picklist mode. For example, ODBC gives
		' "Datamap2p" in picklist mode and "Datamap2" otherwise; MS Jet always gives "Datamap3";
		' CSV gives "Datamap2p" or "Datamap1"; every other type gives "Datamap1p" or "Datamap1".
		Select Case xType
			Case MFDatapath.DPType.ODBC
				If Me.m_bPicklistMode Then
							Me.m_dtDatamap.TableName = "Datamap2p"
						Else
							Me.m_dtDatamap.TableName = "Datamap2"
						End If
					Case MFDatapath.DPType.MSJet : Me.m_dtDatamap.TableName = "Datamap3"
					Case MFDatapath.DPType.CSV
						If Me.m_bPicklistMode Then
							Me.m_dtDatamap.TableName = "Datamap2p"
						Else
							Me.m_dtDatamap.TableName = "Datamap1"
						End If
			Case Else

				If Me.m_bPicklistMode Then
					Me.m_dtDatamap.TableName = "Datamap1p"
				Else
					Me.m_dtDatamap.TableName = "Datamap1"
				End If
		End Select


		' These types have no field mapping, so both the datamap and image-map tabs are removed.
		' Other types get them back at positions 1 and 2, checked with Contains so a page is never
		' inserted twice.
		If xType = MFDatapath.DPType.Image Or _
			xType = MFDatapath.DPType.InkML Or _
			xType = MFDatapath.DPType.Extension Or _
			xType = MFDatapath.DPType.SendToServer Or _
			xType = MFDatapath.DPType.Session_Export Or _
						xType = MFDatapath.DPType.PDF Or _
						xType = MFDatapath.DPType.XPath Or _
						xType = MFDatapath.DPType.WorkplaceForms Then
			If Me.TabControl1.TabPages.Contains(Me.TPDatamap) = True Then
				Me.TabControl1.TabPages.Remove(Me.TPDatamap)
			End If
			If Me.TabControl1.TabPages.Contains(Me.TPImagemap) = True Then
				Me.TabControl1.TabPages.Remove(Me.TPImagemap)
			End If
		Else
			If Me.TabControl1.TabPages.Contains(Me.TPDatamap) = False Then
				Me.TabControl1.TabPages.Insert(1, Me.TPDatamap)
			End If
			If Me.TabControl1.TabPages.Contains(Me.TPImagemap) = False Then
				Me.TabControl1.TabPages.Insert(2, Me.TPImagemap)
			End If
			' Unbinding and rebinding makes the grid read the table again, including the TableName
			' just assigned.
			Me.DGDataMap.DataSource = Nothing
			Me.DGDataMap.DataSource = Me.m_dtDatamap
			Me.DGDataMap.PerformLayout()
		End If

		If xType = MFDatapath.DPType.CSV AndAlso Me.TabControl1.TabPages.Count = 2 Then
			' RAID:193848 - don't allow headers for periodic CSV since their schema is fixed for that scope
			Me.cbCSVHeaders.Enabled = False
		End If

		' Each label copies its input's visibility, so this must come after every visibility
		' change above. UpdateControlsForScope runs afterwards and sets its own labels directly.
		Me.LBDPScope.Visible = Me.CBDPScope.Visible
				Me.LBDPDatabase.Visible = Me.TBDPDatabase.Visible
				Me.LBDPHostname.Visible = Me.TBDPHostname.Visible
				Me.LBDPTable.Visible = Me.TBDPTable.Visible
				Me.LBDPUsername.Visible = Me.TBDPUsername.Visible
				Me.LBDPPassword.Visible = Me.TBDPPassword.Visible
				Me.LBDPKeyQuery.Visible = Me.TBDPKeyQuery.Visible
				Me.LBDPWhere.Visible = Me.TBDPWhere.Visible
				Me.LBDPOrderBy.Visible = Me.TBDPOrderBy.Visible
				Me.BNAddExtension.Visible = Me.CBDPExtension.Visible

				Me.UpdateControlsForScope()

				'RAID 459026: Add warnings for unsupported types in Mobile license
				If Globals.FeatureLevel = LicenseLevel.FieldEntry Then
					' Under the FieldEntry license, InkML and SendToServer are refused. Resetting
					' the type to index 0 raises this handler again for that type.
					If xType = MFDatapath.DPType.InkML Or _
					xType = MFDatapath.DPType.SendToServer Then
						Globals.MFDMsgBox(rm.GetString("Datapath_Not_Supported"), MsgBoxStyle.Information, rm.GetString("Datapath_Not_Supported_Title"))
						CBDPType.SelectedIndex = 0
					End If
			End If

	End Sub

#Region " Extensions "

#Region " Add Extension "

	''' <summary>
	''' Lets the user pick an executable, loads it as extension data and registers it with the form.
	''' It then reloads the combo and selects the new extension's name. If loading fails, the user
	''' gets an error naming the file and nothing is added.
	''' </summary>
	Private Sub BNAddExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNAddExtension.Click
		Using openFileDialog As New OpenFileDialog()
		openFileDialog.RestoreDirectory = True
		openFileDialog.Filter = rm.GetString("FileDlgFilter_exe")

		' Starts in the directory stored under "OpenExtension" when one is recorded; an empty
		' value leaves the dialog's default.
		Dim lastDirectory As String = RegMgr.ReadDir("OpenExtension")
		If lastDirectory <> "" Then openFileDialog.InitialDirectory = lastDirectory

		If openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim newExtension As New MFExtensionData()
			If newExtension.LoadData(openFileDialog.FileName) Then
				m_form.AddExtensionData(newExtension)
				Me.LoadCombo(m_form)
				Me.CBDPExtension.SelectedItem = newExtension.Name
			Else
				Dim strMsg As String = String.Format(rm.GetString("Err_CouldNotOpen"), openFileDialog.FileName)
				Globals.MFDMsgBox(strMsg, MsgBoxStyle.OkOnly)
			End If
		End If
		End Using
	End Sub

#End Region

#End Region

	''' <summary>
	''' Shows the business-rules button only when allowed, a form is loaded and its SystemVersion is
	''' Version4_x. When allowed but those conditions fail, the button's visibility is left as it
	''' was.
	''' </summary>
	Public Sub AllowBusRules(ByVal bAllow As Boolean)

		If bAllow Then
			If Not m_form Is Nothing AndAlso m_form.SystemVersion = MFForm.SystemVersions.Version4_x Then
				Me.BtnBusRules.Visible = True
				Me.BtnBusRules.Enabled = True
			End If

		Else
			Me.BtnBusRules.Visible = False

		End If

	End Sub

	''' <summary>
	''' Saves the current datapath first; if that fails, no dialog opens. The rules are loaded from
	''' the selected datapath in m_aryDatapaths and written back only when the dialog returns OK.
	''' </summary>
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBusRules.Click
		Using frm As New FrmBusinessRules

		If Me.SaveDatapath(-1) Then

			Dim datapath As MFDatapath = CType(Me.m_aryDatapaths(Me.m_nSelectedDP), MFDatapath)

			frm.LoadUC(datapath.BusinessRules, Me.m_form)
			' Full feedback turned off by default. (The feeback forces all recalculations to be done immediately) 
			frm.AllowFeedback(False)

			If frm.ShowDialog() = DialogResult.OK Then
				frm.SaveUC(datapath.BusinessRules)
			End If
		End If
		End Using
	End Sub

	''' <summary>
	''' Sets the key query, hostname and where fields from picklist mode, datapath type and scope.
	''' In picklist mode only the key query is hidden. SendToServer leaves everything as it is. ODBC
	''' with scope index 1 shows key and hostname, plus the where clause outside picklist mode. Any
	''' other combination hides all three with their labels.
	''' </summary>
	Private Sub UpdateControlsForScope()
		' RAID 251103: in picklist mode the "Key Field Value" is not displayed.

		Dim dpType As MFDatapath.DPType

		If Me.m_bPicklistMode Then

			' In picklist mode take out "KeyFieldValue"
			Me.TBDPKeyQuery.Visible = False
			Me.LBDPKeyQuery.Visible = False

		Else
			dpType = Me.GetDatapathType()

			If dpType = MFDatapath.DPType.SendToServer Then
				' DO NOTHING

			ElseIf dpType = MFDatapath.DPType.ODBC And Me.CBDPScope.SelectedIndex = 1 Then
				Me.TBDPKeyQuery.Visible = True
				Me.TBDPKeyQuery.Enabled = True
				Me.LBDPKeyQuery.Visible = True
				Me.LBDPKeyQuery.Enabled = True
				Me.TBDPHostname.Visible = True
				Me.TBDPHostname.Enabled = True
				Me.LBDPHostname.Visible = True
				Me.LBDPHostname.Enabled = True

				If Not Me.PicklistMode Then
					Me.LBDPWhere.Visible = True
					Me.LBDPWhere.Enabled = True
					Me.TBDPWhere.Visible = True
					Me.TBDPWhere.Enabled = True
				End If

			Else
				Me.TBDPKeyQuery.Visible = False
				Me.LBDPKeyQuery.Visible = False
				Me.TBDPHostname.Visible = False
				Me.LBDPHostname.Visible = False
				Me.LBDPWhere.Visible = False
				Me.TBDPWhere.Visible = False
			End If

		End If

	End Sub

	''' <summary>
	''' A scope change alone does not rerun the type handler, so the scope-dependent fields are
	''' refreshed here.
	''' </summary>
	Private Sub CBDPScope_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBDPScope.SelectedIndexChanged
		Me.UpdateControlsForScope()
	End Sub

	' Row move operations now handled by the DataView. 
	' (To eliminate refresh bugs). 
	Private Sub BtnDMDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDMDown.Click
		' Moves the selected block one row down, then recomputes which move buttons apply to the
		' new position.
		DGDown(Me.DGDatamap, Me.m_dtDatamap)
		UpdateDGUpDownBtns(DGDatamap, m_dtDatamap, BtnDMUp, BtnDMDown)
		End Sub

	' Row move operations now handled by the DataView. 
	' (To eliminate refresh bugs). 
	Private Sub BtnDMUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDMUp.Click
		' Moves the selected block one row up, then recomputes the move buttons.
		DGUp(Me.DGDatamap, Me.m_dtDatamap)
		UpdateDGUpDownBtns(DGDatamap, m_dtDatamap, BtnDMUp, BtnDMDown)
	End Sub

	''' <summary>
	''' Key navigation can change the selection, so the move buttons are recomputed.
	''' </summary>
	Private Sub DGDatamap_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGDatamap.KeyUp
		UpdateDGUpDownBtns(DGDatamap, m_dtDatamap, BtnDMUp, BtnDMDown)
	End Sub

	''' <summary>
	''' A click can change the selection, so the move buttons are recomputed.
	''' </summary>
	Private Sub DGDatamap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatamap.Click
		UpdateDGUpDownBtns(DGDatamap, m_dtDatamap, BtnDMUp, BtnDMDown)
	End Sub

	''' <summary>
	''' The current row also counts as a selection, so a cell change refreshes the buttons.
	''' </summary>
	Private Sub DGDatamap_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatamap.CurrentCellChanged
		UpdateDGUpDownBtns(DGDatamap, m_dtDatamap, BtnDMUp, BtnDMDown)
	End Sub

	''' <summary>
	''' Adds a datamap row for each tab-order name that is not already mapped and does not start
	''' with "MF:". Columns 0 and 1 both receive the name, column 2 receives "False" and the
	''' remaining columns are empty.
	''' </summary>
	Private Sub BtnAddAllTabOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddAllTabOrder.Click

		Dim dr As System.Data.DataRow
		Dim aryData(5) As String
		Dim datamap As MFDatamap
		Dim sColName As String

		Dim bAddField As Boolean

		m_dtDatamap.BeginLoadData()

		' Builds a set of the first-column values already in the table; Hashtable.Add throws if
		' two existing rows share that value. The set is not updated inside the loop, so only rows
		' present beforehand are checked.
		Dim hsDMFields As New Hashtable
		For Each dr In m_dtDatamap.Rows
			hsDMFields.Add(dr.Item(0), 1)
		Next

		For Each sColName In m_xListTabOrder

			bAddField = True
			If sColName.StartsWith("MF:") Then bAddField = False
			If hsDMFields.Contains(sColName) Then bAddField = False

			If bAddField Then
				datamap = New MFDatamap()

				aryData(0) = sColName
				aryData(1) = sColName
				aryData(2) = CStr(False)
				aryData(3) = ""
				aryData(4) = ""
				aryData(5) = ""

				' LoadDataRow copies the array's values into the table, so reusing aryData on the
				' next pass is fine; passing True accepts the change at once.
				m_dtDatamap.LoadDataRow(aryData, True)
			End If

		Next

		m_dtDatamap.EndLoadData()

	End Sub

	''' <summary>
	''' Same as the tab-order add, but takes the candidate names from the field combo's items in
	''' order and skips names starting with "MF:" or already mapped.
	''' </summary>
	Private Sub BtnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddAll.Click

		Dim dr As System.Data.DataRow
		Dim aryData(5) As String
		Dim datamap As MFDatamap
		Dim sColName As String

		Dim bAddField As Boolean
		Dim x As Integer

		m_dtDatamap.BeginLoadData()

		Dim hsDMFields As New Hashtable
		For Each dr In m_dtDatamap.Rows
			hsDMFields.Add(dr.Item(0), 1)
		Next

		For x = 0 To DGCSMiField1.ColumnComboBox.Items.Count - 1
			sColName = CType(DGCSMiField1.ColumnComboBox.Items(x), String)

			bAddField = True
			If sColName.StartsWith("MF:") Then bAddField = False
			If hsDMFields.Contains(sColName) Then bAddField = False

			If bAddField Then
				datamap = New MFDatamap()

				aryData(0) = sColName
				aryData(1) = sColName
				aryData(2) = CStr(False)
				aryData(3) = ""
				aryData(4) = ""
				aryData(5) = ""

				m_dtDatamap.LoadDataRow(aryData, True)
			End If

		Next

		m_dtDatamap.EndLoadData()

	End Sub

	''' <summary>
	''' Shifts each selected row, or the current row, down by one by copying values rather than
	''' moving DataRow objects. It walks from the second-to-last row up, so the last row never
	''' moves. The row just below the bottom of the block is saved first and written into the
	''' topmost moved slot. Example with A,B,C,D and rows 1–2 selected: D is saved, C goes to 3, B
	''' goes to 2, D goes to 1, giving A,D,B,C with the cursor on row 3.
	''' </summary>
	Private Sub DGDown(ByRef xdg As System.Windows.Forms.DataGrid, ByRef xdt As System.Data.DataTable)

		Dim aryTemp As Array = Nothing
		Dim nFirstSelectionSwap As Integer
		Dim bFirstSelectionFound As Boolean
		Dim nMaxIndexFound As Integer

		xdg.SuspendLayout()

		bFirstSelectionFound = False
		For ndx As Integer = xdt.Rows.Count - 2 To 0 Step -1
			If xdg.IsSelected(ndx) OrElse xdg.CurrentCell.RowNumber = ndx Then
				If Not bFirstSelectionFound Then
					aryTemp = xdt.Rows(ndx + 1).ItemArray
					nFirstSelectionSwap = ndx
					bFirstSelectionFound = True
				End If

				xdt.Rows(ndx + 1).ItemArray = xdt.Rows(ndx).ItemArray
				xdg.Select(ndx + 1)
				nMaxIndexFound = ndx
			End If
		Next

		If Not aryTemp Is Nothing Then
			xdt.Rows(nMaxIndexFound).ItemArray = CType(aryTemp, Object())
			xdg.UnSelect(nMaxIndexFound)
			xdg.CurrentRowIndex = nFirstSelectionSwap + 1
		End If

		xdg.ResumeLayout()
	End Sub

    ''' <summary>
    ''' Mirror of DGDown, walking upward from index 1, so row 0 never moves. Example with A,B,C,D
    ''' and rows 1–2 selected: A is saved, B goes to 0, C goes to 1, A goes to 2, giving B,C,A,D
    ''' with the cursor on row 0.
    ''' </summary>
    Private Sub DGUp(ByRef xdg As System.Windows.Forms.DataGrid, ByRef xdt As System.Data.DataTable)

        Dim aryTemp As Array = Nothing
        Dim nFirstSelectionSwap As Integer
		Dim bFirstSelectionFound As Boolean
        Dim nMaxIndexFound As Integer

        xdg.SuspendLayout()

        bFirstSelectionFound = False
        For ndx As Integer = 1 To xdt.Rows.Count - 1
            If xdg.IsSelected(ndx) OrElse xdg.CurrentCell.RowNumber = ndx Then
                If Not bFirstSelectionFound Then
                    aryTemp = xdt.Rows(ndx - 1).ItemArray
                    nFirstSelectionSwap = ndx
                    bFirstSelectionFound = True
                End If

                xdt.Rows(ndx - 1).ItemArray = xdt.Rows(ndx).ItemArray
                xdg.Select(ndx - 1)
                nMaxIndexFound = ndx
            End If
        Next

        If Not aryTemp Is Nothing Then
            xdt.Rows(nMaxIndexFound).ItemArray = CType(aryTemp, Object())
            xdg.UnSelect(nMaxIndexFound)
            xdg.CurrentRowIndex = nFirstSelectionSwap - 1
        End If

        xdg.ResumeLayout()
    End Sub
	''' <summary>
	''' Works out the selected index range and falls back to the current row when nothing is
	''' selected. It fills in any gaps so the selection is a contiguous block for DGUp and DGDown.
	''' Example with 4 rows and rows 0–1 selected: up is disabled because the minimum is 0, and down
	''' is enabled because the maximum 1 is below 3. On an empty table the maximum stays -1 and both
	''' buttons are disabled.
	''' </summary>
	Private Sub UpdateDGUpDownBtns(ByRef xdg As System.Windows.Forms.DataGrid, ByRef xdt As System.Data.DataTable, ByRef xbup As System.Windows.Forms.Button, ByRef xbdown As System.Windows.Forms.Button)

		Dim nMinIndexFound As Integer = 100000
		Dim nMaxIndexFound As Integer = -1
		Dim bSelectionsFound As Boolean = False

		For ndx As Integer = 0 To xdt.Rows.Count - 1
			If xdg.IsSelected(ndx) Then
				If ndx < nMinIndexFound Then nMinIndexFound = ndx
				If ndx > nMaxIndexFound Then nMaxIndexFound = ndx
				bSelectionsFound = True
			End If
		Next

		If Not bSelectionsFound Then
			For ndx As Integer = 0 To xdt.Rows.Count - 1
				If xdg.CurrentCell.RowNumber = ndx Then
					If ndx < nMinIndexFound Then nMinIndexFound = ndx
					If ndx > nMaxIndexFound Then nMaxIndexFound = ndx
				End If
			Next
		End If

		' Select every row between the first and the last selected row
		If (nMaxIndexFound > nMinIndexFound) Then
			For ndx As Integer = nMinIndexFound To nMaxIndexFound
				xdg.Select(ndx)
			Next
		End If

		If (nMaxIndexFound < 0) Then
			' NO rows selected
			xbup.Enabled = False
			xbdown.Enabled = False
			Return
		End If

		If nMinIndexFound > 0 Then
			xbup.Enabled = True
		Else
			xbup.Enabled = False
		End If

		If nMaxIndexFound < xdt.Rows.Count - 1 Then
			xbdown.Enabled = True
		Else
			xbdown.Enabled = False
		End If

	End Sub
	''' <summary>
	''' Checks the image map in order and reports only the first failure before returning False.
	''' ODBC with output type index 0 needs an image path, and a destination field is always
	''' required. Types below index 2 need a page, type 1 needs a numeric, non-negative region (zero
	''' allowed), and type 2 needs a field selection.
	''' </summary>
	Private Function ValidateImageMap() As Boolean
		Dim dpType As MFDatapath.DPType = Me.GetDatapathType()
		If Me.TBIMImagepath.Text = "" AndAlso dpType = MFDatapath.DPType.ODBC AndAlso Me.CBIMOutputType.SelectedIndex = 0 Then
			Globals.MFDMsgBox(rm.GetString("ValErr_IMPathRequiredODBC"), MsgBoxStyle.OkOnly)
			Return False
		ElseIf Me.TBIMCustField.Text = "" Then
			Globals.MFDMsgBox(rm.GetString("ValErr_IMDestRequired"), MsgBoxStyle.OkOnly)
			Return False
		ElseIf Me.CBIMType.SelectedIndex < 2 And Me.CBIMPage.SelectedIndex < 0 Then
			Globals.MFDMsgBox(rm.GetString("ValErr_IMPageRequired"), MsgBoxStyle.OkOnly)
			Return False
		Else
			If Me.CBIMType.SelectedIndex = 1 Then
				If Me.TBIMX.Text = "" Or Me.TBIMY.Text = "" Or Me.TBIMW.Text = "" Or Me.TBIMH.Text = "" Then
					Globals.MFDMsgBox(rm.GetString("ValErr_IMRegionRequired"), MsgBoxStyle.OkOnly)
					Return False
				ElseIf Not IsNumeric(Me.TBIMX.Text) Or Not IsNumeric(Me.TBIMY.Text) Or Not IsNumeric(Me.TBIMW.Text) Or Not IsNumeric(Me.TBIMH.Text) Then
					Globals.MFDMsgBox(rm.GetString("ValErr_IMRegionRequired"), MsgBoxStyle.OkOnly)
					Return False
				ElseIf CDbl(Me.TBIMX.Text) < 0 Or CDbl(Me.TBIMY.Text) < 0 Or CDbl(Me.TBIMW.Text) < 0 Or CDbl(Me.TBIMH.Text) < 0 Then
					Globals.MFDMsgBox(rm.GetString("ValErr_IMRegionRequired"), MsgBoxStyle.OkOnly)
					Return False
				End If
			End If

			If Me.CBIMType.SelectedIndex = 2 AndAlso Me.CBIMMiField.SelectedItem = "" Then
				Globals.MFDMsgBox(String.Format(rm.GetString("ValErr_IMMiFieldRequired"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.OkOnly)
				Return False
			Else
				Return True
			End If
		End If

	End Function

#End Region

End Class
