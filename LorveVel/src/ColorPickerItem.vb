' Wraps a ColorPicker in a SandBar toolbar item so it can sit on a toolbar. The constructor hands
' a new picker to the base class, reads it back through ContainedControl and configures it once: a
' 40-color custom palette laid out eight per row, the Office color set, and a fixed size. Clones
' are built by running the same constructor, so every copy starts from this configuration.
Imports TD.SandBar
Imports TalroVel.MiForms.Utilities


Public Class ColorPickerItem
    Inherits ControlContainerItem

    Public Sub New()
        ' MyBase.New must be the first statement, so the picker is created inline here and then
        ' retrieved on the next line instead of being held in a local first.
        MyBase.New(New ColorPicker())
        Dim CP As ColorPicker = CType(ContainedControl, ColorPicker)


        With (CP)
            .Text = ""
            .AutoSize = True
            .ColorSortOrder = ColorSortOrder.Lightness
            .ColorWellSize = New Size(16, 16)

            ' The bound 39 gives indices 0 through 39, which is 40 colors; with Columns = 8 below,
            ' they fill five rows of eight, and the blank lines group the array by those rows.
            Dim colors(39) As Color
            colors(0) = Color.FromArgb(255, 0, 0, 0) ' black
            colors(1) = Color.FromArgb(255, 153, 51, 0) ' brown
            colors(2) = Color.FromArgb(255, 51, 51, 0) ' olive green
            colors(3) = Color.FromArgb(255, 0, 51, 0) ' dark green
            colors(4) = Color.FromArgb(255, 0, 51, 102) ' dark teal
            colors(5) = Color.FromArgb(255, 0, 0, 128) ' dark blue
            colors(6) = Color.FromArgb(255, 51, 51, 153) ' indigo
            colors(7) = Color.FromArgb(255, 51, 51, 51) ' dark gray

            colors(8) = Color.FromArgb(255, 128, 0, 0) ' dark red
            colors(9) = Color.FromArgb(255, 255, 102, 0) ' orange
            colors(10) = Color.FromArgb(255, 128, 128, 0) ' dark yellow
            colors(11) = Color.FromArgb(255, 0, 128, 0) ' green
            colors(12) = Color.FromArgb(255, 0, 128, 128) ' teal
            colors(13) = Color.FromArgb(255, 0, 0, 255) ' blue
            colors(14) = Color.FromArgb(255, 102, 102, 153) ' blue-gray
            colors(15) = Color.FromArgb(255, 128, 128, 128) ' gray

            colors(16) = Color.FromArgb(255, 255, 0, 0) ' red
            colors(17) = Color.FromArgb(255, 255, 153, 0) ' light orange
            colors(18) = Color.FromArgb(255, 153, 204, 0) ' lime
            colors(19) = Color.FromArgb(255, 51, 153, 102) ' sea green
            colors(20) = Color.FromArgb(255, 51, 204, 204) ' aqua
            colors(21) = Color.FromArgb(255, 51, 102, 255) ' light blue
            colors(22) = Color.FromArgb(255, 128, 0, 128) ' violet
            colors(23) = Color.FromArgb(255, 153, 153, 153) ' light gray

            colors(24) = Color.FromArgb(255, 255, 0, 255) ' pink
            colors(25) = Color.FromArgb(255, 255, 204, 0) ' gold
            colors(26) = Color.FromArgb(255, 255, 255, 0) ' yellow
            colors(27) = Color.FromArgb(255, 0, 255, 0) ' bright green
            colors(28) = Color.FromArgb(255, 0, 255, 255) ' turquoise
            colors(29) = Color.FromArgb(255, 0, 204, 255) ' sky blue
            colors(30) = Color.FromArgb(255, 153, 51, 102) ' plum
            colors(31) = Color.FromArgb(255, 192, 192, 192) ' light gray

            colors(32) = Color.FromArgb(255, 255, 153, 204) ' rose
            colors(33) = Color.FromArgb(255, 255, 204, 153) ' tan
            colors(34) = Color.FromArgb(255, 255, 255, 153) ' light yellow
            colors(35) = Color.FromArgb(255, 204, 255, 204) ' light green
            colors(36) = Color.FromArgb(255, 204, 255, 255) ' light turquoise
            colors(37) = Color.FromArgb(255, 153, 204, 255) ' pale blue
            colors(38) = Color.FromArgb(255, 204, 153, 255) ' lavander
            colors(39) = Color.FromArgb(255, 255, 255, 255) ' white

            .CustomColors = colors
            .ColorSet = ColorSet.Office
            .Columns = 8
            .ShowMoreColors = True

            .ForeColor = Color.FromArgb(128, 128, 255)

            .Size = New Size(50, 24)

        End With
    End Sub 'New


    ''' <summary>
    ''' This returns a freshly built item rather than copying this one, so changes made to the
    ''' picker after construction, such as a chosen color, are not carried into the clone.
    ''' </summary>
    Protected Overrides Function CreateClonedItem() As ToolbarItemBase
        Return New ColorPickerItem()
    End Function


End Class
