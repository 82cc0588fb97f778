' Edits the settings of a freeform ink field in a property dialog built on MFFormControlProp.
' LoadFormValues fills the controls from an MFFreeform and its form, ValidateForm checks the
' lexicon choice, and SaveFormValues writes the controls back, each calling the base class first.
' The lexicon and freeform type combo boxes are tied to enum values by position, so the index
' tables used in loading and saving must agree with each other and with the order of the list
' items. Two change handlers switch the custom lexicon box and the gbReco group on or off to
' follow those choices.
Imports LorveVel.MFCTextGroup

Public Class MFFreeformProp
    Inherits LorveVel.MFFormControlProp

    ''' <summary>
    ''' The notifications tab is removed here at construction, while the data path tab is removed
    ''' later in the Load handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ' Hide non-applicable controls
        TabControl1.TabPages.Remove(TPNotifications)
    End Sub

    ''' <summary>
    ''' Sets the localized title and help topic, and shows the web inking canvas option and enables
    ''' the web text box option, which this dialog uses.
    ''' </summary>
    Private Sub MFFreeformProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hide non-applicable controls
        TabControl1.TabPages.Remove(TPDatapath)

        Me.Text = rm.GetString("FS_Freeform")
        ' Set/adjust help file parameters
        m_strHelpTopic = "ft_freeform.htm"

        ' Show the necessary web fields
        lblDisplayInkingCanvas.Visible = True
        CBWebDisplayInkingCanvas.Visible = True
        lblWebDisplayTextBox.Enabled = True
        CBWebDisplayTextBox.Enabled = True
    End Sub

    ''' <summary>
    ''' Collects the form's custom lexicon names in a list first so they can be sorted before
    ''' filling CBCustomLexicon; duplicates are kept, and with no custom lexica the box ends up
    ''' empty. BeginUpdate and EndUpdate stop the box redrawing for each item.
    ''' </summary>
    Public Sub LoadCustomLexicon(ByRef xform As MFForm)
        Dim lst As New ArrayList
        Dim lex As MFCustomLexicon
        For Each lex In xform.CustomLexica
            lst.Add(lex.Name)
        Next lex
        lst.Sort()
        CBCustomLexicon.BeginUpdate()
        CBCustomLexicon.Items.Clear()
        Dim lbl As String
        For Each lbl In lst
            CBCustomLexicon.Items.Add(lbl)
        Next lbl
        CBCustomLexicon.EndUpdate()
    End Sub

    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)
        ' The assignment converts xctl to MFFreeform and throws if it is another control type.
        Dim FFld As MFFreeform = xctl
        CBAutoRecognize.Checked = FFld.AutoRecognize
        ' The names must be loaded before SelectedItem is set, since SelectedItem can only select
        ' an item already in the list.
        LoadCustomLexicon(xform)
        CBCustomLexicon.SelectedItem = FFld.CustomLexicon
        Dim idx As Integer
        ' Maps the lexicon to its position in CBLexicon; Math and None both map to 0, and Custom
        ' maps to 18, the position that the custom checks treat as the last item.
        Select Case FFld.Lexicon
            Case CTextFieldLexicon.City : idx = 1
            Case CTextFieldLexicon.Country : idx = 2
            Case CTextFieldLexicon.Custom : idx = 18
            Case CTextFieldLexicon.DateLex : idx = 3
            Case CTextFieldLexicon.Email : idx = 4
            Case CTextFieldLexicon.FirstName : idx = 5
            Case CTextFieldLexicon.Free : idx = 6
            Case CTextFieldLexicon.LastName : idx = 7
            Case CTextFieldLexicon.Math : idx = 0
            Case CTextFieldLexicon.Nationality : idx = 8
            Case CTextFieldLexicon.None : idx = 0
            Case CTextFieldLexicon.Number : idx = 9
            Case CTextFieldLexicon.PhoneNumber : idx = 10
            Case CTextFieldLexicon.Price : idx = 11
            Case CTextFieldLexicon.Text : idx = 12
            Case CTextFieldLexicon.Time : idx = 13
            Case CTextFieldLexicon.URL : idx = 14
            Case CTextFieldLexicon.USState : idx = 15
            Case CTextFieldLexicon.USStateAbbreviation : idx = 16
            Case CTextFieldLexicon.Zipcode : idx = 17
        End Select
        ' Changing the index raises CBLexicon_SelectedIndexChanged, which clears and disables the
        ' custom lexicon box unless the last item, Custom, is chosen.
        CBLexicon.SelectedIndex = idx

        ' Web Version Only Options
        '     *** Display inking canvas or regular textbox with browser
        If FFld.WebInkingCanvas = True Then
            ' Index 0 means the browser shows an inking canvas, index 1 a regular text box.
            CBWebDisplayInkingCanvas.SelectedIndex = 0
        Else
            CBWebDisplayInkingCanvas.SelectedIndex = 1
        End If

        ' Type select index
        Select Case FFld.Type
            Case MFFreeform.FreeformType.Diagram : cbType.SelectedIndex = 0
            Case MFFreeform.FreeformType.Signature : cbType.SelectedIndex = 1
            Case MFFreeform.FreeformType.Text : cbType.SelectedIndex = 2
        End Select
    End Sub

    Protected Overrides Function ValidateForm() As Boolean
        If MyBase.ValidateForm = False Then
            Return False
        End If
        ' A Custom lexicon, the last item, needs a named custom lexicon; without one the message
        ' is shown and saving is blocked.
        If CBLexicon.SelectedIndex = (CBLexicon.Items.Count - 1) AndAlso CBCustomLexicon.SelectedItem Is Nothing Then
            MFDMsgBox(rm.GetString("ValErr_NoCustomLexiconSpecified"), MsgBoxStyle.OkOnly)
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)
        Dim FFld As MFFreeform = xctl
        FFld.AutoRecognize = CBAutoRecognize.Checked
        Dim lex As MFCTextGroup.CTextFieldLexicon
        ' Inverse of the table in LoadFormValues; an index outside 0 to 18, such as -1 when
        ' nothing is selected, leaves lex at the enum's default value.
        Select Case CBLexicon.SelectedIndex
            Case 0 : lex = CTextFieldLexicon.None
            Case 1 : lex = CTextFieldLexicon.City
            Case 2 : lex = CTextFieldLexicon.Country
            Case 3 : lex = CTextFieldLexicon.DateLex
            Case 4 : lex = CTextFieldLexicon.Email
            Case 5 : lex = CTextFieldLexicon.FirstName
            Case 6 : lex = CTextFieldLexicon.Free
            Case 7 : lex = CTextFieldLexicon.LastName
            Case 8 : lex = CTextFieldLexicon.Nationality
            Case 9 : lex = CTextFieldLexicon.Number
            Case 10 : lex = CTextFieldLexicon.PhoneNumber
            Case 11 : lex = CTextFieldLexicon.Price
            Case 12 : lex = CTextFieldLexicon.Text
            Case 13 : lex = CTextFieldLexicon.Time
            Case 14 : lex = CTextFieldLexicon.URL
            Case 15 : lex = CTextFieldLexicon.USState
            Case 16 : lex = CTextFieldLexicon.USStateAbbreviation
            Case 17 : lex = CTextFieldLexicon.Zipcode
            Case 18 : lex = CTextFieldLexicon.Custom
        End Select
        FFld.Lexicon = lex
        ' When the lexicon is not Custom, the change handler has already cleared this selection.
        FFld.CustomLexicon = CStr(CBCustomLexicon.SelectedItem)

        ' Web Version Only Options
        '     *** Display inking canvas or regular textbox with browser
        If CBWebDisplayInkingCanvas.SelectedIndex = 0 Then
            FFld.WebInkingCanvas = True
        Else
            FFld.WebInkingCanvas = False
        End If

        ' Freeform type select
        Select Case cbType.SelectedIndex
            Case 0 : FFld.Type = MFFreeform.FreeformType.Diagram
            Case 1 : FFld.Type = MFFreeform.FreeformType.Signature
            Case 2 : FFld.Type = MFFreeform.FreeformType.Text
        End Select
    End Sub

    Private Sub CBLexicon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBLexicon.SelectedIndexChanged
        ' The last list entry stands for Custom, matching index 18 in the load and save tables.
        If CBLexicon.SelectedIndex = (CBLexicon.Items.Count - 1) Then
            CBCustomLexicon.Enabled = True
        Else
            CBCustomLexicon.Text = ""
            CBCustomLexicon.SelectedItem = Nothing
            CBCustomLexicon.Enabled = False
        End If
    End Sub

    Private Sub cbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbType.SelectedIndexChanged
        ' Index 2 is the Text type, the only type for which the gbReco group is enabled.
        If cbType.SelectedIndex = 2 Then
            gbReco.Enabled = True
        Else
            gbReco.Enabled = False
        End If
    End Sub


End Class
