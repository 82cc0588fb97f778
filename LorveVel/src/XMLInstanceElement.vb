' Represents one schema element or attribute as a node in a designer's instance tree, and exposes
' its schema facets as strings to a property grid through the Category and Browsable attributes.
' Assigning SchemaElement drives the setup: for a simple type it runs SetBasePriorities, then
' ApplyRestrictions (which also builds the text-field template), then NormalizePriorities, and
' selects the first ranked control type. A fixed value then overrides that ranking. The
' constructor builds a path from the parent's path, a four-digit sequence tag and an optional [n]
' index. Nested particles are skipped through TrueParent when counting and numbering, and
' FixSeqNum later rewrites paths down the subtree.
Imports System.ComponentModel

Imports TalroVel.MiForms.Schema
Imports TalroVel.MiForms.Designer.Utilities

<Serializable()> _
Public Class XMLInstanceElement

  ''' <summary>
  ''' Fallback digit and character counts used by CalcTextFieldTemplate when the schema gives no
  ''' length or digit facets.
  ''' </summary>
  Public Shared DefaultNonFractionDigits As Integer = 5
  Public Shared DefaultFractionDigits As Integer = 2
  Public Shared DefaultStringChars As Integer = 12

  Private _xtype As SchemaType ' simple or complex type of this element
  Private _xse As Element
  Private _xFormControl As MFFormControl ' form control (if any) sourcing this element
  ''' <summary>
  ''' Placeholder path such as "/&lt;0001&gt;order/&lt;0003&gt;item[2]"; GetFieldName and FixSeqNum
  ''' parse this exact shape.
  ''' </summary>
  Private _strXPath As String ' returns the xpath for the element
  Private _xChildren As ArrayList = New ArrayList() ' child elements
  Private _bActive As Boolean = True
  Private _strTextFieldTemplate As String = ""
  Private _strDateTimeFormat As String = ""
  ''' <summary>
  ''' Set by DerivePriorities to the first entry after sorting, or to the hidden entry when the
  ''' schema gives a fixed value.
  ''' </summary>
  Private _xSelectedControlType As ControlTypePriority = Nothing
  Private _xControlTypePriorities As ArrayList = New ArrayList()
  Private _bSimple As Boolean = True
  Private _nSequenceNumber As Integer = 0
  ''' <summary>
  ''' The nearest ancestor that is not a nested particle, so that paths skip sequence, choice and
  ''' all wrappers.
  ''' </summary>
  Private _xTrueParent As XMLInstanceElement 'use to support flattened lists 
  Private _strFixedValue As String ' from xsd
  Private _strDefaultValue As String ' from xsd

  <Browsable(False)> _
  Public Property SchemaElement() As Element ' associated schema element
    Get
      Return _xse
    End Get
    Set(value As Element) ' during init
      ' Every other property reads _xse or _xtype, so this setter must run before any of them. The
      ' constructor calls it first.
      _xse = value
      _xtype = _xse.Type
      If TypeOf _xse.Type Is SimpleType Then
        _bSimple = True
        ' Runs the whole ranking pipeline. For complex types the priority list stays empty and no
        ' control type is selected.
        DerivePriorities(DirectCast(_xtype, SimpleType))
      Else
        _bSimple = False
      End If
      ' Set here rather than in New, so that a loaded element gets them too.
      _strDefaultValue = _xse.DefaultValue
      _strFixedValue = _xse.FixedValue
      ' A fixed value replaces the derived list. The list becomes a single passive MFHidden
      ' entry, which is also selected.
      If _strFixedValue = "" Then Exit Property
      ' Discards whatever DerivePriorities built, so an element with a fixed value can only map to
      ' the passive hidden control.
      _xControlTypePriorities.Clear()
      Dim xtpHidden As ControlTypePriority = New ControlTypePriority()
      xtpHidden.ControlType = "MFHidden"
      xtpHidden.Passive = True
      xtpHidden.Priority = 100
      _xControlTypePriorities.Add(xtpHidden)
      _xSelectedControlType = xtpHidden
    End Set
  End Property

  <Browsable(False)> _
  Public Property FormControl() As MFFormControl ' form control (if any) sourcing this element
    Get
      Return _xFormControl
    End Get
    Set(value As MFFormControl)
      _xFormControl = value
    End Set
  End Property

  <Category("General")> _
  Public Property XPath() As String ' returns the xpath for the element
    Get
      Return _strXPath
    End Get
    Set(value As String)
      _strXPath = value
    End Set
  End Property
  <Browsable(False)> _
  Public ReadOnly Property Children() As ArrayList ' updated as allowed by the schema
    Get
      Return _xChildren
    End Get
  End Property
  <Browsable(False)> _
  Public Property Active() As Boolean
    Get
      Return _bActive
    End Get
    Set(ByVal Value As Boolean)
      _bActive = Value
    End Set
  End Property

  <Category("Control Specifics")> _
  Public ReadOnly Property TextFieldTemplate() As String
    Get
      Return _strTextFieldTemplate
    End Get
  End Property

  <Category("Control Specifics")> _
  Public ReadOnly Property DateTimeFormat() As String
    Get
      Return _strDateTimeFormat
    End Get
  End Property

  <Browsable(False)> _
  Public ReadOnly Property SchemaSimpleType() As SimpleType
    Get
      ' Throws InvalidCastException for complex types, because _xtype is then not a SimpleType.
      Return DirectCast(_xtype, SimpleType)
    End Get
  End Property

  <Browsable(False)> _
  Public Property SelectedControlType() As ControlTypePriority
    Get
      Return _xSelectedControlType
    End Get
    Set(ByVal Value As ControlTypePriority)
      _xSelectedControlType = Value
    End Set
  End Property

  <Browsable(False), Xml.Serialization.XmlIgnore()> _
  Public ReadOnly Property ControlTypePriorities() As ArrayList
    Get
      Return _xControlTypePriorities
    End Get
  End Property

  <Browsable(False)> _
  Public ReadOnly Property Simple() As Boolean
    Get
      Return _bSimple
    End Get
  End Property

  <Browsable(False)> _
  Public ReadOnly Property IsChoice() As Boolean
    Get
      ' The kind of particle is judged from the runtime type of the schema element, not from its
      ' type definition.
      If TypeOf _xse Is Choice Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property IsSequence() As Boolean
    Get
      If (TypeOf _xse Is Sequence) Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property IsAll() As Boolean
    Get
      If TypeOf _xse Is All Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property IsNestedParticle() As Boolean
    Get
      If (TypeOf _xse Is NestedParticle) Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property IsUnion() As Boolean
    Get
      If Not IsChoice Then Return False
      ' A union is held as a Choice whose flag is set, so IsChoice is also true for unions.
      Return (DirectCast(_xse, Choice).ActuallyAUnion)
    End Get
  End Property
  <Browsable(False)> _
  Public Property SequenceNumber() As Integer
    Get
      Return _nSequenceNumber
    End Get
    Set(ByVal value As Integer)
      _nSequenceNumber = value
    End Set
  End Property
  <Browsable(False)> _
  Public ReadOnly Property SequenceNumberStr() As String
    Get
      ' Pads to at least four digits, so 7 becomes "0007". 12345 stays five digits, which
      ' FixSeqNum's fixed four-character read does not expect.
      Dim nLen As Integer = 4
      Dim str As String
      str = CStr(_nSequenceNumber)
      While (str.Length < nLen)
        str = "0" + str
      End While
      Return str
    End Get
  End Property
  <Browsable(False)> _
  Public Property TrueParent() As XMLInstanceElement ' necessary to support flattened lists
    Get
      Return _xTrueParent
    End Get
    Set(ByVal p As XMLInstanceElement)
      _xTrueParent = p
    End Set
  End Property
  <Category("General")> _
  Public ReadOnly Property Name() As String ' returns the name of the element
    Get 'this derived from schema, not necessarily the form
      ' Sequence and all particles have no element name, so they get fixed markers. Unions,
      ' choices and plain elements use the schema name.
      If IsUnion Then
        Return _xse.Name
      ElseIf IsChoice Then
        Return _xse.Name
      ElseIf IsSequence Then
        Return "<sequence>"
      ElseIf IsAll Then
        Return "<all>"
      Else
        Return _xse.Name
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property ID() As String
    Get
      Return _xse.ID
    End Get
  End Property
  <Category("General")> _
  Public ReadOnly Property TypeName() As String
    Get
      If _xtype Is Nothing Then
        Return ""
      ElseIf TypeOf _xtype Is SimpleType Then
        Dim s As SimpleType = DirectCast(_xtype, SimpleType)
        ' An anonymous simple type has an empty name, so the built-in root type name is shown
        ' instead.
        If s.Name = "" Then
          Return s.RootType
        End If
        Return s.Name
      Else
        Return _xtype.Name
      End If
    End Get
  End Property
  <Category("General")> _
  Public ReadOnly Property FixedValue() As String
    Get
      Return _strFixedValue
    End Get
  End Property
  <Category("General")> _
  Public ReadOnly Property DefaultValue() As String
    Get
      Return _strDefaultValue
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property RootType() As String
    Get
      If _bSimple Then
        Return (DirectCast(_xtype, SimpleType)).RootType
      Else
        Return ""
      End If
    End Get
  End Property
  <Browsable(False)> _
  Public ReadOnly Property Options() As ArrayList ' enumeration list
    Get
      If Not _bSimple Then Return Nothing
      If _xtype Is Nothing Then Return Nothing
      Return DirectCast(_xtype, SimpleType).Options
    End Get
  End Property
  <Category("Control Specifics")> _
  Public ReadOnly Property OptionsString() As String ' joined enumeration list
    Get
      If Not _bSimple Then Return ""
      Dim options As ArrayList = (DirectCast(_xtype, SimpleType)).Options
      If options Is Nothing Then Return ""
      ' Joins the enumeration values with semicolons, so options a, b and c display as "a;b;c".
      Return String.Join(";", DirectCast(options.ToArray(Type.GetType("System.String")), String()))
    End Get
  End Property
  <Category("Element")> _
  Public ReadOnly Property MinOccurs() As Decimal ' minoccurs of this element
    Get
      ' Decimal, which lets an unbounded maximum be held as a large value instead of a sentinel
      ' integer.
      Return _xse.MinOccurs
    End Get
  End Property
  <Category("Element")> _
  Public ReadOnly Property MaxOccurs() As Decimal ' max occurs of this element
    Get
      Return _xse.MaxOccurs
    End Get
  End Property
  <Category("Element")> _
  Public ReadOnly Property IsAttribute() As Boolean
    Get
      If TypeOf _xse Is TalroVel.MiForms.Schema.Attribute Then Return True
      Return False
    End Get
  End Property

  <Category("Simple Type")> _
  Public ReadOnly Property MinInclusive() As String
    Get
      If Not _bSimple Then Return ""
      Return (DirectCast(_xtype, SimpleType)).MinInclusive
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property MinExclusive() As String
    Get
      If Not _bSimple Then Return ""
      Return (DirectCast(_xtype, SimpleType)).MinExclusive
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property MaxInclusive() As String
    Get
      If Not _bSimple Then Return ""
      Return (DirectCast(_xtype, SimpleType)).MaxInclusive
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property MaxExclusive() As String
    Get
      If Not _bSimple Then Return ""
      Return (DirectCast(_xtype, SimpleType)).MaxExclusive
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property MinLength() As String
    Get
      If Not _bSimple Then Return ""
      Dim s As SimpleType = DirectCast(_xtype, SimpleType)
      ' Each length or digit facet returns "" unless its Specified flag is set, so an explicit
      ' zero can be told apart from no facet at all.
      If s.MinLengthSpecified Then
        Return CStr(s.MinLength)
      Else
        Return ""
      End If
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property MaxLength() As String
    Get
      If Not _bSimple Then Return ""
      Dim s As SimpleType = DirectCast(_xtype, SimpleType)
      If s.MaxLengthSpecified Then
        Return CStr(s.MaxLength)
      Else
        Return ""
      End If
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property Length() As String
    Get
      If Not _bSimple Then Return ""
      Dim s As SimpleType = DirectCast(_xtype, SimpleType)
      If s.LengthSpecified Then
        Return CStr(s.Length)
      Else
        Return ""
      End If
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property TotalDigits() As String
    Get
      If Not _bSimple Then Return ""
      Dim s As SimpleType = DirectCast(_xtype, SimpleType)
      If s.TotalDigitsSpecified Then
        Return CStr(s.TotalDigits)
      Else
        Return ""
      End If
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property FractionDigits() As String
    Get
      If Not _bSimple Then Return ""
      Dim s As SimpleType = DirectCast(_xtype, SimpleType)
      If s.FractionDigitsSpecified Then
        Return CStr(s.FractionDigits)
      Else
        Return ""
      End If
    End Get
  End Property
  <Category("Simple Type")> _
  Public ReadOnly Property Patterns() As String
    Get
      If Not _bSimple Then Return ""
      Dim patternList As ArrayList = (DirectCast(_xtype, SimpleType)).Patterns
      ' Unlike OptionsString, this does not check for a Nothing list before joining.
      Return String.Join(";", DirectCast(patternList.ToArray(Type.GetType("System.String")), String()))
    End Get
  End Property

  ''' <summary>
  ''' Parameterless constructor used by serialization. Fields must then be restored through the
  ''' setters, including SchemaElement.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(ByVal xparent As XMLInstanceElement, ByVal xse As Element, Optional ByVal nSeqNum As Integer = 0)
    ' nSeqNum is the position of this element in xparent's child list.
    ' xparent can be Nothing, in which case the parent path is ""
    SchemaElement = xse
    Dim nNodeSeq As Integer
    Dim strParentPath As String = ""
    If Not xparent Is Nothing Then ' xparent is parent, of course
      If xparent.IsNestedParticle Then ' not a real parent
        ' Climbs only one level. A nested particle's TrueParent already points past any wrappers,
        ' so one step is enough.
        xparent = xparent.TrueParent
      End If
      TrueParent() = xparent
      If Not (xparent Is Nothing) Then strParentPath = xparent.XPath
    End If

    If IsAttribute Then
      ' Attributes get neither a sequence tag nor an index, for example "/<0001>order/@id".
      _strXPath = strParentPath + "/@" + xse.Name
    Else
      If nSeqNum = 0 Then
        ' With no position given, the tree's shared counter supplies both the sequence number and
        ' the node index.
        XMLInstanceTree.GetXpathCount(strParentPath, Name, nSeqNum, nNodeSeq)
      Else
        ' With a position given, the index is one more than the active siblings of the same ID.
        ' Two existing active "item" siblings give index 3.
        nNodeSeq = xparent.CountActiveChildrenByName(ID) + 1
      End If
      SequenceNumber() = nSeqNum
      If xse.IsSimpleContentOfParent Then
        ' Simple content has no node of its own, so it shares its parent's path.
        _strXPath = strParentPath
      Else
        _strXPath = strParentPath + "/<" + SequenceNumberStr + ">" + xse.Name
      End If
      ' Only repeatable elements get an index: parent "/<0001>order", sequence 3, name item, index
      ' 2 gives "/<0001>order/<0003>item[2]".
      If MaxOccurs > 1 Then
        _strXPath = _strXPath + "[" + CStr(nNodeSeq) + "]"
      End If
    End If

  End Sub
  Private Sub SetDateFormat()
    Dim str As String
    ' Builds a numeric date mask from the current culture's short date pattern and date separator.
    Dim format As Globalization.DateTimeFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat
    str = format.ShortDatePattern
    Dim ar1, ar2 As ArrayList
    Dim h As Hashtable
    Dim chr As Char
    Dim ns As String
    ar1 = New ArrayList
    ar2 = New ArrayList
    h = New Hashtable
    ' Each month, day or year letter maps to a fixed token, and the hashtable keeps only the first
    ' occurrence of each. "M/d/yyyy" with "/" yields "MM/dd/yyyy" and the template "NN/NN/NNNN".
    ' Characters that are not letters are ignored, so the culture separator is inserted between
    ' tokens instead.
    For i As Integer = 0 To str.Length - 1
      chr = str(i)
      ns = Nothing
      If chr = "m"c Or chr = "M"c Then
        ns = "MM"
      ElseIf chr = "d"c Or chr = "D"c Then
        ns = "dd"
      ElseIf chr = "y"c Or chr = "Y"c Then
        ns = "yyyy"
      End If
      If ns IsNot Nothing Then
        If Not h.Contains(ns) Then
          h.Add(ns, 1)
          ar1.Add(ns)
          ar2.Add(ns.Replace("M"c, "N"c).Replace("d"c, "N"c).Replace("y"c, "N"c))
        End If
      End If
    Next
    _strDateTimeFormat = String.Join(format.DateSeparator, DirectCast(ar1.ToArray(GetType(String)), String()))
    _strTextFieldTemplate = String.Join(format.DateSeparator, DirectCast(ar2.ToArray(GetType(String)), String()))
  End Sub
  ''' <summary>
  ''' Same method as SetDateFormat for times. Only hour and minute letters count, so "h:mm tt" with
  ''' ":" gives "HH:mm" and "NN:NN". Seconds and AM/PM markers are dropped.
  ''' </summary>
  Private Sub SetTimeFormat()
    Dim str As String
    Dim format As Globalization.DateTimeFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat
    str = format.ShortTimePattern
    Dim ar1, ar2 As ArrayList
    Dim h As Hashtable
    Dim chr As Char
    Dim ns As String
    ar1 = New ArrayList
    ar2 = New ArrayList
    h = New Hashtable
    For i As Integer = 0 To str.Length - 1
      chr = str(i)
      ns = Nothing
      If chr = "h"c Or chr = "H"c Then
        ns = "HH"
      ElseIf chr = "m"c Or chr = "M"c Then
        ns = "mm"
      End If
      If ns IsNot Nothing Then
        If Not h.Contains(ns) Then
          h.Add(ns, 1)
          ar1.Add(ns)
          ar2.Add(ns.Replace("H"c, "N"c).Replace("m"c, "N"c))
        End If
      End If
    Next
    _strDateTimeFormat = String.Join(format.TimeSeparator, DirectCast(ar1.ToArray(Type.[GetType]("System.String")), String()))
    _strTextFieldTemplate = String.Join(format.TimeSeparator, DirectCast(ar2.ToArray(Type.[GetType]("System.String")), String()))

  End Sub

  ''' <summary>
  ''' Fills _strTextFieldTemplate with a mask based on the root type: N for each digit position, x
  ''' for each character.
  ''' </summary>
  Private Sub CalcTextFieldTemplate()
    'simulate digits needed to express totaldigits relating to the imaginary max inclusive & exclusive values
    Dim nd As Integer = DefaultFractionDigits
    Dim ns As Integer = 0
    Dim s As SimpleType = DirectCast(_xtype, SimpleType)
    Select Case RootType
      Case "date"
        SetDateFormat()
      Case "time"
        SetTimeFormat()
      Case "dateTime"
        ' The time parts are built first and saved, because SetDateFormat overwrites both fields.
        ' The result looks like "MM/dd/yyyy HH:mm" with the template "NN/NN/NNNN NN:NN".
        SetTimeFormat()
        Dim sTime = _strDateTimeFormat
        Dim sTemplate = _strTextFieldTemplate
        SetDateFormat()
        _strDateTimeFormat = _strDateTimeFormat + " " + sTime
        _strTextFieldTemplate = _strTextFieldTemplate + " " + sTemplate
      Case "decimal", "float", "double"
        ' Only decimal reads digit facets. Float and double fall to the fixed default of 5 integer
        ' plus 2 fraction positions, giving "NNNNN.NN".
        If s.RootType = "decimal" Then
          If s.FractionDigitsSpecified Then
            nd = s.FractionDigits
          End If
          If s.TotalDigitsSpecified Then
            ns = s.TotalDigits
          Else
            ' Without totalDigits, the width comes from the larger absolute bound, with 10000
            ' standing in for a missing bound. Any overflow in the conversion is treated as
            ' Int32.MaxValue.
            Dim nmax As Integer = 10000
            If s.MaxInclusiveSpecified Then
              Try
                nmax = System.Math.Abs(CInt(s.MaxInclusive))
              Catch ex As OverflowException
                nmax = Int32.MaxValue
              End Try
            ElseIf (s.MaxExclusiveSpecified) Then
              Try
                nmax = System.Math.Abs(CInt(CDbl(s.MaxExclusive) - 1))
              Catch ex As OverflowException
                nmax = Int32.MaxValue
              End Try
            End If
            ' Keeps Log10 away from zero. A bound of 0 counts as 1, which needs no integer digits.
            If nmax = 0 Then nmax = 1
            Dim nmin As Integer = 10000
            If s.MinInclusiveSpecified Then
              Try
                nmin = System.Math.Abs(CInt(s.MinInclusive))
              Catch ex As OverflowException
                nmin = Int32.MaxValue
              End Try
            ElseIf (s.MinExclusiveSpecified) Then
              Try
                nmin = System.Math.Abs(CInt(CDbl(s.MinExclusive) + 1))
              Catch ex As OverflowException
                nmin = Int32.MaxValue
              End Try
            End If
            If nmin = 0 Then nmin = 1
            Dim nLimit As Integer = System.Math.Max(nmin, nmax)
            ' Integer digits are Ceiling(Log10(limit)). Max 999 and min 0 give limit 999, 3
            ' digits, and ns = 3 + 2 = 5, so the template is "NNN.NN". With no minimum, the limit
            ' is 10000, giving 4 digits and "NNNN.NN".
            ns = CInt(nd + System.Math.Ceiling(Math.Log10(CDbl(nLimit))))
          End If
        Else
          ns = DefaultNonFractionDigits + nd
        End If
        _strTextFieldTemplate = ""
        For i As Integer = 1 To (ns - nd)
          _strTextFieldTemplate &= "N"
        Next
        ' No decimal point is added when fractionDigits is 0.
        If nd > 0 Then
          _strTextFieldTemplate &= "."
          For i As Integer = 1 To nd
            _strTextFieldTemplate &= "N"
          Next
        End If
      Case Else 'string
        Dim nCharCount As Integer = DefaultStringChars
        ' An exact length wins. Otherwise the default of 12 is raised to minLength and then
        ' lowered to maxLength, so minLength 20 and maxLength 8 give 8.
        If s.LengthSpecified Then
          nCharCount = s.Length
        Else
          If s.MinLengthSpecified Then
            If s.MinLength > nCharCount Then
              nCharCount = s.MinLength
            End If
          End If
          If (s.MaxLengthSpecified) Then
            If s.MaxLength < nCharCount Then
              nCharCount = s.MaxLength
            End If
          End If
        End If
        ' When an enumeration has values, both branches set the count to the longest option's
        ' length, replacing any length-based count.
        If Options IsNot Nothing Then
          If Options.Count > 0 Then
            Dim nMax As Integer = 0
            Dim nMin As Integer = 1000000
            For Each opt As String In Options
              nMax = System.Math.Max(nMax, opt.Length)
              nMin = System.Math.Min(nMin, opt.Length)
            Next
            If nMax < nCharCount Then
              nCharCount = nMax
            ElseIf nMax > nCharCount Then
              nCharCount = nMax
            End If
          End If
        End If
        ' Appends rather than assigns, so the x characters follow whatever the template already
        ' holds.
        For i As Integer = 1 To nCharCount
          _strTextFieldTemplate &= "x"
        Next
    End Select
  End Sub

  ''' <summary>
  ''' Any failure is logged and rethrown, so a bad schema type makes the SchemaElement assignment
  ''' throw.
  ''' </summary>
  Private Sub DerivePriorities(ByVal xtype As SimpleType)
    Try
      SetBasePriorities(xtype)
      ApplyRestrictions(xtype)
      NormalizePriorities()
      ' Takes whichever entry the sort in NormalizePriorities put first. The order comes from
      ' ControlTypePriority's own comparison.
      SelectedControlType = DirectCast(_xControlTypePriorities(0), ControlTypePriority)
    Catch oError As Exception
      Utils.DumpException(oError)
      Throw oError
    End Try

  End Sub

  ''' <summary>
  ''' Scales priorities so the largest becomes 100. A maximum of 210 gives a factor of about 0.476,
  ''' so 100 becomes about 47.6. Every base set has an entry at 100, so the maximum is never zero.
  ''' </summary>
  Private Sub NormalizePriorities()
    Dim nMax As Single = 0
    Dim c As ControlTypePriority
    For Each c In _xControlTypePriorities
      If c.Priority > nMax Then
        nMax = c.Priority
      End If
    Next
    Dim xDelta As Single = 100.0F / nMax
    For Each c In _xControlTypePriorities
      c.Priority *= xDelta
    Next
    _xControlTypePriorities.Sort()
  End Sub
  Private Sub CheckRange(ByVal xtype As SimpleType)
    Dim nMax As Integer
    Dim nMin As Integer
    ' A range is scored only when both ends are bounded and the type is discrete, meaning
    ' integer-like.
    If Not (xtype.MaxExclusiveSpecified Or xtype.MaxInclusiveSpecified) Then Exit Sub
    If Not (xtype.MinExclusiveSpecified Or xtype.MinInclusiveSpecified) Then Exit Sub
    If Not xtype.Discrete Then Exit Sub
    ' Exclusive bounds are moved one step inward. The inclusive checks run afterwards, so when
    ' both are given, the inclusive value wins.
    If xtype.MaxExclusiveSpecified Then
      Try
        nMax = CInt(xtype.MaxExclusive) - 1
      Catch ex As OverflowException
        nMax = Int32.MaxValue - 1
      End Try
    End If
    If xtype.MaxInclusiveSpecified Then
      Try
        nMax = CInt(xtype.MaxInclusive)
      Catch ex As OverflowException
        nMax = Int32.MaxValue
      End Try
    End If
    If xtype.MinExclusiveSpecified Then
      Try
        nMin = CInt(xtype.MinExclusive) + 1
      Catch ex As OverflowException
        nMin = -Int32.MaxValue
      End Try
    End If
    If xtype.MinInclusiveSpecified Then
      Try
        nMin = CInt(xtype.MinInclusive)
      Catch ex As OverflowException
        nMin = Int32.MinValue
      End Try
    End If
    Dim nOptions As Integer
    Try
      ' The result is the span minus one. Inclusive bounds 1 to 10 give 9, which falls in the
      ' 5-to-10 tier.
      nOptions = nMax - nMin
    Catch ex As OverflowException
      nOptions = Int32.MaxValue
    End Try
    UpdatePrioritiesForDiscreteList(nOptions)
  End Sub
  ''' <summary>
  ''' Adds weight to list-style controls according to how many values are possible. Few values
  ''' favour checkbox groups and more values favour picklists. Above 300 the picklist gets less, and
  ''' the text group gets a zero change. A count of zero changes nothing.
  ''' </summary>
  Private Sub UpdatePrioritiesForDiscreteList(ByVal nOptions As Integer)
    If nOptions = 0 Then

    ElseIf nOptions > 0 And nOptions <= 5 Then
      ' Example with the default string base: checkbox 10 + 200 = 210 and picklist 20 + 140 = 160.
      ' Normalizing then puts the checkbox group at 100.
      UpdatePriority("MFCheckboxGroup", 200.0)
      UpdatePriority("MFPicklist", 140.0)
    ElseIf nOptions > 5 And nOptions <= 10 Then
      UpdatePriority("MFCheckboxGroup", 180.0)
      UpdatePriority("MFPicklist", 160.0)
    ElseIf nOptions > 10 And nOptions <= 20 Then
      UpdatePriority("MFCheckboxGroup", 160.0)
      UpdatePriority("MFPicklist", 180.0)
    ElseIf nOptions > 20 And nOptions <= 50 Then
      UpdatePriority("MFCheckboxGroup", 140.0)
      UpdatePriority("MFPicklist", 200.0)
    ElseIf nOptions > 50 And nOptions <= 300 Then
      UpdatePriority("MFPicklist", 120.0)
    ElseIf nOptions > 300 Then
      UpdatePriority("MFPicklist", 70.0)
      UpdatePriority("MFCTextGroup", 0.0)
    End If
  End Sub
  Private Sub ApplyRestrictions(ByVal xtype As SimpleType)
    If Not (xtype.Options Is Nothing) Then
      ' An enumeration is scored by its value count, and a numeric range by its span. Both can
      ' apply to the same type.
      UpdatePrioritiesForDiscreteList(xtype.Options.Count)
    End If
    If xtype.MaxExclusiveSpecified _
      Or xtype.MaxInclusiveSpecified _
      Or xtype.MinInclusiveSpecified _
      Or xtype.MaxInclusiveSpecified _
    Then
      CheckRange(xtype)
    End If
    If xtype.MaxLengthSpecified And xtype.MaxLength = 0 Then
      ' A maxLength of 0 means no value can be entered, so the hidden control gets a large boost.
      UpdatePriority("MFHidden", 200.0)
    End If
    Try
      ' A failure while building the template is logged but not rethrown, so the ranking still
      ' completes.
      CalcTextFieldTemplate()
    Catch oError As Exception
      Utils.DumpException(oError)
    End Try
  End Sub

  ''' <summary>
  ''' Seeds the candidate list with base weights for each root type. Numeric and temporal types
  ''' favour the text group. Non-discrete numbers and temporal types start list controls at 0.
  ''' Booleans favour the checkbox group.
  ''' </summary>
  Private Sub SetBasePriorities(ByVal xtype As SimpleType)
    Select Case xtype.RootType
      Case "decimal", "double", "float"
        If xtype.Discrete Then
          _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 100.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 90.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 70.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 20.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 10.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))
        Else
          _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 100.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 90.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 70.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 0.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 0.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
          _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))
        End If

      Case "boolean"
        _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 100.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 50.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 10.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 10.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 10.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))


      Case "time", "dateTime", "duration", "date"
        _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 100.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 90.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 70.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 0.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 0.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))
      Case "gMonth", "gYear", "gYearMonth", "gDay", "gMonthDay"
        _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 100.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 90.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 70.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 0.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 0.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))
      Case Else
        _xControlTypePriorities.Add(New ControlTypePriority("MFCTextGroup", 100.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFInkEdit", 90.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFFreeform", 70.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFPicklist", 20.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFCheckboxGroup", 10.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFHidden", 50.0))
        _xControlTypePriorities.Add(New ControlTypePriority("MFStatic", 50.0))
    End Select
  End Sub
  ''' <summary>
  ''' Adds the change to the first entry with a matching name only. A name that is not in the list
  ''' is silently ignored.
  ''' </summary>
  Private Sub UpdatePriority(ByVal strctltype As String, ByVal prioritydelta As Single)
    Dim c As ControlTypePriority
    For Each c In _xControlTypePriorities
      If c.ControlType = strctltype Then
        c.Priority += prioritydelta
        Exit Sub
      End If
    Next
  End Sub
  ''' <summary>
  ''' Returns the schema enumeration when one exists. Otherwise it lists every integer in a discrete
  ''' range, such as "1" to "5" for inclusive bounds 1 and 5. For non-discrete types, or spans wider
  ''' than nMaxOptions, it returns a one-item list holding the localized range-too-large message.
  ''' </summary>
  Public Function GetOptionsList(Optional ByVal nMaxOptions As Integer = 100) As ArrayList
    If Not Options Is Nothing AndAlso Options.Count > 0 Then
      Return Options
    End If
    Dim options1 As ArrayList = New ArrayList()
    If SchemaSimpleType.Discrete Then
      Dim nTotalPossibleOptions As Integer
      ' The starting values are 1000000 and -1000000, so a missing bound makes the span negative
      ' and the loop below adds nothing.
      Dim maxv As Integer = -1000000
      Dim minv As Integer = 1000000
      Dim s As SimpleType = SchemaSimpleType
      ' As they stand, maxv holds the lower bound and minv holds the upper bound. The loop runs
      ' from maxv to minv.
      If (s.MinInclusiveSpecified) Then
        Dim nMin As Integer = CInt(s.MinInclusive)
        maxv = nMin
      ElseIf (s.MinExclusiveSpecified) Then
        Dim nMin As Integer = CInt(CDbl(s.MinExclusive) + 1)
        maxv = nMin
      End If
      If s.MaxInclusiveSpecified Then
        Dim nmax As Integer = CInt(s.MaxInclusive)
        minv = nmax
      ElseIf s.MaxExclusiveSpecified Then
        Dim nMax As Integer = CInt(CDbl(s.MaxExclusive) - 1)
        minv = nMax
      End If
      Try
        nTotalPossibleOptions = minv - maxv + 1
      Catch Ex As OverflowException
        nTotalPossibleOptions = Int32.MaxValue
      End Try
      If nTotalPossibleOptions > nMaxOptions Then
        options1.Add(Globals.rm.GetString("Msg_RangeTooLarge"))
        Return options1
      Else
        For i As Integer = maxv To minv
          options1.Add(i.ToString())
        Next
      End If
    Else
      options1.Add(Globals.rm.GetString("Msg_RangeTooLarge"))
    End If
    Return options1
  End Function
  ''' <summary>
  ''' Turns the placeholder path into an identifier made from the last two path segments.
  ''' </summary>
  Public Function GetFieldName() As String
    Dim strXPath As String = Nothing
    Dim strFldarr() As String = Nothing
    Dim strField As String = ""
    Dim strSeparator As String
    strSeparator = "/"
    ' For example, "/<0001>order/<0003>item[2]" becomes "/order/item_2" and then "order_item_2".
    ' "/<0001>order/@id" becomes "/order/@id", then "/order/id", then "order_id".
    strXPath = System.Text.RegularExpressions.Regex.Replace(_strXPath, "\[", "_") 'convert to first underscore for next statement
    'This line takes out the <0001> node number holders
    strXPath = System.Text.RegularExpressions.Regex.Replace(strXPath, "(<\d+>|\])", "")
    'This line converts the leading remaining / or // leading chars of the xpath in to a 
    'xpath separator /
    strXPath = System.Text.RegularExpressions.Regex.Replace(strXPath, "/*@|//+", "/")
    strFldarr = strXPath.Split(strSeparator.ToCharArray())
    If strFldarr.Length > 1 Then
      ' A single top-level segment still splits into two parts with an empty first part, so
      ' "/order" becomes "_order".
      strField = strFldarr(strFldarr.Length() - 2) + "_" + strFldarr(strFldarr.Length() - 1)
    Else
      strField = strFldarr(strFldarr.Length() - 1)
    End If
    ' Runs of characters other than letters, digits and underscores collapse to one underscore.
    strField = System.Text.RegularExpressions.Regex.Replace(strField, "[^A-Za-z0-9_]+", "_")
    Return strField
  End Function

  ''' <summary>
  ''' Nested particles are matched by ID and otherwise searched inside. Other children are matched
  ''' by Name. Only active children count, at any depth of wrappers.
  ''' </summary>
  Public Function CountActiveChildrenByName(ByVal strName As String) As Integer
    Dim nCount As Integer = 0
    Dim xie As XMLInstanceElement
    For Each xie In _xChildren
      If xie.Active Then
        If xie.IsNestedParticle Then
          If xie.ID = strName Then
            nCount += 1
          Else
            nCount += xie.CountActiveChildrenByName(strName)
          End If
        Else
          If xie.Name = strName Then
            nCount += 1
          End If
        End If
      End If
    Next
    Return nCount
  End Function
  ''' <summary>
  ''' Counts active real children, looking through nested particles so that wrapped elements count
  ''' as direct children.
  ''' </summary>
  Public Function CountActiveChildren() As Integer
    Dim nCount As Integer = 0
    Dim xie As XMLInstanceElement
    For Each xie In _xChildren
      If xie.Active Then
        If xie.IsNestedParticle Then
          nCount += xie.CountActiveChildren()
        Else
          nCount += 1
        End If
      End If
    Next
    Return nCount
  End Function
  ''' <summary>
  ''' Unlike the counting methods, this matches by ID and does not search inside nested particles.
  ''' It returns Nothing if no active child matches.
  ''' </summary>
  Public Function GetLastInstance(ByVal strName As String) As XMLInstanceElement
    Dim nCount As Integer = 0
    Dim xie_last As XMLInstanceElement = Nothing
    Dim xie As XMLInstanceElement
    For Each xie In _xChildren
      If xie.Active And xie.ID = strName Then
        xie_last = xie
      End If
    Next
    Return xie_last
  End Function

  ''' <summary>
  ''' Gives the zero-based position of xie among active siblings that share its name. If xie is not
  ''' found, it returns the count of matching siblings.
  ''' </summary>
  Public Function GetInstanceNumber(ByVal xie As XMLInstanceElement) As Integer
    Dim nCount As Integer = 0
    For Each c As XMLInstanceElement In _xChildren
      If c.Active And c.Name = xie.Name Then
        If c Is xie Then
          Return nCount
        End If
        nCount += 1
      End If
    Next
    Return nCount
  End Function

  ''' <summary>
  ''' Shifts sequence tags by nMinSeq for elements at the same depth as strXPath, where depth is the
  ''' number of slashes. Deeper elements rebuild their path prefix from TrueParent. Children are
  ''' handled after their parent, so they read the parent's updated path.
  ''' </summary>
  Public Sub FixSeqNum(ByVal strXPath As String, ByRef nMinSeq As Integer)
    Dim n1 As Integer = 0
    Dim n2 As Integer = 0
    For Each s1 As Char In Me.XPath
      If CStr(s1) = "/" Then n1 += 1
    Next
    For Each s1 As Char In strXPath
      If CStr(s1) = "/" Then n2 += 1
    Next
    If n1 = n2 Then
      ' Reads the four digits after the last "<". "/<0001>order/<0003>item" with nMinSeq 2 becomes
      ' "/<0001>order/<0005>item".
      Dim str As String = XPath.Substring(XPath.LastIndexOf("<") + 1, 4)
      Dim i As Integer = System.Convert.ToInt32(str)
      i += nMinSeq
      Dim strSeq As String = i.ToString()
      While (strSeq.Length < 4)
        strSeq = "0" + strSeq
      End While
      Dim nPos As Integer = XPath.LastIndexOf("<")
      XPath = XPath.Substring(0, nPos) + "<" + strSeq + XPath.Substring(nPos + 5)
    Else
      ' Keeps this element's tail and swaps in the parent's new prefix. This relies on the
      ' parent's path length not changing, which holds while the tag stays at four digits.
      XPath = _xTrueParent.XPath & XPath.Substring(_xTrueParent.XPath.Length)
    End If
    Dim c As XMLInstanceElement
    For Each c In Children
      c.FixSeqNum(strXPath, nMinSeq)
    Next
  End Sub
End Class
