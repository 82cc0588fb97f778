' Builds a CDISCDataPalette from a CaseReportForm. DP_creator first adds a fixed "Required Fields"
' page through AddOtherRequiredFields, then turns each item group into a page with ParseDPpage.
' ParseDPpage maps each item to a text-group palette item whose Format follows the item's data
' type. A missing attribute met while parsing stops the whole build: the user sees a
' resource-string message box and the caller receives Nothing instead of a partial palette.
Imports CDISC_DataPalette

Public Class CDISCPaletteCreator
    Public Sub New()

    End Sub

    Public Function DP_creator(ByVal CRF As CaseReportForm) As CDISCDataPalette
        Dim CDISC_dp As New CDISCDataPalette
        Dim page As New DataPalettePage
        ' This runs outside the Try, so a form whose Name_Attr is Nothing raises its exception to
        ' the caller instead of showing a message.
        CDISC_dp.Name = CRF.Name_Attr.Name
        CDISC_dp.CRF = CRF
        ' This is called before the item-group loop, so the fixed page lands at index 0, ahead of
        ' every parsed page.
        AddOtherRequiredFields(CDISC_dp)

        If CRF.ItemGroups_Ele IsNot Nothing Then
            For Each IG As CDISC_DataPalette.ItemGroup In CRF.ItemGroups_Ele

                page = New DataPalettePage
                Try
                    ' When ParseDPpage returns Nothing after its own message, the next line throws
                    ' on page.Name and is caught below, so the user sees a second message and the
                    ' palette is dropped.
                    page = ParseDPpage(IG)
                    page.Name = IG.Name_Attr.Name
                    CDISC_dp.Pages.Add(page)
                Catch
                    MessageBox.Show(Globals.rm.GetString("Null_ItemGroupsEle_Attributes"), Globals.rm.GetString("Null_IG_Win_title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return Nothing
                End Try
            Next
            ' An empty ItemGroups_Ele still reaches here and gives a palette with only the
            ' required-fields page.
            Return CDISC_dp
        Else
            MessageBox.Show(Globals.rm.GetString("Null_ItemGroupsEle"), Globals.rm.GetString("Null_IG_Win_title"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If

    End Function


    Public Function ParseDPpage(ByVal IG As CDISC_DataPalette.ItemGroup) As DataPalettePage
        Dim page As New DataPalettePage
        Dim DP_item As New DataPaletteItem
        If IG.Items_Ele IsNot Nothing Then

            For Each It As CDISC_DataPalette.Item In IG.Items_Ele

                DP_item = New DataPaletteItem
                DP_item.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                DP_item.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                Try
                    DP_item.Name = It.OID_Attr.OID
                    DP_item.Label = It.Name_Attr.Name
                    DP_item.Group = It.ItemGroupOID

                    ' String.Equals is case-sensitive, so "Text" or "INTEGER" match no branch and
                    ' leave Format unset; a Nothing Data_Type throws into the Catch.
                    If It.DataType_Attr.Data_Type.Equals("text") Then
                        DP_item.Format = "xxxxxxxxxx"
                    ElseIf It.DataType_Attr.Data_Type.Equals("integer") Then
                        DP_item.Format = "NNNNNNNNNN"
                    ElseIf It.DataType_Attr.Data_Type.Equals("float") Then
                        DP_item.Format = "NNNNNN.NN"
                    ElseIf It.DataType_Attr.Data_Type.Equals("date") Then
                        DP_item.Format = "NNNN-[01]N-[0-3]N"
                        DP_item.DateFormat = "yyyy-MM-dd"
                    End If

                    page.Items.Add(DP_item)
                Catch
                    MessageBox.Show(Globals.rm.GetString("Null_Item_Attributes"), Globals.rm.GetString("Null_Item_Win_title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return Nothing

                End Try

            Next
            Return page
        Else
            MessageBox.Show(Globals.rm.GetString("Null_Item"), Globals.rm.GetString("Null_Item_Win_title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' This takes the base DataPalette, so it can add the same two-field page to any palette kind.
    ''' </summary>
    Public Sub AddOtherRequiredFields(ByVal dp As DataPalette)
        Dim page As New DataPalettePage
        Dim DP_item As New DataPaletteItem
        DP_item = New DataPaletteItem
            DP_item.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
            DP_item.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
            DP_item.Name = "SubjectOID"
            DP_item.Label = "SubjectOID"
            DP_item.Format = "20x"
            page.Items.Add(DP_item)

        DP_item = New DataPaletteItem
        DP_item.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
        DP_item.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
        DP_item.Name = "LocationOID"
        DP_item.Label = "LocationOID"
        DP_item.Format = "20x"
        page.Items.Add(DP_item)

        page.Name = "Required Fields"

        dp.Pages.Add(page)
    End Sub
End Class
