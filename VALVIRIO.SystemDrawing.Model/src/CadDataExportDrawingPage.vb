' Holds the CAD layer names, layer colors and fixed layout sizes used to export one tubing system,
' optionally limited to one floor, as drawing pages. It also holds the constructor and the page
' factory. The constructor stores the system, floor, page count and output flags. It builds an
' SdoRoot from the system's own page root and creates empty working collections. Pages fills the
' page list through RecreatePage on first read, and AddSdoPage appends each new A2 landscape page
' to that same list.
Imports Belnedex.DrawingObjects
Imports System.Drawing

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' Layer names written into the exported drawing. Each name pairs with the Shared color field
    ''' of the same prefix further down, such as BranchLayerName with BranchLayerColor.
    ''' </summary>
    Public Const BallValueLayerName As String = "BALLVALVE"
    Public Const BlankingLayerName As String = "BLANKING"
    Public Const FrameLayerName As String = "BORDER"
    Public Const Frame2LayerName As String = "BORDER2"
    Public Const BranchLayerName As String = "BRANCH"
    Public Const ControlLayerName As String = "CONTROL"
    Public Const ControlWiringLayerName As String = "CONTROL_WIRING"
    Public Const PowerSourceLayerName As String = "POWER_SOURCE"
    Public Const PowerSupplyOULayerName As String = "POWER_SUPPLY_OU"
    Public Const PowerSupplyIULayerName As String = "POWER_SUPPLY_IU"
    Public Const PowerSupplyIULargeLayerName As String = "POWER_SUPPLY_IU_LARGE"
    Public Const CoolingLayerName As String = "COOLING"
    Public Const DischargeLayerName As String = "DISCHARGE"
    Public Const EndCapLayerName As String = "ENDCAP"
    Public Const FlowSelectorLayerName As String = "FLOW_SELECTOR_BOXES"
    Public Const FlowSelectorS4LayerName As String = "FLOW_SELECTOR_BOXES_S4"
    Public Const HeaderLayerName As String = "HEADER"
    Public Const HeatingLayerName As String = "HEATING"
    Public Const IndoorUnitLayerName As String = "INDOORUNIT"
    Public Const LiquidLayerName As String = "LIQUID"
    Public Const ModelLayerName As String = "MODEL"
    Public Const OilLayerName As String = "OIL"
    Public Const OuBoxLayerName As String = "OU_BOX"
    Public Const OutDoorLayerName As String = "OUTDOOR"
    Public Const PipeLayerName As String = "PIPE"
    Public Const PipeDiametersLayerName As String = "PIPEDIAMETERS"
    Public Const PmvLayerName As String = "PMV"
    Public Const PowerLayerName As String = "POWER"
    Public Const RemoteControlLayerName As String = "REMOTE_CONTROL"
    Public Const RiserDownLayerName As String = "RISERDOWN"
    Public Const RiserPortLayerName As String = "RISERPORT"
    Public Const RiserUpLayerName As String = "RISERUP"
    Public Const RoomNameLayerName As String = "ROOMNAME"
    Public Const SignalLayerName As String = "SIGNAL"
    ''' <summary>
    ''' Unlike the other layer names, this one has no matching color field below.
    ''' </summary>
    Public Const FrameJapanLayerName As String = "LAYER030"
    Public Const ShutoffValveLayerName As String = "SHUTOFF_VALVE"
    Public Const AccessoryIconLayerName As String = "ACCESSORY_ICON"
    Public Const AbLineLayerName As String = "AB_LINE"

    ''' <summary>
    ''' These colors are Shared and not ReadOnly, so assigning one changes the layer color for every
    ''' instance of this class from then on.
    ''' </summary>
    Public Shared BallValueLayerColor As Color = Color.White
    Public Shared BlankingLayerColor As Color = Color.White
    Public Shared FrameLayerColor As Color = Color.White
    Public Shared Frame2LayerColor As Color = Color.OrangeRed
    Public Shared BranchLayerColor As Color = Color.Orange
    Public Shared ControlLayerColor As Color = Color.GreenYellow
    Public Shared ControlWiringLayerColor As Color = Color.Magenta
    Public Shared PowerSourceLayerColor As Color = Color.Lime
    Public Shared PowerSupplyOULayerColor As Color = Color.Purple
    Public Shared PowerSupplyIULayerColor As Color = Color.Brown
    Public Shared PowerSupplyIULargeLayerColor As Color = Color.Green
    Public Shared CoolingLayerColor As Color = Color.Blue
    Public Shared DischargeLayerColor As Color = Color.Magenta
    Public Shared EndCapLayerColor As Color = Color.White
    Public Shared FlowSelectorLayerColor As Color = Color.GreenYellow
    Public Shared FlowSelectorS4LayerColor As Color = Color.GreenYellow
    Public Shared HeaderLayerColor As Color = Color.Yellow
    Public Shared HeatingLayerColor As Color = Color.Red
    Public Shared IndoorUnitLayerColor As Color = Color.Gray
    Public Shared LiquidLayerColor As Color = Color.Blue
    Public Shared ModelLayerColor As Color = Color.White
    Public Shared OilLayerColor As Color = Color.Black
    Public Shared OuBoxLayerColor As Color = Color.White
    Public Shared OutDoorLayerColor As Color = Color.White
    Public Shared PipeLayerColor As Color = Color.Blue
    Public Shared PipeDiametersLayerColor As Color = Color.Black
    Public Shared PmvLayerColor As Color = Color.Red
    Public Shared PowerLayerColor As Color = Color.Red
    Public Shared RemoteControlLayerColor As Color = Color.White
    Public Shared RiserDownLayerColor As Color = Color.Red
    Public Shared RiserPortLayerColor As Color = Color.Orange
    Public Shared RiserUpLayerColor As Color = Color.GreenYellow
    Public Shared RoomNameLayerColor As Color = Color.Pink
    Public Shared SignalLayerColor As Color = Color.Gold
    Public Shared ShutoffValaveColor As Color = Color.Black
    Public Shared AccessoryIconLayerColor As Color = Color.Black
    Public Shared AbLineLayerColor As Color = Color.Red

    ''' <summary>
    ''' The text size is a constant, but the font name is a mutable Shared field.
    ''' </summary>
    Private Const _textFontSize As Integer = 15
    Private Shared _textFontName As String = "Arial"

    ''' <summary>
    ''' Page count passed to the constructor; nothing in this part of the class reads it.
    ''' </summary>
    Private _pageCount As Integer = 0

    ''' <summary>図面の幅です（ローカル）</summary>
    Private Const _pageWidth As Integer = 3850

    ''' <summary>図面の高さ（ローカル）</summary>
    Private Const _pageHeight As Integer = 2770
    ''バルブの間隔
    Private Const _valveMoveY As Integer = 50

    ''' <summary>外部上・下の間隔</summary>
    Private Const _sideAroundY As Integer = 50

    ''' <summary>ユニッットの間隔</summary>
    Private Const _unitMoveX As Integer = 150

    ''' <summary>リモコンの幅・高さ</summary>
    Private ReadOnly _remoteSize As New SdoSize(20, 15)

    ''' <summary>Remote左側</summary>
    Private ReadOnly _remoteLeftDist As New SdoPoint(-15, 60)
    ''' <summary>Remote右側</summary>
    Private ReadOnly _remoteRightDist As New SdoPoint(10, 60)

    ''' <summary>
    ''' Unlike the neighbouring offsets, this is a System.Drawing.Point and not an SdoPoint.
    ''' </summary>
    Private ReadOnly _groupSlashPoint As New Point(30, -20)

    ''' <summary>ユニッットの上下の間隔</summary>
    Private Const _unitMoveY As Integer = 35

    ''' <summary>ユニットの幅・高さ</summary>
    Private ReadOnly _unitSize As New SdoSize(40, 25)
    ''' <summary>
    ''' Header box sizes: the 8-port header is 40 units wider than the 4-port one, and both are 30
    ''' high.
    ''' </summary>
    Private ReadOnly _header4Size As New SdoSize(50, 30)
    Private ReadOnly _header8Size As New SdoSize(90, 30)

    ''' <summary>系統垂直方向の上の余白</summary>

    ''' <summary>系統垂直方向の上の余白(アップピング)</summary>

    Default Protected ReadOnly Property IsVRF(ts As TubingSystem) As Boolean
        Get
            ' Checks run in order, so the first matching flag decides: IsVRF wins over IsLC, IsRAC
            ' and IsIMS if several are set. A Nothing system gives False, and a system with none
            ' of the four flags set counts as VRF. Because this is the Default property, callers
            ' can also write page(ts).
            If ts IsNot Nothing Then
                If ts.IsVRF Then
                    Return True
                ElseIf ts.IsLC Then
                    Return False
                ElseIf ts.IsRAC Then
                    Return False
                ElseIf ts.IsIMS Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only the X offset depends on the system type. A VRF system gets (10, -20), and any other
    ''' system, including Nothing, gets (20, -20).
    ''' </summary>
    Protected ReadOnly Property _groupOffsetPoint(ts As TubingSystem) As Point
        Get
            If IsVRF(ts) Then
                Return New Point(10, -20)
            End If
            Return New Point(20, -20)
        End Get
    End Property

    ''' <summary>
    ''' Offset and size of the leak detector symbol, in the same drawing units as the unit sizes
    ''' above.
    ''' </summary>
    Private Readonly _leakDetectorDist As New SdoPoint(-35, 15)
    Private Readonly _leakDetectorSize As New SdoSize(15, 15)

    ''' <summary>
    ''' Terminal pair labels placed on wiring lines, each holding two terminal names joined by a
    ''' comma.
    ''' </summary>
    Private Const ABStr As String = "A,B"
    Private Const U1U2Str As String = "U1,U2"
    Private Const U3U4Str As String = "U3,U4"
    Private Const U5U6Str As String = "U5,U6"

    ''' <summary>配管を表示するか否か</summary>
    Public Property ViewPiping As Boolean = True

    ''' <summary>制御配線を表示するか否か</summary>
    Public Property ViewControlWiring As Boolean = True

    ''' <summary>動力配線を表示するか否か</summary>
    Public Property ViewPowerWiring As Boolean = True

    ''' <summary>
    ''' Created in the constructor from the DxfData2 folder beside the running application.
    ''' </summary>
    Private _unitDxfManager As UnitDxfManager = Nothing
#Region "Member Variables"

    ''' <summary>対象とするシステム</summary>
    Private _systemItem As TubingSystem = Nothing
    ''' <summary>
    ''' Optional floor from the constructor; it stays Nothing when the whole system is exported.
    ''' </summary>
    Private _floor As Floor = Nothing

    ''' <summary>SDOルート</summary>
    Private _sdoRoot As SdoRoot = Nothing

    ''' <summary>SDOページリスト</summary>
    Private _sdoPageList As List(Of SdoPage) = Nothing

    ''' <summary>Sdo生成済み</summary>
    Private _isCreated As Boolean = False

    ''' <summary>
    ''' Maps each system object to the shape drawn for it.
    ''' </summary>
    Private _sysShapeDic As Dictionary(Of ISystemObject, SdoShape)
    Private _subShapeDic As Dictionary(Of SdoShape, SdoPoint) = Nothing
    Private _contactCheckShapeList As List(Of SdoShape) = Nothing

    ''' <summary>
    ''' Title band height and outer page margin, in page units.
    ''' </summary>
    Private Const _titleHeight As Integer = 200
    Private Const _margin As Integer = 50

    ''' <summary>
    ''' Output flags fixed at construction from the optional constructor arguments; both default to
    ''' False.
    ''' </summary>
    Private _outputDx As Boolean = False
    Private _outputFlexAir As Boolean = False

    ''' <summary>
    ''' Indoor unit lists that start empty in the constructor.
    ''' </summary>
    Private _dxManyValveList As List(Of IndoorUnit)

    Private _faManyUnitList As List(Of IndoorUnit)

    Private _drawTargetData As DrawTargetData
    ''' <summary>
    ''' Per-indoor-unit drawing detail, keyed by unit; it starts empty.
    ''' </summary>
    Private _drawDetailData As Dictionary(Of IndoorUnit, DrawDetailData)

