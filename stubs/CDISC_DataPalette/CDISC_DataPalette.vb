' Stand-in for the outside library CDISC_DataPalette, which can't be had here.
' Reads a CDISC ODM 1.3 file (study, metadata versions, events, forms, item groups, items) and lets the user pick a form.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq

Namespace CDISC_DataPalette.CDISC_DataTypes
  Public Class oid
    Public OID As String = ""
  End Class
  Public Class oidref
    Public OIDref As String = ""
  End Class
  Public Class name
    Public Name As String = ""
  End Class
  Public Class DataType
    Public Data_Type As String = ""
  End Class
  Public Class text
    Public Value As String = ""
  End Class
  Public Class YesOrNo
    Public Value As String = ""
  End Class
  Public Class EventType
    Public Value As String = ""
  End Class
  Public Class FileType
    Public Value As String = ""
  End Class
  Public Class datetime
    Public Value As String = ""
  End Class
End Namespace

Namespace CDISC_DataPalette
  Public Class RequiredDetails
    Public StudyOID, MetaDataVersionOID, StudyEventOID, FormOID As String
  End Class

  Public Class Item
    Public OID_Attr As New CDISC_DataTypes.oid()
    Public Name_Attr As New CDISC_DataTypes.name()
    Public DataType_Attr As New CDISC_DataTypes.DataType()
    Public Mandatory_Attr As New CDISC_DataTypes.YesOrNo()
    Public ItemGroupOID As String = ""
  End Class

  Public Class ItemGroup
    Public ItemGroupOID_Attr As New CDISC_DataTypes.oidref()
    Public Name_Attr As New CDISC_DataTypes.name()
    Public Repeating_Attr As New CDISC_DataTypes.YesOrNo()
    Public Items_Ele As List(Of Item) ' Nothing when the group has no items
  End Class

  Public Class CaseReportForm
    Public FormOID_Attr As New CDISC_DataTypes.oidref()
    Public Name_Attr As New CDISC_DataTypes.name()
    Public Repeating_Attr As New CDISC_DataTypes.YesOrNo()
    Public ItemGroups_Ele As List(Of ItemGroup) ' Nothing when the form has no item groups
    Public Details As New RequiredDetails()
  End Class

  Public Class StudyEvent
    Public OID_Attr As New CDISC_DataTypes.oid()
    Public Name_Attr As New CDISC_DataTypes.name()
    Public Repeating_Attr As New CDISC_DataTypes.YesOrNo()
    Public Type_Attr As New CDISC_DataTypes.EventType()
    Public FormRefs As New List(Of CDISC_DataTypes.oidref)()
  End Class

  Public Class MetaDataVersion
    Public OID_Attr As New CDISC_DataTypes.oid()
    Public Name_Attr As New CDISC_DataTypes.name()
    Public StudyEvents As New List(Of StudyEvent)()
    Public Forms As New List(Of CaseReportForm)()
  End Class

  Public Class Study
    Public OID_Attr As New CDISC_DataTypes.oid()
    Public StudyName As New CDISC_DataTypes.text()
    Public StudyDescription As New CDISC_DataTypes.text()
    Public ProtocolName As New CDISC_DataTypes.text()
    Public MetaDataVersions As New List(Of MetaDataVersion)()
  End Class

  Public Class OperationalDataModel
    Public FileOID As New CDISC_DataTypes.oid()
    Public Description As String = ""
    Public FileType_Attr As New CDISC_DataTypes.FileType()
    Public CreationDateTime_Attr As New CDISC_DataTypes.datetime()
    Public Studies As New List(Of Study)()
  End Class

  Public Class CDISC_XMLparser
    ' Elements and attributes are matched by local name, so any ODM namespace (and vendor extensions beside it) reads.
    Private Shared Function Els(x As XElement, n As String) As IEnumerable(Of XElement)
      Return x.Elements().Where(Function(e) e.Name.LocalName = n)
    End Function

    Private Shared Function A(x As XElement, n As String) As String
      Dim at = x.Attributes().FirstOrDefault(Function(t) t.Name.LocalName = n)
      Return If(at Is Nothing, "", at.Value)
    End Function

    Private Shared Function T(x As XElement, n As String) As CDISC_DataTypes.text
      Return New CDISC_DataTypes.text With {.Value = If(Els(x, n).FirstOrDefault()?.Value, "")}
    End Function

    ' Returns Nothing when the file cannot be read or is not an ODM document.
    Public Function parse(path As String) As OperationalDataModel
      Dim root As XElement
      Try
        root = XDocument.Load(path).Root
      Catch ex As Exception
        Return Nothing
      End Try
      If root.Name.LocalName <> "ODM" Then Return Nothing
      Dim odm As New OperationalDataModel()
      odm.FileOID.OID = A(root, "FileOID")
      odm.Description = A(root, "Description")
      odm.FileType_Attr.Value = A(root, "FileType")
      odm.CreationDateTime_Attr.Value = A(root, "CreationDateTime")
      For Each xs In Els(root, "Study")
        Dim st As New Study()
        st.OID_Attr.OID = A(xs, "OID")
        For Each g In Els(xs, "GlobalVariables")
          st.StudyName = T(g, "StudyName") : st.StudyDescription = T(g, "StudyDescription") : st.ProtocolName = T(g, "ProtocolName")
        Next
        For Each xm In Els(xs, "MetaDataVersion")
          st.MetaDataVersions.Add(ReadVersion(xm, st.OID_Attr.OID))
        Next
        odm.Studies.Add(st)
      Next
      Return odm
    End Function

    Private Function ReadVersion(xm As XElement, studyOID As String) As MetaDataVersion
      Dim mdv As New MetaDataVersion()
      mdv.OID_Attr.OID = A(xm, "OID")
      mdv.Name_Attr.Name = A(xm, "Name")
      Dim itemDefs = Els(xm, "ItemDef").GroupBy(Function(e) A(e, "OID")).ToDictionary(Function(g) g.Key, Function(g) g.First())
      Dim groupDefs = Els(xm, "ItemGroupDef").GroupBy(Function(e) A(e, "OID")).ToDictionary(Function(g) g.Key, Function(g) g.First())
      For Each xe In Els(xm, "StudyEventDef")
        Dim se As New StudyEvent()
        se.OID_Attr.OID = A(xe, "OID") : se.Name_Attr.Name = A(xe, "Name")
        se.Repeating_Attr.Value = A(xe, "Repeating") : se.Type_Attr.Value = A(xe, "Type")
        For Each fr In Els(xe, "FormRef")
          se.FormRefs.Add(New CDISC_DataTypes.oidref With {.OIDref = A(fr, "FormOID")})
        Next
        mdv.StudyEvents.Add(se)
      Next
      For Each xf In Els(xm, "FormDef")
        Dim crf As New CaseReportForm()
        crf.FormOID_Attr.OIDref = A(xf, "OID") : crf.Name_Attr.Name = A(xf, "Name") : crf.Repeating_Attr.Value = A(xf, "Repeating")
        crf.Details = New RequiredDetails With {.StudyOID = studyOID, .MetaDataVersionOID = mdv.OID_Attr.OID, .StudyEventOID = "", .FormOID = crf.FormOID_Attr.OIDref}
        For Each gr In Els(xf, "ItemGroupRef")
          Dim ig As New ItemGroup()
          ig.ItemGroupOID_Attr.OIDref = A(gr, "ItemGroupOID")
          Dim gd As XElement = Nothing
          If groupDefs.TryGetValue(ig.ItemGroupOID_Attr.OIDref, gd) Then
            ig.Name_Attr.Name = A(gd, "Name") : ig.Repeating_Attr.Value = A(gd, "Repeating")
            For Each ir In Els(gd, "ItemRef")
              Dim it As New Item With {.ItemGroupOID = ig.ItemGroupOID_Attr.OIDref}
              it.OID_Attr.OID = A(ir, "ItemOID") : it.Mandatory_Attr.Value = A(ir, "Mandatory")
              Dim id As XElement = Nothing
              If itemDefs.TryGetValue(it.OID_Attr.OID, id) Then it.Name_Attr.Name = A(id, "Name") : it.DataType_Attr.Data_Type = A(id, "DataType")
              If ig.Items_Ele Is Nothing Then ig.Items_Ele = New List(Of Item)()
              ig.Items_Ele.Add(it)
            Next
          End If
          If crf.ItemGroups_Ele Is Nothing Then crf.ItemGroups_Ele = New List(Of ItemGroup)()
          crf.ItemGroups_Ele.Add(ig)
        Next
        mdv.Forms.Add(crf)
      Next
      Return mdv
    End Function
  End Class

  ' Shows the model as a tree (study, version, event, form, group, item); OK takes the chosen form.
  Public Class ODMtree
    Inherits Form

    Public Shared SelectedCRF As CaseReportForm
    Public odm As OperationalDataModel
    Private ReadOnly _tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
    Private ReadOnly _ok As New Button With {.Text = "OK", .Enabled = False, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private ReadOnly _cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    Public Sub New()
      Text = "CDISC ODM"
      Size = New Size(480, 520)
      StartPosition = FormStartPosition.CenterParent
      Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
      _ok.Location = New Point(bottom.Width - 170, 8) : _cancel.Location = New Point(bottom.Width - 85, 8)
      bottom.Controls.AddRange({_ok, _cancel})
      Controls.Add(_tree) : Controls.Add(bottom)
      AcceptButton = _ok : CancelButton = _cancel
      AddHandler _tree.AfterSelect, Sub() _ok.Enabled = TypeOf _tree.SelectedNode?.Tag Is CaseReportForm
      AddHandler _tree.NodeMouseDoubleClick, Sub(s, e) If TypeOf e.Node.Tag Is CaseReportForm Then Accept()
      AddHandler _ok.Click, Sub() Accept()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
      MyBase.OnLoad(e)
      SelectedCRF = Nothing
      _tree.Nodes.Clear()
      If odm Is Nothing Then Return
      Dim top = _tree.Nodes.Add(If(odm.Description <> "", odm.Description, odm.FileOID.OID))
      For Each st In odm.Studies
        Dim ns = top.Nodes.Add("Study: " & If(st.StudyName.Value <> "", st.StudyName.Value, st.OID_Attr.OID))
        For Each mdv In st.MetaDataVersions
          Dim nm = ns.Nodes.Add("Version: " & Label(mdv.Name_Attr.Name, mdv.OID_Attr.OID))
          Dim placed As New HashSet(Of String)()
          For Each se In mdv.StudyEvents
            Dim ne = nm.Nodes.Add("Event: " & Label(se.Name_Attr.Name, se.OID_Attr.OID))
            ne.Tag = se
            For Each fr In se.FormRefs
              Dim crf = mdv.Forms.FirstOrDefault(Function(f) f.FormOID_Attr.OIDref = fr.OIDref)
              If crf IsNot Nothing Then AddForm(ne, crf) : placed.Add(fr.OIDref)
            Next
          Next
          For Each crf In mdv.Forms.Where(Function(f) Not placed.Contains(f.FormOID_Attr.OIDref))
            AddForm(nm, crf)
          Next
        Next
      Next
      _tree.ExpandAll()
      If top.Nodes.Count > 0 Then _tree.SelectedNode = top
    End Sub

    Private Shared Function Label(n As String, oid As String) As String
      Return If(n = "", oid, n & " (" & oid & ")")
    End Function

    Private Sub AddForm(parent As TreeNode, crf As CaseReportForm)
      Dim nf = parent.Nodes.Add("Form: " & Label(crf.Name_Attr.Name, crf.FormOID_Attr.OIDref))
      nf.Tag = crf
      For Each ig In If(crf.ItemGroups_Ele, New List(Of ItemGroup)())
        Dim ng = nf.Nodes.Add("Group: " & Label(ig.Name_Attr.Name, ig.ItemGroupOID_Attr.OIDref))
        For Each it In If(ig.Items_Ele, New List(Of Item)())
          ng.Nodes.Add(Label(it.Name_Attr.Name, it.OID_Attr.OID) & " [" & it.DataType_Attr.Data_Type & "]")
        Next
      Next
    End Sub

    Private Sub Accept()
      Dim n = _tree.SelectedNode
      Dim crf = TryCast(n?.Tag, CaseReportForm)
      If crf Is Nothing Then Return
      Dim se = TryCast(n.Parent?.Tag, StudyEvent)
      crf.Details.StudyEventOID = If(se Is Nothing, "", se.OID_Attr.OID)
      SelectedCRF = crf
      DialogResult = DialogResult.OK
    End Sub
  End Class
End Namespace
