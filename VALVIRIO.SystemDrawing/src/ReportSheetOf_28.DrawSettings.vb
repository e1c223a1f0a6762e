Option Strict Off
Option Explicit On
Imports VALVIRIO.SystemDrawing.Model
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class ReportSheetOf_28
    Inherits ReportSheet

#Region "    描繪設定用 - Class:DrawSettings"
    ''' <summary>描繪設定</summary>
    Private Class DrawSettings
        Implements IDisposable
        ''' <summary>
        ''' Field initializers run before this body, so every default below is in unscaled units and
        ''' each instance scales its own copy exactly once. CInt rounds halves to even: with
        ''' scaleDpi 1.5, ImgWidth 800 becomes 1200, and TitleY 15 gives 22.5, which becomes 22. A
        ''' product outside the Integer range throws OverflowException.
        ''' </summary>
        Public Sub New(doc As Document, scaleDpi As Double)
            ImgWidth = CInt(ImgWidth * scaleDpi)
            ImgHeight = CInt(ImgHeight * scaleDpi)

            TitleX = CInt(TitleX * scaleDpi)
            TitleY = CInt(TitleY * scaleDpi)

            DxKitTxtX = CInt(DxKitTxtX * scaleDpi)
            DxKitTxtY = CInt(DxKitTxtY * scaleDpi)

            DxKitImgX = CInt(DxKitImgX * scaleDpi)
            DxKitImgY = CInt(DxKitImgY * scaleDpi)
            DxKitImgWidth = CInt(DxKitImgWidth * scaleDpi)
            DxKitImgHeight = CInt(DxKitImgHeight * scaleDpi)
            DxKitOffsetX = CInt(DxKitOffsetX * scaleDpi)

            ' Dispose only clears these two references and never disposes the images; both come
            ' from doc.ImageManager.
            BrRImg = doc.ImageManager.GetImage("tc_branch_Right")
            BrLImg = doc.ImageManager.GetImage("tc_branch_left")
            BrWidth = CInt(BrWidth * scaleDpi)
            BrHeight = CInt(BrHeight * scaleDpi)
            BrOffsetY = CInt(BrOffsetY * scaleDpi)

            ' Both are always created here, and Dispose relies on that when it calls them without
            ' a null check.
            TCEU = New DrawPointsTCEU(scaleDpi)
            TCC = New DrawPointsTCC(doc, scaleDpi)

            ' Not multiplied by scaleDpi: this Font constructor takes the size in points, and GDI+
            ' converts points to device pixels from the resolution of the Graphics it draws on.
            DefaultFont = New Font("Arial", 8)
            StringFar = New StringFormat()
            StringFar.Alignment = StringAlignment.Far
            StringCenter = New StringFormat()
            StringCenter.Alignment = StringAlignment.Center
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Me.BrRImg IsNot Nothing Then
                Me.BrRImg = Nothing
            End If
            If Me.BrLImg IsNot Nothing Then
                Me.BrLImg = Nothing
            End If
            TCEU.Dispose()
            TCC.Dispose()
            If Me.DefaultFont IsNot Nothing Then
                Me.DefaultFont.Dispose()
                Me.DefaultFont = Nothing
            End If
            If StringFar IsNot Nothing Then
                StringFar.Dispose()
                StringFar = Nothing
            End If
            If StringCenter IsNot Nothing Then
                StringCenter.Dispose()
                StringCenter = Nothing
            End If
        End Sub

        Public ImgWidth As Integer = 800            'Image width
        Public ImgHeight As Integer = 375           'Image height

        Public TitleX As Integer = 0                    'Drawing title point x
        Public TitleY As Integer = 15                   'Drawing title point y

        Public DxKitTxtX As Integer = 118             'DX kit text point x
        Public DxKitTxtY As Integer = 262             'DX kit text point y

        Public DxKitImgX As Integer = 122             'DX kit image point x
        Public DxKitImgY As Integer = 275             'DX kit image point y
        Public DxKitImgWidth As Integer = 74          'DX kit image width
        Public DxKitImgHeight As Integer = 100        'DX kit image height
        Public DxKitOffsetX As Integer = 114

        Public BrRImg As Image                  'Branch(right) image
        Public BrLImg As Image                  'Branch(left) image
        Public BrWidth As Integer = 20          'Branch width
        Public BrHeight As Integer = 29         'Branch height
        Public BrOffsetY As Integer = 5         'Text offset y

        Public TCEU As DrawPointsTCEU    'TCEU Points
        Public TCC As DrawPointsTCC      'TCC Points

        Public DefaultFont As Font   'Default font
        Public StringFar As StringFormat
        Public StringCenter As StringFormat
    End Class
#End Region

#Region "    描繪設定用 - Class:DrawPointsTCEU_AHU"
    ''' <summary>描繪設定:TCEU</summary>
    Private Class DrawPointsTCEU
        Implements IDisposable
        ''' <summary>
        ''' Only the pen widths are scaled here; GasTubeSize, LiqTubeSize and DisTubeSize keep their
        ''' unscaled values afterwards. With scaleDpi 2 the gas pen is 7 wide, the liquid pen 5 and
        ''' the discharge pen 3.
        ''' </summary>
        Public Sub New(scaleDpi As Double)
            GasTubePen = New Pen(Color.Black, CSng(GasTubeSize * scaleDpi))
            LiqTubePen = New Pen(Color.DarkGray, CSng(LiqTubeSize * scaleDpi))
            DisTubePen = New Pen(Color.DarkGray, CSng(DisTubeSize * scaleDpi))
            ' Same width as the gas pen; only the color differs.
            ZeroGasTubePen = New Pen(Color.Peru, CSng(GasTubeSize * scaleDpi))

            ' Coordinates round with CInt as in DrawSettings: with scaleDpi 1.25, GasTubeStrtY 63
            ' gives 78.75, which becomes 79.
            GasTubeStrtX = CInt(GasTubeStrtX * scaleDpi)
            GasTubeStrtY = CInt(GasTubeStrtY * scaleDpi)
            GasTubeEndX = CInt(GasTubeEndX * scaleDpi)

            LiqTubeStrtX = CInt(LiqTubeStrtX * scaleDpi)
            LiqTubeStrtY = CInt(LiqTubeStrtY * scaleDpi)
            LiqTubeEndX = CInt(LiqTubeEndX * scaleDpi)

            DisTubeStrtX = CInt(DisTubeStrtX * scaleDpi)
            DisTubeStrtY = CInt(DisTubeStrtY * scaleDpi)
            DisTubeEndX = CInt(DisTubeEndX * scaleDpi)

            TubeUprTxt1X = CInt(TubeUprTxt1X * scaleDpi)
            TubeUprTxt1Y = CInt(TubeUprTxt1Y * scaleDpi)
            TubeUprTxt2X = CInt(TubeUprTxt2X * scaleDpi)
            TubeUprTxt2Y = CInt(TubeUprTxt2Y * scaleDpi)

            TubeMdlTxt1X = CInt(TubeMdlTxt1X * scaleDpi)
            TubeMdlTxt1Y = CInt(TubeMdlTxt1Y * scaleDpi)
            TubeMdlTxt2X = CInt(TubeMdlTxt2X * scaleDpi)
            TubeMdlTxt2Y = CInt(TubeMdlTxt2Y * scaleDpi)

            TubeBtmTxt1X = CInt(TubeBtmTxt1X * scaleDpi)
            TubeBtmTxt1Y = CInt(TubeBtmTxt1Y * scaleDpi)
            TubeBtmTxt2X = CInt(TubeBtmTxt2X * scaleDpi)
            TubeBtmTxt2Y = CInt(TubeBtmTxt2Y * scaleDpi)

            GasTubeBrX = CInt(GasTubeBrX * scaleDpi)
            GasTubeBrY = CInt(GasTubeBrY * scaleDpi)

            BrTxtX = CInt(BrTxtX * scaleDpi)
            BrTxtY = CInt(BrTxtY * scaleDpi)

            LiqTubeBrX = CInt(LiqTubeBrX * scaleDpi)
            LiqTubeBrY = CInt(LiqTubeBrY * scaleDpi)

            DisTubeBrX = CInt(DisTubeBrX * scaleDpi)
            DisTubeBrY = CInt(DisTubeBrY * scaleDpi)

            FSunitImgX = CInt(FSunitImgX * scaleDpi)
            FSunitImgY = CInt(FSunitImgY * scaleDpi)
            FSunitImgWidth = CInt(FSunitImgWidth * scaleDpi)
            FSunitImgHeight = CInt(FSunitImgHeight * scaleDpi)
        End Sub

        ''' <summary>
        ''' No null checks; the constructor always creates all four pens.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            GasTubePen.Dispose()
            LiqTubePen.Dispose()
            DisTubePen.Dispose()
            ZeroGasTubePen.Dispose()
        End Sub

        Public GasTubePen As Pen            'Pen
        Public LiqTubePen As Pen            'Pen
        Public DisTubePen As Pen            'Pen
        Public ZeroGasTubePen As Pen        'Pen
        ''' <summary>
        ''' Unscaled widths. The scaled widths exist only inside the pens.
        ''' </summary>
        Public GasTubeSize As Single = 3.5      'Gas tube size
        Public LiqTubeSize As Single = 2.5      'Liquid tube size
        Public DisTubeSize As Single = 1.5      'Discharge tube size

        Public GasTubeStrtX As Integer = 5                      'Gas tube start point x
        Public GasTubeStrtY As Integer = 63                     'Gas Tube start point y
        Public GasTubeEndX As Integer = 147                     'Gas tube end point x
        ''' <summary>
        ''' Initializers run in declaration order, so this copies the unscaled 5 from GasTubeStrtX.
        ''' The constructor then scales both by the same factor, which keeps them equal. Changing
        ''' the GasTubeStrtX default moves this value too, but assigning GasTubeStrtX after
        ''' construction does not.
        ''' </summary>
        Public LiqTubeStrtX As Integer = GasTubeStrtX           'Liquid tube start point x
        Public LiqTubeStrtY As Integer = 97                     'Liquid Tube start point y
        Public LiqTubeEndX As Integer = 168                     'Liquid tube end point x
        ''' <summary>
        ''' Same copy rule as LiqTubeStrtX.
        ''' </summary>
        Public DisTubeStrtX As Integer = GasTubeStrtX           'Discharge tube start point x
        Public DisTubeStrtY As Integer = 130                    'Discharge Tube start point y
        Public DisTubeEndX As Integer = 158                     'Discharge tube end point x

        Public TubeUprTxt1X As Integer = 98            'Upper tube text(1 line) point x
        Public TubeUprTxt1Y As Integer = 38            'Upper tube text(1 line) point y
        Public TubeUprTxt2X As Integer = 90            'Upper tube text(2 lines) point x
        Public TubeUprTxt2Y As Integer = 50            'Upper tube text(2 lines) point y

        Public TubeMdlTxt1X As Integer = 140            'Middle tube text(1 line) point x
        Public TubeMdlTxt1Y As Integer = 155            'Middle tube text(1 line) point y
        Public TubeMdlTxt2X As Integer = 132            'Middle tube text(2 lines) point x
        Public TubeMdlTxt2Y As Integer = 167            'Middle tube text(2 lines) point y

        Public TubeBtmTxt1X As Integer = 140            'Lower tube text(1 line) point x
        Public TubeBtmTxt1Y As Integer = 225            'Lower tube text(1 line) point y
        Public TubeBtmTxt2X As Integer = 132            'Lower tube text(2 lines) point x
        Public TubeBtmTxt2Y As Integer = 237            'Lower tube text(2 lines) point y

        Public GasTubeBrX As Integer = 98        'Gas tube branch point x
        Public GasTubeBrY As Integer = 49        'Gas tube branch point y
        Public BrTxtX As Integer = 73            'Branch text point x
        Public BrTxtY As Integer = 74            'Branch text point y
        ''' <summary>
        ''' Copies the unscaled 98 from GasTubeBrX at initialization. Both are scaled alike in the
        ''' constructor, so the three branch points share one x.
        ''' </summary>
        Public LiqTubeBrX As Integer = GasTubeBrX   'Liquid tube branch point x
        Public LiqTubeBrY As Integer = 83        'Liquid tube branch point y
        ''' <summary>
        ''' Same copy rule as LiqTubeBrX.
        ''' </summary>
        Public DisTubeBrX As Integer = GasTubeBrX   'Discharge tube branch point x
        Public DisTubeBrY As Integer = 116       'Discharge tube branch point y

        Public FSunitImgX As Integer = 140          'FS unit image point x
        Public FSunitImgY As Integer = 190          'FS unit image point y
        Public FSunitImgWidth As Integer = 35       'FS unit image width
        Public FSunitImgHeight As Integer = 25      'FS unit image height
    End Class
