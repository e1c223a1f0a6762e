' Builds a paginated drawing model of one piping system. The constructor prepares an empty drawing
' root and resolves the control-line labels and the rated-current text format. The first read of
' Pages calls RecreatePage, which empties any earlier pages and starts a fresh list with one B2
' portrait page. That page gets its named, coloured layers from InitializeSdoPage, and the system
' is then handed to one of three layout routines under the ja-JP culture. Afterwards each page's
' paper scale is set so its shapes fit. Much of the layout state sits in Shared fields, so it is
' common to every instance, and Initialize resets it.
Imports C1.Win.C1FlexGrid
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports System.Drawing

Partial Public Class CadDataExportPage

#Region " Constants "
    ''' <summary>
    ''' Each name is both the layer name added to every page and the key passed to Layers.ItemOfText
    ''' when setting that layer's colour, so changing one text changes the exported layer name.
    ''' </summary>
    Public Const UnitLayerName As String = "LAYER000"
    Public Const PipeSizeLayerName As String = "LAYER001"
    Public Const BranchLayerName As String = "LAYER002"
    Public Const ControlWiringLayerName As String = "LAYER003"
    Public Const PowerSourceLayerName As String = "LAYER004"
    Public Const BalancePipeLayerName As String = "LAYER005"
    Public Const SingleFS3WireLayerName As String = "LAYER006"
    Public Const RefrigerantPipeLayerName As String = "LAYER021"
    Public Const FrameLayerName As String = "LAYER030"
    Public Const Frame2LayerName As String = "LAYER031"
    Public Const RoomLayerName As String = "LAYER040"
    Public Const RoomTextLayerName As String = "LAYER041"
    Public Const OtherLayerName As String = "LAYER050"
    Public Const OtherTextLayerName As String = "LAYER051"
    Public Const BackgroundLayerName As String = "LAYER100"
    Public Const RedTextLayerName As String = "LAYER201"
    Public Const BlueTextLayerName As String = "LAYER202"


    Const _blockCount As Integer = 16
    Const _pageHeight As Integer = 2770
    Const _xStart As Integer = 598
    Const _pipexStart As Integer = 310
    Const _controlWiringxStart As Integer = 272
    Const _yStart As Integer = 2770
    Const _xOffset As Integer = 210
    Const _pipeRightStartX As Integer = 3596
    Const _controlWiringRightStartX As Integer = 3506
    Const _textFontSize As Integer = 15
    Const _controllerNameLineCharNum As Integer = 15
#End Region

