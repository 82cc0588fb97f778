' Stand-in for the outside library TalroVel.MiForms.Schema, which can't be had here.
' Reads an XSD through System.Xml.Schema and returns the element tree the data palette builds on.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace TalroVel.MiForms.Schema

  <XmlInclude(GetType(SimpleType)), XmlInclude(GetType(ComplexType)), XmlInclude(GetType(Union))>
  Public Class SchemaType
    Public Name As String = ""
  End Class

  Public Class Facet
    Public Name As String
    Public Value As String
  End Class

  Public Class SimpleType
    Inherits SchemaType
    Public RootType As String = "string"
    Public Discrete As Boolean
    Public Options As New ArrayList()
    Public Patterns As New ArrayList()
    Public Facets As New List(Of Facet)()
    Public MinInclusive, MinExclusive, MaxInclusive, MaxExclusive As String
    Public MinInclusiveSpecified, MinExclusiveSpecified, MaxInclusiveSpecified, MaxExclusiveSpecified As Boolean
    Public MinLength, MaxLength, Length, TotalDigits, FractionDigits As Integer
    Public MinLengthSpecified, MaxLengthSpecified, LengthSpecified, TotalDigitsSpecified, FractionDigitsSpecified As Boolean

    ' Applies one facet unless a more derived level already set it (levels are read derived first).
    Friend Sub Apply(f As XmlSchemaFacet, ByRef enumDone As Boolean)
      Dim v As String = f.Value
      Facets.Add(New Facet With {.Name = f.GetType().Name.Replace("XmlSchema", "").Replace("Facet", ""), .Value = v})
      Select Case True
        Case TypeOf f Is XmlSchemaEnumerationFacet
          If Not enumDone Then Options.Add(v)
        Case TypeOf f Is XmlSchemaPatternFacet : Patterns.Add(v)
        Case TypeOf f Is XmlSchemaMinInclusiveFacet : If Not MinInclusiveSpecified Then MinInclusive = v : MinInclusiveSpecified = True
        Case TypeOf f Is XmlSchemaMinExclusiveFacet : If Not MinExclusiveSpecified Then MinExclusive = v : MinExclusiveSpecified = True
        Case TypeOf f Is XmlSchemaMaxInclusiveFacet : If Not MaxInclusiveSpecified Then MaxInclusive = v : MaxInclusiveSpecified = True
        Case TypeOf f Is XmlSchemaMaxExclusiveFacet : If Not MaxExclusiveSpecified Then MaxExclusive = v : MaxExclusiveSpecified = True
        Case TypeOf f Is XmlSchemaMinLengthFacet : If Not MinLengthSpecified Then MinLength = CInt(v) : MinLengthSpecified = True
        Case TypeOf f Is XmlSchemaMaxLengthFacet : If Not MaxLengthSpecified Then MaxLength = CInt(v) : MaxLengthSpecified = True
        Case TypeOf f Is XmlSchemaLengthFacet : If Not LengthSpecified Then Length = CInt(v) : LengthSpecified = True
        Case TypeOf f Is XmlSchemaTotalDigitsFacet : If Not TotalDigitsSpecified Then TotalDigits = CInt(v) : TotalDigitsSpecified = True
        Case TypeOf f Is XmlSchemaFractionDigitsFacet : If Not FractionDigitsSpecified Then FractionDigits = CInt(v) : FractionDigitsSpecified = True
      End Select
    End Sub
  End Class

  Public Class ComplexType
    Inherits SchemaType
  End Class

  ' The type of a Choice that stands for an element of a union type; its branches carry the member types.
  Public Class Union
    Inherits SchemaType
    Public MemberTypes As New List(Of SimpleType)()
  End Class

  <XmlInclude(GetType(Attribute)), XmlInclude(GetType(NestedParticle)), XmlInclude(GetType(Choice)), XmlInclude(GetType(Sequence)), XmlInclude(GetType(All))>
  Public Class Element
    Public Name As String = ""
    Public ID As String = ""
    Public XPath As String = ""
    Public Type As SchemaType
    Public MinOccurs As Decimal = 1
    Public MaxOccurs As Decimal = 1
    Public DefaultValue As String = ""
    Public FixedValue As String = ""
    Public IsSimpleContentOfParent As Boolean
    Public Elements As New List(Of Element)()
  End Class

  Public Class Attribute
    Inherits Element
  End Class

  Public Class NestedParticle
    Inherits Element
  End Class

  Public Class Choice
    Inherits NestedParticle
    Public ActuallyAUnion As Boolean
  End Class

  Public Class Sequence
    Inherits NestedParticle
  End Class

  Public Class All
    Inherits NestedParticle
  End Class

  Public Class Parser
    Private ReadOnly _set As New XmlSchemaSet()
    Private ReadOnly _open As New HashSet(Of XmlSchemaType)() ' complex types being expanded (stops recursion)

    Public Sub New(path As String)
      _set.XmlResolver = New XmlUrlResolver()
      _set.Add(Nothing, path)
      _set.Compile()
    End Sub

    Public Function RetrieveRootElementNames() As ArrayList
      Dim names As New ArrayList()
      For Each el As XmlSchemaElement In _set.GlobalElements.Values
        If Not el.IsAbstract Then names.Add(el.QualifiedName.Name)
      Next
      Return names
    End Function

    Public Function ParseSchema(root As String) As Element
      For Each el As XmlSchemaElement In _set.GlobalElements.Values
        If el.QualifiedName.Name = root Then
          Dim e As Element = MakeElement(el, "", New Element())
          e.MinOccurs = 1 : e.MaxOccurs = 1
          Return e
        End If
      Next
      Throw New ArgumentException("Root element not found: " & root)
    End Function

    Private Function MakeElement(el As XmlSchemaElement, parentPath As String, e As Element) As Element
      Dim decl As XmlSchemaElement = el
      If Not el.RefName.IsEmpty Then decl = CType(_set.GlobalElements(el.RefName), XmlSchemaElement)
      e.Name = decl.QualifiedName.Name
      e.ID = e.Name
      e.XPath = parentPath & "/" & e.Name
      e.MinOccurs = el.MinOccurs
      e.MaxOccurs = el.MaxOccurs
      e.DefaultValue = If(decl.DefaultValue, "")
      e.FixedValue = If(decl.FixedValue, "")
      Dim t As XmlSchemaType = decl.ElementSchemaType
      Dim ct = TryCast(t, XmlSchemaComplexType)
      If ct Is Nothing Then Return Typed(e, t)
      e.Type = New ComplexType With {.Name = ct.QualifiedName.Name}
      If Not _open.Add(ct) Then Return e
      For Each a As XmlSchemaAttribute In ct.AttributeUses.Values
        If a.Use = XmlSchemaUse.Prohibited Then Continue For
        Dim at As New Attribute With {.Name = a.QualifiedName.Name, .MaxOccurs = 1,
          .MinOccurs = If(a.Use = XmlSchemaUse.Required, 1, 0),
          .DefaultValue = If(a.DefaultValue, ""), .FixedValue = If(a.FixedValue, "")}
        at.ID = at.Name
        at.XPath = e.XPath & "/@" & at.Name
        e.Elements.Add(Typed(at, a.AttributeSchemaType))
      Next
      If ct.ContentType = XmlSchemaContentType.TextOnly Then
        Dim sc As New Element With {.Name = e.Name, .ID = e.Name, .XPath = e.XPath, .IsSimpleContentOfParent = True}
        e.Elements.Add(Typed(sc, ct))
      Else
        Dim p = TryCast(ct.ContentTypeParticle, XmlSchemaGroupBase)
        ' A plain sequence at the top of a type adds nothing to the tree, so its items go straight in.
        If TypeOf p Is XmlSchemaSequence AndAlso p.MinOccurs = 1 AndAlso p.MaxOccurs = 1 Then
          AddItems(e, p, e.XPath)
        ElseIf p IsNot Nothing Then
          AddParticle(e, p, e.XPath)
        End If
      End If
      _open.Remove(ct)
      Return e
    End Function

    Private Sub AddItems(owner As Element, g As XmlSchemaGroupBase, path As String)
      For Each item As XmlSchemaObject In g.Items
        AddParticle(owner, item, path)
      Next
    End Sub

    Private Sub AddParticle(owner As Element, item As XmlSchemaObject, path As String)
      If TypeOf item Is XmlSchemaElement Then
        owner.Elements.Add(MakeElement(DirectCast(item, XmlSchemaElement), path, New Element()))
      ElseIf TypeOf item Is XmlSchemaGroupRef Then
        Dim gr = DirectCast(item, XmlSchemaGroupRef)
        If gr.Particle IsNot Nothing Then AddParticle(owner, gr.Particle, path)
      ElseIf TypeOf item Is XmlSchemaGroupBase Then
        Dim g = DirectCast(item, XmlSchemaGroupBase)
        Dim np As NestedParticle
        If TypeOf g Is XmlSchemaChoice Then
          np = New Choice With {.Name = "<choice>"}
        ElseIf TypeOf g Is XmlSchemaAll Then
          np = New All With {.Name = "<all>"}
        Else
          np = New Sequence With {.Name = "<sequence>"}
        End If
        np.XPath = path
        np.ID = np.Name & path & "#" & owner.Elements.Count
        np.MinOccurs = g.MinOccurs : np.MaxOccurs = g.MaxOccurs
        AddItems(np, g, path)
        owner.Elements.Add(np)
      End If
    End Sub

    ' Gives e its simple type; an element of a union type becomes a Choice with one branch per member type.
    Private Function Typed(e As Element, t As XmlSchemaType) As Element
      Dim members As XmlSchemaSimpleType() = Nothing
      Dim st = ReadSimple(t, members)
      If members Is Nothing Then e.Type = st : Return e
      Dim u As New Union With {.Name = st.Name}
      Dim c As New Choice With {.ActuallyAUnion = True, .Type = u, .Name = e.Name, .XPath = e.XPath,
        .MinOccurs = e.MinOccurs, .MaxOccurs = e.MaxOccurs, .ID = "<union>" & e.XPath}
      For Each m In members
        Dim b As Element = If(TypeOf e Is Attribute, New Attribute(), New Element())
        b.Name = e.Name : b.ID = e.ID : b.XPath = e.XPath : b.DefaultValue = e.DefaultValue : b.FixedValue = e.FixedValue
        b.IsSimpleContentOfParent = e.IsSimpleContentOfParent
        b.Type = ReadSimple(m, Nothing)
        u.MemberTypes.Add(DirectCast(b.Type, SimpleType))
        c.Elements.Add(b)
      Next
      Return c
    End Function

    ' Reads the facets along the derivation chain (most derived first) and finds the primitive root type.
    Private Function ReadSimple(t As XmlSchemaType, ByRef members As XmlSchemaSimpleType()) As SimpleType
      Dim st As New SimpleType With {.Name = If(t Is Nothing, "", t.QualifiedName.Name)}
      Dim enumDone As Boolean
      Dim cur As XmlSchemaType = t
      While cur IsNot Nothing
        Dim facets As XmlSchemaObjectCollection = Nothing
        Dim sst = TryCast(cur, XmlSchemaSimpleType)
        If sst IsNot Nothing Then
          If TypeOf sst.Content Is XmlSchemaSimpleTypeRestriction Then facets = DirectCast(sst.Content, XmlSchemaSimpleTypeRestriction).Facets
          If TypeOf sst.Content Is XmlSchemaSimpleTypeUnion AndAlso members Is Nothing Then
            members = DirectCast(sst.Content, XmlSchemaSimpleTypeUnion).BaseMemberTypes
            If members IsNot Nothing Then members = Flatten(members)
          End If
        ElseIf TypeOf cur Is XmlSchemaComplexType AndAlso TypeOf DirectCast(cur, XmlSchemaComplexType).ContentModel?.Content Is XmlSchemaSimpleContentRestriction Then
          facets = DirectCast(DirectCast(cur, XmlSchemaComplexType).ContentModel.Content, XmlSchemaSimpleContentRestriction).Facets
        End If
        If facets IsNot Nothing Then
          For Each f As XmlSchemaFacet In facets
            st.Apply(f, enumDone)
          Next
          If st.Options.Count > 0 Then enumDone = True
        End If
        If cur.QualifiedName.Namespace = XmlSchema.Namespace Then Exit While
        cur = cur.BaseXmlSchemaType
      End While
      If t IsNot Nothing AndAlso t.Datatype IsNot Nothing AndAlso t.Datatype.Variety = XmlSchemaDatatypeVariety.Atomic Then
        Dim code = t.Datatype.TypeCode
        Dim b As XmlSchemaType = XmlSchemaType.GetBuiltInSimpleType(code)
        While b.BaseXmlSchemaType IsNot Nothing AndAlso b.BaseXmlSchemaType.TypeCode <> XmlTypeCode.AnyAtomicType _
              AndAlso b.BaseXmlSchemaType.QualifiedName.Name <> "anySimpleType"
          b = b.BaseXmlSchemaType
        End While
        st.RootType = b.QualifiedName.Name
        ' xs:integer and the types derived from it fix fractionDigits at 0.
        If code >= XmlTypeCode.Integer AndAlso code <= XmlTypeCode.PositiveInteger AndAlso Not st.FractionDigitsSpecified Then st.FractionDigits = 0 : st.FractionDigitsSpecified = True
        st.Discrete = (code >= XmlTypeCode.Integer AndAlso code <= XmlTypeCode.PositiveInteger) OrElse
          (st.RootType = "decimal" AndAlso st.FractionDigitsSpecified AndAlso st.FractionDigits = 0)
      End If
      Return st
    End Function

    Private Function Flatten(members As XmlSchemaSimpleType()) As XmlSchemaSimpleType()
      Dim all As New List(Of XmlSchemaSimpleType)()
      For Each m In members
        Dim inner As XmlSchemaSimpleType() = Nothing
        If m.Datatype.Variety = XmlSchemaDatatypeVariety.Union Then ReadSimple(m, inner)
        If inner Is Nothing Then all.Add(m) Else all.AddRange(inner)
      Next
      Return all.ToArray()
    End Function
  End Class
End Namespace
