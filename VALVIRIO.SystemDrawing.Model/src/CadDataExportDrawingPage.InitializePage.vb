' Builds the drawing pages for a CAD export of a tubing system. InitializeSdoPage registers the
' named, colored layers on a page, and InitializeShape binds a shape to one of those layers by
' name. RecreatePage disposes the previous pages, runs Execute under the ja-JP culture, and then
' rescales each new page to fit its shapes before drawing it. Execute resets the map from system
' objects to shapes, adds one page, fills it through SetTubingSystem and then adds the drawing
' frame.
Imports System.Drawing
Imports System.Globalization
Imports System.Linq
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.GlobalModule

Partial Public Class CadDataExportDrawingPage

#Region " Layer Name & Color "

#End Region

    ''' <summary>
    ''' Each layer is added under its name constant and then fetched back by the same text to set
    ''' its DrawColor, so the color lands only on the layer whose name matches exactly.
    ''' </summary>
    Private Sub InitializeSdoPage(ByVal page As SdoPage)
        '用紙が１(mm)＝１(unit)なので縮尺は１
        page.PaperScale = 1

        page.Layers.Add(BallValueLayerName)
        page.Layers.ItemOfText(BallValueLayerName).DrawColor = BallValueLayerColor

        page.Layers.Add(BlankingLayerName)
        page.Layers.ItemOfText(BlankingLayerName).DrawColor = BlankingLayerColor

        page.Layers.Add(FrameLayerName)
        page.Layers.ItemOfText(FrameLayerName).DrawColor = FrameLayerColor

        page.Layers.Add(Frame2LayerName)
        page.Layers.ItemOfText(Frame2LayerName).DrawColor = Frame2LayerColor

        page.Layers.Add(BranchLayerName)
        page.Layers.ItemOfText(BranchLayerName).DrawColor = BranchLayerColor

        page.Layers.Add(ControlLayerName)
        page.Layers.ItemOfText(ControlLayerName).DrawColor = ControlLayerColor

        page.Layers.Add(ControlWiringLayerName)
        page.Layers.ItemOfText(ControlWiringLayerName).DrawColor = ControlWiringLayerColor

        page.Layers.Add(PowerSourceLayerName)
        page.Layers.ItemOfText(PowerSourceLayerName).DrawColor = PowerSourceLayerColor

        page.Layers.Add(PowerSupplyOULayerName)
        page.Layers.ItemOfText(PowerSupplyOULayerName).DrawColor = PowerSupplyOULayerColor

        page.Layers.Add(PowerSupplyIULayerName)
        page.Layers.ItemOfText(PowerSupplyIULayerName).DrawColor = PowerSupplyIULayerColor

        page.Layers.Add(PowerSupplyIULargeLayerName)
        page.Layers.ItemOfText(PowerSupplyIULargeLayerName).DrawColor = PowerSupplyIULargeLayerColor

        page.Layers.Add(CoolingLayerName)
        page.Layers.ItemOfText(CoolingLayerName).DrawColor = CoolingLayerColor

        page.Layers.Add(DischargeLayerName)
        page.Layers.ItemOfText(DischargeLayerName).DrawColor = DischargeLayerColor

        page.Layers.Add(EndCapLayerName)
        page.Layers.ItemOfText(EndCapLayerName).DrawColor = EndCapLayerColor

        page.Layers.Add(FlowSelectorLayerName)
        page.Layers.ItemOfText(FlowSelectorLayerName).DrawColor = FlowSelectorLayerColor

        page.Layers.Add(FlowSelectorS4LayerName)
        page.Layers.ItemOfText(FlowSelectorS4LayerName).DrawColor = FlowSelectorS4LayerColor

        page.Layers.Add(HeaderLayerName)
        page.Layers.ItemOfText(HeaderLayerName).DrawColor = HeaderLayerColor

        page.Layers.Add(HeatingLayerName)
        page.Layers.ItemOfText(HeatingLayerName).DrawColor = HeatingLayerColor

        page.Layers.Add(IndoorUnitLayerName)
        page.Layers.ItemOfText(IndoorUnitLayerName).DrawColor = IndoorUnitLayerColor

        page.Layers.Add(LiquidLayerName)
        page.Layers.ItemOfText(LiquidLayerName).DrawColor = LiquidLayerColor

        page.Layers.Add(ModelLayerName)
        page.Layers.ItemOfText(ModelLayerName).DrawColor = ModelLayerColor

        page.Layers.Add(OilLayerName)
        page.Layers.ItemOfText(OilLayerName).DrawColor = OilLayerColor

        page.Layers.Add(OuBoxLayerName)
        page.Layers.ItemOfText(OuBoxLayerName).DrawColor = OuBoxLayerColor

        page.Layers.Add(OutDoorLayerName)
        page.Layers.ItemOfText(OutDoorLayerName).DrawColor = OutDoorLayerColor

        page.Layers.Add(PipeLayerName)
        page.Layers.ItemOfText(PipeLayerName).DrawColor = PipeLayerColor

        page.Layers.Add(PipeDiametersLayerName)
        page.Layers.ItemOfText(PipeDiametersLayerName).DrawColor = PipeDiametersLayerColor

        page.Layers.Add(PmvLayerName)
        page.Layers.ItemOfText(PmvLayerName).DrawColor = PmvLayerColor

        page.Layers.Add(PowerLayerName)
        page.Layers.ItemOfText(PowerLayerName).DrawColor = PowerLayerColor

        page.Layers.Add(RemoteControlLayerName)
        page.Layers.ItemOfText(RemoteControlLayerName).DrawColor = RemoteControlLayerColor

        page.Layers.Add(RiserDownLayerName)
        page.Layers.ItemOfText(RiserDownLayerName).DrawColor = RiserDownLayerColor

        page.Layers.Add(RiserPortLayerName)
        page.Layers.ItemOfText(RiserPortLayerName).DrawColor = RiserPortLayerColor

        page.Layers.Add(RiserUpLayerName)
        page.Layers.ItemOfText(RiserUpLayerName).DrawColor = RiserUpLayerColor

        page.Layers.Add(RoomNameLayerName)
        page.Layers.ItemOfText(RoomNameLayerName).DrawColor = RoomNameLayerColor

        page.Layers.Add(SignalLayerName)
        page.Layers.ItemOfText(SignalLayerName).DrawColor = SignalLayerColor

        page.Layers.Add(ShutoffValveLayerName)
        page.Layers.ItemOfText(ShutoffValveLayerName).DrawColor = ShutoffValaveColor

        page.Layers.Add(AccessoryIconLayerName)
        page.Layers.ItemOfText(AccessoryIconLayerName).DrawColor = AccessoryIconLayerColor

        page.Layers.Add(AbLineLayerName)
        page.Layers.ItemOfText(AbLineLayerName).DrawColor = AbLineLayerColor
    End Sub

    ''' <summary>
    ''' Clears any per-shape print widths, then stores the layer's Key rather than its display text.
    ''' The key is resolved through the page that owns the shape, so the shape must already be in a
    ''' page's shape collection and layerKey must name a layer added by InitializeSdoPage.
    ''' </summary>
    Private Shared Sub InitializeShape(ByVal shape As SdoShape, ByVal layerKey As String)
        shape.LinePrintWidth.Items.Clear()
        shape.LayerKey = shape.OwnerCollection.Page.Layers.ItemOfText(layerKey).Key
    End Sub

    Private Sub RecreatePage(ByVal sys As TubingSystem, ByVal floor As Floor)
        ' Old pages are disposed before the list is replaced, so nothing from a previous run is
        ' kept or drawn again.
        For Each page As SdoPage In _sdoPageList
            page.Dispose()
        Next

        _sdoPageList = New List(Of SdoPage)
        ' The caller's culture is saved so it can be restored afterwards; the export itself always
        ' runs with Japanese culture settings.
        Dim beforeCulture = CultureInfo.CurrentCulture

        Try
            CultureInfo.CurrentCulture = New CultureInfo("ja-JP")
            Execute(sys, floor)
        Finally
            ' Restoring inside Finally keeps the caller's culture even if Execute throws.
            CultureInfo.CurrentCulture = beforeCulture
        End Try

        For Each page As SdoPage In _sdoPageList
            Dim rect = page.Shapes.GetAllRangeRect
            ' The larger of the width and height ratios is used so both dimensions fit the paper,
            ' replacing the scale of 1 set at page initialization. Example: shapes spanning 840 x
            ' 300 on 420 x 297 paper give ratios 2 and about 1.01, so the scale is 2.
            Dim scale = Math.Max(rect.Width / page.PaperSize.Width, rect.Height / page.PaperSize.Height)
            page.PaperScale = scale
            ' Drawing happens only after the scale is set, so the output reflects the fitted
            ' scale.
            page.Draw()
        Next
    End Sub

    Private Sub Execute(ByVal sys As TubingSystem, ByVal floor As Floor)
        ' Entries from a previous run are cleared and a fresh dictionary is created, so shapes are
        ' looked up only among objects placed in this run.
        If _sysShapeDic IsNot Nothing Then
            _sysShapeDic.Clear()
        End If
        _sysShapeDic = New Dictionary(Of ISystemObject, SdoShape)

        ' A single-floor system is placed with no floor. Otherwise only the given floor is placed,
        ' and the Floor is kept in the page's Tag.
        If sys.FloorStructure = FloorStructureKey.Single Then
            Dim page = AddSdoPage()
            SetTubingSystem(sys, Nothing, page)
        Else
            Dim page = AddSdoPage()
            SetTubingSystem(sys, floor, page)
            page.Tag = floor
        End If

        ' The frame is added only after the system content has been placed on the page.
        AddDrawingFrame()
    End Sub

End Class
