' Declares the value containers and the scaled drawing geometry for this sheet's pipe diagram.
' OutputValues carries one sheet's text, image and placement, and its DxkitList maps integer keys
' to DxkitValue entries that each carry their own pipe info. DrawPointsTCC holds pens, a font,
' reducer bitmaps and many layout coordinates that start at base resolution. Its constructor
' multiplies every coordinate and tube width by one scaleDpi factor, so drawing code can use them
' directly as pixels. An instance therefore fits exactly one scale, and the caller must call
' Dispose when drawing is finished to release the pens, font and bitmaps it created.
Imports AcetUtility.TextUtil
Imports VALVIRIO.DocumentUtility
Imports VALVIRIO.ExcelUtility
Imports Utility = VALVIRIO.SystemDrawing.Model.Utility
Imports VALVIRIO.SystemDrawing.Model
Imports System.Drawing.Drawing2D
Imports DOC = VALVIRIO.SystemDrawing.Model.Document
Imports DOCU = VALVIRIO.DocumentUtility.Utility
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.ExcelUtility.Utility
Imports System.Drawing
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.My
Imports System.Drawing.Text


Partial Public Class ReportSheetOf_28
    Inherits ReportSheet
    ''' <summary>
    ''' OutputValues is a structure, so assigning it copies its fields. Reference-type members such
    ''' as DxkitList and AhuImg are still shared between the copies.
    ''' </summary>
    Public Structure OutputValues
        Public ModelName As String
        Public AHUName As String
        Public ImageName As String
        Public DrawingNumber As String
        Public DxType As GlobalModule.DxIFType
        Public Is3pipe As Boolean
        Public DrawPattern As GlobalModule.DxDrawPatterns
        Public TubeDiameter As String
        Public GasDiameter As String
        Public LiqDiameter As String
        ''' <summary>
        ''' DxkitValue is a structure, so reading an entry from this dictionary returns a copy. To
        ''' change a field you must write the modified value back under the same key, or the change
        ''' is lost.
        ''' </summary>
        Public DxkitList As Dictionary(Of Integer, DxkitValue)
        Public TCCPipes As TCCPipeInfo
        Public AhuImg As Image
        Public AhuImgSize As Size
        Public AhuImgPt As Point
    End Structure
    ''' <summary>
    ''' Holds the text values for one entry of OutputValues.DxkitList, plus the pipe info for that
    ''' entry.
    ''' </summary>
    Public Structure DxkitValue
        Public Title As String
        Public Size As String
        Public DxControl As String
        Public DxValve As String
        Public Elevation As String
        Public Name As String
        Public BranchName As String
        Public TCEUPipes As TCEUPipeInfo
        Public FsName As String
    End Structure
    ''' <summary>
    ''' Diameter and length are kept as strings, so any numeric use has to parse them first.
    ''' </summary>
    Public Structure PipeInfo
        Public Diameter As String
        Public Length As String
    End Structure
    ''' <summary>
    ''' Each member has an explicit value, in two ranges (1001–1004 and 1101–1105). A member's
    ''' number therefore stays fixed even if members are reordered or new ones are inserted. The
    ''' enum is Private, so only ReportSheetOf_28 can use it.
    ''' </summary>
    Private Enum Ckey
        System = 1001
        DxkitModel = 1002
        ImageStart = 1003
        ImageEnd = 1004
        Size = 1101
        DxControl = 1102
        DxValve = 1103
        Elevation = 1104
        Name = 1105
    End Enum
    Private Partial Class DrawPointsTCC
        Implements IDisposable

        ''' <summary>
        ''' Tube widths in base units. The constructor reads them to size the pens but never
        ''' rescales the fields themselves, so they stay at these values after construction.
        ''' </summary>
        Public GasTubeLSize As Single = 3.5F
        Public GasTubeSize As Single = 2.5F
        Public LiqTubeSize As Single = 2.5F
        ''' <summary>
        ''' These positions and sizes start at base resolution. The constructor overwrites each of
        ''' them with its scaled value, so after construction they hold pixels.
        ''' </summary>
        Public AhuTxtP As New Point(736, 144)
        Public AhuImgP As New Point(575, 27)
        Public AhuImgSize As New Size(212, 144)
        ''' <summary>
        ''' Base X of 525. At scaleDpi 1.5 the constructor computes 787.5, and CInt rounds half to
        ''' even, giving 788.
        ''' </summary>
        Public RedX As Integer = 525
        Public RedImgSize As New Size(20, 10)
        Public RedVertImgSize As New Size(10, 20)
        ''' <summary>
        ''' Text line step of 12 at base resolution. At scaleDpi 1.25 the constructor turns it into
        ''' 15.
        ''' </summary>
        Public TxtLineY As Integer = 12
        ''' <summary>
        ''' Field initializers run before this body, so every X, Y, width or length multiplied here
        ''' still holds its base value. The scaling is done only once per instance. CInt rounds half
        ''' to even: AhuImgP (575, 27) at 1.25 gives (718.75, 33.75), which becomes (719, 34). Any
        ''' new layout field needs its own scaling line here; without one it stays at base
        ''' resolution and is misplaced at every scale other than 1.
        ''' </summary>
        Public Sub New(ByVal doc As DOC, ByVal scaleDpi As Double)
            ' Pen widths stay Single and keep their fraction. GasTubeLSize 3.5 at scaleDpi 1.25
            ' gives a 4.375-pixel pen.
            GasTubeLPen = New Pen(Color.Black, CSng(Me.GasTubeLSize * scaleDpi))
            GasTubePen = New Pen(Color.Black, CSng(Me.GasTubeSize * scaleDpi))
            LiqTubePen = New Pen(Color.DarkGray, CSng(Me.LiqTubeSize * scaleDpi))
            ' The Peru pens use the same widths as the black and gray pens, so switching between
            ' the two sets changes only the color, never the line thickness.
            ZeroGasTubeLPen = New Pen(Color.Peru, CSng(Me.GasTubeLSize * scaleDpi))
            ZeroGasTubePen = New Pen(Color.Peru, CSng(Me.GasTubeSize * scaleDpi))
            ZeroLiqTubePen = New Pen(Color.Peru, CSng(Me.LiqTubeSize * scaleDpi))

            ' Point and Size are structures, but these are fields, so setting X or Y here changes
            ' the stored value in place.
            Me.AhuTxtP.X = CInt(Me.AhuTxtP.X * scaleDpi)
            Me.AhuTxtP.Y = CInt(Me.AhuTxtP.Y * scaleDpi)
            ' The font size is fixed at 14 points and is not multiplied by scaleDpi, unlike the
            ' positions. Dispose releases this font.
            Me.AhuTxtFont = New Font("Arial", 14, FontStyle.Bold)
            Me.AhuImgP.X = CInt(Me.AhuImgP.X * scaleDpi)
            Me.AhuImgP.Y = CInt(Me.AhuImgP.Y * scaleDpi)
            ' The image comes from the document's image manager, looked up by name. Dispose only
            ' clears this reference and never calls Dispose on the image.
            Me.AhuImg = doc.ImageManager.GetImage("ahuimage2021")
            Me.AhuImgSize.Width = CInt(Me.AhuImgSize.Width * scaleDpi)
            Me.AhuImgSize.Height = CInt(Me.AhuImgSize.Height * scaleDpi)
            Me.RedX = CInt(Me.RedX * scaleDpi)
            ' The reducer resource is read three times, and each result is oriented on its own.
            ' RotateFlip changes the bitmap in place: RedImg is turned 90 degrees, RedUpImg 180
            ' degrees, and RedDwImg keeps its stored orientation.
            Me.RedImg = My.Resources.Reducer
            Me.RedImg.RotateFlip(RotateFlipType.Rotate90FlipNone)
            ' Only the target sizes are scaled here; the bitmaps keep their own pixel dimensions.
            Me.RedImgSize.Width = CInt(Me.RedImgSize.Width * scaleDpi)
            Me.RedImgSize.Height = CInt(Me.RedImgSize.Height * scaleDpi)
            Me.RedUpImg = My.Resources.Reducer
            Me.RedUpImg.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Me.RedDwImg = My.Resources.Reducer
            Me.RedVertImgSize.Width = CInt(Me.RedVertImgSize.Width * scaleDpi)
            Me.RedVertImgSize.Height = CInt(Me.RedVertImgSize.Height * scaleDpi)
            Me.TxtLineY = CInt(Me.TxtLineY * scaleDpi)
            Me.GasInfoP.X = CInt(Me.GasInfoP.X * scaleDpi)
            Me.GasInfoP.Y = CInt(Me.GasInfoP.Y * scaleDpi)
            Me.GasStartP.X = CInt(Me.GasStartP.X * scaleDpi)
            Me.GasStartP.Y = CInt(Me.GasStartP.Y * scaleDpi)
            Me.GasToAhuP.X = CInt(Me.GasToAhuP.X * scaleDpi)
            Me.GasToAhuP.Y = CInt(Me.GasToAhuP.Y * scaleDpi)
            Me.GasFrAhuP.X = CInt(Me.GasFrAhuP.X * scaleDpi)
            Me.GasFrAhuP.Y = CInt(Me.GasFrAhuP.Y * scaleDpi)
            Me.GasToDxkP.X = CInt(Me.GasToDxkP.X * scaleDpi)
            Me.GasToDxkP.Y = CInt(Me.GasToDxkP.Y * scaleDpi)
            Me.GasInfoToDxkP.X = CInt(Me.GasInfoToDxkP.X * scaleDpi)
            Me.GasInfoToDxkP.Y = CInt(Me.GasInfoToDxkP.Y * scaleDpi)
            Me.LiqInfoP.X = CInt(Me.LiqInfoP.X * scaleDpi)
            Me.LiqInfoP.Y = CInt(Me.LiqInfoP.Y * scaleDpi)
            Me.LiqStartP.X = CInt(Me.LiqStartP.X * scaleDpi)
            Me.LiqStartP.Y = CInt(Me.LiqStartP.Y * scaleDpi)
            Me.LiqToDxkP.X = CInt(Me.LiqToDxkP.X * scaleDpi)
            Me.LiqToDxkP.Y = CInt(Me.LiqToDxkP.Y * scaleDpi)
            ' Single-coordinate members such as this X value, and the offsets below, are scaled
            ' the same way as the points.
            Me.LiqBrX = CInt(Me.LiqBrX * scaleDpi)
            Me.LiqBrTxtP.X = CInt(Me.LiqBrTxtP.X * scaleDpi)
            Me.LiqBrTxtP.Y = CInt(Me.LiqBrTxtP.Y * scaleDpi)
            Me.LiqInfoToDxP.X = CInt(Me.LiqInfoToDxP.X * scaleDpi)
            Me.LiqInfoToDxP.Y = CInt(Me.LiqInfoToDxP.Y * scaleDpi)
            Me.Pt1_GasInfoToDxkP.X = CInt(Me.Pt1_GasInfoToDxkP.X * scaleDpi)
            Me.Pt1_GasInfoToDxkP.Y = CInt(Me.Pt1_GasInfoToDxkP.Y * scaleDpi)
            Me.Pt2_GasBrToDxkX = CInt(Me.Pt2_GasBrToDxkX * scaleDpi)
            Me.Pt2_GasBrTxtToDxkXP.X = CInt(Me.Pt2_GasBrTxtToDxkXP.X * scaleDpi)
            Me.Pt2_GasBrTxtToDxkXP.Y = CInt(Me.Pt2_GasBrTxtToDxkXP.Y * scaleDpi)
            Me.Pt2_GasInfoFrAhuP.X = CInt(Me.Pt2_GasInfoFrAhuP.X * scaleDpi)
            Me.Pt2_GasInfoFrAhuP.Y = CInt(Me.Pt2_GasInfoFrAhuP.Y * scaleDpi)
            Me.GasBrToAhuX = CInt(Me.GasBrToAhuX * scaleDpi)
            Me.GasBrTxtToAhuP.X = CInt(Me.GasBrTxtToAhuP.X * scaleDpi)
            Me.GasBrTxtToAhuP.Y = CInt(Me.GasBrTxtToAhuP.Y * scaleDpi)
            Me.GasDownX = CInt(Me.GasDownX * scaleDpi)
            Me.GasStartOffsetY = CInt(Me.GasStartOffsetY * scaleDpi)
            Me.GasOffsetY = CInt(Me.GasOffsetY * scaleDpi)
            Me.LiqStartOffsetY = CInt(Me.LiqStartOffsetY * scaleDpi)
            Me.Pt3_GasInfoToAhu1P.X = CInt(Me.Pt3_GasInfoToAhu1P.X * scaleDpi)
            Me.Pt3_GasInfoToAhu1P.Y = CInt(Me.Pt3_GasInfoToAhu1P.Y * scaleDpi)
            Me.Pt3_GasInfoToAhu2P.X = CInt(Me.Pt3_GasInfoToAhu2P.X * scaleDpi)
            Me.Pt3_GasInfoToAhu2P.Y = CInt(Me.Pt3_GasInfoToAhu2P.Y * scaleDpi)
            Me.Pt4_GasInfoToAhu1P.X = CInt(Me.Pt4_GasInfoToAhu1P.X * scaleDpi)
            Me.Pt4_GasInfoToAhu1P.Y = CInt(Me.Pt4_GasInfoToAhu1P.Y * scaleDpi)
            Me.Pt4_GasInfoBrToBrP.X = CInt(Me.Pt4_GasInfoBrToBrP.X * scaleDpi)
            Me.Pt4_GasInfoBrToBrP.Y = CInt(Me.Pt4_GasInfoBrToBrP.Y * scaleDpi)
            Me.Pt4_GasInfoToAhu2P.X = CInt(Me.Pt4_GasInfoToAhu2P.X * scaleDpi)
            Me.Pt4_GasInfoToAhu2P.Y = CInt(Me.Pt4_GasInfoToAhu2P.Y * scaleDpi)
            Me.Pt4_GasInfoToAhu3P.X = CInt(Me.Pt4_GasInfoToAhu3P.X * scaleDpi)
            Me.Pt4_GasInfoToAhu3P.Y = CInt(Me.Pt4_GasInfoToAhu3P.Y * scaleDpi)
            Me.Pt4_LiqInfoBrP.X = CInt(Me.Pt4_LiqInfoBrP.X * scaleDpi)
            Me.Pt4_LiqInfoBrP.Y = CInt(Me.Pt4_LiqInfoBrP.Y * scaleDpi)
            Me.V4TCTC_BrTopTxtOffset.X = CInt(Me.V4TCTC_BrTopTxtOffset.X * scaleDpi)
            Me.V4TCTC_BrTopTxtOffset.Y = CInt(Me.V4TCTC_BrTopTxtOffset.Y * scaleDpi)
            Me.V4TCTC_BrBtmTxtOffset.X = CInt(Me.V4TCTC_BrBtmTxtOffset.X * scaleDpi)
            Me.V4TCTC_BrBtmTxtOffset.Y = CInt(Me.V4TCTC_BrBtmTxtOffset.Y * scaleDpi)
            Me.V4TCTC_GasInfoToAhu1P.X = CInt(Me.V4TCTC_GasInfoToAhu1P.X * scaleDpi)
            Me.V4TCTC_GasInfoToAhu1P.Y = CInt(Me.V4TCTC_GasInfoToAhu1P.Y * scaleDpi)
            Me.V4TCTC_GasInfoToAhu2P.X = CInt(Me.V4TCTC_GasInfoToAhu2P.X * scaleDpi)
            Me.V4TCTC_GasInfoToAhu2P.Y = CInt(Me.V4TCTC_GasInfoToAhu2P.Y * scaleDpi)
            Me.V4TCTC_GasInfoToAhu3P.X = CInt(Me.V4TCTC_GasInfoToAhu3P.X * scaleDpi)
            Me.V4TCTC_GasInfoToAhu3P.Y = CInt(Me.V4TCTC_GasInfoToAhu3P.Y * scaleDpi)
            Me.V4TCTC_GasInfoToAhu4P.X = CInt(Me.V4TCTC_GasInfoToAhu4P.X * scaleDpi)
            Me.V4TCTC_GasInfoToAhu4P.Y = CInt(Me.V4TCTC_GasInfoToAhu4P.Y * scaleDpi)
            Me.V4TCTC_GasInfoBr1ToBr2P.X = CInt(Me.V4TCTC_GasInfoBr1ToBr2P.X * scaleDpi)
            Me.V4TCTC_GasInfoBr1ToBr2P.Y = CInt(Me.V4TCTC_GasInfoBr1ToBr2P.Y * scaleDpi)
            Me.V4TCTC_GasInfoBr2ToBr3P.X = CInt(Me.V4TCTC_GasInfoBr2ToBr3P.X * scaleDpi)
            Me.V4TCTC_GasInfoBr2ToBr3P.Y = CInt(Me.V4TCTC_GasInfoBr2ToBr3P.Y * scaleDpi)
            Me.V4TCTC_GasBrToAhuX = CInt(Me.V4TCTC_GasBrToAhuX * scaleDpi)
            Me.V4TCTC_GasDownX = CInt(Me.V4TCTC_GasDownX * scaleDpi)
            Me.V4TCTC_GasOffsetY = CInt(Me.V4TCTC_GasOffsetY * scaleDpi)
            Me.V4TCTC_LiqRedXOffset = CInt(Me.V4TCTC_LiqRedXOffset * scaleDpi)
            Me.V4TCTC_LiqStartP.X = CInt(Me.V4TCTC_LiqStartP.X * scaleDpi)
            Me.V4TCTC_LiqStartP.Y = CInt(Me.V4TCTC_LiqStartP.Y * scaleDpi)
            Me.V4TCTC_LiqInfoP.X = CInt(Me.V4TCTC_LiqInfoP.X * scaleDpi)
            Me.V4TCTC_LiqInfoP.Y = CInt(Me.V4TCTC_LiqInfoP.Y * scaleDpi)
            Me.V4TCTC_LiqInfoToBrP.X = CInt(Me.V4TCTC_LiqInfoToBrP.X * scaleDpi)
            Me.V4TCTC_LiqInfoToBrP.Y = CInt(Me.V4TCTC_LiqInfoToBrP.Y * scaleDpi)
            Me.V4TCTC_LiqInfoToDxkP.X = CInt(Me.V4TCTC_LiqInfoToDxkP.X * scaleDpi)
            Me.V4TCTC_LiqInfoToDxkP.Y = CInt(Me.V4TCTC_LiqInfoToDxkP.Y * scaleDpi)
            Me.V4TCTC_LiqInfoToAhuP.X = CInt(Me.V4TCTC_LiqInfoToAhuP.X * scaleDpi)
            Me.V4TCTC_LiqInfoToAhuP.Y = CInt(Me.V4TCTC_LiqInfoToAhuP.Y * scaleDpi)
            Me.V4TCTC_LiqToDxkP.X = CInt(Me.V4TCTC_LiqToDxkP.X * scaleDpi)
            Me.V4TCTC_LiqToDxkP.Y = CInt(Me.V4TCTC_LiqToDxkP.Y * scaleDpi)
            Me.V4TCTC_LiqBrX = CInt(Me.V4TCTC_LiqBrX * scaleDpi)
            Me.V4TCTC_LiqBr3Offset.X = CInt(Me.V4TCTC_LiqBr3Offset.X * scaleDpi)
            Me.V4TCTC_LiqBr3Offset.Y = CInt(Me.V4TCTC_LiqBr3Offset.Y * scaleDpi)
            Me.V4TCTC_LiqBrTxtP.X = CInt(Me.V4TCTC_LiqBrTxtP.X * scaleDpi)
            Me.V4TCTC_LiqBrTxtP.Y = CInt(Me.V4TCTC_LiqBrTxtP.Y * scaleDpi)
            Me.V4TCTC_LiqElboP.X = CInt(Me.V4TCTC_LiqElboP.X * scaleDpi)
            Me.V4TCTC_LiqElboP.Y = CInt(Me.V4TCTC_LiqElboP.Y * scaleDpi)
            Me.V4TCTC_LiqBr2To3ElboX = CInt(Me.V4TCTC_LiqBr2To3ElboX * scaleDpi)

            ' The TCTC6_ group follows the same rule: single values, points and sizes are each
            ' multiplied by scaleDpi and rounded with CInt.
            Me.TCTC6_StartP.X = CInt(Me.TCTC6_StartP.X * scaleDpi)
            Me.TCTC6_StartP.Y = CInt(Me.TCTC6_StartP.Y * scaleDpi)
            Me.TCTC6_InfoP.X = CInt(Me.TCTC6_InfoP.X * scaleDpi)
            Me.TCTC6_InfoP.Y = CInt(Me.TCTC6_InfoP.Y * scaleDpi)
            Me.TCTC6_FirstTubeLen = CInt(Me.TCTC6_FirstTubeLen * scaleDpi)
            Me.TCTC6_LiqOffsetY = CInt(Me.TCTC6_LiqOffsetY * scaleDpi)
            ' Each array element is replaced by a new Point with both coordinates scaled. The loop
            ' bound comes from the array length, so an empty array is simply skipped.
            For i As Integer = 0 To Me.TCTC6_BrPs.Length - 1
                Me.TCTC6_BrPs(i) = New Point(CInt(Me.TCTC6_BrPs(i).X * scaleDpi), CInt(Me.TCTC6_BrPs(i).Y * scaleDpi))
            Next
            Me.TCTC6_BrTopTxtOffsetY = CInt(Me.TCTC6_BrTopTxtOffsetY * scaleDpi)
            Me.TCTC6_GasInfoToAhuP.X = CInt(Me.TCTC6_GasInfoToAhuP.X * scaleDpi)
            Me.TCTC6_GasInfoToAhuP.Y = CInt(Me.TCTC6_GasInfoToAhuP.Y * scaleDpi)
            Me.TCTC6_GasInfoOffsetY = CInt(Me.TCTC6_GasInfoOffsetY * scaleDpi)
            ' Integer arrays are scaled element by element in place, with the same rounding as the
            ' single fields.
            For i As Integer = 0 To Me.TCTC6_GasBrToBrElboXs.Length - 1
                Me.TCTC6_GasBrToBrElboXs(i) = CInt(Me.TCTC6_GasBrToBrElboXs(i) * scaleDpi)
            Next
            ' The Point arrays for gas and liquid branch labels are rebuilt the same way as
            ' TCTC6_BrPs.
            For i As Integer = 0 To Me.TCTC6_GasInfoBrToBrPs.Length - 1
                Me.TCTC6_GasInfoBrToBrPs(i) = New Point(CInt(Me.TCTC6_GasInfoBrToBrPs(i).X * scaleDpi), CInt(Me.TCTC6_GasInfoBrToBrPs(i).Y * scaleDpi))
            Next
            Me.TCTC6_LiqInfoDxToAhuP.X = CInt(Me.TCTC6_LiqInfoDxToAhuP.X * scaleDpi)
            Me.TCTC6_LiqInfoDxToAhuP.Y = CInt(Me.TCTC6_LiqInfoDxToAhuP.Y * scaleDpi)
            Me.TCTC6_LiqInfoToDxP.X = CInt(Me.TCTC6_LiqInfoToDxP.X * scaleDpi)
            Me.TCTC6_LiqInfoToDxP.Y = CInt(Me.TCTC6_LiqInfoToDxP.Y * scaleDpi)
            For i As Integer = 0 To Me.TCTC6_LiqBrToBrElboXs.Length - 1
                Me.TCTC6_LiqBrToBrElboXs(i) = CInt(Me.TCTC6_LiqBrToBrElboXs(i) * scaleDpi)
            Next
            For i As Integer = 0 To Me.TCTC6_LiqInfoBrToBrPs.Length - 1
                Me.TCTC6_LiqInfoBrToBrPs(i) = New Point(CInt(Me.TCTC6_LiqInfoBrToBrPs(i).X * scaleDpi), CInt(Me.TCTC6_LiqInfoBrToBrPs(i).Y * scaleDpi))
            Next
            Me.TCTC6_AHUDmP.X = CInt(Me.TCTC6_AHUDmP.X * scaleDpi)
            Me.TCTC6_AHUDmP.Y = CInt(Me.TCTC6_AHUDmP.Y * scaleDpi)
            Me.TCTC6_AHUDmS.Width = CInt(Me.TCTC6_AHUDmS.Width * scaleDpi)
            Me.TCTC6_AHUDmS.Height = CInt(Me.TCTC6_AHUDmS.Height * scaleDpi)
            Me.TCTC6_AHUPipeLen = CInt(Me.TCTC6_AHUPipeLen * scaleDpi)
            Me.TCTC6_DxKitTxtP.X = CInt(Me.TCTC6_DxKitTxtP.X * scaleDpi)
            Me.TCTC6_DxKitTxtP.Y = CInt(Me.TCTC6_DxKitTxtP.Y * scaleDpi)
            Me.TCTC6_AHUGasPipeOffsetX = CInt(Me.TCTC6_AHUGasPipeOffsetX * scaleDpi)
            Me.TCTC6_AHULiqPipeOffsetX = CInt(Me.TCTC6_AHULiqPipeOffsetX * scaleDpi)
            Me.TCTC6_DxLiqPipeOffsetX = CInt(Me.TCTC6_DxLiqPipeOffsetX * scaleDpi)

        End Sub

        ''' <summary>
        ''' The pens are disposed without a check because the constructor always creates all six.
        ''' The font and the three reducer bitmaps are checked and set to Nothing, so a later call
        ''' skips them.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.GasTubeLPen.Dispose()
            Me.GasTubePen.Dispose()
            Me.LiqTubePen.Dispose()
            Me.ZeroGasTubeLPen.Dispose()
            Me.ZeroGasTubePen.Dispose()
            Me.ZeroLiqTubePen.Dispose()
            If Me.AhuTxtFont IsNot Nothing Then
                Me.AhuTxtFont.Dispose()
                Me.AhuTxtFont = Nothing
            End If
            ' AhuImg is only released by reference; this instance does not dispose it.
            If Me.AhuImg IsNot Nothing Then
                Me.AhuImg = Nothing
            End If
            ' The reducer bitmaps were created by this instance and rotated in place, so they are
            ' disposed here.
            If Me.RedImg IsNot Nothing Then
                Me.RedImg.Dispose()
                Me.RedImg = Nothing
            End If
            If Me.RedUpImg IsNot Nothing Then
                Me.RedUpImg.Dispose()
                Me.RedUpImg = Nothing
            End If
            If Me.RedDwImg IsNot Nothing Then
                Me.RedDwImg.Dispose()
                Me.RedDwImg = Nothing
            End If
        End Sub
    End Class
End Class