#End Region

#Region "    描繪設定用 - Class:DrawPointsTCC"
    ''' <summary>描繪設定:TCC</summary>
    Partial Private Class DrawPointsTCC
        Implements IDisposable

        '----------------------------------
        'Pen
        '----------------------------------
        Public GasTubeLPen As Pen            'Pen
        ''' <summary>
        ''' No field in this class has an initializer. Reference fields start as Nothing, and Point,
        ''' Size and numeric fields start as zero until they are assigned.
        ''' </summary>
        Public GasTubePen As Pen            'Pen
        Public LiqTubePen As Pen            'Pen
        Public ZeroGasTubeLPen As Pen        'Pen
        Public ZeroGasTubePen As Pen        'Pen
        Public ZeroLiqTubePen As Pen        'Pen

        '----------------------------------
        'TC
        '----------------------------------
        Public AhuTxtFont As Font        'font
        Public AhuImg As Image           'Image

        '修正　分歧管にコネクター映像
        Public RedImg As Image

        Public RedUpImg As Image                    'Reducer image
        Public RedDwImg As Image                    'Reducer image

#Region "        絞り設定"
#End Region
        '----------------------------------
        'TC-KIT
        '----------------------------------
        'ガス管の座標
        Public GasInfoP As Point          'ガス管情報の座標
        Public GasStartP As Point         'ガス配管開始座標
        Public GasToAhuP As Point         'AHUまでのガス管の座標
        Public GasFrAhuP As Point
        Public GasToDxkP As Point         'DXKまでのガス管の座標
        Public GasInfoToDxkP As Point     'DXK前の情報直線座標

        '液管の座標
        Public LiqInfoP As Point          '液管情報の座標
        Public LiqStartP As Point         '液配管開始座標
        Public LiqToDxkP As Point         'DXKまでの液管の座標
        Public LiqBrX As Integer
        Public LiqBrTxtP As Point         'BR TXTの座標
        Public LiqInfoToDxP As Point      'DX液前の情報直線座標


        '①-------------------------------------------------------------------------
        '① パターンが　AHU<-DXKIT-> DXKIT　の時  (例TCTC5)
        Public Pt1_GasInfoToDxkP As Point    'DXK前の情報直線座標

        '②-------------------------------------------------------------------------
        '② パターンが AHU<-> DXKIT <->DXKIT　AHU(-)　の時　(例TCTC10)
        Public Pt2_GasBrToDxkX As Integer            'Branch to DXKIT X座標
        Public Pt2_GasBrTxtToDxkXP As Point          'Branch txet to DXKIT　配管阻止TEXT座標
        Public Pt2_GasInfoFrAhuP As Point            'AHUから信号情報座標

        '③-------------------------------------------------------------------------
        '③　パターンが　AHU<-> DXKIT <->AHU(-) <->DXKIT　時  (例TCTC13)
        Public GasBrToAhuX As Integer                'Branch to AHU X座標
        Public GasBrTxtToAhuP As Point               'Branch txet to AHU　配管阻止TEXT座標
        Public GasDownX As Integer                   'Down X座標

        Public GasStartOffsetY As Integer           'GasStart Pointより配管終了座標のOffset Y距離
        Public GasOffsetY As Integer                'Branchから配管終了座標のOffset Y距離
        Public LiqStartOffsetY As Integer           'LiqStart Pointより配管終了座標のOffset Y距離

        '4
        Public Pt3_GasInfoToAhu1P As Point    'AHU前の情報直線座標
        Public Pt3_GasInfoToAhu2P As Point    'AHU前の情報直線座標

        '5
        Public Pt4_GasInfoToAhu1P As Point    'AHU前の情報直線座標
        Public Pt4_GasInfoBrToBrP As Point    'AHU前の情報直線座標
        Public Pt4_GasInfoToAhu2P As Point    'AHU前の情報直線座標
        Public Pt4_GasInfoToAhu3P As Point    'AHU前の情報直線座標
        Public Pt4_LiqInfoBrP As Point        'Branchから液管の座標

#Region "          V4-TC-TC用"
        Public V4TCTC_BrTopTxtOffset As Point
        Public V4TCTC_BrBtmTxtOffset As Point

        Public V4TCTC_GasInfoToAhu1P As Point     'AHU前の情報直線座標
        Public V4TCTC_GasInfoToAhu2P As Point     'AHU前の情報直線座標
        Public V4TCTC_GasInfoToAhu3P As Point     'AHU前の情報直線座標
        Public V4TCTC_GasInfoToAhu4P As Point     'AHU前の情報直線座標
        Public V4TCTC_GasInfoBr1ToBr2P As Point   'AHU前の情報直線座標
        Public V4TCTC_GasInfoBr2ToBr3P As Point   'AHU前の情報直線座標
        Public V4TCTC_GasBrToAhuX As Integer      'Branch to AHU X座標
        Public V4TCTC_GasDownX As Integer         'Down X座標
        Public V4TCTC_GasOffsetY As Integer       'Branchから配管終了座標のOffset Y距離

        Public V4TCTC_LiqRedXOffset As Integer
        Public V4TCTC_LiqStartP As Point          '液配管開始座標

        Public V4TCTC_LiqInfoP As Point           '液管情報の座標
        Public V4TCTC_LiqInfoToBrP As Point       'Branch1までの液情報座標
        Public V4TCTC_LiqInfoToDxkP As Point      'DX-KITまでの液情報座標
        Public V4TCTC_LiqInfoToAhuP As Point      'TC-Block前の液情報座標
        Public V4TCTC_LiqToDxkP As Point          'DXKまでの液管の座標

        Public V4TCTC_LiqBrX As Integer           'Branch前のX座標
        Public V4TCTC_LiqBr3Offset As Point
        Public V4TCTC_LiqBrTxtP As Point          'BR TXTの座標
        Public V4TCTC_LiqElboP As Point
        Public V4TCTC_LiqBr2To3ElboX As Integer   'Branch前のX座標

#End Region

#Region "          TCTC-6用"
        Public TCTC6_StartP As Point
        Public TCTC6_InfoP As Point
        Public TCTC6_FirstTubeLen As Integer
        Public TCTC6_LiqOffsetY As Integer
        Public TCTC6_BrTopTxtOffsetY As Integer
        Public TCTC6_BrPs() As Point = {}
        Public TCTC6_GasInfoToAhuP As Point
        Public TCTC6_GasInfoOffsetY As Integer
        Public TCTC6_GasBrToBrElboXs() As Integer = {}
        Public TCTC6_GasInfoBrToBrPs() As Point = {}
        Public TCTC6_LiqInfoDxToAhuP As Point
        Public TCTC6_LiqInfoToDxP As Point
        Public TCTC6_LiqBrToBrElboXs() As Integer = {}
        Public TCTC6_LiqInfoBrToBrPs() As Point = {}
        Public TCTC6_AHUDmP As Point

        Public TCTC6_AHUDmS As Size

        Public TCTC6_AHUPipeLen As Integer

        Public TCTC6_DxKitTxtP As Point
        Public TCTC6_AHUGasPipeOffsetX As Integer
        Public TCTC6_AHULiqPipeOffsetX As Integer
        Public TCTC6_DxLiqPipeOffsetX As Integer

#End Region
    End Class
#End Region

End Class
