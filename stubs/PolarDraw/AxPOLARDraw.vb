' Stand-in for the PolarDraw 2.0 ActiveX control wrapper (AxPOLARDRAW20Lib), which can't be had here.
' A managed WinForms control: it keeps one page of shapes, paints it with GDI+, takes mouse and
' keys, keeps undo/redo, copies and pastes shapes, and reads and writes its own file format.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows.Forms
Imports POLARDRAW20Lib

Namespace AxPOLARDRAW20Lib

    ''' <summary>
    ''' Derives from Control rather than from AxHost, which is the base that ActiveX wrappers
    ''' generated for Windows Forms derive from, so no ActiveX control is created or hosted here.
    ''' </summary>
    Public Class AxPOLARDraw
        Inherits Control
        Implements ISupportInitialize

        Private m_page As New Page
        Friend m_vx, m_vy As Integer
        Private m_zoom As Integer = 100, m_fit As polFitType, m_mode As polEditMode
        Private m_render As Boolean = True, m_record As Boolean = True, m_undoSize As Integer = 100, m_modified As Boolean

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
            m_page.Link(Me)
            CustomColors = String.Join(":", Enumerable.Repeat(Color.White.ToArgb().ToString(), 16))
        End Sub

#Region "Events"
        Public Event MouseUpEvent(sender As Object, e As _DPOLARDrawEvents_MouseUpEvent)
        Public Event MouseMoveEvent(sender As Object, e As _DPOLARDrawEvents_MouseMoveEvent)
        Public Event ClickEvent(sender As Object, e As EventArgs)
        Public Event DblClick(sender As Object, e As EventArgs)
        Public Event KeyDownEvent(sender As Object, e As _DPOLARDrawEvents_KeyDownEvent)
        Public Event KeyUpEvent(sender As Object, e As _DPOLARDrawEvents_KeyUpEvent)
        Public Event RulerClicked(sender As Object, e As _DPOLARDrawEvents_RulerClickedEvent)
        Public Event ShapeClicked(sender As Object, e As _DPOLARDrawEvents_ShapeClickedEvent)
        Public Event SelectionChanged(sender As Object, e As EventArgs)
        Public Event ModifiedEvent(sender As Object, e As EventArgs)
        Public Event ShapeStarted(sender As Object, e As EventArgs)
        Public Event ClientUndo(sender As Object, e As _DPOLARDrawEvents_ClientUndoEvent)
        Public Event ClientRedo(sender As Object, e As _DPOLARDrawEvents_ClientRedoEvent)
        Public Event ManagedObjectCopied(sender As Object, e As _DPOLARDrawEvents_ManagedObjectCopiedEvent)
        Public Event ManagedObjectDeleted(sender As Object, e As _DPOLARDrawEvents_ManagedObjectDeletedEvent)
        Public Event ManagedObjectRestored(sender As Object, e As _DPOLARDrawEvents_ManagedObjectRestoredEvent)
        Public Event ManagedObjectPasted(sender As Object, e As _DPOLARDrawEvents_ManagedObjectPastedEvent)
        Public Event ClientDefinedShapeDragged(sender As Object, e As _DPOLARDrawEvents_ClientDefinedShapeDraggedEvent)
        Public Event BeforeShapeAdded(sender As Object, e As _DPOLARDrawEvents_BeforeShapeAddedEvent)
        Public Event ShapeAdded(sender As Object, e As _DPOLARDrawEvents_ShapeAddedEvent)
#End Region

#Region "Properties"
        ' The designer's .resx state is accepted and ignored.
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property ActivePage As Page
            Get
                Return m_page
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As IPDWindow
            Get
                Return New IPDWindow(Me)
            End Get
        End Property

        Public Property EnableRendering As Boolean
            Get
                Return m_render
            End Get
            Set(value As Boolean)
                m_render = value
                Boundary()
                If value Then Invalidate()
            End Set
        End Property
        Public Property RecordUndo As Boolean
            Get
                Return m_record
            End Get
            Set(value As Boolean)
                m_record = value
            End Set
        End Property
        Public Property UndoSize As Integer
            Get
                Return m_undoSize
            End Get
            Set(value As Integer)
                m_undoSize = Math.Max(1, value)
            End Set
        End Property
        Public Property Modified As Boolean
            Get
                Return m_modified
            End Get
            Set(value As Boolean)
                m_modified = value : m_pendingMod = False
            End Set
        End Property
        Public Property CtlEditMode As polEditMode
            Get
                Return m_mode
            End Get
            Set(value As polEditMode)
                m_mode = value : m_poly.Clear() : m_drag = DragKind.None
                Cursor = If(value = polEditMode.polEditModeNormal, Cursors.Default, Cursors.Cross)
                Redraw()
            End Set
        End Property
        Public Property CurrentShapeType As polShapeType = polShapeType.polShapeTypeRectangle
        Public Property ShowPaper As Boolean = True
        Public Property Appearance As polAppearance
        Public Property MeasurementUnits As polMeasurementUnits = polMeasurementUnits.polTwips
        Public Property RulerMeasurementUnits As polMeasurementUnits
        Public Property ShowGrid As Boolean
        Public Property ShowGuidelines As Boolean = True
        Public Property SnapToGrid As Boolean
        Public Property ShowHorizontalRuler As Boolean
        Public Property ShowVerticalRuler As Boolean
        ' Grid spacing in twips times 10000.
        Public Property HorizontalGrid As Integer = 1440 * 2500
        Public Property VerticalGrid As Integer = 1440 * 2500
        Public Property AllowWheel As Boolean = True
        Public Property AllowDelete As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowResize As Boolean = True
        Public Property AllowRotate As Boolean = True
        Public Property DefaultFontName As String = "Arial"
        Public Property DefaultFontSize As Single = 10
        Public Property DefaultFontBold As Boolean
        Public Property DefaultFontItalic As Boolean
        Public Property DefaultFontColor As Color = Color.Black
        ' 16 ARGB values joined with ":".
        Public Property CustomColors As String

        Public Property Zoom As Integer
            Get
                Return m_zoom
            End Get
            Set(value As Integer)
                value = Math.Max(5, Math.Min(5000, value))
                Dim cx = m_vx + ClientSize.Width / 2 / Scale, cy = m_vy + ClientSize.Height / 2 / Scale
                m_zoom = value
                m_vx = CInt(cx - ClientSize.Width / 2 / Scale) : m_vy = CInt(cy - ClientSize.Height / 2 / Scale)
                Redraw()
            End Set
        End Property
        Public Property Landscape As Boolean
            Get
                Return m_page.Landscape
            End Get
            Set(value As Boolean)
                m_page.Landscape = value
            End Set
        End Property

        ' Pixels per twip at the current zoom.
        Friend ReadOnly Property Scale As Double
            Get
                Return m_zoom / 100.0 * Dpi / 1440.0
            End Get
        End Property
        Private m_dpi As Single
        Private ReadOnly Property Dpi As Single
            Get
                If m_dpi = 0 Then
                    Using g = Graphics.FromImage(New Bitmap(1, 1))
                        m_dpi = g.DpiX
                    End Using
                End If
                Return m_dpi
            End Get
        End Property
