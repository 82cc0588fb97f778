' Models a data palette as pages of items, where each item describes one field, may be bound to
' one form control by ID and may hold nested sub-items, and ODBCConnector fills such a palette
' from an ODBC data source's catalog. ReadODBCStructure opens a DSN connection and reads table
' metadata to create one page per table. It then reads column metadata to add one item per column,
' with a control type and input format picked from the column's type name. RemoveFormControl and
' RestoreFormControl go from a page to each of its items and then recursively through sub-items.
' They rely on the FormControlID setter keeping the previous ID, so a removed binding can be put
' back later.
Imports System.Data.Odbc

<Serializable()> _
Public Class DataPaletteItem
    Private _Name As String = ""
    Private _Value As String = ""
    ''' <summary>
    ''' Holds the ID that FormControlID held before its most recent assignment; only the
    ''' FormControlID setter updates it.
    ''' </summary>
    Private _LastFormControlID As Long = 0
    Private _FormControlID As Long = 0
    Private _TypeSuggestion As ControlTypePriority = Nothing
    Private _TypeChosen As ControlTypePriority = Nothing
    Private _Format As String = ""
    Private _PageName As String = ""
    Private _DateFormat As String = ""
    Private _SubItem As Boolean = False
    Private _Required As Boolean = False
    Private _Options As New List(Of String)
    Private _Group As String = ""
    Private _Label As String = ""
    Private _Image As String = ""
    Private _Description As String = ""
    Private _SubItems As New List(Of DataPaletteItem)

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal NewValue As String)
            _Name = NewValue
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal NewValue As String)
            _Value = NewValue
        End Set
    End Property

    Public Property FormControlID() As Long
        Get
            Return _FormControlID
        End Get
        Set(ByVal NewValue As Long)
            ' The old ID must be saved before the overwrite, since RestoreFormControl reads it to
            ' re-bind.
            _LastFormControlID = _FormControlID
            _FormControlID = NewValue
        End Set
    End Property

    Public Property TypeSuggestion() As ControlTypePriority
        Get
            Return _TypeSuggestion
        End Get
        Set(ByVal NewValue As ControlTypePriority)
            _TypeSuggestion = NewValue
        End Set
    End Property

    Public Property TypeChosen() As ControlTypePriority
        Get
            Return _TypeChosen
        End Get
        Set(ByVal NewValue As ControlTypePriority)
            _TypeChosen = NewValue
        End Set
    End Property

    Public Property Format() As String
        Get
            Return _Format
        End Get
        Set(ByVal NewValue As String)
            _Format = NewValue
        End Set
    End Property

    Public Property PageName() As String
        Get
            Return _PageName
        End Get
        Set(ByVal NewValue As String)
            _PageName = NewValue
        End Set
    End Property

    Public Property DateFormat() As String
        Get
            Return _DateFormat
        End Get
        Set(ByVal NewValue As String)
            _DateFormat = NewValue
        End Set
    End Property

    Public Property SubItem() As Boolean
        Get
            Return _SubItem
        End Get
        Set(ByVal NewValue As Boolean)
            _SubItem = NewValue
        End Set
    End Property

    Public Property Required() As Boolean
        Get
            Return _Required
        End Get
        Set(ByVal NewValue As Boolean)
            _Required = NewValue
        End Set
    End Property

    Public Property Options() As List(Of String)
        Get
            Return _Options
        End Get
        Set(ByVal NewValue As List(Of String))
            _Options = NewValue
        End Set
    End Property

    Public Property Group() As String
        Get
            Return _Group
        End Get
        Set(ByVal NewValue As String)
            _Group = NewValue
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal NewValue As String)
            _Label = NewValue
        End Set
    End Property

    Public Property Image() As String
        Get
            Return _Image
        End Get
        Set(ByVal NewValue As String)
            _Image = NewValue
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal NewValue As String)
            _Description = NewValue
        End Set
    End Property

    Public Property SubItems() As List(Of DataPaletteItem)
        Get
            Return _SubItems
        End Get
        Set(ByVal NewValue As List(Of DataPaletteItem))
            _SubItems = NewValue
        End Set
    End Property

    Public Sub RemoveFormControl(ByVal ctlID As Long)
        ' Goes through the property rather than the field so the ID being cleared lands in
        ' _LastFormControlID; the call then recurses into every sub-item.
        If _FormControlID = ctlID Then FormControlID = 0
        For Each dpi As DataPaletteItem In _SubItems
            dpi.RemoveFormControl(ctlID)
        Next
    End Sub

    Public Sub RestoreFormControl(ByVal ctlID As Long)
        ' After RemoveFormControl(7), _LastFormControlID is 7 and the current ID is 0;
        ' RestoreFormControl(7) sets FormControlID back to 7, which moves 0 into
        ' _LastFormControlID. Any other FormControlID assignment in between overwrites the saved
        ' 7, and the restore then does nothing for this item.
        If _LastFormControlID = ctlID Then FormControlID = _LastFormControlID
        For Each dpi As DataPaletteItem In _SubItems
            dpi.RestoreFormControl(ctlID)
        Next
    End Sub