#Region " Shared Fields/Properties "
    ''' <summary>
    ''' InitializeSdoPage reads these colours each time a page is set up, so changing one affects
    ''' pages built afterwards by any instance, not pages that already exist.
    ''' </summary>
    Public Shared UnitLayerColor As Color = Color.White
    Public Shared PipeSizeLayerColor As Color = Color.White
    Public Shared BranchLayerColor As Color = Color.Orange
    Public Shared ControlWiringLayerColor As Color = Color.Magenta
    Public Shared PowerSourceLayerColor As Color = Color.Lime
    Public Shared BalancePipeLayerColor As Color = Color.Aqua
    Public Shared AbLineLayerColor As Color = Color.Red
    Public Shared RefrigerantPipeLayerColor As Color = Color.Blue
    Public Shared FrameLayerColor As Color = Color.White
    Public Shared Frame2LayerColor As Color = Color.OrangeRed
    Public Shared RoomLayerColor As Color = Color.White
    Public Shared RoomTextLayerColor As Color = Color.White
    Public Shared OtherLayerColor As Color = Color.White
    Public Shared OtherTextLayerColor As Color = Color.White

    Public Shared SingleFS3LayerColor As Color = Color.Goldenrod
    Public Shared IndoorUnitTextLayerColor As Color = Color.White
    Public Shared IndoorUnitRedTextLayerColor As Color = Color.Red
    Public Shared IndoorUnitBlueTextLayerColor As Color = Color.Blue

    ''' <summary>
    ''' This field is Shared, so the font passed to any constructor replaces it for every instance,
    ''' including ones constructed earlier.
    ''' </summary>
    Private Shared _textFontName As String = "Arial"
    'Dictionaryは本来shared変数にすべきではないが,複数枚跨って構成するため今回はしょうがない.
    Private Shared _newLinePageDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _newLineRowRightTempXDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _newLineRowLeftTempXDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _newLineRowCenterTempYDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _newLineRowBottomTempYDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _mRowBottomRow As Dictionary(Of Integer, Integer)
    Private Shared _newLineShapeDic As Dictionary(Of SdoShape, System.Collections.Generic.List(Of SdoShape))
    Private Shared _newShapeStartY As Dictionary(Of SdoPage, Integer)
    Private Shared _pageRowDic As Dictionary(Of SdoPage, Integer) = Nothing
    Private Shared _setControllerList As List(Of Integer) = Nothing
    ''' <summary>
    ''' These flags are copied from the system at the start of RecreatePage, before the layout
    ''' routine runs, and they keep those values until the next rebuild by any instance.
    ''' </summary>
    Private Shared IsLC As Boolean = False
    Private Shared IsRAC As Boolean = False
    Private Shared IsIMS As Boolean = False

    ''' <summary>
    ''' This is Shared and is set up again with the CAD diagram type on every constructor call.
    ''' </summary>
    Private Shared ConstructionParam As New DiagramParam

#End Region

#Region " Private Fields "
    Private _outDoorUnitSize As New SdoSize(120, 210)
    Private _inDoorUnitSize As New SdoSize(90, 52)

    Private _YbranchSize As New SdoSize(24, 24)
    Private _TbranchSize As New SdoSize(24, 20)
    Private _tripleSize As New SdoSize(36, 12)
    Private _header4Size As New SdoSize(48, 12)
    Private _fs6Size As New SdoSize(72, 12)
    Private _header8Size As New SdoSize(96, 12)
    Private _fs12Size As New SdoSize(144, 12)
    Private _remoteSize As New SdoSize(40, 30)
    Private _pmvKithSize As New SdoSize(24, 24)

    Private _ballValveSize As New SdoSize(10, 10)
    Private _shutoffValveSize As New SdoSize(16, 16)
    Private _symbolSize As New SdoSize(10, 10)
    Private _powerSupplyWireMarkSize As New SdoSize(5, 10)

    Private _newShapeMainX As Integer = 211
    Private _legendRowHeight As Integer = 20

    Private _unitDxfManager As UnitDxfManager = Nothing

    Private _sdoRoot As SdoRoot = Nothing
    Private _sdoPageList As List(Of SdoPage) = Nothing
    Private _titlePoint As New SdoPoint(0, 0)
    Private Const _titleHeight As Integer = 200

    Private _legendFrameHeight As Integer = 180
    Private Const _pointLength As Integer = 50
    Private Const _margin As Integer = 200

    Private _flexAirUnitBetweenSpaceY As Double = 90.0
    Private _flexAirUnitStdSpaceX As Double = 110.0
    Private _flexAirUnitStdSpaceY As Double = 50.0
    ''' <summary>
    ''' Instance field initialisers run in declaration order, so this reads the already-set 50.0 and
    ''' yields 20.0. Declared above _flexAirUnitStdSpaceY, it would read 0 and yield -30.0.
    ''' </summary>
    Private _flexAirBranchStdSpaceY As Double = _flexAirUnitStdSpaceY - 30.0

    Private _flexAirDefaultUnitSize As New SdoPoint(40.0, 25.0)
    Private _flexAirRemoconSize As New SdoPoint(10.0, 10.0)

    Public Property HideOuterFrameFlag As Boolean = False

    ''' <summary>
    ''' This stays False until the first read of Pages; nothing in this class sets it back to False.
    ''' </summary>
    Private _isCreated As Boolean = False

    Private _commentPoint As New SdoPoint()

    Private _u5u6ExistFlag As Boolean = False
    Private _u3u4ExistFlag As Boolean = False
    Private _u1u2ExistFlag As Boolean = False
    Private _abExistFlag As Boolean = False
    Private _rs485ExistFlag As Boolean = False
    Private _pullBoxExistFlag As Boolean = False
    Private _123ExistFlag As Boolean = False
    Private _12ExistFlag As Boolean = False
    Private _ldiPowerSupplyExistFlag As Boolean = False

    Public Property ViewPiping As Boolean = True
    Public Property ViewWiring As Boolean = True
    Public Property PageCountOnly As Boolean = False

    Private _cadUnitLinkTree As CadUnitLinkTree = Nothing
    Private _lineState As GlobalModule.AgeNumber()

    ''' <summary>
    ''' These defaults are replaced in the constructor by names derived from the system's
    ''' control-line state.
    ''' </summary>
    Private ABStr As String = "A,B"
    Private U1U2Str As String = "U1,U2"
    Private U3U4Str As String = "U3,U4"
    Private U5U6Str As String = "U5,U6"

    Private _u3u4Jump As Integer = 0

    Private _flexAirPipingNodeDic As New Dictionary(Of SdoShape, CadNodeSimple)
    Private _flexAirWiringNodeDic As New Dictionary(Of IndoorUnit, CadNodeSimple)

    ''' <summary>
    ''' Both strings stay empty until the constructor fills them from resources.
    ''' </summary>
    Private mcaMocpTextFormat As String = ""
    Private ampereUnit As String = ""


    Private Const PowerAdpterCaption As String = "電源アダプタ"

    Private _firstRmcTextLF As Boolean = False
#End Region

#Region " Properties "
    ''' <summary>
    ''' The first read builds the pages, and later reads return the same list without rebuilding. If
    ''' RecreatePage throws, the flag is never set, so the next read tries again.
    ''' </summary>
    Public ReadOnly Property Pages As List(Of SdoPage)
        Get
            If _isCreated = False Then
                'pageを作り直す.
                RecreatePage(_systemItem)
            End If
            _isCreated = True
            Return _sdoPageList
        End Get
    End Property
#End Region

#Region " Constructor "
    Public Sub New(ByVal systemItem As TubingSystem, Optional ByVal reportFont As String = "Arial")
        _systemItem = systemItem
        _textFontName = reportFont
        _sdoRoot = CreateSdoRoot()
        _sdoPageList = New List(Of SdoPage)
        _unitDxfManager = New UnitDxfManager(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "DxfData2"))
        ConstructionParam.Setup(DiagramTypes.CAD)

        ' The state array must hold at least three entries. Index 0 feeds the U1/U2 name, index 1
        ' the U3/U4 name and index 2 the U5/U6 name.
        _lineState = _systemItem.GetControlLineState()
        U1U2Str = GlobalModule.CtrlLineName(GlobalModule.LineType.U1U2_Uv, _lineState(0))
        U3U4Str = GlobalModule.CtrlLineName(GlobalModule.LineType.U3U4_Uh, _lineState(1))
        U5U6Str = GlobalModule.CtrlLineName(GlobalModule.LineType.U5U6_Uc, _lineState(2))

        ' Joining with single spaces gives "<label> {0} / <label> {1}", a composite format string
        ' that expects two arguments in String.Format.
        mcaMocpTextFormat = String.Join(" ", New String() {ResourceUtility.GetInstance().GetString("D0001F1283"), "{0}", "/", ResourceUtility.GetInstance().GetString("D0001F1284"), "{1}"})
        ampereUnit = ResourceUtility.GetInstance().GetString("D0037F0009")
    End Sub
#End Region

#Region " Shared Functions "
    Private Function CreateSdoRoot() As SdoRoot
        Dim root As New SdoRoot

        root.IsAutoImageAction = True
        root.IsAutoLineTipConnection = True
        root.IsSyncViewLocation = False
        ' The background takes the paper colour, so the area outside the sheet looks the same as
        ' the sheet, and only the black border marks the edge.
        root.EnvironmentColors.Background = root.EnvironmentColors.Paper
        root.EnvironmentColors.PaperBorder = Color.Black

        Return root
    End Function
#End Region

#Region " Functions "
    Private Sub AddSdoPage()
        ' The page is appended first, so Count - 1 refers to it. InitializeSdoPage runs last,
        ' after paper size and orientation are set.
        _sdoPageList.Add(New SdoPage(_sdoRoot))
        _sdoPageList(_sdoPageList.Count - 1).GridVisible = False
        _sdoPageList(_sdoPageList.Count - 1).PaperKey = SdoPaperKeys.B2
        _sdoPageList(_sdoPageList.Count - 1).PaperOrientation = SdoPaperOrientations.Portrait

        InitializeSdoPage(_sdoPageList(_sdoPageList.Count - 1))
    End Sub

    Private Sub InitializeSdoPage(ByVal page As SdoPage)
        ' The page starts at 1:1. RecreatePage replaces this scale once the layout has placed its
        ' shapes.
        page.PaperScale = 1.0

        '表示するレイヤを用意
        page.Layers.Add(UnitLayerName)
        ' Each layer is added and then looked up by the same text to set its colour. The order of
        ' Add calls decides each layer's position in the collection.
        page.Layers.ItemOfText(UnitLayerName).DrawColor = CadDataExportPage.UnitLayerColor

        page.Layers.Add(PipeSizeLayerName)
        page.Layers.ItemOfText(PipeSizeLayerName).DrawColor = CadDataExportPage.PipeSizeLayerColor

        page.Layers.Add(BranchLayerName)
        page.Layers.ItemOfText(BranchLayerName).DrawColor = BranchLayerColor

        page.Layers.Add(ControlWiringLayerName)
        page.Layers.ItemOfText(ControlWiringLayerName).DrawColor = ControlWiringLayerColor

        page.Layers.Add(PowerSourceLayerName)
        page.Layers.ItemOfText(PowerSourceLayerName).DrawColor = CadDataExportPage.PowerSourceLayerColor

        page.Layers.Add(BalancePipeLayerName)
        page.Layers.ItemOfText(BalancePipeLayerName).DrawColor = CadDataExportPage.BalancePipeLayerColor

        page.Layers.Add(SingleFS3WireLayerName)
        page.Layers.ItemOfText(SingleFS3WireLayerName).DrawColor = CadDataExportPage.SingleFS3LayerColor

        page.Layers.Add(AbLineLayerName)
        page.Layers.ItemOfText(AbLineLayerName).DrawColor = CadDataExportPage.AbLineLayerColor

        page.Layers.Add(RefrigerantPipeLayerName)
        page.Layers.ItemOfText(RefrigerantPipeLayerName).DrawColor = CadDataExportPage.RefrigerantPipeLayerColor

        page.Layers.Add(FrameLayerName)
        page.Layers.ItemOfText(FrameLayerName).DrawColor = CadDataExportPage.FrameLayerColor

        page.Layers.Add(Frame2LayerName)
        page.Layers.ItemOfText(Frame2LayerName).DrawColor = CadDataExportPage.Frame2LayerColor


        page.Layers.Add(IndoorUnitTextLayerName)
        page.Layers.ItemOfText(IndoorUnitTextLayerName).DrawColor = IndoorUnitTextLayerColor

        ' The red and blue text layers take the IndoorUnit red and blue colours.
        page.Layers.Add(RedTextLayerName)
        page.Layers.ItemOfText(RedTextLayerName).DrawColor = IndoorUnitRedTextLayerColor

        page.Layers.Add(BlueTextLayerName)
        page.Layers.ItemOfText(BlueTextLayerName).DrawColor = IndoorUnitBlueTextLayerColor
    End Sub

    Private Sub RecreatePage(ByVal sys As TubingSystem)
        'ページの内容を全て削除する.
        For Each page As SdoPage In _sdoPageList
            page.Shapes.Clear()
            page.Layers(0).Enabled = False
        Next
        'ページレイアウト作成への移行
        _sdoPageList = New List(Of SdoPage)
        ' Every layout routine starts with exactly one prepared page in the list.
        AddSdoPage()

        IsLC = sys.IsLC
        IsRAC = sys.IsRAC
        IsIMS = sys.IsIMS

        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ' The culture is forced to ja-JP only while the layout runs. Finally restores the caller's
        ' culture even if a layout routine throws.
        Try
            System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")
            ' The Ventilators/ERV text check wins over isLargePAC. A large-PAC flag is only
            ' consulted for other systems.
            If sys.Text = "Ventilators" OrElse sys.Text = "ERV" Then
                ExecuteOtherObject(sys)
            Else
                If sys.isLargePAC Then

                    ExecuteLargePAC(sys)
                Else
                    Execute(sys)
                End If
            End If
        Finally
            System.Globalization.CultureInfo.CurrentCulture = ci
        End Try

        'page new layout

        For Each page As SdoPage In _sdoPageList
            Dim rgr As SdoRectRegion = page.Shapes.GetAllRangeRect
            ' This takes the ratio of the drawing's extent to the paper size on each axis, and the
            ' larger ratio wins so the drawing fits both ways. Example: shapes spanning 6000 by
            ' 3000 on paper 400 by 600 give max(15, 5) = 15 before rounding.
            Dim maxScale As Double = Math.Max(rgr.Width / page.PaperSize.Width, rgr.Height / page.PaperSize.Height)

            ' A page with no extent gives a ratio of 0, which would be an unusable scale, so a
            ' fixed 50.0 is used instead.
            If maxScale = 0 Then
                maxScale = 50.0
            Else
                maxScale = ConvertValue.RoundUp(maxScale, -1)
            End If

            page.PaperScale = maxScale

            ' The page is drawn only after its final scale is set.
            page.Draw()
        Next
    End Sub

    ''' <summary>
    ''' This resets the Shared layout dictionaries and the instance's wiring flags. Because the
    ''' dictionaries are Shared, calling it also clears any layout state another instance is
    ''' building.
    ''' </summary>
    Private Sub Initialize()
        '図の生成のためのディクショナリ
        _newLineRowLeftTempXDic = New Dictionary(Of SdoPage, Integer)
        _newLineRowRightTempXDic = New Dictionary(Of SdoPage, Integer)
        _newLineRowCenterTempYDic = New Dictionary(Of SdoPage, Integer)
        _newLineRowBottomTempYDic = New Dictionary(Of SdoPage, Integer)
        _newLinePageDic = New Dictionary(Of SdoPage, Integer)
        _mRowBottomRow = New Dictionary(Of Integer, Integer)
        _newLineShapeDic = New Dictionary(Of SdoShape, System.Collections.Generic.List(Of SdoShape)) 'ライン分解用の一旦削除図形
        _newShapeStartY = New Dictionary(Of SdoPage, Integer)
        _pageRowDic = New Dictionary(Of SdoPage, Integer)
        _setControllerList = New List(Of Integer)
        _commentPoint = New SdoPoint()

        _u5u6ExistFlag = False
        _u3u4ExistFlag = False
        _u1u2ExistFlag = False
        _abExistFlag = False
        _rs485ExistFlag = False
        _pullBoxExistFlag = False
        _12ExistFlag = False
        _123ExistFlag = False
        _ldiPowerSupplyExistFlag = False
    End Sub
#End Region

End Class
