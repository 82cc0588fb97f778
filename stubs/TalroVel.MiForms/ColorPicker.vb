' Stand-in for the outside library TalroVel.MiForms (Utilities.ColorPicker), which can't be had here.
Imports System.Drawing
Imports System.Windows.Forms

Namespace TalroVel.MiForms.Utilities

    Public Enum ColorSortOrder
        Lightness
    End Enum

    Public Enum ColorSet
        Office
    End Enum

    Public Class ColorChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Color As Color
        Public Sub New(c As Color)
            Color = c
        End Sub
    End Class

    ' Shows the current colour; a click drops down a grid of colour wells (the custom colours, or
    ' the colour set sorted as asked) and, if allowed, "More colors..." for the colour dialog,
    ' whose custom colours are kept.
    Public Class ColorPicker
        Inherits Control

        Public Event ColorChanged(sender As Object, e As ColorChangedEventArgs)

        Private _color As Color = Color.Black
        Public Property CustomColors As Color() = New Color() {}
        Public Property ColorDlgCustomColors As Integer() = New Integer() {}
        Public Property ColorSet As ColorSet = ColorSet.Office
        Public Property ColorSortOrder As ColorSortOrder = ColorSortOrder.Lightness
        Public Property ColorWellSize As New Size(16, 16)
        Public Property Columns As Integer = 8
        Public Property ShowMoreColors As Boolean

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                Invalidate()
            End Set
        End Property

        Private Function Wells() As Color()
            If CustomColors IsNot Nothing AndAlso CustomColors.Length > 0 Then Return CustomColors
            Dim names() As KnownColor = {KnownColor.Black, KnownColor.Maroon, KnownColor.Olive, KnownColor.Green, KnownColor.Teal, KnownColor.Navy, KnownColor.Purple, KnownColor.Gray,
                KnownColor.Silver, KnownColor.Red, KnownColor.Orange, KnownColor.Yellow, KnownColor.Lime, KnownColor.Aqua, KnownColor.Blue, KnownColor.Fuchsia,
                KnownColor.Brown, KnownColor.Gold, KnownColor.LightGreen, KnownColor.SkyBlue, KnownColor.Lavender, KnownColor.Pink, KnownColor.Beige, KnownColor.White}
            Dim list As New List(Of Color)
            For Each k As KnownColor In names
                list.Add(Color.FromKnownColor(k))
            Next
            list.Sort(Function(p, q) p.GetBrightness().CompareTo(q.GetBrightness()))
            Return list.ToArray()
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As New Rectangle(3, 3, Math.Max(1, Width - 16), Math.Max(1, Height - 7))
            Using b As New SolidBrush(_color)
                e.Graphics.FillRectangle(b, r)
            End Using
            e.Graphics.DrawRectangle(Pens.Gray, r)
            Dim x As Integer = Width - 10, y As Integer = Height \ 2 - 1
            e.Graphics.FillPolygon(Brushes.Black, New Point() {New Point(x, y), New Point(x + 6, y), New Point(x + 3, y + 3)})
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then ShowDropDown()
        End Sub

        Private Sub ShowDropDown()
            Dim colors() As Color = Wells()
            Dim cols As Integer = Math.Max(1, Columns), rows As Integer = (colors.Length + cols - 1) \ cols
            Dim cell As New Size(ColorWellSize.Width + 4, ColorWellSize.Height + 4)
            Dim grid As New Panel With {.Size = New Size(cols * cell.Width + 4, rows * cell.Height + 4 + If(ShowMoreColors, 26, 0))}
            Dim drop As New ToolStripDropDown With {.Padding = Padding.Empty}
            AddHandler grid.Paint, Sub(s, pe)
                                       For i As Integer = 0 To colors.Length - 1
                                           Dim r As New Rectangle(4 + (i Mod cols) * cell.Width, 4 + (i \ cols) * cell.Height, ColorWellSize.Width, ColorWellSize.Height)
                                           Using b As New SolidBrush(colors(i))
                                               pe.Graphics.FillRectangle(b, r)
                                           End Using
                                           pe.Graphics.DrawRectangle(If(colors(i).ToArgb() = _color.ToArgb(), Pens.Black, Pens.Gray), r)
                                       Next
                                   End Sub
            AddHandler grid.MouseClick, Sub(s, me2)
                                            Dim i As Integer = ((me2.Y - 4) \ cell.Height) * cols + (me2.X - 4) \ cell.Width
                                            If me2.X >= 4 AndAlso me2.Y >= 4 AndAlso (me2.X - 4) \ cell.Width < cols AndAlso i < colors.Length Then
                                                drop.Close()
                                                Choose(colors(i))
                                            End If
                                        End Sub
            If ShowMoreColors Then
                Dim more As New Button With {.Text = "More colors...", .Location = New Point(4, rows * cell.Height + 6), .Size = New Size(grid.Width - 8, 22)}
                AddHandler more.Click, Sub()
                                           drop.Close()
                                           Using dlg As New ColorDialog With {.Color = _color, .FullOpen = True, .CustomColors = ColorDlgCustomColors}
                                               If dlg.ShowDialog(Me) = DialogResult.OK Then
                                                   ColorDlgCustomColors = dlg.CustomColors
                                                   Choose(dlg.Color)
                                               End If
                                           End Using
                                       End Sub
                grid.Controls.Add(more)
            End If
            drop.Items.Add(New ToolStripControlHost(grid) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = grid.Size})
            drop.Show(Me, New Point(0, Height))
        End Sub

        Private Sub Choose(c As Color)
            Color = c
            RaiseEvent ColorChanged(Me, New ColorChangedEventArgs(c))
        End Sub
    End Class

End Namespace