End Class

<Serializable()> _
Public Class DataPalettePage
    Private _Name As String = ""
    Private _Items As New List(Of DataPaletteItem)

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal NewValue As String)
            _Name = NewValue
        End Set
    End Property

    Public Property Items() As List(Of DataPaletteItem)
        Get
            Return _Items
        End Get
        Set(ByVal NewValue As List(Of DataPaletteItem))
            _Items = NewValue
        End Set
    End Property

    ''' <summary>
    ''' The page holds no binding of its own and passes the call to each top-level item, which
    ''' handles its own sub-items.
    ''' </summary>
    Public Sub RemoveFormControl(ByVal ctlID As Long)
        For Each dpi As DataPaletteItem In _Items
            dpi.RemoveFormControl(ctlID)
        Next
    End Sub

    ''' <summary>
    ''' Same pass-through as RemoveFormControl, so a remove followed by a restore with the same ID
    ''' re-binds each item that was cleared.
    ''' </summary>
    Public Sub RestoreFormControl(ByVal ctlID As Long)
        For Each dpi As DataPaletteItem In _Items
            dpi.RestoreFormControl(ctlID)
        Next
    End Sub
End Class

Public Class ODBCConnector

    ' Mono's System.Data lacks the ODBC metadata GetSchema reads; there the same rows come from
    ' the catalog calls (SQLTables, SQLColumns) that GetSchema makes on Windows.
    Private Function GetSchema(ByVal odbc As OdbcConnection, ByVal strName As String) As DataTable
        ' Outside Mono the connection's own GetSchema gives the catalog table directly.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return odbc.GetSchema(strName)
        ' Upper-cases the collection name and prefixes it to find a member of the internal SQL_API
        ' enum through reflection, for example "columns" becomes "SQLCOLUMNS"; a name with no
        ' matching member makes Enum.Parse throw.
        Dim api As Object = [Enum].Parse(GetType(OdbcCommand).Assembly.GetType("System.Data.Odbc.ODBC32+SQL_API"), "SQL" & strName.ToUpper())
        ' Constraint checking is turned off so that Load does not check constraints on the catalog
        ' rows it reads.
        Dim ds As New DataSet With {.EnforceConstraints = False}
        ' Calls the non-public reader method on a new command, passing a four-element array of
        ' Nothing as restriction arguments plus the API value, and loads the reader into a table
        ' named after the collection.
        ds.Load(GetType(OdbcCommand).GetMethod("ExecuteReaderFromSQLMethod", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(odbc.CreateCommand(), New Object() {New Object(3) {}, api}), LoadOption.OverwriteChanges, strName)
        ' Only one table is loaded, so index 0 is the catalog result.
        Return ds.Tables(0)
    End Function

    Public Function ReadODBCStructure(ByVal ODBCName As String, ByVal ODBCUsername As String, ByVal ODBCPassword As String) As DataPalette
        Dim odbc As New OdbcConnection
        ' Uid and Pwd are added only when at least one of them is non-empty; otherwise the DSN
        ' alone supplies the credentials.
        If ODBCUsername <> "" Or ODBCPassword <> "" Then
            odbc.ConnectionString = "DSN=" & ODBCName & ";Uid=" & ODBCUsername & ";Pwd=" & ODBCPassword
        Else
            odbc.ConnectionString = "DSN=" & ODBCName
        End If
        Try
            odbc.Open()

            Dim dp As New ODBCDataPalette
            dp.Name = "ODBC (" & ODBCName & ")"

            'Read list of tables
            Dim dt As DataTable = GetSchema(odbc, "tables")
            For Each row As DataRow In dt.Rows
                ' Per the ODBC SQLTables result layout, column 2 is the table name and column 3
                ' the table type; the match is case-sensitive and exact, so views and system
                ' tables get no page.
                If row(3).ToString() = "TABLE" Then
                    Dim dpp As New DataPalettePage
                    dpp.Name = row(2).ToString
                    dp.Pages.Add(dpp)
                End If
            Next

            'Read list of fields in the tables
            dt = GetSchema(odbc, "columns")
            ' In the SQLColumns result, column 2 is the owning table, column 3 the column name and
            ' column 5 the driver's type name.
            For Each row As DataRow In dt.Rows
                Dim dpp As DataPalettePage = Nothing
                ' A linear search where the first page with that name wins; columns whose table
                ' got no page, such as view columns, are skipped.
                For Each _dpp As DataPalettePage In dp.Pages
                    If _dpp.Name = row(2).ToString Then
                        dpp = _dpp
                        Exit For
                    End If
                Next
                If dpp IsNot Nothing Then
                    Dim dpi As New DataPaletteItem
                    dpi.Name = row(3).ToString
                    ' Type names are compared case-insensitively; these character types get a
                    ' plain text control with no input format.
                    If String.Compare(row(5).ToString, "varchar", True) = 0 Or String.Compare(row(5).ToString, "longchar", True) = 0 Or String.Compare(row(5).ToString, "text", True) = 0 Or String.Compare(row(5).ToString, "nvarchar", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                    ElseIf String.Compare(row(5).ToString, "counter", True) = 0 Or String.Compare(row(5).ToString, "integer", True) = 0 Or String.Compare(row(5).ToString, "smallint", True) = 0 Or String.Compare(row(5).ToString, "float", True) = 0 Or String.Compare(row(5).ToString, "int", True) = 0 Or String.Compare(row(5).ToString, "int identity", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.Format = "6N"
                    ElseIf String.Compare(row(5).ToString, "bit", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFCheckboxGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCheckboxGroup", 100)
                        dpi.Value = "On"
                    ElseIf String.Compare(row(5).ToString, "datetime", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.Format = "NN/NN/NNNN"
                        dpi.DateFormat = "MM/dd/yyyy"
                    ElseIf String.Compare(row(5).ToString, "currency", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.Format = "$6N"
                    ElseIf String.Compare(row(5).ToString, "image", True) = 0 Then
                        dpi.TypeSuggestion = New ControlTypePriority("MFImageAnnotation", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFImageAnnotation", 100)
                        dpi.Format = ""
                    Else
                        dpi.TypeSuggestion = New ControlTypePriority("MFCTextGroup", 100)
                        dpi.TypeChosen = New ControlTypePriority("MFCTextGroup", 100)
                    End If
                    ' Records the owning table on the item so the item still knows its page when
                    ' handled on its own.
                    dpi.PageName = dpp.Name
                    dpp.Items.Add(dpi)
                End If
            Next

            ' On success the connection is closed before the built palette is returned.
            odbc.Close()

            Return dp
        Catch ex As Exception
            ' Close is called only if Open succeeded, since the failure may have come from Open
            ' itself.
            If odbc.State = ConnectionState.Open Then
                odbc.Close()
            End If
            Utils.DumpException(ex)
            ' Combines the localized connection-failure text with the exception message, after
            ' logging the exception.
            MFDMsgBox(Globals.RM.GetString("Err_ODBC_No_Connect") & vbCrLf & vbCrLf & "The error reported was: " & ex.Message, MsgBoxStyle.Exclamation, Globals.RM.GetString("Add_Data_Palette"))
        End Try
        ' Reached only through the Catch path, so callers get Nothing whenever the connection or
        ' either catalog read fails.
        Return Nothing
    End Function

End Class
