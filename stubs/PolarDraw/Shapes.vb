' Stand-in for the PolarDraw 2.0 type library (POLARDRAW20Lib), which can't be had here.
' Shapes, their style parts, collections and the page. Coordinates are page twips; colours are
' OLE BGR values. The IPD* classes carry the members; Shape, Page, ... are the coclass names.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports AxPOLARDRAW20Lib

Namespace POLARDRAW20Lib

    <Serializable()>
    Public Class IPDShape
        Friend Const KRect = 1, KRound = 2, KEllipse = 3, KLine = 4, KPoly = 5, KText = 136, KTextBox = 10300, KGroup = 200
        Friend m_id As Integer, m_kind As Integer, m_name As String = ""
        Friend m_l, m_t, m_r, m_b, m_rot As Integer
        Friend m_managed, m_ungroupable, m_filled, m_hasShadow, m_simple, m_closed As Boolean
        Friend m_printable As Boolean = True, m_hasLine As Boolean = True
        Friend m_textColor As UInteger
        Friend m_line As New IPDLine, m_fill As New Fill, m_shadow As New Shadow, m_lock As New IPDLock, m_text As New IPDText
        Friend m_vx, m_vy As Integer()
        Friend m_kids As List(Of Shape)
        <NonSerialized()> Friend m_page As IPDPage
        <NonSerialized()> Friend m_parent As IPDShape

        ' Sets back references after creation or deserialization.
        Friend Sub Link(page As IPDPage, parent As IPDShape)
            m_page = page : m_parent = parent
            m_line.O = Me : m_fill.O = Me : m_shadow.O = Me : m_lock.O = Me : m_text.O = Me : m_text.m_font.O = Me
            If m_kids IsNot Nothing Then
                For Each k In m_kids : k.Link(page, Me) : Next
            End If
        End Sub

        Friend Sub Touch()
            If m_page IsNot Nothing AndAlso m_page.m_ctl IsNot Nothing Then m_page.m_ctl.Touch()
        End Sub

        ' Applies a style change to this shape and to every shape inside a group; a group that
        ' already holds the style leaves its members as they are.
        Friend Sub Style(a As Action(Of IPDShape))
            Touch()
            Dim was = If(m_kids Is Nothing, Nothing, Looks())
            a(Me)
            If m_kids IsNot Nothing AndAlso Not Looks().SequenceEqual(was) Then
                For Each k In m_kids : k.Style(a) : Next
            End If
        End Sub

        ' The shape's own style, to tell whether a change alters it.
        Private Function Looks() As Byte()
            Return Serialize(New Object() {m_line, m_fill, m_shadow, m_text.m_font, m_printable, m_filled, m_hasLine, m_hasShadow, m_textColor})
        End Function

        Friend ReadOnly Property IsText As Boolean
            Get
                Return m_kind = KText OrElse m_kind = KTextBox
            End Get
        End Property

        Public ReadOnly Property ID As Integer
            Get
                Return m_id
            End Get
        End Property

        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                Touch() : m_name = value
            End Set
        End Property

        Public ReadOnly Property Type As polShapeType
            Get
                Return CType(m_kind, polShapeType)
            End Get
        End Property

        Public Property Managed As Boolean
            Get
                Return m_managed
            End Get
            Set(value As Boolean)
                Touch() : m_managed = value
            End Set
        End Property

        Public Property Printable As Boolean
            Get
                Return m_printable
            End Get
            Set(value As Boolean)
                Style(Sub(s) s.m_printable = value)
            End Set
        End Property

        ' True keeps a group from being taken apart by Ungroup.
        Public Property Ungroupable As Boolean
            Get
                Return m_ungroupable
            End Get
            Set(value As Boolean)
                Touch() : m_ungroupable = value
            End Set
        End Property

        Public Property IsFilled As Boolean
            Get
                Return m_filled
            End Get
            Set(value As Boolean)
                Style(Sub(s) s.m_filled = value)
            End Set
        End Property

        Public Property HasLine As Boolean
            Get
                Return m_hasLine
            End Get
            Set(value As Boolean)
                Style(Sub(s) s.m_hasLine = value)
            End Set
        End Property

        Public Property HasShadow As Boolean
            Get
                Return m_hasShadow
            End Get
            Set(value As Boolean)
                Style(Sub(s)
                          s.m_hasShadow = value
                          If value AndAlso s.m_shadow.m_type = polShadowType.polShadowNone Then s.m_shadow.m_type = polShadowType.polShadowDropBottomRight
                      End Sub)
            End Set
        End Property

        Public Property SimpleTextFormat As Boolean
            Get
                Return m_simple
            End Get
            Set(value As Boolean)
                Touch() : m_simple = value
            End Set
        End Property

        ' Degrees, counter-clockwise.
        Public Property Rotation As Integer
            Get
                Return m_rot
            End Get
            Set(value As Integer)
                Touch() : m_rot = ((value Mod 360) + 360) Mod 360
            End Set
        End Property

        Public ReadOnly Property ZPos As Integer
            Get
                Return If(m_page Is Nothing, 0, m_page.m_shapes.IndexOf(CType(Me, Shape)) + 1)
            End Get
        End Property

        Public ReadOnly Property Line As IPDLine
            Get
                Return m_line
            End Get
        End Property
        Public ReadOnly Property Fill As Fill
            Get
                Return m_fill
            End Get
        End Property
        Public ReadOnly Property Shadow As Shadow
            Get
                Return m_shadow
            End Get
        End Property
        Public ReadOnly Property Lock As IPDLock
            Get
                Return m_lock
            End Get
        End Property
        Public ReadOnly Property Text As IPDText
            Get
                Return m_text
            End Get
        End Property
        Public ReadOnly Property Vertices As Vertices
            Get
                Return New Vertices(Me)
            End Get
        End Property

        ' A group's box is the union of its members.
        Private Sub Box(ByRef l As Integer, ByRef t As Integer, ByRef r As Integer, ByRef b As Integer)
            If m_kind = KGroup AndAlso m_kids.Count > 0 Then
                l = Integer.MaxValue : t = Integer.MaxValue : r = Integer.MinValue : b = Integer.MinValue
                For Each k In m_kids
                    Dim rc = k.Bounds
                    l = Math.Min(l, rc.Left) : t = Math.Min(t, rc.Top) : r = Math.Max(r, rc.Right) : b = Math.Max(b, rc.Bottom)
                Next
            Else
                l = m_l : t = m_t : r = m_r : b = m_b
            End If
        End Sub

        Friend ReadOnly Property Bounds As Rectangle
            Get
                Dim l, t, r, b As Integer
                Box(l, t, r, b)
                Return Rectangle.FromLTRB(Math.Min(l, r), Math.Min(t, b), Math.Max(l, r), Math.Max(t, b))
            End Get
        End Property

        Public Property Left As Integer
            Get
                Dim l, t, r, b As Integer : Box(l, t, r, b) : Return l
            End Get
            Set(value As Integer)
                Move(value - Left, 0)
            End Set
        End Property
        Public Property Top As Integer
            Get
                Dim l, t, r, b As Integer : Box(l, t, r, b) : Return t
            End Get
            Set(value As Integer)
                Move(0, value - Top)
            End Set
        End Property
        Public Property Right As Integer
            Get
                Dim l, t, r, b As Integer : Box(l, t, r, b) : Return r
            End Get
            Set(value As Integer)
                SetPos(Left, Top, value, Bottom)
            End Set
        End Property
        Public Property Bottom As Integer
            Get
                Dim l, t, r, b As Integer : Box(l, t, r, b) : Return b
            End Get
            Set(value As Integer)
                SetPos(Left, Top, Right, value)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return Right - Left
            End Get
            Set(value As Integer)
                SetPos(Left, Top, Left + value, Bottom)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return Bottom - Top
            End Get
            Set(value As Integer)
                SetPos(Left, Top, Right, Top + value)
            End Set
        End Property

        Public Sub Move(dx As Integer, dy As Integer)
            If dx = 0 AndAlso dy = 0 Then Return
            Touch()
            m_l += dx : m_r += dx : m_t += dy : m_b += dy
            If m_kids IsNot Nothing Then
                For Each k In m_kids : k.Move(dx, dy) : Next
            End If
        End Sub

        ' Sets the box; a group scales its members into the new box.
        Public Sub SetPos(l As Integer, t As Integer, r As Integer, b As Integer)
            Touch()
            If m_kind = KGroup AndAlso m_kids.Count > 0 Then
                Dim ol = Left, ot = Top, ow = Math.Max(1, Right - ol), oh = Math.Max(1, Bottom - ot)
                Dim sx = (r - l) / ow, sy = (b - t) / oh
                For Each k In m_kids
                    k.SetPos(CInt(l + (k.m_l - ol) * sx), CInt(t + (k.m_t - ot) * sy), CInt(l + (k.m_r - ol) * sx), CInt(t + (k.m_b - ot) * sy))
                Next
            End If
            m_l = l : m_t = t : m_r = r : m_b = b
        End Sub

        Public Sub [Select]()
            If m_page Is Nothing Then Return
            m_page.m_sel.Clear()
            AddToSelection()
        End Sub

        Public Sub AddToSelection()
            If m_page IsNot Nothing AndAlso Not m_page.m_sel.Contains(CType(Me, Shape)) Then m_page.m_sel.Add(CType(Me, Shape))
            m_page?.Redraw()
        End Sub

        Public Sub Delete()
            If m_page Is Nothing Then Return
            Touch()
            m_page.m_sel.Remove(CType(Me, Shape))
            If m_parent IsNot Nothing Then m_parent.m_kids.Remove(CType(Me, Shape)) Else m_page.m_shapes.Remove(CType(Me, Shape))
            m_page.Redraw()
        End Sub

        Public Sub Ungroup(Optional bAll As Boolean = False)
            If m_page IsNot Nothing Then m_page.UngroupList(New List(Of Shape) From {CType(Me, Shape)}, bAll)
        End Sub

        Public Sub ZOrder(cmd As polZOrderCmd)
            If m_page IsNot Nothing Then m_page.ZOrder(New List(Of Shape) From {CType(Me, Shape)}, cmd)
        End Sub

        ' Plain text shapes take the size of their text.
        Friend Sub AutoSize()
            If m_kind <> KText Then Return
            Dim sz = MeasureText(If(m_text.m_plain = "", " ", m_text.m_plain), m_text.m_font)
            m_r = m_l + sz.Width : m_b = m_t + sz.Height
        End Sub

        <NonSerialized()> Private Shared s_g As Graphics
        Friend Shared Function MeasureText(s As String, f As IPDFont) As Size
            If s_g Is Nothing Then s_g = Graphics.FromImage(New Bitmap(1, 1))
            Using fnt = f.Make()
                Dim sz = s_g.MeasureString(s, fnt)
                Return New Size(CInt(Math.Ceiling(sz.Width)), CInt(Math.Ceiling(sz.Height)))
            End Using
        End Function

        Friend Sub Renumber(ctl As IPDPage, map As Dictionary(Of Integer, Integer))
            Dim n = ctl.NewID()
            If map IsNot Nothing Then map(m_id) = n
            m_id = n
            If m_kids IsNot Nothing Then
                For Each k In m_kids : k.Renumber(ctl, Nothing) : Next
            End If
        End Sub

        Friend Function Find(id As Integer) As Shape
            If m_id = id Then Return CType(Me, Shape)
            If m_kids IsNot Nothing Then
                For Each k In m_kids
                    Dim f = k.Find(id)
                    If f IsNot Nothing Then Return f
                Next
            End If
            Return Nothing
        End Function

        Friend Sub CollectManaged(ids As HashSet(Of Integer))
            If m_managed Then ids.Add(m_id)
            If m_kids IsNot Nothing Then
                For Each k In m_kids : k.CollectManaged(ids) : Next
            End If
        End Sub

        Friend Shared Function Serialize(o As Object) As Byte()
            Using ms As New MemoryStream
                Dim bf As New BinaryFormatter
                bf.Serialize(ms, o)
                Return ms.ToArray()
            End Using
        End Function
        Friend Shared Function Deserialize(b As Byte()) As Object
            Using ms As New MemoryStream(b)
                Return New BinaryFormatter().Deserialize(ms)
            End Using
        End Function
    End Class

    <Serializable()>
    Public Class Shape
        Inherits IPDShape
    End Class

    ' Base of the style parts: O is the owning shape.
    <Serializable()>
    Public MustInherit Class ShapePart
        <NonSerialized()> Friend O As IPDShape
        Friend Sub Touch()
            If O IsNot Nothing Then O.Touch()
        End Sub
    End Class

    <Serializable()>
    Public Class IPDLine
        Inherits ShapePart
        Friend m_color As UInteger, m_width As Integer = 20, m_dash As polLineDash, m_pattern As String
        Private Sub Apply(a As Action(Of IPDLine))
            If O Is Nothing Then a(Me) Else O.Style(Sub(s) a(s.m_line))
        End Sub
        ' For text shapes the line colour is the text colour (a group's colour leaves its texts alone).
        Public Property Color As UInteger
            Get
                Return If(O IsNot Nothing AndAlso O.IsText, O.m_textColor, m_color)
            End Get
            Set(value As UInteger)
                If O Is Nothing Then m_color = value : Return
                Dim o1 = O
                O.Style(Sub(s)
                            If Not s.IsText Then s.m_line.m_color = value Else If s Is o1 Then s.m_textColor = value
                        End Sub)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return m_width
            End Get
            Set(value As Integer)
                Apply(Sub(l) l.m_width = value)
            End Set
        End Property
        Public Property DashStyle As polLineDash
            Get
                Return m_dash
            End Get
            Set(value As polLineDash)
                Apply(Sub(l) l.m_dash = value)
            End Set
        End Property
        Public Property DashPattern As String
            Get
                Return m_pattern
            End Get
            Set(value As String)
                Apply(Sub(l) l.m_pattern = value)
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class IPDFill
        Inherits ShapePart
        Friend m_color As UInteger = &HFFFFFFUI, m_back As UInteger = &HFFFFFFUI, m_def As UInteger = &HFFFFFFUI
        Friend m_type As polFillType, m_angle As Double, m_pattern As polPatterns, m_texture As polTextures, m_rotate As Boolean
        Friend m_pic As Byte()
        <NonSerialized()> Friend m_img As Image
        Private Sub Apply(a As Action(Of IPDFill))
            If O Is Nothing Then a(Me) Else O.Style(Sub(s) a(s.m_fill))
        End Sub
        ' For text shapes the fill colour is the text colour.
        Public Property Color As UInteger
            Get
                Return If(O IsNot Nothing AndAlso O.IsText, O.m_textColor, m_color)
            End Get
            Set(value As UInteger)
                If O Is Nothing Then m_color = value : Return
                Dim o1 = O
                O.Style(Sub(s)
                            If Not s.IsText Then s.m_fill.m_color = value Else If s Is o1 Then s.m_textColor = value
                        End Sub)
            End Set
        End Property
        Public Property BackColor As UInteger
            Get
                Return m_back
            End Get
            Set(value As UInteger)
                Apply(Sub(f) f.m_back = value)
            End Set
        End Property
        Public Property _DefColor As UInteger
            Get
                Return m_def
            End Get
            Set(value As UInteger)
                Apply(Sub(f) f.m_def = value)
            End Set
        End Property
        Public Property Type As polFillType
            Get
                Return m_type
            End Get
            Set(value As polFillType)
                Apply(Sub(f) f.m_type = value)
            End Set
        End Property
        Public Property GradientAngle As Double
            Get
                Return m_angle
            End Get
            Set(value As Double)
                Apply(Sub(f) f.m_angle = value)
            End Set
        End Property
        Public Property Pattern As polPatterns
            Get
                Return m_pattern
            End Get
            Set(value As polPatterns)
                Apply(Sub(f) f.m_pattern = value)
            End Set
        End Property
        Public Property Texture As polTextures
            Get
                Return m_texture
            End Get
            Set(value As polTextures)
                Apply(Sub(f) f.m_texture = value)
            End Set
        End Property
        Public Property RotateGradient As Boolean
            Get
                Return m_rotate
            End Get
            Set(value As Boolean)
                Apply(Sub(f) f.m_rotate = value)
            End Set
        End Property

        ' Takes a stdole.StdPicture holding an Image, or an Image.
        Public Sub SetPictureFromObject(pic As Object)
            Dim img As Image = If(TypeOf pic Is stdole.StdPicture, CType(pic, stdole.StdPicture).Image, TryCast(pic, Image))
            If img Is Nothing Then Return
            Dim b As Byte()
            Using ms As New MemoryStream
                img.Save(ms, Imaging.ImageFormat.Png)
                b = ms.ToArray()
            End Using
            Touch()
            m_pic = b : m_img = Nothing : m_type = polFillType.polFillPicture
            If O IsNot Nothing Then O.m_filled = True
        End Sub

        Friend ReadOnly Property Picture As Image
            Get
                If m_img Is Nothing AndAlso m_pic IsNot Nothing Then m_img = Image.FromStream(New MemoryStream(m_pic))
                Return m_img
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class Fill
        Inherits IPDFill
    End Class

    <Serializable()>
    Public Class Shadow
        Inherits ShapePart
        Friend m_color As UInteger = &H808080UI, m_dx As Integer = 60, m_dy As Integer = 60, m_lens As Boolean, m_type As polShadowType
        Private Sub Apply(a As Action(Of Shadow))
            If O Is Nothing Then a(Me) Else O.Style(Sub(s) a(s.m_shadow))
        End Sub
        Public Property Color As UInteger
            Get
                Return m_color
            End Get
            Set(value As UInteger)
                Apply(Sub(s) s.m_color = value)
            End Set
        End Property
        Public Property OffsetX As Integer
            Get
                Return m_dx
            End Get
            Set(value As Integer)
                Apply(Sub(s) s.m_dx = value)
            End Set
        End Property
        Public Property OffsetY As Integer
            Get
                Return m_dy
            End Get
            Set(value As Integer)
                Apply(Sub(s) s.m_dy = value)
            End Set
        End Property
        Public Property HasLens As Boolean
            Get
                Return m_lens
            End Get
            Set(value As Boolean)
                Apply(Sub(s) s.m_lens = value)
            End Set
        End Property
        Public Property Type As polShadowType
            Get
                Return m_type
            End Get
            Set(value As polShadowType)
                Apply(Sub(s) s.m_type = value)
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class IPDLock
        Inherits ShapePart
        Friend m_resize, m_rotation, m_deletion, m_text, m_style As Boolean
        Public Property AgainstResize As Boolean
            Get
                Return m_resize
            End Get
            Set(value As Boolean)
                Touch() : m_resize = value
            End Set
        End Property
        Public Property AgainstRotation As Boolean
            Get
                Return m_rotation
            End Get
            Set(value As Boolean)
                Touch() : m_rotation = value
            End Set
        End Property
        Public Property AgainstDeletion As Boolean
            Get
                Return m_deletion
            End Get
            Set(value As Boolean)
                Touch() : m_deletion = value
            End Set
        End Property
        Public Property AgainstTextChange As Boolean
            Get
                Return m_text
            End Get
            Set(value As Boolean)
                Touch() : m_text = value
            End Set
        End Property
        Public Property AgainstStyle As Boolean
            Get
                Return m_style
            End Get
            Set(value As Boolean)
                Touch() : m_style = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class IPDText
        Inherits ShapePart
        Friend m_plain As String = "", m_rtf As String = ""
        Friend m_font As New Font
        Public Property Plain As String
            Get
                Return m_plain
            End Get
            Set(value As String)
                Touch()
                m_plain = If(value, "") : m_rtf = ""
                O?.AutoSize()
            End Set
        End Property
        Public Property RTFText As String
            Get
                Return m_rtf
            End Get
            Set(value As String)
                Touch()
                m_rtf = If(value, "") : m_plain = RtfToText(m_rtf)
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return m_font
            End Get
        End Property

        ' Reads the visible text out of RTF: groups starting with \* and font/colour tables are
        ' skipped, \par and \line become line breaks, \'hh and \uN are decoded.
        Friend Shared Function RtfToText(rtf As String) As String
            If Not rtf.StartsWith("{\rtf") Then Return rtf
            Dim sb As New System.Text.StringBuilder, i = 0, depth = 0, skip = -1
            While i < rtf.Length
                Dim c = rtf(i)
                If c = "{"c Then
                    depth += 1 : i += 1
                    If skip < 0 AndAlso i < rtf.Length - 1 AndAlso rtf(i) = "\"c AndAlso
                        (rtf(i + 1) = "*"c OrElse System.Text.RegularExpressions.Regex.IsMatch(rtf.Substring(i), "^\\(fonttbl|colortbl|stylesheet|info|pict)")) Then skip = depth
                ElseIf c = "}"c Then
                    If depth = skip Then skip = -1
                    depth -= 1 : i += 1
                ElseIf c = "\"c Then
                    Dim m = System.Text.RegularExpressions.Regex.Match(rtf.Substring(i), "^\\([a-z]+)(-?\d+)? ?|^\\'([0-9a-fA-F]{2})|^\\(.)")
                    i += Math.Max(1, m.Length)
                    If skip >= 0 Then Continue While
                    If m.Groups(1).Success Then
                        Select Case m.Groups(1).Value
                            Case "par", "line" : sb.Append(vbCrLf)
                            Case "tab" : sb.Append(vbTab)
                            Case "u" : sb.Append(ChrW(CInt(m.Groups(2).Value) And &HFFFF)) : If i < rtf.Length AndAlso rtf(i) = "?"c Then i += 1
                        End Select
                    ElseIf m.Groups(3).Success Then
                        sb.Append(Chr(Convert.ToInt32(m.Groups(3).Value, 16)))
                    ElseIf m.Groups(4).Success AndAlso "\{}".Contains(m.Groups(4).Value) Then
                        sb.Append(m.Groups(4).Value)
                    End If
                Else
                    If skip < 0 AndAlso c <> vbCr AndAlso c <> vbLf Then sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString().TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End Function
    End Class

    <Serializable()>
    Public Class IPDFont
        Inherits ShapePart
        Friend m_name As String = "Arial", m_size As Single = 10, m_bold, m_italic, m_underline, m_strike As Boolean
        Private Sub Apply(a As Action(Of IPDFont))
            If O Is Nothing Then a(Me) Else O.Style(Sub(s)
                                                          a(s.m_text.m_font)
                                                          s.AutoSize()
                                                      End Sub)
        End Sub
        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                Apply(Sub(f) f.m_name = value)
            End Set
        End Property
        Public Property Size As Single
            Get
                Return m_size
            End Get
            Set(value As Single)
                Apply(Sub(f) f.m_size = value)
            End Set
        End Property
        Public Property Bold As Boolean
            Get
                Return m_bold
            End Get
            Set(value As Boolean)
                Apply(Sub(f) f.m_bold = value)
            End Set
        End Property
        Public Property Italic As Boolean
            Get
                Return m_italic
            End Get
            Set(value As Boolean)
                Apply(Sub(f) f.m_italic = value)
            End Set
        End Property
        Public Property Underline As Boolean
            Get
                Return m_underline
            End Get
            Set(value As Boolean)
                Apply(Sub(f) f.m_underline = value)
            End Set
        End Property
        Public Property Strikethrough As Boolean
            Get
                Return m_strike
            End Get
            Set(value As Boolean)
                Apply(Sub(f) f.m_strike = value)
            End Set
        End Property

        ' A GDI+ font whose em size is in twips (one world unit).
        Friend Function Make() As System.Drawing.Font
            Dim st = If(m_bold, FontStyle.Bold, 0) Or If(m_italic, FontStyle.Italic, 0) Or If(m_underline, FontStyle.Underline, 0) Or If(m_strike, FontStyle.Strikeout, 0)
            Return New System.Drawing.Font(m_name, Math.Max(1.0F, m_size) * 20, CType(st, FontStyle), GraphicsUnit.Pixel)
        End Function
    End Class

    <Serializable()>
    Public Class Font
        Inherits IPDFont
        Public Sub New()
        End Sub
        ' Files importing this namespace write "New Font(name, size, style)" for a drawing font.
        Public Sub New(name As String, size As Single, Optional style As FontStyle = FontStyle.Regular)
            m_name = name : m_size = size
            m_bold = (style And FontStyle.Bold) <> 0 : m_italic = (style And FontStyle.Italic) <> 0
            m_underline = (style And FontStyle.Underline) <> 0 : m_strike = (style And FontStyle.Strikeout) <> 0
        End Sub
        Public Shared Widening Operator CType(f As Font) As System.Drawing.Font
            Dim st = If(f.m_bold, 1, 0) Or If(f.m_italic, 2, 0) Or If(f.m_underline, 4, 0) Or If(f.m_strike, 8, 0)
            Return New System.Drawing.Font(f.m_name, f.m_size, CType(st, FontStyle))
        End Operator
    End Class

    Public Class Vertex
        Public x, y As Integer
    End Class

    ' Vertex coordinates run 0..65535 across the shape box.
    Public Class Vertices
        Private ReadOnly m_s As IPDShape
        Friend Sub New(s As IPDShape)
            m_s = s
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return If(m_s.m_vx Is Nothing, 0, m_s.m_vx.Length + If(m_s.m_closed, 1, 0))
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Vertex
            Get
                Dim k = (i - 1) Mod m_s.m_vx.Length
                Return New Vertex With {.x = m_s.m_vx(k), .y = m_s.m_vy(k)}
            End Get
        End Property
    End Class

    Public Class IPDShapes
        Private ReadOnly P As IPDPage
        Friend Sub New(p As IPDPage)
            Me.P = p
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return P.m_shapes.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Shape
            Get
                Return P.m_shapes(i - 1)
            End Get
        End Property
        Public Function ItemFromID(id As Integer) As Shape
            For Each s In P.m_shapes
                Dim f = s.Find(id)
                If f IsNot Nothing Then Return f
            Next
            Throw New ArgumentException("No shape with ID " & id)
        End Function

        Private Function NewShape(kind As Integer, l As Integer, t As Integer, r As Integer, b As Integer) As Shape
            Dim s As New Shape With {.m_kind = kind, .m_l = l, .m_t = t, .m_r = r, .m_b = b}
            s.m_id = P.NewID()
            s.m_name = "Shape" & s.m_id
            s.m_filled = kind <> IPDShape.KLine AndAlso kind <> IPDShape.KText AndAlso kind <> IPDShape.KTextBox
            If P.m_ctl IsNot Nothing Then P.m_ctl.InitShape(s)
            s.Link(P, Nothing)
            If P.m_ctl IsNot Nothing Then P.m_ctl.Touch()
            P.m_shapes.Add(s)
            P.Redraw()
            Return s
        End Function

        Public Function Add(type As polShapeType, l As Integer, t As Integer, r As Integer, b As Integer) As Shape
            Dim k = CInt(type)
            If k >= 6 AndAlso k <= 10 Then
                ' Regular polygons and the star are closed freeforms.
                Dim n = If(k = 10, 10, k - 3), xs(n - 1), ys(n - 1) As Integer
                For i = 0 To n - 1
                    Dim a = -Math.PI / 2 + i * 2 * Math.PI / n, rad = If(k = 10 AndAlso i Mod 2 = 1, 0.4, 1.0)
                    xs(i) = CInt(32767.5 * (1 + rad * Math.Cos(a))) : ys(i) = CInt(32767.5 * (1 + rad * Math.Sin(a)))
                Next
                Return AddPolygon(l, t, r, b, xs, ys, True)
            End If
            Dim s = NewShape(If(k = 9999, IPDShape.KRect, k), l, t, r, b)
            s.AutoSize()
            Return s
        End Function

        Public Function AddText(text As String, x As Integer, y As Integer) As Shape
            Dim s = NewShape(IPDShape.KText, x, y, x + 1, y + 1)
            s.m_text.m_plain = If(text, "")
            s.AutoSize()
            Return s
        End Function

        Public Function AddLine(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer) As Shape
            Return NewShape(IPDShape.KLine, x1, y1, x2, y2)
        End Function

        ' xs/ys are vertex coordinates in 0..65535 of the box.
        Public Function AddPolygon(l As Integer, t As Integer, r As Integer, b As Integer, xs As Integer(), ys As Integer(), Optional closed As Boolean = True) As Shape
            Dim s = NewShape(IPDShape.KPoly, l, t, r, b)
            s.m_vx = CType(xs.Clone(), Integer()) : s.m_vy = CType(ys.Clone(), Integer()) : s.m_closed = closed
            s.m_filled = closed
            Return s
        End Function

        Public Function Range(names As Object) As ShapeRange
            Dim r As New ShapeRange(P)
            For Each n In CType(names, IEnumerable)
                For Each s In P.m_shapes
                    If s.m_name = CStr(n) AndAlso Not r.L.Contains(s) Then r.L.Add(s) : Exit For
                Next
            Next
            Return r
        End Function

        Public Sub SelectAll()
            P.m_sel.Clear()
            P.m_sel.AddRange(P.m_shapes)
            P.Redraw()
        End Sub

        Public Sub Delete()
            If P.m_shapes.Count = 0 Then Return
            If P.m_ctl IsNot Nothing Then P.m_ctl.Touch()
            P.m_shapes.Clear() : P.m_sel.Clear()
            P.Redraw()
        End Sub

        Public Function GetEnumerator() As IEnumerator
            Return P.m_shapes.ToList().GetEnumerator()
        End Function
    End Class

    Public Class IPDShapeRange
        Friend ReadOnly P As IPDPage
        Friend ReadOnly L As New List(Of Shape)
        Friend Sub New(p As IPDPage)
            Me.P = p
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Shape
            Get
                Return L(i - 1)
            End Get
        End Property
        Public ReadOnly Property Left As Integer
            Get
                Return If(L.Count = 0, 0, L.Min(Function(s) s.Left))
            End Get
        End Property
        Public ReadOnly Property Top As Integer
            Get
                Return If(L.Count = 0, 0, L.Min(Function(s) s.Top))
            End Get
        End Property

        ' Puts the shapes into one new group at the place of the topmost one; the group takes its
        ' members' place in the selection, other selected shapes stay selected.
        Public Function Group() As Shape
            Dim kids = P.m_shapes.Where(Function(s) L.Contains(s)).ToList()
            If kids.Count = 0 Then Return Nothing
            If P.m_ctl IsNot Nothing Then P.m_ctl.Touch()
            Dim g As New Shape With {.m_kind = IPDShape.KGroup, .m_kids = kids, .m_id = P.NewID(), .m_hasLine = False}
            g.m_name = "Group" & g.m_id
            Dim at = P.m_shapes.IndexOf(kids.Last()) - kids.Count + 1
            For Each k In kids : P.m_shapes.Remove(k) : Next
            P.m_shapes.Insert(Math.Max(0, at), g)
            g.Link(P, Nothing)
            If P.m_sel.RemoveAll(Function(s) kids.Contains(s)) > 0 Then P.m_sel.Add(g)
            P.Redraw()
            Return g
        End Function

        Public Sub Ungroup(Optional bAll As Boolean = False)
            P.UngroupList(L, bAll)
        End Sub

        Public Sub Move(dx As Integer, dy As Integer)
            For Each s In L : s.Move(dx, dy) : Next
            P.Redraw()
        End Sub

        Public Sub ZOrder(cmd As polZOrderCmd)
            P.ZOrder(L, cmd)
        End Sub

        Public Sub Delete()
            For Each s In L : s.Delete() : Next
        End Sub

        Public Function GetEnumerator() As IEnumerator
            Return L.GetEnumerator()
        End Function
    End Class

    Public Class ShapeRange
        Inherits IPDShapeRange
        Friend Sub New(p As IPDPage)
            MyBase.New(p)
        End Sub
    End Class

    Public Class IPDSelection
        Private ReadOnly P As IPDPage
        Friend Sub New(p As IPDPage)
            Me.P = p
        End Sub
        Public ReadOnly Property ShapeRange As ShapeRange
            Get
                Dim r As New ShapeRange(P)
                r.L.AddRange(P.m_sel)
                Return r
            End Get
        End Property
        Public Sub Clear()
            If P.m_sel.Count = 0 Then Return
            P.m_sel.Clear()
            P.Redraw()
        End Sub
    End Class

    Public Class Selection
        Inherits IPDSelection
        Friend Sub New(p As IPDPage)
            MyBase.New(p)
        End Sub
    End Class

    <Serializable()>
    Public Class Guidelines
        <NonSerialized()> Friend P As IPDPage
        Friend L As New List(Of Integer)
        Public Sub Add(pos As Integer)
            L.Add(pos) : P?.Redraw()
        End Sub
        Public Sub DeleteAll()
            L.Clear() : P?.Redraw()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property
    End Class

    ' The page: its size (portrait twips; Landscape swaps the sides), its place on the canvas and
    ' its shapes in z-order.
    <Serializable()>
    Public Class IPDPage
        Friend m_shapes As New List(Of Shape), m_nextId As Integer = 1
        Friend m_w As Integer = 12240, m_h As Integer = 15840, m_land As Boolean
        Friend m_ox As Integer = 1, m_oy As Integer = 1, m_cw As Integer = 24480, m_ch As Integer = 31680
        Friend m_back As Integer = &HC0C0C0, m_paper As Integer = &HFFFFFF
        Friend m_hg As New Guidelines, m_vg As New Guidelines
        <NonSerialized()> Friend m_ctl As AxPOLARDraw
        <NonSerialized()> Friend m_sel As New List(Of Shape)

        Friend Sub Link(ctl As AxPOLARDraw)
            m_ctl = ctl
            If m_sel Is Nothing Then m_sel = New List(Of Shape)
            m_hg.P = Me : m_vg.P = Me
            For Each s In m_shapes : s.Link(Me, Nothing) : Next
        End Sub

        Friend Sub Redraw()
            m_ctl?.Redraw()
        End Sub

        Friend Function NewID() As Integer
            NewID = m_nextId : m_nextId += 1
        End Function

        Public ReadOnly Property Shapes As IPDShapes
            Get
                Return New IPDShapes(Me)
            End Get
        End Property
        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(Me)
            End Get
        End Property

        Private Sub SetInt(ByRef f As Integer, v As Integer)
            f = v : Redraw()
        End Sub
        Public Property Width As Integer
            Get
                Return m_w
            End Get
            Set(value As Integer)
                SetInt(m_w, value)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return m_h
            End Get
            Set(value As Integer)
                SetInt(m_h, value)
            End Set
        End Property
        Public Property Landscape As Boolean
            Get
                Return m_land
            End Get
            Set(value As Boolean)
                m_land = value : Redraw()
            End Set
        End Property
        Public Property OriginX As Integer
            Get
                Return m_ox
            End Get
            Set(value As Integer)
                SetInt(m_ox, value)
            End Set
        End Property
        Public Property OriginY As Integer
            Get
                Return m_oy
            End Get
            Set(value As Integer)
                SetInt(m_oy, value)
            End Set
        End Property
        Public Property CanvasWidth As Integer
            Get
                Return m_cw
            End Get
            Set(value As Integer)
                SetInt(m_cw, value)
            End Set
        End Property
        Public Property CanvasHeight As Integer
            Get
                Return m_ch
            End Get
            Set(value As Integer)
                SetInt(m_ch, value)
            End Set
        End Property
        ' Colours as OLE values (the misspelling is the one the callers use).
        Public Property BackgroudColor As Integer
            Get
                Return m_back
            End Get
            Set(value As Integer)
                SetInt(m_back, value)
            End Set
        End Property
        Public Property PaperColor As Integer
            Get
                Return m_paper
            End Get
            Set(value As Integer)
                SetInt(m_paper, value)
            End Set
        End Property
        ' HorGuidelines hold x positions, VertGuidelines y positions.
        Public ReadOnly Property HorGuidelines As Guidelines
            Get
                Return m_hg
            End Get
        End Property
        Public ReadOnly Property VertGuidelines As Guidelines
            Get
                Return m_vg
            End Get
        End Property

        ' Visible page size, landscape applied.
        Friend ReadOnly Property PageSize As Size
            Get
                Return If(m_land, New Size(m_h, m_w), New Size(m_w, m_h))
            End Get
        End Property

        ' Replaces each group (unless Ungroupable) by its members, with bAll again until no such group
        ' is left; the result is selected.
        Friend Sub UngroupList(l As List(Of Shape), bAll As Boolean)
            Dim sel As New List(Of Shape)
            For Each s In l.ToList()
                Dim i = m_shapes.IndexOf(s)
                If s.m_kind = IPDShape.KGroup AndAlso Not s.m_ungroupable AndAlso i >= 0 Then
                    m_ctl?.Touch()
                    m_shapes.RemoveAt(i)
                    m_shapes.InsertRange(i, s.m_kids)
                    For Each k In s.m_kids : k.m_parent = Nothing : Next
                    sel.AddRange(s.m_kids)
                ElseIf i >= 0 Then
                    sel.Add(s)
                End If
            Next
            m_sel.Clear() : m_sel.AddRange(sel)
            If bAll AndAlso sel.Any(Function(s) s.m_kind = IPDShape.KGroup AndAlso Not s.m_ungroupable) Then UngroupList(sel, True) : Return
            Redraw()
        End Sub

        Friend Sub ZOrder(l As List(Of Shape), cmd As polZOrderCmd)
            Dim mine = m_shapes.Where(Function(s) l.Contains(s)).ToList()
            If mine.Count = 0 Then Return
            m_ctl?.Touch()
            Select Case cmd
                Case polZOrderCmd.polBringToFront
                    For Each s In mine : m_shapes.Remove(s) : m_shapes.Add(s) : Next
                Case polZOrderCmd.polSendToBack
                    For Each s In mine : m_shapes.Remove(s) : Next
                    m_shapes.InsertRange(0, mine)
                Case polZOrderCmd.polBringForwardOne
                    For Each s In Enumerable.Reverse(mine)
                        Dim i = m_shapes.IndexOf(s)
                        If i < m_shapes.Count - 1 AndAlso Not mine.Contains(m_shapes(i + 1)) Then m_shapes.RemoveAt(i) : m_shapes.Insert(i + 1, s)
                    Next
                Case polZOrderCmd.polSendBackwardOne
                    For Each s In mine
                        Dim i = m_shapes.IndexOf(s)
                        If i > 0 AndAlso Not mine.Contains(m_shapes(i - 1)) Then m_shapes.RemoveAt(i) : m_shapes.Insert(i - 1, s)
                    Next
            End Select
            Redraw()
        End Sub

        ' Shapes and the ID counter, for undo and the clipboard.
        Friend Function SaveShapes() As Byte()
            Return IPDShape.Serialize(New Object() {m_shapes, m_nextId})
        End Function
        Friend Sub LoadShapes(b As Byte())
            Dim o = CType(IPDShape.Deserialize(b), Object())
            m_shapes = CType(o(0), List(Of Shape)) : m_nextId = CInt(o(1))
            m_sel.Clear()
            For Each s In m_shapes : s.Link(Me, Nothing) : Next
        End Sub

        Friend Sub CopyFrom(p As IPDPage)
            m_shapes = p.m_shapes : m_nextId = p.m_nextId : m_w = p.m_w : m_h = p.m_h : m_land = p.m_land
            m_ox = p.m_ox : m_oy = p.m_oy : m_cw = p.m_cw : m_ch = p.m_ch : m_back = p.m_back : m_paper = p.m_paper
            m_hg = p.m_hg : m_vg = p.m_vg
            m_sel.Clear()
            Link(m_ctl)
        End Sub
    End Class

    <Serializable()>
    Public Class Page
        Inherits IPDPage
    End Class

    Public Class IPDEnvironment
        Private ReadOnly C As AxPOLARDraw
        Friend Sub New(c As AxPOLARDraw)
            Me.C = c
        End Sub
        Public Property EditMode As polEditMode
            Get
                Return C.CtlEditMode
            End Get
            Set(value As polEditMode)
                C.CtlEditMode = value
            End Set
        End Property
    End Class

    ' The view: zoom fitting and the viewport (canvas twips at the control's top left).
    Public Class IPDWindow
        Private ReadOnly C As AxPOLARDraw
        Friend Sub New(c As AxPOLARDraw)
            Me.C = c
        End Sub
        Public ReadOnly Property Environment As IPDEnvironment
            Get
                Return New IPDEnvironment(C)
            End Get
        End Property
        Public Property ViewportOriginX As Integer
            Get
                Return C.m_vx
            End Get
            Set(value As Integer)
                C.m_vx = value : C.Redraw()
            End Set
        End Property
        Public Property ViewportOriginY As Integer
            Get
                Return C.m_vy
            End Get
            Set(value As Integer)
                C.m_vy = value : C.Redraw()
            End Set
        End Property
        Public Sub PixelsToUnits(ByRef x As Integer, ByRef y As Integer)
            x = CInt(x / C.Scale) : y = CInt(y / C.Scale)
        End Sub
        Public Sub FitTo(fit As polFitType)
            C.FitTo(fit)
        End Sub
        Public Sub CenterPage()
            C.CenterPage()
        End Sub
    End Class

End Namespace
