''' <summary>Represents a datapath in the form data capture settings.</summary>
<Serializable()> _
Public Class MFDatapath
    ''' <summary>
    ''' Default name given to every new datapath; WriteXML writes it as the NAME attribute.
    ''' </summary>
    Private m_strName As String = "New Datapath"
    Private m_strDescription As String = ""

    ''' <summary>
    ''' Scope is a plain integer. WriteXML treats 0 as client and any other value as server, so 2 or
    ''' -1 are also written as SERVER and get an AUTO_COMMIT attribute.
    ''' </summary>
    Private m_nScope As Integer = 0 ' 0 = client, 1 = server

    ''' <summary>
    ''' Defaults to CSV. WriteXML uses the integer value of this field as an index into
    ''' m_aryTypeStrings, so it must stay within 0 to 17.
    ''' </summary>
    Private m_nType As DPType = DPType.CSV
    Private m_strHostname As String = ""
    Private m_strDatabasename As String = ""
    Private m_strUsername As String = ""
    Private m_strPassword As String = ""
    Private m_strTable As String = ""
    ''' <summary>
    ''' Auto commit defaults to on. It is written to XML only when the scope is server; for client
    ''' datapaths the value is kept in memory but not serialized.
    ''' </summary>
    Private m_bAutoCommit As Boolean = True
    ''' <summary>
    ''' Table, key query, where and order-by text are written only for MSJet and ODBC datapaths.
    ''' Host name, user name and password are written only for ODBC.
    ''' </summary>
    Private m_strKeyQuery As String = ""
    Private m_strWhere As String = ""
    Private m_strOrderBy As String = ""

    Private m_strExtension As String = ""

    ''' <summary>
    ''' The three impersonation values are written for every datapath type. Each is passed through
    ''' EncryptPassword, then UTF-8 encoded and Base64 encoded, so empty values still produce
    ''' attributes.
    ''' </summary>
    Private m_strImpersUsername As String = ""
    Private m_strImpersDomain As String = ""
    Private m_strImpersPassword As String = ""

    ''' <summary>
    ''' Written to XML only for Session_Export datapaths.
    ''' </summary>
    Private _bIncludeBackgroundImages As Boolean = False

    ''' <summary>
    ''' The header flag defaults to on and is written only for CSV. The all-fields flag below is
    ''' written for both CSV and XML.
    ''' </summary>
    Private _bIncludeCSVHeaders As Boolean = True
    Private _bIncludeAllFields As Boolean = False

    ''' <summary>
    ''' Written to XML for XML and PDF datapaths.
    ''' </summary>
    Private _bIncludeSubformData As Boolean = False

    ''' <summary>
    ''' The constructor fills this with the current DateTime tick count as text. WriteXML does not
    ''' write it.
    ''' </summary>
    Private _ID As String = ""

    'attachment id to store to
    Private _AttachmentID As String = ""

    ''' <summary>
    ''' Default PDF rendering settings. These six values are written to XML only when the type is
    ''' PDF.
    ''' </summary>
    Private _nPDFType As PDFTypeEnum = PDFTypeEnum.Vector
    Private _nPDFCTextRenderType As PDFCTextRenderTypeEnum = PDFCTextRenderTypeEnum.FieldValues
    Private _nPDFFreeformRenderType As PDFFreeformRenderTypeEnum = PDFFreeformRenderTypeEnum.InkIfNoText
    Private _nPDFCheckboxRenderType As PDFCheckboxRenderTypeEnum = PDFCheckboxRenderTypeEnum.Symbol
    Private _nPDFRegionRenderType As PDFRegionRenderTypeEnum = PDFRegionRenderTypeEnum.DoNotRender
    Private _nPDFPageRenderType As PDFPageRenderTypeEnum = PDFPageRenderTypeEnum.Ink

    'try to conserve the string input from the user
    Private _strPDFPageRange As String = "*"
    'validated from the string when saving is accepted
    'and when it's re-loaded/imported or upgraded
    Private _xPageList As ArrayList = Nothing

    'name of attachment id in container
    Private _strAttachmentID As String = ""

    ''' <summary>
    ''' XML names for the TYPE attribute, indexed by the integer value of DPType. The constructor
    ''' fills it in enum order.
    ''' </summary>
    Private m_aryTypeStrings As New ArrayList

    ''' <summary>
    ''' WriteXML numbers datamaps and imagemaps with one shared sequence counter. Business rules are
    ''' written after them without numbering.
    ''' </summary>
    Private m_aryDatamaps As New ArrayList
    Private m_aryImagemaps As New ArrayList
    Private m_aryBusinessRules As New ArrayList

    ''' <summary>
    ''' Lock flags are kept in memory only; WriteXML does not write either of them.
    ''' </summary>
    Private m_FormLock_LockDelete As Boolean = False
    Private m_FormLock_LockEdit As Boolean = False

    ''' <summary>Type of this datapath.</summary>
    Enum DPType
        ''' <summary>
        ''' Each member's integer must equal the index of its XML name in m_aryTypeStrings. A new
        ''' member needs a matching Add in the constructor at the same position, or WriteXML fails
        ''' with an index out of range.
        ''' </summary>
        CSV = 0
        XML = 1
        ODBC = 2
        Image = 3
        SendToServer = 4
        Extension = 5
        Outlook_Task = 6
        Outlook_Mail = 7
        Outlook_Contact = 8
        Outlook_Appointment = 9
        MSJet = 10
        Session_Export = 11
        ''' <summary>
        ''' DPStatic is 12, and index 12 of m_aryTypeStrings holds "CSV", so a static datapath is
        ''' written with TYPE="CSV".
        ''' </summary>
        DPStatic = 12
        InkML = 13
        PDF = 14
        XPath = 15
        WorkplaceForms = 16
        CDISC = 17
    End Enum
    ''' <summary>
    ''' WriteXML turns each PDF setting into a text name with a Select Case that covers every
    ''' member. An integer cast to one of these enums that matches no member writes no attribute at
    ''' all.
    ''' </summary>
    Enum PDFTypeEnum
        Vector = 0
        Bitmap = 1
    End Enum
    Enum PDFCTextRenderTypeEnum
        None = 0
        FieldValues = +1
        CleanInk = +2
        AllInk = +3
    End Enum
    Enum PDFFreeformRenderTypeEnum
        None = 0
        FieldValues = +1
        InkIfNoText = +2
        Ink = +3
    End Enum
    Enum PDFCheckboxRenderTypeEnum
        None = 0
        Symbol = +1
        CleanInk = +2
        AllInk = +3
        SymbolAndCleanInk = +4
        SymbolAndAllInk = +5
    End Enum
    Enum PDFRegionRenderTypeEnum
        DoNotRender = 0
        Render = +1
    End Enum
    Enum PDFPageRenderTypeEnum
        None = 0
        Ink = +1
    End Enum

    ''' <summary>Name of this datapath.</summary>
    Public Property Name() As String
        Get
            ' Returns through the function-name variable, which works the same as a Return
            ' statement.
            Name = m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    ''' <summary>ID of this datapath.</summary>
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    ''' <summary>Description of this datapath.</summary>
    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal value As String)
            m_strDescription = value
        End Set
    End Property

    ''' <summary>Scope such as client or server of this datapath.</summary>
    Public Property Scope() As Integer
        Get
            ' Any integer is accepted here; see m_nScope for how WriteXML reads it.
            Scope = CInt(m_nScope)
        End Get
        Set(ByVal Value As Integer)
            m_nScope = Value
        End Set
    End Property

    ''' <summary>Type of this datapath.</summary>
    Public Property Type() As DPType
        Get
            Return CType(m_nType, DPType)
        End Get
        Set(ByVal value As DPType)
            m_nType = value
        End Set
    End Property


    ''' <summary>The host name if applicable</summary>
    Public Property HostName() As String 'may become database object later
        Get
            Return m_strHostname
        End Get
        Set(ByVal value As String)
            m_strHostname = value
        End Set
    End Property


    ''' <summary>The database name if applicable.</summary>
    Public Property DatabaseName() As String 'may become database object later
        Get
            Return m_strDatabasename
        End Get
        Set(ByVal value As String)
            m_strDatabasename = value
        End Set
    End Property

    ''' <summary>The username used if applicable.</summary>
    Public Property Username() As String
        Get
            Return m_strUsername
        End Get
        Set(ByVal value As String)
            m_strUsername = value
        End Set
    End Property


    ''' <summary>The password if applicable.</summary>
    Public Property Password() As String
        Get
            Return m_strPassword
        End Get
        Set(ByVal value As String)
            m_strPassword = value
        End Set
    End Property


    ''' <summary>Table that is odbc will populate.</summary>
    Public Property Table() As String
        Get
            Return m_strTable
        End Get
        Set(ByVal value As String)
            m_strTable = value
        End Set
    End Property

    ''' <summary>Auto commit setting if applicable.</summary>
    Public Property AutoCommit() As Boolean
        Get
            Return m_bAutoCommit
        End Get
        Set(ByVal value As Boolean)
            m_bAutoCommit = value
        End Set
    End Property

    ''' <summary>Key Query if applicable.</summary>
    Public Property KeyQuery() As String
        Get
            Return m_strKeyQuery
        End Get
        Set(ByVal value As String)
            m_strKeyQuery = value
        End Set
    End Property


    ''' <summary>Where query if applicable.</summary>
    Public Property Where() As String
        Get
            Return m_strWhere
        End Get
        Set(ByVal value As String)
            m_strWhere = value
        End Set
    End Property


    ''' <summary>Order by query if applicable.</summary>
    Public Property OrderBy() As String
        Get
            Return m_strOrderBy
        End Get
        Set(ByVal value As String)
            m_strOrderBy = value
        End Set
    End Property

    ''' <summary>Extension name is applicable.</summary>
    Public Property Extension() As String
        Get
            Return m_strExtension
        End Get
        Set(ByVal value As String)
            m_strExtension = value
        End Set
    End Property

    ''' <summary>Username that will be used to write to the datapath.</summary>
    Public Property ImpersonationUsername() As String
        Get
            Return m_strImpersUsername
        End Get
        Set(ByVal value As String)
            m_strImpersUsername = value
        End Set
    End Property


    ''' <summary>Domain that will be used to write to the datapath.</summary>
    Public Property ImpersonationDomain() As String
        Get
            Return m_strImpersDomain
        End Get
        Set(ByVal value As String)
            m_strImpersDomain = value
        End Set
    End Property


    ''' <summary>Password that will be used to write to the datapath.</summary>
    Public Property ImpersonationPassword() As String
        Get
            Return m_strImpersPassword
        End Get
        Set(ByVal value As String)
            m_strImpersPassword = value
        End Set
    End Property

    ''' <summary>Arraylist of all datamaps.</summary>
    Public Property Datamaps() As ArrayList
        Get
            ' Returns the stored list instance itself, so items the caller adds or removes change
            ' what WriteXML writes. The setter swaps in a new instance. It must hold only
            ' MFDatamap objects, because WriteXML casts each item.
            Return m_aryDatamaps
        End Get
        Set(ByVal Value As ArrayList)
            m_aryDatamaps = Value
        End Set
    End Property

    ''' <summary>Arraylist of all imagemaps.</summary>
    Public Property Imagemaps() As ArrayList
        Get
            ' Same sharing as Datamaps. Items must be MFImagemap objects, since WriteXML casts
            ' each one.
            Return m_aryImagemaps
        End Get
        Set(ByVal Value As ArrayList)
            m_aryImagemaps = Value
        End Set
    End Property

    ''' <summary>Arraylist of all businessrules.</summary>
    Public Property BusinessRules() As ArrayList
        Get
            ' Same sharing as Datamaps. Items must be MFBusinessRule objects, since WriteXML casts
            ' each one.
            Return m_aryBusinessRules
        End Get
        Set(ByVal Value As ArrayList)
            m_aryBusinessRules = Value
        End Set
    End Property

    ''' <summary>Whether or not to include background images in session export.</summary>
    Public Property IncludeBackgroundImages() As Boolean
        Get
            Return _bIncludeBackgroundImages
        End Get
        Set(ByVal value As Boolean)
            _bIncludeBackgroundImages = value
        End Set
    End Property

    ''' <summary>Whether or not to include the CSV header when writing the CSV.</summary>
    Public Property IncludeCSVHeaders() As Boolean
        Get
            Return _bIncludeCSVHeaders
        End Get
        Set(ByVal value As Boolean)
            _bIncludeCSVHeaders = value
        End Set
    End Property

    ''' <summary>Whether or not to include all fields (even unfilled ones) in the CSV.</summary>
    Public Property IncludeAllFields() As Boolean
        Get
            Return _bIncludeAllFields
        End Get
        Set(ByVal value As Boolean)
            _bIncludeAllFields = value
        End Set
    End Property

    ''' <summary>Whether or not to include subform data.</summary>
    Public Property IncludeSubformData() As Boolean
        Get
            Return _bIncludeSubformData
        End Get
        Set(ByVal value As Boolean)
            _bIncludeSubformData = value
        End Set
    End Property

    'the following 9 properties only apply to PDF output

    ''' <summary>Whether to create a vector or bitmap PDF.</summary>
    Public Property PDFType() As PDFTypeEnum
        Get
            Return _nPDFType
        End Get
        Set(ByVal value As PDFTypeEnum)
            _nPDFType = value
        End Set
    End Property

    ''' <summary>Rendering mode for control text boxes in PDFs.</summary>
    Public Property PDFCTextRenderType() As PDFCTextRenderTypeEnum
        Get
            Return _nPDFCTextRenderType
        End Get
        Set(ByVal value As PDFCTextRenderTypeEnum)
            _nPDFCTextRenderType = value
        End Set
    End Property

    ''' <summary>Rendering mode for freeform regions in PDFs.</summary>
    Public Property PDFFreeformRenderType() As PDFFreeformRenderTypeEnum
        Get
            Return _nPDFFreeformRenderType
        End Get
        Set(ByVal value As PDFFreeformRenderTypeEnum)
            _nPDFFreeformRenderType = value
        End Set
    End Property

    ''' <summary>Rendering mode for checkbox regions in PDFs.</summary>
    Public Property PDFCheckboxRenderType() As PDFCheckboxRenderTypeEnum
        Get
            Return _nPDFCheckboxRenderType
        End Get
        Set(ByVal value As PDFCheckboxRenderTypeEnum)
            _nPDFCheckboxRenderType = value
        End Set
    End Property

    ''' <summary>Rendering mode for region data in PDFs.</summary>
    Public Property PDFRegionRenderType() As PDFRegionRenderTypeEnum
        Get
            Return _nPDFRegionRenderType
        End Get
        Set(ByVal value As PDFRegionRenderTypeEnum)
            _nPDFRegionRenderType = value
        End Set
    End Property

    ''' <summary>Rendering mode for ink on pages in PDFs.</summary>
    Public Property PDFPageRenderType() As PDFPageRenderTypeEnum
        Get
            Return _nPDFPageRenderType
        End Get
        Set(ByVal Value As PDFPageRenderTypeEnum)
            _nPDFPageRenderType = Value
        End Set
    End Property

    ''' <summary>Range of pages that will go in the PDF (will flow into PDFPageList)</summary>
    Public Property PDFPageRange() As String
        Get
            ' Holds the raw text as entered, "*" by default. Nothing here parses it;
            ' ValidatePDFPageRange turns it into the list kept in PDFPageList.
            Return _strPDFPageRange
        End Get
        Set(ByVal value As String)
            _strPDFPageRange = value
        End Set
    End Property

    ''' <summary>Page list generated from PDFPageRange</summary>
    Public Property PDFPageList() As ArrayList
        Get
            ' Nothing until assigned. WriteXML enumerates this list for PDF datapaths, so it must
            ' hold at least one page before writing.
            Return _xPageList
        End Get
        Set(ByVal value As ArrayList)
            _xPageList = value
        End Set
    End Property

    ''' <summary>Which attachment id to save to inside the container.</summary>
    Public Property PDFAttachmentID() As String
        Get
            ' Written as ATTACHMENT_ID for both PDF and WorkplaceForms datapaths.
            Return _strAttachmentID
        End Get
        Set(ByVal value As String)
            _strAttachmentID = value
        End Set
    End Property

    ''' <summary>
    ''' WriteXML does not write this flag; it stays in memory only.
    ''' </summary>
    Public Property FormLock_LockDelete() As Boolean
        Get
            Return m_FormLock_LockDelete
        End Get
        Set(ByVal value As Boolean)
            m_FormLock_LockDelete = value
        End Set
    End Property


    ''' <summary>
    ''' WriteXML does not write this flag; it stays in memory only.
    ''' </summary>
    Public Property FormLock_LockEdit() As Boolean
        Get
            Return m_FormLock_LockEdit
        End Get
        Set(ByVal value As Boolean)
            m_FormLock_LockEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Checks a comma-separated page list against the page count of xform. On success it fills xary
    ''' with 1-based page numbers in the order given and returns True. At the first bad item it sets
    ''' strError to a message from rm.GetString and returns False, leaving xary with only the pages
    ''' added before that item. Example: "1-3,5" on a 6-page form gives 1, 2, 3, 5. Duplicates are
    ''' kept, so "1-2,2" gives 1, 2, 2.
    ''' </summary>
    Public Shared Function ValidatePDFPageRange(ByVal strPageRange As String, ByVal xform As MFForm, ByRef xary As ArrayList, ByRef strError As String) As Boolean
        'validate that PDF page range is welformed
        xary = New ArrayList

        Dim i As Integer, str As String
        ' Upper bound for every page number. If the form has zero pages, "*" gives an empty list
        ' and any numbered item fails.
        Dim nCount As Integer = xform.PageCount
        Dim m As System.Text.RegularExpressions.Match

        Dim bFirstItem As Boolean = True
        Dim bIncludedAsterisk As Boolean = False
        Dim bFormatPassed As Boolean 'temporary

        ' Items are not trimmed, so "1, 3" fails: " 3" matches neither pattern. An empty input
        ' splits into one empty item, which fails with the format error.
        For Each str In strPageRange.Split(","c)

            bFormatPassed = False

            'I hope you only want to run this one time!
            If bIncludedAsterisk Then
                ' Reached when any item follows "*", so "*" must be the only item. For example,
                ' "*,2" fails here on its second item.
                strError = rm.GetString("ValErr_PageRangeAsterisk")
                Return False
            End If

            If str = "*" Then
                'can get by without no comma but there is a comma

                If bFirstItem Then
                    ' Adds every page from 1 to nCount. The flag makes any later item fail at the
                    ' top of the loop.
                    bIncludedAsterisk = True
                    For i = 1 To nCount
                        xary.Add(i)
                    Next
                    bFormatPassed = True
                Else
                    ' "*" in any position but the first fails, for example "1,*".
                    strError = rm.GetString("ValErr_PageRangeAsterisk")
                    Return False
                End If

            End If
            ' After "*" is handled, both pattern checks below still run on it. Neither matches, so
            ' bFormatPassed stays True from the asterisk branch.
            m = System.Text.RegularExpressions.Regex.Match(str, "^(\d+)-(\d+)$")
            If m.Success Then
                Dim j As Integer
                Dim k As Integer

                ' TryParse fails for digit strings larger than Integer allows. That reports the
                ' same bad-value error as a page outside 1..nCount; for example, "0-2" or "2-9" on
                ' a 6-page form.
                If Not Integer.TryParse(m.Groups(1).Value, j) OrElse Not Integer.TryParse(m.Groups(2).Value, k) OrElse _
                    (j > nCount OrElse k > nCount) OrElse j < 1 OrElse k < 1 Then
                    'exists but is outside
                    strError = String.Format(rm.GetString("ValErr_PageRangeBadValue"), CType(nCount, String))
                    Return False
                End If
                ' The start must be strictly less than the end, so "3-3" is rejected as flipped. A
                ' single page has to be written as "3".
                If j >= k Then
                    strError = rm.GetString("ValErr_PageRangeFlipped")
                    Return False
                End If
                ' The range is inclusive: "2-4" adds 2, 3 and 4.
                For i = j To k
                    xary.Add(i)
                Next
                bFormatPassed = True

            End If
            m = System.Text.RegularExpressions.Regex.Match(str, "^(\d+)$")
            If m.Success Then
                Dim j As Integer
                ' A single page must lie in 1..nCount; "7" on a 6-page form gives the bad-value
                ' message with 6 filled in.
                If Not Integer.TryParse(m.Groups(1).Value, j) OrElse j > nCount OrElse j < 1 Then
                    strError = String.Format(rm.GetString("ValErr_PageRangeBadValue"), CType(nCount, String))
                    Return False
                End If
                xary.Add(j)
                bFormatPassed = True
            End If

            ' Anything that matches none of "*", "n" or "n-m", such as "a", "1-2-3" or "-3", ends
            ' validation with the format message.
            If Not bFormatPassed Then
                strError = rm.GetString("ValErr_PageRangeFormat")
                Return False
            End If

            'only the first item is allowed to be '*'
            bFirstItem = False
        Next

        ' On success strError is left as the caller passed it.
        Return True

    End Function


    ''' <summary>Write it.</summary>
    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)
        'Writes XML for this datapath to xfile the XmlTextWriter
        xfile.WriteStartElement("DATAPATH")
        ' Attribute order follows from the sequence of write calls: name, scope, type,
        ' impersonation, then the type-specific attributes, then the child elements.
        xfile.WriteAttributeString("NAME", m_strName)
        ' Only a scope of exactly 0 counts as client; any other value takes the server branch and
        ' also writes AUTO_COMMIT.
        If m_nScope = 0 Then
            xfile.WriteAttributeString("SCOPE", "CLIENT")
        Else
            xfile.WriteAttributeString("SCOPE", "SERVER")
            If m_bAutoCommit Then
                xfile.WriteAttributeString("AUTO_COMMIT", "YES")
            Else
                xfile.WriteAttributeString("AUTO_COMMIT", "NO")
            End If
        End If
        ' The TYPE text is looked up by the enum's integer position, e.g. PDF (14) gives "PDF" and
        ' Session_Export (11) gives "MIFORMS_EXPORT".
        xfile.WriteAttributeString("TYPE", CType(m_aryTypeStrings(CInt(m_nType)), String))
        ' Each impersonation value is encrypted, then turned into UTF-8 bytes and Base64 text, so
        ' the attribute holds only Base64 characters.
        xfile.WriteAttributeString("IMPERSONATION_USERNAME", _
        System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(TalroVel.MiForms.Server.Encryption.EncryptPassword(m_strImpersUsername).ToCharArray)))
        xfile.WriteAttributeString("IMPERSONATION_DOMAIN", _
            System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(TalroVel.MiForms.Server.Encryption.EncryptPassword(m_strImpersDomain).ToCharArray)))
        xfile.WriteAttributeString("IMPERSONATION_PASSWORD", _
            System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(TalroVel.MiForms.Server.Encryption.EncryptPassword(m_strImpersPassword).ToCharArray)))

        ' Not binds more loosely than =, so each term reads Not (m_nType = X). As a result,
        ' DATABASENAME is written for every type except the four Outlook types.
        If Not m_nType = DPType.Outlook_Appointment And _
           Not m_nType = DPType.Outlook_Contact And _
           Not m_nType = DPType.Outlook_Mail And _
           Not m_nType = DPType.Outlook_Task Then
            xfile.WriteAttributeString("DATABASENAME", m_strDatabasename)
        End If

        ' Only PDF datapaths get the render-type attributes, PAGE_LIST and ATTACHMENT_ID from this
        ' block.
        If m_nType = MFDatapath.DPType.PDF Then
            'PDF types are written by datapaths instead of exporter components
            If _nPDFType = PDFTypeEnum.Bitmap Then
                xfile.WriteAttributeString("PDF_TYPE", "BITMAP")
            Else
                xfile.WriteAttributeString("PDF_TYPE", "VECTOR")
            End If

            Select Case _nPDFCTextRenderType
                Case PDFCTextRenderTypeEnum.None
                    xfile.WriteAttributeString("CTEXT_RENDER_TYPE", "NO_RENDER")
                Case PDFCTextRenderTypeEnum.FieldValues
                    xfile.WriteAttributeString("CTEXT_RENDER_TYPE", "FIELD_VALUES")
                Case PDFCTextRenderTypeEnum.CleanInk
                    xfile.WriteAttributeString("CTEXT_RENDER_TYPE", "CLEAN_INK")
                Case PDFCTextRenderTypeEnum.AllInk
                    xfile.WriteAttributeString("CTEXT_RENDER_TYPE", "ALL_INK")
            End Select
            Select Case _nPDFFreeformRenderType
                Case PDFFreeformRenderTypeEnum.None
                    xfile.WriteAttributeString("FREEFORM_RENDER_TYPE", "NO_RENDER")
                Case PDFFreeformRenderTypeEnum.FieldValues
                    xfile.WriteAttributeString("FREEFORM_RENDER_TYPE", "FIELD_VALUES")
                Case PDFFreeformRenderTypeEnum.InkIfNoText
                    xfile.WriteAttributeString("FREEFORM_RENDER_TYPE", "INK_IF_NO_TEXT")
                Case PDFFreeformRenderTypeEnum.Ink
                    xfile.WriteAttributeString("FREEFORM_RENDER_TYPE", "INK")
            End Select
            Select Case _nPDFCheckboxRenderType
                Case PDFCheckboxRenderTypeEnum.None
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "NO_RENDER")
                Case PDFCheckboxRenderTypeEnum.Symbol
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "SYMBOL")
                Case PDFCheckboxRenderTypeEnum.CleanInk
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "CLEAN_INK")
                Case PDFCheckboxRenderTypeEnum.AllInk
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "ALL_INK")
                Case PDFCheckboxRenderTypeEnum.SymbolAndCleanInk
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "SYMBOL_AND_CLEAN_INK")
                Case PDFCheckboxRenderTypeEnum.SymbolAndAllInk
                    xfile.WriteAttributeString("CHECKBOX_RENDER_TYPE", "SYMBOL_AND_ALL_INK")
            End Select
            Select Case _nPDFRegionRenderType
                Case PDFRegionRenderTypeEnum.DoNotRender
                    xfile.WriteAttributeString("REGION_RENDER_TYPE", "DO_NOT_RENDER")
                Case PDFRegionRenderTypeEnum.Render
                    xfile.WriteAttributeString("REGION_RENDER_TYPE", "RENDER")
            End Select
            Select Case _nPDFPageRenderType
                Case PDFPageRenderTypeEnum.None
                    xfile.WriteAttributeString("PAGE_RENDER_TYPE", "NO_RENDER")
                Case PDFPageRenderTypeEnum.Ink
                    xfile.WriteAttributeString("PAGE_RENDER_TYPE", "INK")
            End Select

            ' Joins the page numbers with commas and drops the final comma; the list 1, 2, 3, 5
            ' gives "1,2,3,5". An empty list makes Substring get a length of -1 and throw, and
            ' Nothing throws when enumerated, so a validated page list must be in place first.
            Dim strPageList As String = ""
            Dim vsPageList As String = ""
            Dim v As Integer
            ' Each item is converted to Integer as it is enumerated, so the list must hold
            ' numbers, as ValidatePDFPageRange produces.
            For Each v In PDFPageList
                strPageList &= v & ","
            Next
            strPageList = strPageList.Substring(0, strPageList.Length - 1)

            xfile.WriteAttributeString("PAGE_LIST", strPageList)

            ' The attachment ID is written as-is, even when empty.
            xfile.WriteAttributeString("ATTACHMENT_ID", PDFAttachmentID)

        End If

        ' WorkplaceForms datapaths write the same PDFAttachmentID value under the same attribute
        ' name.
        If m_nType = MFDatapath.DPType.WorkplaceForms Then
            xfile.WriteAttributeString("ATTACHMENT_ID", PDFAttachmentID)
        End If

        ' MSJet and ODBC share the query attributes. ODBC also gets the connection attributes in
        ' the next block.
        If m_nType = DPType.MSJet Or m_nType = DPType.ODBC Then
            xfile.WriteAttributeString("TABLE", m_strTable)
            xfile.WriteAttributeString("KEY_QUERY", m_strKeyQuery)
            xfile.WriteAttributeString("WHERE", m_strWhere)
            xfile.WriteAttributeString("ORDERBY", m_strOrderBy)
        End If
        If m_nType = DPType.ODBC Then
            xfile.WriteAttributeString("HOSTNAME", m_strHostname)
            xfile.WriteAttributeString("USERNAME", m_strUsername)
            xfile.WriteAttributeString("PASSWORD", m_strPassword)
        End If
        ' Only Extension datapaths carry EXTENSION_NAME.
        If m_nType = DPType.Extension Then
            xfile.WriteAttributeString("EXTENSION_NAME", m_strExtension)
        End If

        ' Flags are written as YES or NO and only for their own types, so a CSV datapath never
        ' gets INCLUDE_BACKGROUND_IMAGES.
        If m_nType = DPType.Session_Export Then
            If _bIncludeBackgroundImages = True Then
                xfile.WriteAttributeString("INCLUDE_BACKGROUND_IMAGES", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_BACKGROUND_IMAGES", "NO")
            End If
        End If
        ' CSV writes both the header flag and the all-fields flag.
        If m_nType = MFDatapath.DPType.CSV Then
            If _bIncludeCSVHeaders = True Then
                xfile.WriteAttributeString("INCLUDE_CSV_HEADERS", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_CSV_HEADERS", "NO")
            End If

            If _bIncludeAllFields = True Then
                xfile.WriteAttributeString("INCLUDE_ALL_FIELDS", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_ALL_FIELDS", "NO")
            End If
        End If
        ' XML writes the all-fields flag and the subform flag, but not the header flag.
        If m_nType = MFDatapath.DPType.XML Then
            If _bIncludeAllFields = True Then
                xfile.WriteAttributeString("INCLUDE_ALL_FIELDS", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_ALL_FIELDS", "NO")
            End If
            If _bIncludeSubformData = True Then
                xfile.WriteAttributeString("INCLUDE_SUBFORM_DATA", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_SUBFORM_DATA", "NO")
            End If
        End If
        ' A PDF datapath gets INCLUDE_SUBFORM_DATA here, in addition to the PDF attributes written
        ' earlier.
        If m_nType = MFDatapath.DPType.PDF Then
            If _bIncludeSubformData = True Then
                xfile.WriteAttributeString("INCLUDE_SUBFORM_DATA", "YES")
            Else
                xfile.WriteAttributeString("INCLUDE_SUBFORM_DATA", "NO")
            End If
        End If

        ' Example: three datamaps and two imagemaps get SeqNum 0, 1, 2 and then 3, 4. The numbers
        ' are stored back on the objects, so writing also renumbers them in memory.
        Dim nSeq As Integer = 0
        Dim i As Integer
        Dim xdatamap As MFDatamap
        For i = 0 To m_aryDatamaps.Count - 1
            ' The cast throws InvalidCastException if the list holds any other type.
            xdatamap = CType(m_aryDatamaps.Item(i), MFDatamap)
            xdatamap.SeqNum = nSeq
            xdatamap.WriteXML(xfile)
            nSeq += 1
        Next

        'process imagemaps
        Dim ximagemap As MFImagemap
        For i = 0 To m_aryImagemaps.Count - 1
            ' Imagemaps continue numbering from where the datamaps stopped.
            ximagemap = CType(m_aryImagemaps.Item(i), MFImagemap)
            ximagemap.SeqNum = nSeq
            ximagemap.WriteXML(xfile)
            nSeq += 1
        Next
        Dim xbusrule As MFBusinessRule
        ' Business rules are written in list order and are given no sequence number.
        For i = 0 To m_aryBusinessRules.Count - 1
            xbusrule = CType(m_aryBusinessRules.Item(i), MFBusinessRule)
            xbusrule.WriteXML(xfile)
        Next
        ' Closes DATAPATH, so every datamap, imagemap and business rule element written above is
        ' nested inside it.
        xfile.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Fills m_aryTypeStrings so that index n holds the XML name for DPType value n. The Add order
    ''' must match the enum exactly, since WriteXML relies on position alone.
    ''' </summary>
    Public Sub New()
        m_aryTypeStrings.Add("CSV")
        m_aryTypeStrings.Add("XML")
        m_aryTypeStrings.Add("ODBC")
        m_aryTypeStrings.Add("IMAGE")
        m_aryTypeStrings.Add("SEND_TO_SERVER")
        m_aryTypeStrings.Add("EXTENSION")
        m_aryTypeStrings.Add("Outlook.Task")
        m_aryTypeStrings.Add("Outlook.Mail")
        m_aryTypeStrings.Add("Outlook.Contact")
        m_aryTypeStrings.Add("Outlook.Appointment")
        m_aryTypeStrings.Add("MSJet")
        ' Session_Export (11) is written as "MIFORMS_EXPORT" rather than its enum name.
        m_aryTypeStrings.Add("MIFORMS_EXPORT")
        m_aryTypeStrings.Add("CSV")
        m_aryTypeStrings.Add("INKML")
        m_aryTypeStrings.Add("PDF")
        m_aryTypeStrings.Add("XPath")
        m_aryTypeStrings.Add("WorkplaceForms")
        m_aryTypeStrings.Add("CDISC")
        ' The ID is the current DateTime tick count as text, taken once at construction.
        _ID = CType(DateTime.Now.Ticks, String)
    End Sub
End Class
