' Lists the shapes on the drawing control's active page and, when one is picked, shows it in the
' property grid and makes it the page's only selection. PDCtl must be set before the form loads,
' or nothing is listed. Shapes are walked with 1-based indices and matched back by ID, not by list
' position.
Imports POLARDRAW20Lib
Imports AxPOLARDRAW20Lib
Public Class FrmShapeLister

    ''' <summary>
    ''' Pairs a shape's ID with its name; ToString returns the name so the list box displays it.
    ''' </summary>
    Public Class ShapeWrapper
        Private _nShapeID As Integer
        Private _strName As String
        Public ReadOnly Property ShapeID() As Integer
            Get
                Return _nShapeID
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _strName
            End Get
        End Property
        Public Sub New(ByVal nShapeID As Integer, ByVal strName As String)
            _nShapeID = nShapeID
            _strName = strName
        End Sub

        Public Overrides Function ToString() As String
            Return _strName
        End Function
    End Class

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public PDCtl As AxPOLARDraw
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        If PDCtl Is Nothing Then Return

        ListBox1.BeginUpdate()

        ListBox1.Items.Clear()
        For nIndex As Integer = 1 To CType(PDCtl.ActivePage, IPDPage).Shapes.Count
            Dim oShape As Shape = CType(PDCtl.ActivePage, IPDPage).Shapes.Item(nIndex)
            With oShape
                ListBox1.Items.Add(New ShapeWrapper(.ID, .Name))
            End With
        Next

        ListBox1.EndUpdate()

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim oSW As ShapeWrapper = CType(ListBox1.SelectedItem, ShapeWrapper)

        Dim oShape As Shape = Nothing
        For nIndex As Integer = 1 To CType(PDCtl.ActivePage, IPDPage).Shapes.Count
            oShape = CType(PDCtl.ActivePage, IPDPage).Shapes.Item(nIndex)
            If (oShape.ID = oSW.ShapeID) Then Exit For
        Next

        ' If no ID matches, the loop leaves oShape on the last shape, so the ID is checked again;
        ' with no shapes it stays Nothing.
        If oShape IsNot Nothing AndAlso oShape.ID = oSW.ShapeID Then
            PropertyGrid1.SelectedObject = oShape
            ' Rendering is paused while the selection is cleared and rebuilt, then the page is
            ' redrawn once.
            PDCtl.EnableRendering = False
            CType(PDCtl.ActivePage, IPDPage).Selection.Clear()
            oShape.AddToSelection()
            PDCtl.EnableRendering = True
            PDCtl.Render()
        End If
    End Sub
End Class
