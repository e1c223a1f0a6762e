' Draws the power-supply part of the wiring diagram, running from a pull box to a group of indoor
' units, ventilators or ERV kits, and builds the supply caption shown beside it. drawIndoorSupply
' and drawVentilatorSupply draw the same picture on _ts.SdoPage in the given layer. Each shifts a
' box left of the given point, draws a thick line back to that point and a short lead further
' left, then adds a row of 45° ticks whose count depends on the drawing level and on neutral use.
' When isShowMcaMocp is set, each also appends the summed MCA and the largest MOCP to the caption.
' GetIndoorUnitSupplyText picks the caption in priority order: LC fan power text, per-model
' supply, division text, then the outdoor unit's caption. drawPullBoxGroup tags its shapes with
' the point's ToString, and removePullBox matches points by that same text.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class AutoPowerSupply

  Inherits AutoWiring

  ''' <summary>
  ''' Draws a square with half-size 5 around targetPos, plus an X of two diagonals, and groups the
  ''' three shapes. Each part is tagged with targetPos.ToString, the text removePullBox matches
  ''' against. A negative floorKey means the active floor.
  ''' </summary>
  Private Sub drawPullBoxGroup(ByVal layer As ReservedLayerKeys, ByVal targetPos As Point, ByVal lineColor As Color, Optional ByVal floorKey As Integer = -1)

    Dim pullBoxSize As Integer = 5
    ' For targetPos (100, 50) the square spans X 95..105 and Y 45..55, filled white so lines
    ' beneath it are hidden.
    Dim rectDiv = _ts.SdoPage.Shapes.AddRectangle(targetPos.X - pullBoxSize, targetPos.Y + pullBoxSize, targetPos.X + pullBoxSize, targetPos.Y - pullBoxSize, layer)
    rectDiv.FillDraw = True
    rectDiv.LineColor = lineColor
    rectDiv.FillColor = Color.White
    rectDiv.LineWidth = lineWidth
    rectDiv.LinePrintWidth.Items.Clear()
    rectDiv.Refresh()
    rectDiv.Tag = targetPos.ToString

    Dim plData As SdoPolylineShape = Nothing
    plData = _ts.SdoPage.Shapes.AddPolyline(layer)
    ' This diagonal runs from (X-5, Y+5) to (X+5, Y-5), and the one added below crosses it from
    ' (X+5, Y+5) to (X-5, Y-5), forming the X inside the square.
    plData.Vertexes.Add(targetPos.X - pullBoxSize, targetPos.Y + pullBoxSize)
    plData.Vertexes.Add(targetPos.X + pullBoxSize, targetPos.Y - pullBoxSize)
    plData.LineColor = lineColor
    plData.LineWidth = lineWidth
    plData.LinePrintWidth.Items.Clear()
    plData.LineStyle = Drawing2D.DashStyle.Solid
    plData.Refresh()
    plData.Tag = targetPos.ToString
    Dim shapes As New SdoShapeList
    shapes.Add(rectDiv)
    shapes.Add(plData)

    plData = _ts.SdoPage.Shapes.AddPolyline(layer)
    plData.Vertexes.Add(targetPos.X + pullBoxSize, targetPos.Y + pullBoxSize)
    plData.Vertexes.Add(targetPos.X - pullBoxSize, targetPos.Y - pullBoxSize)
    plData.LineColor = lineColor
    plData.LineWidth = lineWidth
    plData.LinePrintWidth.Items.Clear()
    plData.LineStyle = Drawing2D.DashStyle.Solid
    plData.Refresh()
    plData.Tag = targetPos.ToString
    shapes.Add(plData)

    ' The floor key is resolved here so the registered PullBoxData never carries -1.
    If floorKey < 0 Then floorKey = _ts.ActiveFloorKey
    Dim pullBoxGroup = _ts.SdoPage.Shapes.AddGroup(shapes, layer)

    ' In report drawing the group is only drawn and is not added to PullBoxDataList, so it is not
    ' kept with the drawing data.
    If DrawReport Then Return
    '図面保持用データにプルボックスデータを追加
    Dim pulBoxData As New TubingSystem.PullBoxData(pullBoxGroup, floorKey, _ts.SdoPage)
    ' The data is built from the group just added to the page, so the group must exist before this
    ' point.
    pulBoxData.TakeInShapeParam()
    pulBoxData.DrawColorType = TubingSystem.PowerBaseData.ColorType.通常室内機
    pulBoxData.FloorKey = floorKey
    _ts.PullBoxDataList.Add(pulBoxData)
  End Sub

  ''' <summary>
  ''' Removes only the first point whose ToString equals removeTagData, the same format
  ''' drawPullBoxGroup writes into Tag. If nothing matches, the list is left unchanged.
  ''' </summary>
  Private Sub removePullBox(pullBoxies As List(Of Point), removeTagData As String)
    Dim removePullBoxList = (From item In pullBoxies Where item.ToString = removeTagData)
    If removePullBoxList.Any = False Then Return
    Dim removePullBox = removePullBoxList.First
    pullBoxies.Remove(removePullBox)
  End Sub

  ''' <summary>
  ''' 内機までの電源系DBの1単体描画処理
  ''' </summary>
  ''' <param name="floorkey">対象のフロアキー </param>
  ''' <param name="layer">図面レイヤ</param>
  ''' <param name="pullBoxPos">プルボックス座標</param>
  ''' <param name="lineColor">描画色</param>
  ''' <param name="drawMode">描画レベル</param>
  Public Sub drawIndoorSupply(ByVal floorkey As Integer, ByVal layer As ReservedLayerKeys, ByVal pullBoxPos As Point,
                              ByVal lineColor As Color, ByVal drawMode As Integer, Optional ByVal indoorShapes As List(Of SdoShape) = Nothing)

    '集合プルボックス描画座標決定
    Dim pullBoxAdjust As Integer = 40
    ' The box centre moves left of pullBoxPos by 40 for a large PAC system and by 70 otherwise.
    ' For pullBoxPos X=500 that gives 460 or 430.
    If _ts.isLargePAC = False Then
      pullBoxAdjust = 70
    End If
    Dim pullBoxPosMove As New Point
    pullBoxPosMove = pullBoxPos
    pullBoxPosMove.X -= pullBoxAdjust
    'プルボックスグループの描画
    Dim adjustX As Double = 20
    ' When the returned shape's Tag is set, it is read as CircuitBreakerData, and its UniqueKey
    ' links the caption drawn at the end to this box. A key of 0 means no link.
    Dim pullBoxRect = drawingPowerSupplyBox(layer, drawMode, lineColor, pullBoxPosMove, floorkey, False)
    Dim pullBoxTag As Integer = 0
    If pullBoxRect.Tag IsNot Nothing Then
      pullBoxTag = CType(pullBoxRect.Tag, TubingSystem.CircuitBreakerData).UniqueKey
    End If
    '太電線描画用座標決定
    drawPowerSupplyLine(layer, drawMode, lineColor, pullBoxPosMove.X + adjustX, pullBoxPos.Y, pullBoxPos.X, pullBoxPos.Y, floorkey, Nothing)
    ' Short lead that starts 20 left of the centre and runs 30 further left, e.g. X 410 to 380 for
    ' centre 430.
    drawPowerSupplyLine(layer, drawMode, lineColor, pullBoxPosMove.X - adjustX, pullBoxPos.Y, pullBoxPosMove.X - adjustX - 30, pullBoxPos.Y, floorkey, Nothing)

    '細電線座標位置移動
    Dim fineWireWiringPosMove As New Point
    fineWireWiringPosMove = pullBoxPosMove
    ' Ticks start 30 left of the centre, e.g. X 400 for centre 430. Up to five ticks spaced 4
    ' apart (400 down to 384) therefore stay on the lead drawn above.
    fineWireWiringPosMove.X -= adjustX + 10
    '細電線基本描画定数
    Dim lineAdjust As Integer = 4
    ' Each tick is a slash of half-length 4 at 45°, so sin and cos both give about 2.83. A tick
    ' runs from (x+2.83, y+2.83) to (x-2.83, y-2.83).
    Dim rotateAngle As Double = 45 * Math.PI / 180
    Dim rotateAdjustX As Double = Math.Sin(rotateAngle) * lineAdjust
    Dim rotateAdjustY As Double = Math.Cos(rotateAngle) * lineAdjust
    '壁付け描画
    Dim mcaMocpText As String = String.Empty
    ' indoorShapes must hold at least one shape, since First is read unconditionally. The first
    ' shape's Tag alone decides the caption, while MCA and MOCP below use every shape.
    Dim firstIndoorUnit As IndoorUnit
    firstIndoorUnit = TryCast(indoorShapes.First.Tag, IndoorUnit)

    ' SystemName is compared as text with the enum names. For Ventilators and ERV the caption
    ' stays empty unless the first tag has the matching type and a MasterDivision. Every other
    ' system always asks GetIndoorUnitSupplyText, even when the first tag is not an IndoorUnit.
    Select Case _ts.SystemName
      Case TubingSystemName.Ventilators.ToString
        Dim firstVentilator As Ventilator
        firstVentilator = TryCast(indoorShapes.First.Tag, Ventilator)
        If firstVentilator Is Nothing Then Exit Select
        If firstVentilator.MasterDivision Is Nothing Then Exit Select
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstVentilator)
      Case TubingSystemName.ERV.ToString
        Dim firstErvKit As ERVKit
        firstErvKit = TryCast(indoorShapes.First.Tag, ERVKit)
        If firstErvKit Is Nothing Then Exit Select
        If firstErvKit.MasterDivision Is Nothing Then Exit Select
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstErvKit)
      Case Else
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstIndoorUnit)
    End Select

    ' The system diagram draws maxPhaseCount+1 ticks because the loop bound is inclusive. That is
    ' 5 ticks, or 4 when the first unit's master marks the neutral as unused.
    If drawMode >= DrawModes.Report Then
      '電源系統図
      Dim maxPhaseCount As Integer = 4
      If firstIndoorUnit IsNot Nothing AndAlso firstIndoorUnit.Master.NonuseNewtralPoint = True Then maxPhaseCount -= 1
      For index = 0 To maxPhaseCount
        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.通常室内機, lineColor, fineWireWiringPosMove.X + rotateAdjustX, fineWireWiringPosMove.Y + rotateAdjustY,
                                      fineWireWiringPosMove.X - rotateAdjustX, fineWireWiringPosMove.Y - rotateAdjustY, floorkey)
        fineWireWiringPosMove.X -= lineAdjust
      Next
    Else
      '詳細図
      Dim maxPhaseCount As Integer = 2
      ' The detailed drawing gets 3 ticks, or 2 without neutral. A large PAC system is reset to 3
      ' after the neutral check, so it always gets 3.
      If firstIndoorUnit IsNot Nothing AndAlso firstIndoorUnit.Master.NonuseNewtralPoint = True Then maxPhaseCount -= 1
      If _ts.isLargePAC = True Then maxPhaseCount = 2
      For index = 0 To maxPhaseCount
        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.通常室内機, lineColor, fineWireWiringPosMove.X + rotateAdjustX, fineWireWiringPosMove.Y + rotateAdjustY,
                                      fineWireWiringPosMove.X - rotateAdjustX, fineWireWiringPosMove.Y - rotateAdjustY, floorkey)
        fineWireWiringPosMove.X -= lineAdjust
      Next
    End If

    'mca mocp文字生成処理(基板別の為drawIndoorSwitchBoxへの処理移植不可)
    If isShowMcaMocp = True Then
      Dim mcaValue As Decimal = 0D
      Dim mocpValue As Decimal = 0D
      ' MCA is summed over all units, while MOCP keeps the largest single value. Units with MCA
      ' 1.2 and 0.8 and MOCP 15 and 20 give 2.0 and 20. Shapes whose Tag is not this system's
      ' type, or whose Master is Nothing, add nothing.
      For Each indoorShape In indoorShapes
        Select Case _ts.SystemName
          Case TubingSystemName.Ventilators.ToString
            Dim ventilatorTag As Ventilator
            ventilatorTag = TryCast(indoorShape.Tag, Ventilator)
            If ventilatorTag Is Nothing = True Then Continue For
            Dim fixedVentilator As FixedVentilator
            fixedVentilator = ventilatorTag.Master
            If fixedVentilator Is Nothing Then Continue For
            ' Both values are read for the document's Cycle setting.
            mcaValue += fixedVentilator.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedVentilator.GetMOCPValue(_ts.Document.Properties.Cycle))
          Case TubingSystemName.ERV.ToString
            Dim ervKitTag As ERVKit
            ervKitTag = TryCast(indoorShape.Tag, ERVKit)
            If ervKitTag Is Nothing = True Then Continue For
            Dim fixedERVKit As FixedERVKit
            fixedERVKit = ervKitTag.Master
            If fixedERVKit Is Nothing Then Continue For
            mcaValue += fixedERVKit.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedERVKit.GetMOCPValue(_ts.Document.Properties.Cycle))
          Case Else
            Dim indoorTag As IndoorUnit
            indoorTag = TryCast(indoorShape.Tag, IndoorUnit)
            If indoorTag Is Nothing = True Then Continue For
            Dim fixedIndoorUnit As FixedIndoorUnit
            fixedIndoorUnit = indoorTag.Master
            If fixedIndoorUnit Is Nothing Then Continue For
            mcaValue += fixedIndoorUnit.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedIndoorUnit.GetMOCPValue(_ts.Document.Properties.Cycle))
        End Select
      Next
      ' The MCA/MOCP line is added only when either total is nonzero. The caption position then
      ' shifts 10 in Y to make room for the extra line.
      If mcaValue <> 0D OrElse mocpValue <> 0D Then
        mcaMocpText &= Environment.NewLine
        mcaMocpText &= String.Format(mcaMocpTextFormat, mcaValue.ToString + ampereUnit, mocpValue.ToString + ampereUnit)
        pullBoxPosMove.Y += 10
      End If
    End If

    If String.IsNullOrEmpty(mcaMocpText) = False Then
      ' The caption is pinned by its left middle at the box centre X, offset in Y by
      ' MoveMFSOffsetX. pullBoxTag ties it to the drawn box.
      drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.通常室内機, pullBoxPosMove.X, pullBoxPosMove.Y + MoveMFSOffsetX, mcaMocpText, layer, lineColor, floorkey, SdoShapePinTypes.LeftMiddle, False, pullBoxTag)
    End If

  End Sub

  ''' <summary>
  ''' 内機までの電源系DBの1単体描画処理
  ''' </summary>
  ''' <param name="floorkey">対象のフロアキー </param>
  ''' <param name="layer">図面レイヤ</param>
  ''' <param name="pullBoxPos">プルボックス座標</param>
  ''' <param name="lineColor">描画色</param>
  ''' <param name="drawMode">描画レベル</param>
  Public Sub drawVentilatorSupply(ByVal floorkey As Integer, ByVal layer As ReservedLayerKeys, ByVal pullBoxPos As Point,
                              ByVal lineColor As Color, ByVal drawMode As Integer, Optional ByVal indoorShapes As List(Of SdoShape) = Nothing)

    'プルボックスグループの描画
    Dim pullBoxPosMove As New Point
    ' This lays out the same picture as drawIndoorSupply but builds the box and lines as plain
    ' page shapes instead of using the power-supply helpers. The shift is always 70, whatever the
    ' system size.
    pullBoxPosMove = pullBoxPos
    pullBoxPosMove.X -= 70
    Dim adjustX As Double = 20
    ' The box is 40 wide and 10 high: X centre±20, Y pullBoxPos.Y±5. With pullBoxPos (500, 50) it
    ' spans X 410..450.
    Dim pullBoxRect = _ts.SdoPage.Shapes.AddRectangle(pullBoxPosMove.X - adjustX, pullBoxPos.Y + 5, pullBoxPosMove.X + adjustX, pullBoxPos.Y - 5, layer)
    pullBoxRect.FillDraw = True
    pullBoxRect.LineColor = lineColor
    pullBoxRect.FillColor = Color.White
    pullBoxRect.LineWidth = lineWidth
    pullBoxRect.LinePrintWidth.Items.Clear()
    pullBoxRect.Refresh()
    '太電線描画用座標決定
    Dim plData = _ts.SdoPage.Shapes.AddPolyline(layer)
    ' Thick line from the box's right edge back to the original point.
    plData.Vertexes.Add(pullBoxPosMove.X + adjustX, pullBoxPos.Y)
    plData.Vertexes.Add(pullBoxPos.X, pullBoxPos.Y)
    plData.LineColor = lineColor
    plData.LineWidth = lineWidth
    plData.LinePrintWidth.Items.Clear()
    plData.LineStyle = Drawing2D.DashStyle.Solid
    plData.Refresh()

    plData = _ts.SdoPage.Shapes.AddPolyline(layer)
    ' Lead from the box's left edge running 30 further left.
    plData.Vertexes.Add(pullBoxPosMove.X - adjustX, pullBoxPos.Y)
    plData.Vertexes.Add(pullBoxPosMove.X - adjustX - 30, pullBoxPos.Y)
    plData.LineColor = lineColor
    plData.LineWidth = lineWidth
    plData.LinePrintWidth.Items.Clear()
    plData.LineStyle = Drawing2D.DashStyle.Solid
    plData.Refresh()

    '細電線座標位置移動
    Dim fineWireWiringPosMove As New Point
    fineWireWiringPosMove = pullBoxPosMove
    ' Ticks start 30 left of the box centre, 10 inside the lead's start.
    fineWireWiringPosMove.X -= adjustX + 10
    '細電線基本描画定数
    Dim lineAdjust As Integer = 4
    Dim rotateAngle As Double = 45 * Math.PI / 180
    Dim rotateAdjustX As Double = Math.Sin(rotateAngle) * lineAdjust
    Dim rotateAdjustY As Double = Math.Cos(rotateAngle) * lineAdjust
    '壁付け描画
    Dim mcaMocpText As String = String.Empty
    Dim firstIndoorUnit As IndoorUnit
    firstIndoorUnit = TryCast(indoorShapes.First.Tag, IndoorUnit)

    Select Case _ts.SystemName
      Case TubingSystemName.Ventilators.ToString
        Dim firstVentilator As Ventilator
        firstVentilator = TryCast(indoorShapes.First.Tag, Ventilator)
        If firstVentilator Is Nothing Then Exit Select
        If firstVentilator.MasterDivision Is Nothing Then Exit Select
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstVentilator)
      Case TubingSystemName.ERV.ToString
        Dim firstErvKit As ERVKit
        firstErvKit = TryCast(indoorShapes.First.Tag, ERVKit)
        If firstErvKit Is Nothing Then Exit Select
        If firstErvKit.MasterDivision Is Nothing Then Exit Select
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstErvKit)
      Case Else
        mcaMocpText = AutoPowerSupply.GetIndoorUnitSupplyText(_ts, firstIndoorUnit)
    End Select

    If drawMode >= DrawModes.Report Then
      '電源系統図
      Dim maxPhaseCount As Integer = 4
      ' The system diagram draws 5 ticks, or 4 when the neutral is unused.
      If firstIndoorUnit IsNot Nothing AndAlso firstIndoorUnit.Master.NonuseNewtralPoint = True Then maxPhaseCount -= 1
      For index = 0 To maxPhaseCount
        Dim plData2 = _ts.SdoPage.Shapes.AddPolyline(layer)
        plData2.Vertexes.Add(fineWireWiringPosMove.X + rotateAdjustX, fineWireWiringPosMove.Y + rotateAdjustY)
        plData2.Vertexes.Add(fineWireWiringPosMove.X - rotateAdjustX, fineWireWiringPosMove.Y - rotateAdjustY)
        plData2.LineColor = lineColor
        plData2.LineWidth = lineWidth
        plData2.LinePrintWidth.Items.Clear()
        plData2.LineStyle = Drawing2D.DashStyle.Solid
        plData2.Refresh()
        fineWireWiringPosMove.X -= lineAdjust
      Next
    Else
      '詳細図
      Dim maxPhaseCount As Integer = 2
      ' Unlike drawIndoorSupply, there is no large PAC override here, so this gives 3 ticks, or 2
      ' without neutral.
      If firstIndoorUnit IsNot Nothing AndAlso firstIndoorUnit.Master.NonuseNewtralPoint = True Then maxPhaseCount -= 1
      For index = 0 To maxPhaseCount
        Dim plData2 = _ts.SdoPage.Shapes.AddPolyline(layer)
        plData2.Vertexes.Add(fineWireWiringPosMove.X + rotateAdjustX, fineWireWiringPosMove.Y + rotateAdjustY)
        plData2.Vertexes.Add(fineWireWiringPosMove.X - rotateAdjustX, fineWireWiringPosMove.Y - rotateAdjustY)
        plData2.LineColor = lineColor
        plData2.LineWidth = lineWidth
        plData2.LinePrintWidth.Items.Clear()
        plData2.LineStyle = Drawing2D.DashStyle.Solid
        plData2.Refresh()
        fineWireWiringPosMove.X -= lineAdjust
      Next
    End If

    'mca mocp文字生成処理(基板別の為drawIndoorSwitchBoxへの処理移植不可)
    If isShowMcaMocp = True Then
      Dim mcaValue As Decimal = 0D
      Dim mocpValue As Decimal = 0D
      ' Same totals as drawIndoorSupply: the MCA sum and the largest MOCP across every shape of
      ' the matching type.
      For Each indoorShape In indoorShapes
        Select Case _ts.SystemName
          Case TubingSystemName.Ventilators.ToString
            Dim ventilatorTag As Ventilator
            ventilatorTag = TryCast(indoorShape.Tag, Ventilator)
            If ventilatorTag Is Nothing = True Then Continue For
            Dim fixedVentilator As FixedVentilator
            fixedVentilator = ventilatorTag.Master
            If fixedVentilator Is Nothing Then Continue For
            mcaValue += fixedVentilator.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedVentilator.GetMOCPValue(_ts.Document.Properties.Cycle))
          Case TubingSystemName.ERV.ToString
            Dim ervKitTag As ERVKit
            ervKitTag = TryCast(indoorShape.Tag, ERVKit)
            If ervKitTag Is Nothing Then Continue For
            Dim fixedERVKit As FixedERVKit
            fixedERVKit = ervKitTag.Master
            If fixedERVKit Is Nothing Then Continue For
            mcaValue += fixedERVKit.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedERVKit.GetMOCPValue(_ts.Document.Properties.Cycle))
          Case Else
            Dim indoorTag As IndoorUnit
            indoorTag = TryCast(indoorShape.Tag, IndoorUnit)
            If indoorTag Is Nothing = True Then Continue For
            Dim fixedIndoorUnit As FixedIndoorUnit
            fixedIndoorUnit = indoorTag.Master
            If fixedIndoorUnit Is Nothing Then Continue For
            mcaValue += fixedIndoorUnit.GetMCAValue(_ts.Document.Properties.Cycle)
            mocpValue = Math.Max(mocpValue, fixedIndoorUnit.GetMOCPValue(_ts.Document.Properties.Cycle))
        End Select
      Next
      If mcaValue <> 0D OrElse mocpValue <> 0D Then
        mcaMocpText &= Environment.NewLine
        mcaMocpText &= String.Format(mcaMocpTextFormat, mcaValue.ToString + ampereUnit, mocpValue.ToString + ampereUnit)
        pullBoxPosMove.Y += 10
      End If
    End If

    If String.IsNullOrEmpty(mcaMocpText) = False Then
      ' The caption is drawn with drawWiringText, which takes no floor key or box key, so here it
      ' is not tied to the box.
      drawWiringText(pullBoxPosMove.X, pullBoxPosMove.Y + MoveMFSOffsetX, mcaMocpText, layer, lineColor, SdoShapePinTypes.LeftMiddle, False)
    End If

  End Sub

  ''' <summary>
  ''' Returns the first caption that applies. LC systems use the indoor master's fan power text for
  ''' the document cycle. Otherwise it uses a non-empty PowerSupply from the model table, then the
  ''' division's electrical text for Ventilators or ERV, and finally the IU caption of the first
  ''' outdoor unit. The result is empty when nothing applies.
  ''' </summary>
  Public Shared Function GetIndoorUnitSupplyText(ByVal ts As TubingSystem, ByVal iuObject As ISystemObject, Optional ByVal isDrawTS As Boolean = True) As String

    Dim ret As String = String.Empty

    Dim iu As IndoorUnit = TryCast(iuObject, IndoorUnit)

    'LCはMCA MOCP
    If ts.IsLC Then
      Dim cycleType As CycleKeys = ts.Document.Properties.Cycle
      ' In the LC branch iuObject must be an IndoorUnit, since iu is used here without a null
      ' check.
      ret = iu.Master().FanPowerText(cycleType)
    Else
      Dim masterItem As FixedIndoorUnitProperty2 = Nothing
      If iu IsNot Nothing Then
        ' When several rows share the SmapName, the first one wins. A non-IndoorUnit object skips
        ' the lookup and goes to the fallbacks.
        masterItem = FixedDatas.IndoorUnitProperties2.Where(Function(item) item.SmapName = iu.SMAPCode).FirstOrDefault
      End If
      If masterItem Is Nothing = False AndAlso masterItem.PowerSupply Is Nothing = False AndAlso masterItem.PowerSupply <> "" Then
        ret = masterItem.PowerSupply
      Else
        Dim divisionMaster As String = ""
        Dim cycleType As CycleKeys = ts.Document.Properties.Cycle
        ' Only Ventilators and ERV systems have a division fallback. Any other system goes
        ' straight to the outdoor unit caption.
        Select Case ts.SystemName
          Case TubingSystemName.Ventilators.ToString
            Dim division As Ventilator = TryCast(iuObject, Ventilator)
            If division Is Nothing = False AndAlso division.MasterDivision Is Nothing = False Then
              divisionMaster = division.MasterDivision.ErectricalText(cycleType)
            End If
          Case TubingSystemName.ERV.ToString
            Dim ervKitObject As ERVKit = TryCast(iuObject, ERVKit)
            If ervKitObject IsNot Nothing Then
              If ervKitObject.MasterDivision IsNot Nothing Then
                divisionMaster = ervKitObject.MasterDivision.ErectricalText(cycleType)
              End If
            End If
        End Select
        If divisionMaster = "" Then
          ' Outdoor units without a shape are ignored. A large PAC system replaces the list with
          ' the first unit of System1.
          Dim olist = ts.OutdoorUnits.Where(Function(item) item.Shape IsNot Nothing)
          If ts.isLargePAC Then
            olist = {ts.LargePACUnits.Item(GlobalModule.LargePACSysPos.System1).Units.First}
          End If
          If isDrawTS = False Then
            ' With isDrawTS False, the units come from the first system in OwnerCollection that is
            ' neither Ventilators nor ERV, overriding the large PAC choice. At least one such
            ' system must exist, since First is used.
            Dim ous As OutdoorUnits = ts.OwnerCollection.Where(Function(item) item.SystemName <> TubingSystemName.Ventilators.ToString AndAlso item.SystemName <> TubingSystemName.ERV.ToString).First.OutdoorUnits
            olist = ous.Where(Function(item2) item2.Shape IsNot Nothing)
          End If
          ' An empty list leaves ret empty.
          If olist.Count > 0 Then
            ret = olist.First.Master.ErectricalCaptionIU
          End If
        Else
          ret = divisionMaster
        End If
      End If
    End If

    Return ret

  End Function

  ''' <summary>Names of the special systems compared with SystemName as text.</summary>
  Private Enum TubingSystemName
    ''' <summary>
    ''' The ToString of each member is compared with SystemName, so these names must match that text
    ''' exactly.
    ''' </summary>
    Ventilators
    ERV
  End Enum

  ''' <summary>描画レベル: 1 is the system diagram (系統図).</summary>
  Private Enum DrawModes
    ''' <summary>
    ''' drawMode values of 1 and above take the system-diagram branch; lower values take the
    ''' detailed branch.
    ''' </summary>
    Report = 1
  End Enum

End Class