#End Region

    Public ReadOnly Property Pages As List(Of SdoPage)
        Get
            ' The first read builds the pages with the stored system and floor. After that
            ' _isCreated stays True, so later reads return the same list without rebuilding it.
            If Not _isCreated Then
                RecreatePage(_systemItem, _floor)
            End If
            _isCreated = True
            Return _sdoPageList
        End Get
    End Property

#Region "Constructor"
    ''' <summary>
    ''' systemItem must not be Nothing, because its SdoPage.Root is read at once. floor and both
    ''' output flags are optional.
    ''' </summary>
    Public Sub New(systemItem As TubingSystem, pageCount As Integer, Optional floor As Floor = Nothing, Optional outputDx As Boolean = False, Optional outputFlexAir As Boolean = False)
        _systemItem = systemItem
        _floor = floor
        _outputDx = outputDx
        _outputFlexAir = outputFlexAir
        _pageCount = pageCount
        ' Every page this instance adds is tied to this one root, which is built from the system's
        ' existing page root.
        _sdoRoot = TubingSystem.CreateSdoRoot(systemItem.SdoPage.Root)
        _sdoPageList = New List(Of SdoPage)

        ' The DXF data path depends on the application install directory, not on the current
        ' working directory.
        _unitDxfManager = New UnitDxfManager(IO.Path.Combine(My.Application.Info.DirectoryPath, "DxfData2"))

        _subShapeDic = New Dictionary(Of SdoShape, SdoPoint)
        _contactCheckShapeList = New List(Of SdoShape)
        _dxManyValveList = New List(Of IndoorUnit)
        _faManyUnitList = New List(Of IndoorUnit)
        _drawTargetData = New DrawTargetData()
        _drawDetailData = New Dictionary(Of IndoorUnit, DrawDetailData)
    End Sub

    ''' <summary>
    ''' Creates a page on the shared root and adds it to the list before it is initialized, so pages
    ''' keep their creation order.
    ''' </summary>
    Private Function AddSdoPage() As SdoPage
        Dim sdoPage = New SdoPage(_sdoRoot)

        _sdoPageList.Add(sdoPage)

        sdoPage.GridVisible = False
        ' Every exported page is A2 landscape with the grid hidden.
        sdoPage.PaperKey = ((SdoPaperKeys.A2))
        sdoPage.PaperOrientation = SdoPaperOrientations.LANDSCAPE
        ' Runs after the paper size and orientation are set, so initialization sees the final A2
        ' landscape settings.
        InitializeSdoPage(sdoPage)
        Return sdoPage
    End Function
#End Region

End Class
