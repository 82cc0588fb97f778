' Stand-in for the PolarDraw 2.0 type library (POLARDRAW20Lib) and stdole, which can't be had here.
' The code names the same shape kinds in several families; each family maps onto one set of values.
Namespace POLARDRAW20Lib

    Public Enum polShapeType
        polRectangle = 1
        polRt = 1
        polShapeRectangle = 1
        pdpRectangle = 1
        pdsRectangle = 1
        pdShapeRectangle = 1
        polShapeTypeRectangle = 1
        polShapeArt = 1
        polText = 1 ' MFCheckboxGroup draws its boxes with it
        polRoundRect = 2
        polShapeRoundedRectangle = 2
        pdsRoundedRectangle = 2
        polShapeTypeRoundRectangle = 2
        polEllipse = 3
        polShapeEllipse = 3
        polShapeOval = 3
        pdpEllipse = 3
        pdsEllipse = 3
        polShapeTypeElipse = 3
        polLine = 4
        polShapeLine = 4
        polShapeTypeLine = 4
        polShapeFreeform = 5
        polCustomPoly = 5
        pdsPolyline = 5
        polShapeTypeFreeDraw = 5
        polTriangle = 6
        polPentagon = 7
        polHexagon = 8
        polOctagon = 9
        polStar = 10
        polShapeText = 136
        polTextOnly = 136
        polTextBlock = 136
        polShapeTypePlaintext = 136
        polShapeTextRectangle = 136
        polShapeTypeTextBox = 10300
        polGroup = 200
        polShapeTypeCTGHolder = 9999
    End Enum

    Public Enum polShapeTypes
        polRect = 1
        polButton = 2
        polOval = 3
        polLine = 4
        polFreeForm = 5
        polText = 136
    End Enum

    Public Enum SHAPETYPE
        polShapeGroupItem = 136
    End Enum

    Public Enum polMeasurementUnits
        polMeasurementUnitInches = 0
        polInches = 0
        polMeasurementUnitDecimalInches = 1
        polMeasurementUnitCentimeters = 2
        polCentimeters = 2
        polCM = 2
        polMeasurementUnitMillimeters = 3
        polMM = 3
        polMeasurementUnitPoints = 4
        polPoints = 4
        polMeasurementUnitPicas = 5
        polPicas = 5
        polMeasurementUnitTwips = 6
        polTwips = 6
        polMeasurementUnitPixels = 7
        polPixels = 7
        polMeasurementUnitHundredthsMillimeters = 8
    End Enum

    Public Enum polAppearance
        polAppearanceFlat = 0
        polAppearance3D = 1
    End Enum

    Public Enum polFitType
        polFitNone = 0
        polFitPage = 1
        polFitWidth = 2
        polFitHeight = 3
        polFitWindow = 4
    End Enum

    Public Enum polEditMode
        polEditModeNormal = 0
        polEditModeAdd = 1
        polEditModeRotating = 2
    End Enum

    Public Enum polZOrderCmd
        polBringToFront = 0
        polSendToBack = 1
        polZOrderSendToBack = 1
        polBringForwardOne = 2
        polSendBackwardOne = 3
    End Enum

    Public Enum polFillType
        polFillSolid = 0
        pdrFill = 0
        polFillPattern = 1
        polGradientHorz = 2
        polGradientVert = 3
        polFillTexture = 4
        polFillPicture = 5
    End Enum

    Public Enum polLineDash
        pldSolid = 0
        pldDash = 1
        pldDot = 2
        pldDashDot = 3
        pldDashDotDot = 4
    End Enum

    Public Enum polShadowType
        polShadowNone = 0
        polShadowDropBottomRight = 1
        polShadowEmbossed = 2
        polShadowRelief = 3
    End Enum

    ' Patterns and textures are drawn as hatch styles.
    Public Enum polPatterns
        polPatternNone = 0
        polPatternHorizontal = 1
        polPatternVertical = 2
        polPatternCross = 3
        polPatternForwardDiagonal = 4
        polPatternBackwardDiagonal = 5
        polPatternDiagonalCross = 6
    End Enum

    Public Enum polTextures
        polTextureNone = 0
        polTextureDots = 1
        polTextureWeave = 2
        polTextureBrick = 3
    End Enum

End Namespace

Namespace stdole
    ' A picture that holds a managed Image (the OLE IPicture can't be made here).
    <Serializable()>
    Public Class StdPicture
        ''' <summary>
        ''' The real stdole.StdPicture is an OLE picture object, and .NET code turns it into an
        ''' Image only through helpers such as AxHost.GetPictureFromIPicture. This stub instead
        ''' keeps a managed Image in a public field and converts to and from Image implicitly
        ''' through the two operators below.
        ''' </summary>
        Public Image As System.Drawing.Image
        Public Sub New()
        End Sub
        Public Sub New(img As System.Drawing.Image)
            Image = img
        End Sub
        Public Shared Widening Operator CType(img As System.Drawing.Image) As StdPicture
            Return New StdPicture(img)
        End Operator
        Public Shared Widening Operator CType(p As StdPicture) As System.Drawing.Image
            Return If(p Is Nothing, Nothing, p.Image)
        End Operator
    End Class
End Namespace