#End Region

#Region "View"
        Friend Sub Redraw()
            If m_render Then Invalidate()
        End Sub

        Public Sub Render()
            Boundary()
            Invalidate()
            Update()
        End Sub

        Friend Sub FitTo(fit As polFitType)
            m_fit = fit
            If fit = polFitType.polFitNone OrElse ClientSize.Width < 10 OrElse ClientSize.Height < 10 Then Return
            Dim ps = m_page.PageSize, k = Dpi / 1440.0
            Dim sw = (ClientSize.Width - 40) / (ps.Width * k), sh = (ClientSize.Height - 40) / (ps.Height * k)
            Dim s = If(fit = polFitType.polFitWidth, sw, If(fit = polFitType.polFitHeight, sh, Math.Min(sw, sh)))
            m_zoom = Math.Max(5, CInt(Math.Floor(s * 100)))
            CenterPage()
        End Sub

        Friend Sub CenterPage()
            Dim ps = m_page.PageSize
            m_vx = CInt(m_page.OriginX + ps.Width / 2 - ClientSize.Width / 2 / Scale)
            m_vy = CInt(m_page.OriginY + ps.Height / 2 - ClientSize.Height / 2 / Scale)
            Redraw()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If m_fit <> polFitType.polFitNone Then FitTo(m_fit)
        End Sub

        ' Client pixels to page twips and back.
        Private Function ToPage(p As Point) As Point
            Return New Point(CInt(p.X / Scale + m_vx - m_page.OriginX), CInt(p.Y / Scale + m_vy - m_page.OriginY))
        End Function
        Private Function ToScreen(x As Integer, y As Integer) As PointF
            Return New PointF(CSng((x + m_page.OriginX - m_vx) * Scale), CSng((y + m_page.OriginY - m_vy) * Scale))
        End Function

        Private Const RulerPx = 18

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.Clear(ColorTranslator.FromOle(m_page.BackgroudColor))
            If Not m_render Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim ps = m_page.PageSize
            Dim st = g.Save()
            g.ScaleTransform(CSng(Scale), CSng(Scale))
            g.TranslateTransform(m_page.OriginX - m_vx, m_page.OriginY - m_vy)
            Dim px = CSng(1 / Scale)
            If ShowPaper Then
                g.FillRectangle(Brushes.DimGray, 4 * px, 4 * px, ps.Width, ps.Height)
                Using b As New SolidBrush(ColorTranslator.FromOle(m_page.PaperColor))
                    g.FillRectangle(b, 0, 0, ps.Width, ps.Height)
                End Using
                g.DrawRectangle(New Pen(Color.Black, 0), 0, 0, ps.Width, ps.Height)
            End If
            Dim gs = HorizontalGrid / 10000.0, gv = VerticalGrid / 10000.0
            If ShowGrid AndAlso gs * Scale >= 4 AndAlso gv * Scale >= 4 Then
                Dim y = 0.0
                While y <= ps.Height
                    Dim x = 0.0
                    While x <= ps.Width
                        g.FillRectangle(Brushes.Gray, CSng(x), CSng(y), px, px)
                        x += gs
                    End While
                    y += gv
                End While
            End If
            For Each s In m_page.m_shapes : DrawShape(g, s, False) : Next
            If ShowGuidelines Then
                Using p As New Pen(Color.DodgerBlue, 0) With {.DashStyle = DashStyle.Dash}
                    For Each x In m_page.HorGuidelines.L : g.DrawLine(p, x, -ps.Height, x, 2 * ps.Height) : Next
                    For Each y In m_page.VertGuidelines.L : g.DrawLine(p, -ps.Width, y, 2 * ps.Width, y) : Next
                End Using
            End If
            g.Restore(st)
            ' Selection handles, rubber band and rulers in pixels.
            For Each s In m_page.m_sel
                For Each h In HandleRects(s) : g.FillRectangle(Brushes.Black, h) : g.DrawRectangle(Pens.White, h.X, h.Y, h.Width, h.Height) : Next
            Next
            If m_drag = DragKind.Band OrElse m_drag = DragKind.Add Then
                Dim a = ToScreen(m_downPage.X, m_downPage.Y), b = ToScreen(m_curPage.X, m_curPage.Y)
                Using p As New Pen(Color.Black) With {.DashStyle = DashStyle.Dot}
                    If m_drag = DragKind.Add AndAlso CurrentShapeType = polShapeType.polShapeTypeLine Then
                        g.DrawLine(p, a, b)
                    Else
                        g.DrawRectangle(p, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y))
                    End If
                End Using
            End If
            If m_poly.Count > 0 Then
                Dim pts = m_poly.Select(Function(q) ToScreen(q.X, q.Y)).ToList()
                pts.Add(ToScreen(m_curPage.X, m_curPage.Y))
                g.DrawLines(Pens.Black, pts.ToArray())
            End If
            DrawRulers(g)
        End Sub

        ' Rulers show the ruler units along the page.
        Private Sub DrawRulers(g As Graphics)
            If Not (ShowHorizontalRuler OrElse ShowVerticalRuler) Then Return
            Dim unit As Double, lab As Double
            Select Case RulerMeasurementUnits
                Case polMeasurementUnits.polCM, polMeasurementUnits.polMM, polMeasurementUnits.polMeasurementUnitHundredthsMillimeters
                    unit = 1440 / 2.54 : lab = If(RulerMeasurementUnits = polMeasurementUnits.polCM, 1, If(RulerMeasurementUnits = polMeasurementUnits.polMM, 10, 1000))
                Case polMeasurementUnits.polPoints : unit = 1440 : lab = 72
                Case polMeasurementUnits.polPicas : unit = 1440 : lab = 6
                Case polMeasurementUnits.polTwips : unit = 1440 : lab = 1440
                Case polMeasurementUnits.polPixels : unit = 1440 : lab = Dpi
                Case Else : unit = 1440 : lab = 1
            End Select
            Dim f = SystemFonts.DefaultFont
            If ShowHorizontalRuler Then
                g.FillRectangle(SystemBrushes.Control, 0, 0, ClientSize.Width, RulerPx)
                g.DrawLine(Pens.Gray, 0, RulerPx - 1, ClientSize.Width, RulerPx - 1)
            End If
            If ShowVerticalRuler Then
                g.FillRectangle(SystemBrushes.Control, 0, 0, RulerPx, ClientSize.Height)
                g.DrawLine(Pens.Gray, RulerPx - 1, 0, RulerPx - 1, ClientSize.Height)
            End If
            Dim stepN = Math.Max(1, CInt(Math.Ceiling(40 / (unit * Scale))))
            For i = -200 To 200 Step stepN
                Dim p = ToScreen(CInt(i * unit), CInt(i * unit))
                If ShowHorizontalRuler AndAlso p.X > RulerPx AndAlso p.X < ClientSize.Width Then
                    g.DrawLine(Pens.Black, p.X, 4, p.X, RulerPx - 1)
                    g.DrawString((i * lab).ToString(), f, Brushes.Black, p.X + 2, 2)
                End If
                If ShowVerticalRuler AndAlso p.Y > RulerPx AndAlso p.Y < ClientSize.Height Then
                    g.DrawLine(Pens.Black, 4, p.Y, RulerPx - 1, p.Y)
                    g.DrawString((i * lab).ToString(), f, Brushes.Black, 1, p.Y + 2)
                End If
            Next
        End Sub

        ' Draws a shape in page twips.
        Friend Shared Sub DrawShape(g As Graphics, s As IPDShape, print As Boolean)
            If print AndAlso Not s.m_printable Then Return
            If s.m_kind = IPDShape.KGroup Then
                For Each k In s.m_kids : DrawShape(g, k, print) : Next
                Return
            End If
            Dim st = g.Save()
            Dim r = s.Bounds
            If s.m_rot <> 0 Then
                g.TranslateTransform(r.X + r.Width / 2.0F, r.Y + r.Height / 2.0F)
                g.RotateTransform(-s.m_rot)
                g.TranslateTransform(-(r.X + r.Width / 2.0F), -(r.Y + r.Height / 2.0F))
            End If
            If s.m_hasShadow AndAlso s.m_shadow.m_type <> polShadowType.polShadowNone Then
                g.TranslateTransform(s.m_shadow.m_dx, s.m_shadow.m_dy)
                DrawBody(g, s, ColorTranslator.FromOle(CInt(s.m_shadow.m_color)))
                g.TranslateTransform(-s.m_shadow.m_dx, -s.m_shadow.m_dy)
            End If
            DrawBody(g, s, Color.Empty)
            g.Restore(st)
        End Sub

        Private Shared Function ShapePath(s As IPDShape) As GraphicsPath
            Dim r = s.Bounds, p As New GraphicsPath
            Select Case s.m_kind
                Case IPDShape.KLine
                    p.AddLine(s.m_l, s.m_t, s.m_r, s.m_b)
                Case IPDShape.KEllipse
                    p.AddEllipse(r)
                Case IPDShape.KRound
                    Dim d = Math.Max(2, Math.Min(r.Width, r.Height) \ 2)
                    p.AddArc(r.X, r.Y, d, d, 180, 90) : p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                    p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90) : p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                    p.CloseFigure()
                Case IPDShape.KPoly
                    If s.m_vx IsNot Nothing AndAlso s.m_vx.Length > 1 Then
                        Dim pts = s.m_vx.Select(Function(x, i) New PointF(CSng(s.m_l + x / 65535.0 * (s.m_r - s.m_l)), CSng(s.m_t + s.m_vy(i) / 65535.0 * (s.m_b - s.m_t)))).ToArray()
                        If s.m_closed Then p.AddPolygon(pts) Else p.AddLines(pts)
                    End If
                Case Else
                    p.AddRectangle(r)
            End Select
            Return p
        End Function

        Private Shared Function Ole(u As UInteger) As Color
            Return ColorTranslator.FromOle(CInt(u And &HFFFFFFUI))
        End Function

        ' shadow is Color.Empty for the shape itself, else the one colour of its shadow.
        Private Shared Sub DrawBody(g As Graphics, s As IPDShape, shadow As Color)
            Dim r = s.Bounds, sh = Not shadow.IsEmpty, f = s.m_fill
            If s.IsText Then
                If s.m_kind = IPDShape.KTextBox AndAlso s.m_hasLine Then
                    g.DrawRectangle(New Pen(If(sh, shadow, Color.Gray), 0), r)
                End If
                Using fnt = s.m_text.m_font.Make(), b As New SolidBrush(If(sh, shadow, Ole(s.m_textColor)))
                    g.DrawString(s.m_text.m_plain, fnt, b, New RectangleF(r.X, r.Y, Math.Max(r.Width, 1) + If(s.m_kind = IPDShape.KText, 10000, 0), Math.Max(r.Height, 1) + If(s.m_kind = IPDShape.KText, 10000, 0)))
                End Using
                Return
            End If
            Using p = ShapePath(s)
                Dim closed = s.m_kind <> IPDShape.KLine AndAlso (s.m_kind <> IPDShape.KPoly OrElse s.m_closed)
                If s.m_filled AndAlso closed AndAlso r.Width > 0 AndAlso r.Height > 0 Then
                    If sh Then
                        g.FillPath(New SolidBrush(shadow), p)
                    ElseIf f.m_type = polFillType.polFillPicture AndAlso f.Picture IsNot Nothing Then
                        g.DrawImage(f.Picture, r)
                    Else
                        Using b = MakeBrush(f, r) : g.FillPath(b, p) : End Using
                    End If
                End If
                If s.m_text.m_plain <> "" AndAlso Not sh Then
                    Using fnt = s.m_text.m_font.Make(), b As New SolidBrush(Ole(s.m_textColor))
                        g.DrawString(s.m_text.m_plain, fnt, b, r)
                    End Using
                End If
                If s.m_hasLine Then
                    Using pen As New Pen(If(sh, shadow, Ole(s.m_line.m_color)), s.m_line.m_width)
                        If s.m_line.m_dash <> polLineDash.pldSolid Then pen.DashStyle = CType(s.m_line.m_dash, DashStyle)
                        g.DrawPath(pen, p)
                    End Using
                End If
            End Using
        End Sub

        Private Shared Function MakeBrush(f As IPDFill, r As Rectangle) As Brush
            Select Case f.m_type
                Case polFillType.polGradientVert, polFillType.polGradientHorz
                    Dim a = CSng(If(f.m_type = polFillType.polGradientVert, 90, 0) + f.m_angle)
                    Return New LinearGradientBrush(Rectangle.Inflate(r, 1, 1), Ole(f.m_color), Ole(f.m_back), a)
                Case polFillType.polFillPattern, polFillType.polFillTexture
                    Dim h = If(f.m_type = polFillType.polFillPattern, CInt(f.m_pattern), 30 + CInt(f.m_texture))
                    Return New HatchBrush(CType(h Mod 53, HatchStyle), Ole(f.m_color), Ole(f.m_back))
                Case Else
                    Return New SolidBrush(Ole(f.m_color))
            End Select
        End Function

        ' The page's printable shapes onto a device context at the given resolution.
        ' libgdiplus hands back a printing Graphics as its own DC. Its PostScript text comes out
        ' misplaced, so the page goes onto it as a picture at the given resolution; that Graphics
        ' keeps its state and is left to its owner.
        Public Sub PrintToHDC(hdc As Long, dpi As Integer)
            Dim g = Graphics.FromHdc(New IntPtr(hdc)), own = g.GetHdc()
            g.ReleaseHdc(own)
            If own.ToInt64() <> hdc Then
                RenderTo(g, dpi)
                g.Dispose()
                Return
            End If
            GC.SuppressFinalize(g)
            Dim sz = m_page.PageSize
            Using bm As New Bitmap(Math.Max(1, CInt(sz.Width * dpi / 1440.0)), Math.Max(1, CInt(sz.Height * dpi / 1440.0))), gb = Graphics.FromImage(bm)
                RenderTo(gb, dpi)
                Dim st = g.Save()
                g.PageUnit = GraphicsUnit.Pixel
                g.DrawImage(bm, 0, 0, bm.Width, bm.Height)
                g.Restore(st)
            End Using
        End Sub

        Friend Sub RenderTo(g As Graphics, dpi As Integer)
            g.PageUnit = GraphicsUnit.Pixel
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.ScaleTransform(CSng(dpi / 1440.0), CSng(dpi / 1440.0))
            For Each s In m_page.m_shapes : DrawShape(g, s, True) : Next
        End Sub

        ' The printer context is not needed here.
        Public Sub SetPrinterDC(hdc As Long)
        End Sub
#End Region

#Region "Mouse and keys"
        Private Enum DragKind
            None
            Move
            Resize
            Band
            Add
            Rotate
        End Enum
        Private m_drag As DragKind, m_downPage, m_curPage, m_lastPage As Point, m_handle As Integer
        Private m_target As Shape, m_startBox As Rectangle, m_rot0 As Integer
        Private ReadOnly m_poly As New List(Of Point)
        Private m_selChanged As Boolean

        Private Function HandleRects(s As IPDShape) As List(Of RectangleF)
            Dim r = s.Bounds, l As New List(Of RectangleF)
            If s.m_kind = IPDShape.KLine Then
                For Each p In {ToScreen(s.m_l, s.m_t), ToScreen(s.m_r, s.m_b)} : l.Add(New RectangleF(p.X - 3, p.Y - 3, 6, 6)) : Next
                Return l
            End If
            For Each fy In {0.0, 0.5, 1.0}
                For Each fx In {0.0, 0.5, 1.0}
                    If fx = 0.5 AndAlso fy = 0.5 Then Continue For
                    Dim p = ToScreen(CInt(r.X + fx * r.Width), CInt(r.Y + fy * r.Height))
                    l.Add(New RectangleF(p.X - 3, p.Y - 3, 6, 6))
                Next
            Next
            Return l
        End Function

        ' The topmost top-level shape at a page point.
        Private Function HitShape(p As Point) As Shape
            Dim tol = CInt(4 / Scale)
            For i = m_page.m_shapes.Count - 1 To 0 Step -1
                If Hit(m_page.m_shapes(i), p, tol) Then Return m_page.m_shapes(i)
            Next
            Return Nothing
        End Function
        Private Function Hit(s As IPDShape, p As Point, tol As Integer) As Boolean
            Dim r = s.Bounds
            If s.m_rot <> 0 Then
                Dim a = s.m_rot * Math.PI / 180, cx = r.X + r.Width / 2, cy = r.Y + r.Height / 2
                Dim dx = p.X - cx, dy = p.Y - cy
                p = New Point(CInt(cx + dx * Math.Cos(a) - dy * Math.Sin(a)), CInt(cy + dx * Math.Sin(a) + dy * Math.Cos(a)))
            End If
            If s.m_kind = IPDShape.KLine Then
                Dim ax = s.m_r - s.m_l, ay = s.m_b - s.m_t, len2 = CDbl(ax) * ax + CDbl(ay) * ay
                Dim t = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - s.m_l) * CDbl(ax) + (p.Y - s.m_t) * CDbl(ay)) / len2)))
                Return Math.Sqrt((p.X - s.m_l - t * ax) ^ 2 + (p.Y - s.m_t - t * ay) ^ 2) <= tol + s.m_line.m_width / 2
            End If
            r.Inflate(tol, tol)
            Return r.Contains(p)
        End Function

        Private Function Mask() As Integer
            Dim k = ModifierKeys
            Return If((k And Keys.Shift) <> 0, 1, 0) Or If((k And Keys.Control) <> 0, 2, 0) Or If((k And Keys.Alt) <> 0, 4, 0)
        End Function
        Private Shared Function Btn(b As MouseButtons) As Integer
            Return If((b And MouseButtons.Left) <> 0, 1, 0) Or If((b And MouseButtons.Right) <> 0, 2, 0) Or If((b And MouseButtons.Middle) <> 0, 4, 0)
        End Function

        Private Function Snap(p As Point) As Point
            If Not SnapToGrid Then Return p
            Dim gx = Math.Max(1.0, HorizontalGrid / 10000.0), gy = Math.Max(1.0, VerticalGrid / 10000.0)
            Return New Point(CInt(Math.Round(p.X / gx) * gx), CInt(Math.Round(p.Y / gy) * gy))
        End Function

        Private Sub SelectOnly(s As Shape)
            m_page.m_sel.Clear()
            If s IsNot Nothing Then m_page.m_sel.Add(s)
            m_selChanged = True
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Boundary()
            Dim p = ToPage(e.Location)
            m_downPage = p : m_curPage = p : m_lastPage = Snap(p) : m_drag = DragKind.None
            If (ShowHorizontalRuler AndAlso e.Y < RulerPx) OrElse (ShowVerticalRuler AndAlso e.X < RulerPx) Then
                RaiseEvent RulerClicked(Me, New _DPOLARDrawEvents_RulerClickedEvent(If(e.Y < RulerPx, 0, 1), e.X, e.Y))
                Return
            End If
            Dim hit = HitShape(p)
            Select Case m_mode
                Case polEditMode.polEditModeAdd
                    If e.Button <> MouseButtons.Left Then Return
                    If CurrentShapeType = polShapeType.polShapeTypeFreeDraw Then
                        If m_poly.Count = 0 Then m_poly.Add(Snap(p)) : RaiseEvent ShapeStarted(Me, EventArgs.Empty)
                        m_poly.Add(Snap(p))
                    Else
                        m_drag = DragKind.Add
                        RaiseEvent ShapeStarted(Me, EventArgs.Empty)
                    End If
                Case polEditMode.polEditModeRotating
                    If hit IsNot Nothing AndAlso AllowRotate AndAlso Not hit.m_lock.m_rotation Then
                        SelectOnly(hit) : m_target = hit : m_rot0 = hit.m_rot : m_drag = DragKind.Rotate
                    End If
                Case Else
                    If e.Button = MouseButtons.Left AndAlso m_page.m_sel.Count = 1 AndAlso AllowResize AndAlso Not m_page.m_sel(0).m_lock.m_resize Then
                        Dim hs = HandleRects(m_page.m_sel(0))
                        m_handle = hs.FindIndex(Function(h) RectangleF.Inflate(h, 2, 2).Contains(e.Location))
                        If m_handle >= 0 Then
                            m_target = m_page.m_sel(0) : m_startBox = Rectangle.FromLTRB(m_target.Left, m_target.Top, m_target.Right, m_target.Bottom)
                            If m_target.m_kind = IPDShape.KLine Then m_startBox = Rectangle.FromLTRB(m_target.m_l, m_target.m_t, m_target.m_r, m_target.m_b)
                            m_drag = DragKind.Resize
                            Return
                        End If
                    End If
                    If hit IsNot Nothing Then
                        If (Mask() And 3) <> 0 AndAlso e.Button = MouseButtons.Left Then
                            If m_page.m_sel.Contains(hit) Then m_page.m_sel.Remove(hit) Else m_page.m_sel.Add(hit)
                            m_selChanged = True
                        ElseIf Not m_page.m_sel.Contains(hit) Then
                            SelectOnly(hit)
                        End If
                        RaiseEvent ShapeClicked(Me, New _DPOLARDrawEvents_ShapeClickedEvent(hit.ID, CShort(Btn(e.Button)), CShort(Mask())))
                        If e.Button = MouseButtons.Left AndAlso AllowMove Then m_drag = DragKind.Move
                    Else
                        If (Mask() And 1) = 0 AndAlso m_page.m_sel.Count > 0 Then SelectOnly(Nothing)
                        If e.Button = MouseButtons.Left Then m_drag = DragKind.Band
                    End If
            End Select
            FlushSelection()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim p = ToPage(e.Location)
            m_curPage = p
            Select Case m_drag
                Case DragKind.Move
                    Dim sp = Snap(p), dx = sp.X - m_lastPage.X, dy = sp.Y - m_lastPage.Y
                    If dx <> 0 OrElse dy <> 0 Then
                        For Each s In m_page.m_sel : s.Move(dx, dy) : Next
                        m_lastPage = sp
                    End If
                Case DragKind.Resize
                    Dim sp = Snap(p), b = m_startBox, l = b.Left, t = b.Top, r = b.Right, bt = b.Bottom
                    If m_target.m_kind = IPDShape.KLine Then
                        If m_handle = 0 Then l = sp.X : t = sp.Y Else r = sp.X : bt = sp.Y
                    Else
                        Dim col = If(m_handle < 3, m_handle, If(m_handle = 3, 0, If(m_handle = 4, 2, m_handle - 5)))
                        Dim row = If(m_handle < 3, 0, If(m_handle < 5, 1, 2))
                        If col = 0 Then l = sp.X
                        If col = 2 Then r = sp.X
                        If row = 0 Then t = sp.Y
                        If row = 2 Then bt = sp.Y
                    End If
                    m_target.SetPos(l, t, r, bt)
                Case DragKind.Rotate
                    Dim c = m_target.Bounds, cx = c.X + c.Width / 2, cy = c.Y + c.Height / 2
                    Dim a0 = Math.Atan2(m_downPage.Y - cy, m_downPage.X - cx), a1 = Math.Atan2(p.Y - cy, p.X - cx)
                    m_target.Rotation = CInt(m_rot0 - (a1 - a0) * 180 / Math.PI)
            End Select
            If m_drag <> DragKind.None OrElse m_poly.Count > 0 Then Invalidate()
            RaiseEvent MouseMoveEvent(Me, New _DPOLARDrawEvents_MouseMoveEvent(CShort(Btn(e.Button)), CShort(Mask()), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim p = ToPage(e.Location), a = Snap(m_downPage), b = Snap(p)
            Dim box = Rectangle.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
            Dim kind = m_drag
            m_drag = DragKind.None
            Select Case kind
                Case DragKind.Band
                    For Each s In m_page.m_shapes
                        If box.Contains(s.Bounds) AndAlso Not m_page.m_sel.Contains(s) Then m_page.m_sel.Add(s) : m_selChanged = True
                    Next
                Case DragKind.Add
                    If CurrentShapeType = polShapeType.polShapeTypeCTGHolder Then
                        RaiseEvent ClientDefinedShapeDragged(Me, New _DPOLARDrawEvents_ClientDefinedShapeDraggedEvent(box.Left, box.Top, box.Right, box.Bottom))
                    ElseIf CurrentShapeType <> polShapeType.polShapeTypePlaintext AndAlso (box.Width > 2 OrElse box.Height > 2) Then
                        Dim s As Shape
                        If CurrentShapeType = polShapeType.polShapeTypeLine Then
                            s = m_page.Shapes.AddLine(a.X, a.Y, b.X, b.Y)
                        Else
                            s = m_page.Shapes.Add(CurrentShapeType, box.Left, box.Top, box.Right, box.Bottom)
                        End If
                        UserAdded(s)
                    End If
            End Select
            Invalidate()
            FlushSelection()
            RaiseEvent MouseUpEvent(Me, New _DPOLARDrawEvents_MouseUpEvent(CShort(Btn(e.Button)), CShort(Mask()), e.X, e.Y))
            Boundary()
        End Sub

        Private Sub UserAdded(s As Shape)
            SelectOnly(s)
            FlushSelection()
            RaiseEvent BeforeShapeAdded(Me, New _DPOLARDrawEvents_BeforeShapeAddedEvent(False, s.ID))
            RaiseEvent ShapeAdded(Me, New _DPOLARDrawEvents_ShapeAddedEvent(s.ID))
        End Sub

        ' The polygon being drawn ends on a double click (closed with three points or more).
        Private Sub FinishPolygon()
            Dim pts = m_poly.Distinct().ToList()
            m_poly.Clear()
            If pts.Count < 2 Then Return
            Dim l = pts.Min(Function(q) q.X), t = pts.Min(Function(q) q.Y), r = Math.Max(l + 1, pts.Max(Function(q) q.X)), b = Math.Max(t + 1, pts.Max(Function(q) q.Y))
            Dim xs = pts.Select(Function(q) CInt((q.X - l) * 65535.0 / (r - l))).ToArray(), ys = pts.Select(Function(q) CInt((q.Y - t) * 65535.0 / (b - t))).ToArray()
            UserAdded(m_page.Shapes.AddPolygon(l, t, r, b, xs, ys, pts.Count > 2))
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent ClickEvent(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If m_poly.Count > 0 Then FinishPolygon() : Invalidate()
            RaiseEvent DblClick(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not AllowWheel Then Return
            m_fit = polFitType.polFitNone
            If (ModifierKeys And Keys.Control) <> 0 Then
                Zoom = CInt(m_zoom * If(e.Delta > 0, 1.25, 0.8))
            ElseIf (ModifierKeys And Keys.Shift) <> 0 Then
                m_vx -= CInt(e.Delta / 120 * 60 / Scale) : Invalidate()
            Else
                m_vy -= CInt(e.Delta / 120 * 60 / Scale) : Invalidate()
            End If
        End Sub

        Protected Overrides Function IsInputKey(k As Keys) As Boolean
            Select Case k And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Enter, Keys.Escape, Keys.Delete
                    Return True
            End Select
            Return MyBase.IsInputKey(k)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Boundary()
            RaiseEvent KeyDownEvent(Me, New _DPOLARDrawEvents_KeyDownEvent(CShort(e.KeyCode), CShort(Mask())))
            If e.KeyCode = Keys.Escape Then m_poly.Clear() : m_drag = DragKind.None : Invalidate()
            If e.KeyCode = Keys.Delete AndAlso AllowDelete AndAlso m_page.m_sel.Count > 0 Then
                DeleteSelection(True)
                m_selChanged = True
                FlushSelection()
            End If
            Boundary()
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            RaiseEvent KeyUpEvent(Me, New _DPOLARDrawEvents_KeyUpEvent(CShort(e.KeyCode), CShort(Mask())))
        End Sub

        ' A key pressed and released on the canvas, for the host's menu commands.
        Public Sub PressKey(k As Keys)
            OnKeyDown(New KeyEventArgs(k))
            OnKeyUp(New KeyEventArgs(k))
        End Sub

        ' Deletes the selected shapes (not those locked against deletion); with events, each
        ' managed one is reported after it has gone.
        Private Sub DeleteSelection(events As Boolean)
            Dim gone = m_page.m_sel.Where(Function(s) Not s.m_lock.m_deletion).ToList()
            For Each s In gone : s.Delete() : Next
            If events Then
                For Each s In gone.Where(Function(x) x.m_managed)
                    RaiseEvent ManagedObjectDeleted(Me, New _DPOLARDrawEvents_ManagedObjectDeletedEvent(s.ID))
                Next
            End If
        End Sub

        Private Sub FlushSelection()
            If m_selChanged Then
                m_selChanged = False
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End If
        End Sub
#End Region

#Region "Undo"
        ' Each entry holds the shapes before the change and the client command IDs that go with it.
        Private Class UndoEntry
            Friend Data As Byte(), Ids As New List(Of Integer)
        End Class
        Private ReadOnly m_undo As New List(Of UndoEntry), m_redo As New List(Of UndoEntry)
        Private m_depth As Integer, m_stepData As Byte(), m_stepChanged, m_coalesce, m_restoring, m_pendingMod As Boolean
        Private m_lastStep As UndoEntry

        ' Called before every change. Outside an undo step the first change after a boundary
        ' records the state before it; later changes join that entry.
        Friend Sub Touch()
            If m_restoring Then Return
            m_modified = True : m_pendingMod = True
            If m_depth > 0 Then m_stepChanged = True : Return
            If Not m_record OrElse m_coalesce Then Return
            Push(New UndoEntry With {.Data = m_page.SaveShapes()})
            m_coalesce = True
        End Sub

        ' Ends the current run of changes.
        Friend Sub Boundary()
            m_coalesce = False
            If m_pendingMod AndAlso m_depth = 0 Then
                m_pendingMod = False
                RaiseEvent ModifiedEvent(Me, EventArgs.Empty)
            End If
        End Sub

        Private Sub Push(e As UndoEntry)
            m_undo.Add(e)
            While m_undo.Count > m_undoSize : m_undo.RemoveAt(0) : End While
            m_redo.Clear()
            m_lastStep = Nothing
        End Sub

        Public Sub BeginUndoStep()
            Boundary()
            If m_depth = 0 Then
                m_stepData = If(m_record, m_page.SaveShapes(), Nothing)
                m_stepChanged = False
            End If
            m_depth += 1
        End Sub

        Public Sub FinishUndoStep()
            If m_depth = 0 Then Return
            m_depth -= 1
            If m_depth > 0 Then Return
            If m_stepChanged AndAlso m_record AndAlso m_stepData IsNot Nothing Then
                Dim e As New UndoEntry With {.Data = m_stepData}
                Push(e)
                m_lastStep = e
            End If
            m_stepData = Nothing
            Boundary()
        End Sub

        ' Puts a client command on the stack; multi <> 0 joins it to the undo step just finished.
        Public Sub AddClientCommand(id As Integer, Optional multi As Integer = 0)
            Boundary()
            If multi <> 0 AndAlso m_lastStep IsNot Nothing AndAlso m_undo.Count > 0 AndAlso m_undo(m_undo.Count - 1) Is m_lastStep Then
                m_lastStep.Ids.Add(id)
            Else
                Dim e As New UndoEntry With {.Data = m_page.SaveShapes()}
                e.Ids.Add(id)
                Push(e)
            End If
        End Sub

        Public Sub Undo()
            Swap(m_undo, m_redo, True)
        End Sub
        Public Sub Redo()
            Swap(m_redo, m_undo, False)
        End Sub

        ' Restores the last entry of one stack and puts the present state on the other. Managed
        ' shapes that disappear or come back are reported, unless the entry carries client
        ' commands (the client then does its own bookkeeping).
        Private Sub Swap(src As List(Of UndoEntry), dst As List(Of UndoEntry), undo As Boolean)
            Boundary()
            If src.Count = 0 Then Return
            Dim e = src(src.Count - 1)
            src.RemoveAt(src.Count - 1)
            Dim back As New UndoEntry With {.Data = m_page.SaveShapes()}
            back.Ids.AddRange(e.Ids)
            dst.Add(back)
            m_lastStep = Nothing
            Dim before As New HashSet(Of Integer), after As New HashSet(Of Integer)
            For Each s In m_page.m_shapes : s.CollectManaged(before) : Next
            m_restoring = True
            m_page.LoadShapes(e.Data)
            m_restoring = False
            For Each s In m_page.m_shapes : s.CollectManaged(after) : Next
            If e.Ids.Count = 0 Then
                For Each id In before.Where(Function(x) Not after.Contains(x)).ToList()
                    RaiseEvent ManagedObjectDeleted(Me, New _DPOLARDrawEvents_ManagedObjectDeletedEvent(id))
                Next
                For Each id In after.Where(Function(x) Not before.Contains(x)).ToList()
                    RaiseEvent ManagedObjectRestored(Me, New _DPOLARDrawEvents_ManagedObjectRestoredEvent(id))
                Next
            End If
            Dim ids = If(undo, Enumerable.Reverse(e.Ids), e.Ids).ToList()
            For Each id In ids
                If undo Then RaiseEvent ClientUndo(Me, New _DPOLARDrawEvents_ClientUndoEvent(id)) Else RaiseEvent ClientRedo(Me, New _DPOLARDrawEvents_ClientRedoEvent(id))
            Next
            m_modified = True
            RaiseEvent ModifiedEvent(Me, EventArgs.Empty)
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            Redraw()
        End Sub
#End Region

#Region "Clipboard"
        ' Shapes copied by any control of the process, in the stand-in's own format.
        Private Shared s_clip As Byte()
        Public Const ClipboardFormat As String = "PolarDrawStandIn.Shapes"

        ' bSilent copies leave the managed-object events out.
        Public Sub Copy(Optional bSilent As Boolean = False)
            Boundary()
            Dim sel = m_page.m_shapes.Where(Function(s) m_page.m_sel.Contains(s)).ToList()
            If sel.Count = 0 Then Return
            s_clip = IPDShape.Serialize(sel)
            Try
                Dim d As New DataObject()
                d.SetData(ClipboardFormat, s_clip)
                d.SetData(DataFormats.Bitmap, True, SelectionBitmap(sel, 150))
                Clipboard.SetDataObject(d, False)
            Catch
            End Try
            If Not bSilent Then
                For Each s In sel.Where(Function(x) x.m_managed)
                    RaiseEvent ManagedObjectCopied(Me, New _DPOLARDrawEvents_ManagedObjectCopiedEvent(s.ID))
                Next
            End If
        End Sub

        Public Sub Cut(Optional bSilent As Boolean = False)
            Copy(bSilent)
            DeleteSelection(Not bSilent)
            Boundary()
            Redraw()
        End Sub

        Public Sub Paste(Optional bSilent As Boolean = False)
            PasteEx(bSilent, False)
        End Sub

        ' Pastes the copied shapes with new IDs and selects them; bMove puts them at the mouse.
        Public Sub PasteEx(bSilent As Boolean, Optional bMove As Boolean = False)
            Boundary()
            Dim data = s_clip
            Try
                Dim o = Clipboard.GetData(ClipboardFormat)
                If TypeOf o Is Byte() Then data = CType(o, Byte())
            Catch
            End Try
            If data Is Nothing Then Return
            Dim list = CType(IPDShape.Deserialize(data), List(Of Shape))
            Touch()
            Dim map As New Dictionary(Of Integer, Integer)
            For Each s In list
                s.Renumber(m_page, map)
                s.Link(m_page, Nothing)
                m_page.m_shapes.Add(s)
            Next
            If bMove AndAlso list.Count > 0 Then
                Dim mp = PointToClient(MousePosition)
                If ClientRectangle.Contains(mp) Then
                    Dim t = Snap(ToPage(mp)), l = list.Min(Function(s) s.Left), tp = list.Min(Function(s) s.Top)
                    For Each s In list : s.Move(t.X - l, t.Y - tp) : Next
                End If
            End If
            m_page.m_sel.Clear() : m_page.m_sel.AddRange(list)
            If Not bSilent Then
                For Each s In list.Where(Function(x) x.m_managed)
                    Dim orig = map.First(Function(kv) kv.Value = s.ID).Key
                    RaiseEvent ManagedObjectPasted(Me, New _DPOLARDrawEvents_ManagedObjectPastedEvent(orig, s.ID))
                Next
            End If
            Boundary()
            Redraw()
        End Sub

        ' A picture of the given shapes at dpi, with the resolution set so its size is the shapes' size.
        Private Function SelectionBitmap(sel As List(Of Shape), dpi As Integer) As Bitmap
            Dim r = sel(0).Bounds
            For Each s In sel : r = Rectangle.Union(r, s.Bounds) : Next
            r.Inflate(20, 20)
            Dim bm As New Bitmap(Math.Max(1, CInt(r.Width * dpi / 1440.0)), Math.Max(1, CInt(r.Height * dpi / 1440.0)))
            bm.SetResolution(dpi, dpi)
            Using g = Graphics.FromImage(bm)
                g.Clear(Color.White)
                g.ScaleTransform(CSng(dpi / 1440.0), CSng(dpi / 1440.0))
                g.TranslateTransform(-r.X, -r.Y)
                g.SmoothingMode = SmoothingMode.AntiAlias
                For Each s In sel : DrawShape(g, s, False) : Next
            End Using
            Return bm
        End Function
#End Region

#Region "Storage"
        Private Const FileTag = "PolarDrawStandIn/1"

        ' Writes the page and its view settings in the stand-in's own format.
        Public Sub Write(file As String, Optional format As Integer = 1)
            Dim o As Object() = {FileTag, m_page, ShowGrid, SnapToGrid, ShowGuidelines, ShowHorizontalRuler, ShowVerticalRuler, HorizontalGrid, VerticalGrid}
            IO.File.WriteAllBytes(file, IPDShape.Serialize(o))
        End Sub

        Public Sub Read(file As String)
            Dim o = TryCast(IPDShape.Deserialize(IO.File.ReadAllBytes(file)), Object())
            If o Is Nothing OrElse Not FileTag.Equals(o(0)) Then Throw New InvalidDataException("Not a PolarDraw stand-in file: " & file)
            m_restoring = True
            m_page.CopyFrom(CType(o(1), IPDPage))
            m_restoring = False
            ShowGrid = CBool(o(2)) : SnapToGrid = CBool(o(3)) : ShowGuidelines = CBool(o(4))
            ShowHorizontalRuler = CBool(o(5)) : ShowVerticalRuler = CBool(o(6))
            HorizontalGrid = CInt(o(7)) : VerticalGrid = CInt(o(8))
            m_undo.Clear() : m_redo.Clear() : m_modified = False : m_pendingMod = False
            Redraw()
        End Sub

        ' New shapes take the default font.
        Friend Sub InitShape(s As IPDShape)
            With s.m_text.m_font
                .m_name = DefaultFontName : .m_size = DefaultFontSize : .m_bold = DefaultFontBold : .m_italic = DefaultFontItalic
            End With
            If s.IsText Then s.m_textColor = CUInt(ColorTranslator.ToOle(DefaultFontColor))
        End Sub
#End Region

#Region "Style dialogs"
        Private Function Selected() As List(Of Shape)
            Return m_page.m_sel.ToList()
        End Function

        ' A colour dialog seeded with the custom colours; Nothing on cancel.
        Private Function PickColor(start As UInteger) As UInteger?
            Using d As New ColorDialog With {.FullOpen = True, .Color = Ole(start)}
                Try
                    d.CustomColors = CustomColors.Split(":"c).Select(Function(v) ColorTranslator.ToOle(Color.FromArgb(CInt(v)))).ToArray()
                Catch
                End Try
                If d.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
                CustomColors = String.Join(":", d.CustomColors.Select(Function(v) ColorTranslator.FromOle(v).ToArgb().ToString()))
                Return CUInt(ColorTranslator.ToOle(d.Color))
            End Using
        End Function

        Private Sub ApplyStyle(a As Action(Of Shape))
            Dim l = Selected()
            If l.Count = 0 Then Return
            BeginUndoStep()
            For Each s In l : StyleAll(s, a) : Next
            FinishUndoStep()
            Redraw()
        End Sub

        ' A dialog's style goes to the shape and to every shape inside it, whatever a group holds.
        Private Shared Sub StyleAll(s As Shape, a As Action(Of Shape))
            a(s)
            If s.m_kids IsNot Nothing Then s.m_kids.ForEach(Sub(k) StyleAll(k, a))
        End Sub

        Public Sub LineDlg()
            Dim l = Selected()
            If l.Count = 0 Then Return
            Dim c = PickColor(l(0).Line.Color)
            If c.HasValue Then ApplyStyle(Sub(s)
                                              s.HasLine = True
                                              s.Line.Color = c.Value
                                          End Sub)
        End Sub

        Public Sub PatternDlg()
            Dim l = Selected()
            If l.Count = 0 Then Return
            Dim c = PickColor(l(0).Fill.Color)
            If c.HasValue Then ApplyStyle(Sub(s)
                                              s.IsFilled = True
                                              s.Fill.Type = polFillType.polFillSolid
                                              s.Fill.Color = c.Value
                                          End Sub)
        End Sub

        Public Sub GradientDlg()
            Dim l = Selected()
            If l.Count = 0 Then Return
            Dim c1 = PickColor(l(0).Fill.Color)
            If Not c1.HasValue Then Return
            Dim c2 = PickColor(l(0).Fill.BackColor)
            If c2.HasValue Then ApplyStyle(Sub(s)
                                               s.IsFilled = True
                                               s.Fill.Type = polFillType.polGradientVert
                                               s.Fill.Color = c1.Value
                                               s.Fill.BackColor = c2.Value
                                           End Sub)
        End Sub

        Public Sub ShadowDlg()
            Dim l = Selected()
            If l.Count = 0 Then Return
            Dim c = PickColor(l(0).Shadow.Color)
            If c.HasValue Then ApplyStyle(Sub(s)
                                              s.HasShadow = True
                                              s.Shadow.Color = c.Value
                                          End Sub)
        End Sub

        Public Sub FontDlg()
            Dim l = Selected()
            If l.Count = 0 Then Return
            Dim f0 = l(0).Text.Font
            Using d As New FontDialog With {.ShowColor = True, .Color = Ole(l(0).Line.Color)}
                Try
                    d.Font = New System.Drawing.Font(f0.Name, f0.Size, CType(If(f0.Bold, 1, 0) Or If(f0.Italic, 2, 0), FontStyle))
                Catch
                End Try
                If d.ShowDialog(Me) <> DialogResult.OK Then Return
                Dim c = CUInt(ColorTranslator.ToOle(d.Color))
                ApplyStyle(Sub(s)
                               With s.Text.Font
                                   .Name = d.Font.Name : .Size = d.Font.SizeInPoints : .Bold = d.Font.Bold : .Italic = d.Font.Italic
                                   .Underline = d.Font.Underline : .Strikethrough = d.Font.Strikeout
                               End With
                               If s.IsText Then s.Line.Color = c
                           End Sub)
            End Using
        End Sub

#End Region

    End Class

#Region "Event arguments"
    Public Class _DPOLARDrawEvents_MouseUpEvent
        Public button, shift As Short, x, y As Integer
        Public Sub New(button As Short, shift As Short, x As Integer, y As Integer)
            Me.button = button : Me.shift = shift : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_MouseMoveEvent
        Public button, shift As Short, x, y As Integer
        Public Sub New(button As Short, shift As Short, x As Integer, y As Integer)
            Me.button = button : Me.shift = shift : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_KeyDownEvent
        Public keyCode, shift As Short
        Public Sub New(keyCode As Short, shift As Short)
            Me.keyCode = keyCode : Me.shift = shift
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_KeyUpEvent
        Public keyCode, shift As Short
        Public Sub New(keyCode As Short, shift As Short)
            Me.keyCode = keyCode : Me.shift = shift
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_RulerClickedEvent
        Public ruler, x, y As Integer
        Public Sub New(ruler As Integer, x As Integer, y As Integer)
            Me.ruler = ruler : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ShapeClickedEvent
        Public lShapeID As Integer, nButton, nMask As Short
        Public Sub New(lShapeID As Integer, nButton As Short, nMask As Short)
            Me.lShapeID = lShapeID : Me.nButton = nButton : Me.nMask = nMask
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ClientUndoEvent
        Public lUndoID As Integer
        Public Sub New(id As Integer)
            lUndoID = id
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ClientRedoEvent
        Public lUndoID As Integer
        Public Sub New(id As Integer)
            lUndoID = id
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ManagedObjectCopiedEvent
        Public lShapeID As Integer
        Public Sub New(id As Integer)
            lShapeID = id
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ManagedObjectDeletedEvent
        Public lShapeID As Integer
        Public Sub New(id As Integer)
            lShapeID = id
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ManagedObjectRestoredEvent
        Public lShapeID As Integer
        Public Sub New(id As Integer)
            lShapeID = id
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ManagedObjectPastedEvent
        Public lOrigShapeID, lNewShapeID As Integer
        Public Sub New(orig As Integer, nw As Integer)
            lOrigShapeID = orig : lNewShapeID = nw
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ClientDefinedShapeDraggedEvent
        Public l, t, r, b As Integer
        Public Sub New(l As Integer, t As Integer, r As Integer, b As Integer)
            Me.l = l : Me.t = t : Me.r = r : Me.b = b
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_BeforeShapeAddedEvent
        Public fProgramatically As Boolean, lShapeID As Integer
        Public Sub New(fProgramatically As Boolean, lShapeID As Integer)
            Me.fProgramatically = fProgramatically : Me.lShapeID = lShapeID
        End Sub
    End Class
    Public Class _DPOLARDrawEvents_ShapeAddedEvent
        Public lShapeID As Integer
        Public Sub New(id As Integer)
            lShapeID = id
        End Sub
    End Class
#End Region

End Namespace
