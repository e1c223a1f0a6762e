' Adds power-supply drawing to the auto-wiring base class. DrawPowerSupply sends ventilator and
' ERV systems to the non-system path and all other systems to the system path.
' DrawPowerSupplyOutdoorUnit handles floors with separate manual power wiring: outside report mode
' it first deletes that floor's power items whose color type passes CheckNotMoveColorType, then
' redraws the outdoor supply. In every case it then gathers unit shapes from the floor's unit
' layer, draws the leak and shutoff devices, and places model-number labels on the decoration
' layer. The constructor prepares the current-rating text format and ampere unit only when that
' display is requested.
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' Only the non-system path receives instDiagList, and only the system path receives isReport,
    ''' so each optional argument matters to one branch alone.
    ''' </summary>
    Public Sub DrawPowerSupply(isDrawOption As Boolean, floorkey As Integer, Optional instDiagList As List(Of SdoShape) = Nothing, Optional isReport As Boolean = False)
        ' The system name must match one of these two strings exactly. Any other name goes to the
        ' system path.
        If _ts.SystemName = "Ventilators" OrElse _ts.SystemName = "ERV" Then
            ' isDrawSystem is an instance field, so the False set here stays for later calls on
            ' the same object.
            isDrawSystem = False
            drawPowerSupplyNotSystem(isDrawOption, floorkey, instDiagList)
        Else
            drawPowerSupplySystem(isDrawOption, floorkey, isReport)
        End If
    End Sub

    Public Sub DrawPowerSupplyOutdoorUnit(isDrawOption As Boolean, floorkey As Integer, Optional instDiagList As List(Of SdoShape) = Nothing)

        ' For ventilator and ERV systems this method skips the manual-wiring rebuild but still
        ' runs the unit and device drawing below.
        If _ts.SystemName = "Ventilators" OrElse _ts.SystemName = "ERV" Then
            isDrawSystem = False
        Else
            Dim drawLayer As Integer = mainLayer

            ' The flag is looked up with floorkey exactly as passed in. The
            ' negative-to-active-floor substitution happens only further down.
            If _ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                ' In report mode the existing wiring items are left alone and only the outdoor
                ' supply is drawn again.
                If Not DrawReport Then
                    ' The matching wires are copied into a separate list before any removal,
                    ' because removing from _ts.PowerWires while enumerating it would raise
                    ' InvalidOperationException.
                    Dim _powerWireList As New List(Of PowerWire)
                    For Each wire As PowerWire In _ts.PowerWires
                        If wire.FloorKey = floorkey Then
                            _powerWireList.Add(wire)
                        End If
                    Next
                    For Each wire As PowerWire In _powerWireList
                        ' Only items whose color type passes this check are deleted. Items that
                        ' fail it stay in the model and on the page.
                        If TubingSystem.PowerBaseData.CheckNotMoveColorType(wire.DrawColorType) Then
                            ' The wire's connections are cleared, its shape is taken off the page
                            ' if present, and then the wire is dropped from the model list.
                            ' Because the shape is nulled, nothing points to the removed shape.
                            wire.InItems.Clear()
                            wire.OutItems.Clear()
                            If _ts.SdoPage.Shapes.Contains(wire.Shape) Then
                                _ts.SdoPage.Shapes.Remove(wire.Shape, True)
                            End If
                            wire.Shape = Nothing
                            _ts.PowerWires.Remove(wire)
                        End If
                    Next

                    ' Breakers, decoration lines, texts and pull boxes below follow the same
                    ' two-pass pattern: gather by floor, then delete the ones that pass the color
                    ' check.
                    Dim _breakerDataList As New List(Of TubingSystem.CircuitBreakerData)
                    For Each _breaker As TubingSystem.CircuitBreakerData In _ts.CircuitBreakerDataList
                        If _breaker.FloorKey = floorkey Then
                            _breakerDataList.Add(_breaker)
                        End If
                    Next

                    For Each _breaker As TubingSystem.CircuitBreakerData In _breakerDataList
                        If TubingSystem.PowerBaseData.CheckNotMoveColorType(_breaker.DrawColorType) Then
                            If _ts.SdoPage.Shapes.Contains(_breaker.Shape) Then
                                _ts.SdoPage.Shapes.Remove(_breaker.Shape, True)
                            End If
                            _breaker.Shape = Nothing
                            _ts.CircuitBreakerDataList.Remove(_breaker)
                        End If
                    Next

                    Dim _drawPowerDecorateLineList As New List(Of TubingSystem.PowerDecorationLineData)
                    For Each _obj As TubingSystem.PowerDecorationLineData In _ts.PowerDecorationLineDataList
                        If _obj.FloorKey = floorkey Then
                            _drawPowerDecorateLineList.Add(_obj)
                        End If
                    Next

                    For Each _decorationLine As TubingSystem.PowerDecorationLineData In _drawPowerDecorateLineList
                        If TubingSystem.PowerBaseData.CheckNotMoveColorType(_decorationLine.DrawColorType) Then
                            If _ts.SdoPage.Shapes.Contains(_decorationLine.Shape) Then
                                _ts.SdoPage.Shapes.Remove(_decorationLine.Shape, True)
                            End If
                            _decorationLine.Shape = Nothing
                            _ts.PowerDecorationLineDataList.Remove(_decorationLine)
                        End If
                    Next

                    Dim _powerSupplyTextList As New List(Of TubingSystem.PowerSupplyTextData)
                    For Each _powerSupplyText As TubingSystem.PowerSupplyTextData In _ts.PowerSupplyTextDataList
                        If _powerSupplyText.FloorKey = floorkey Then
                            _powerSupplyTextList.Add(_powerSupplyText)
                        End If
                    Next

                    For Each _powerSupplyText As TubingSystem.PowerSupplyTextData In _powerSupplyTextList
                        If TubingSystem.PowerBaseData.CheckNotMoveColorType(_powerSupplyText.DrawColorType) Then
                            If _ts.SdoPage.Shapes.Contains(_powerSupplyText.Shape) Then
                                _ts.SdoPage.Shapes.Remove(_powerSupplyText.Shape, True)
                            End If
                            _powerSupplyText.Shape = Nothing
                            _ts.PowerSupplyTextDataList.Remove(_powerSupplyText)
                        End If
                    Next

                    Dim _pullboxList As New List(Of TubingSystem.PullBoxData)
                    For Each _pullbox As TubingSystem.PullBoxData In _ts.PullBoxDataList
                        If _pullbox.FloorKey = floorkey Then
                            _pullboxList.Add(_pullbox)
                        End If
                    Next

                    For Each _pullbox As TubingSystem.PullBoxData In _pullboxList
                        If TubingSystem.PowerBaseData.CheckNotMoveColorType(_pullbox.DrawColorType) Then
                            If _ts.SdoPage.Shapes.Contains(_pullbox.Shape) Then
                                _ts.SdoPage.Shapes.Remove(_pullbox.Shape, True)
                            End If
                            _pullbox.Shape = Nothing
                            _ts.PullBoxDataList.Remove(_pullbox)
                        End If
                    Next
                End If

                ' The outdoor supply is redrawn on the main layer with no large-system position,
                ' after the old items have been removed.
                drawOutdoorSupply(drawLayer, floorkey, _ts, GlobalModule.LargePACSysPos.none)

            End If
        End If

        Dim indoorUnitShapes As New List(Of SdoShape)
        Dim ventilatorShapes As New List(Of SdoShape)
        Dim outdoorUnitShape As SdoShape = Nothing
        ' A negative floorkey stands for the active floor. For example, -1 becomes
        ' _ts.ActiveFloorKey for the rest of the method.
        If floorkey < 0 Then
            floorkey = _ts.ActiveFloorKey
        End If
        Dim layerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit

        ' In a building with floors, the unit layer key is turned into that floor's own layer key.
        ' The floor's risers are also copied onto the main layer.
        If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso _ts.Floors.Any() Then
            layerKey = CType(_ts.ConvertToFloorLayerKey(CInt(layerKey), floorkey), GlobalModule.ReservedLayerKeys)
            Dim floorRisers As IEnumerable(Of Riser) = _ts.Risers.Where(Function(r) r.FloorKey = floorkey)
            If floorRisers.Any() Then
                For Each floorRiser As Riser In floorRisers
                    Dim copyLayers As List(Of SdoLayer) = Nothing
                    Dim copiedShapes As SdoShapeList = _ts.SdoPage.Shapes.AddShapeCopy(floorRiser.Shape, Nothing, copyLayers, True)
                    For Each copiedShape As SdoShape In copiedShapes
                        copiedShape.LayerKey = mainLayer
                        ' The riser copies are move-locked and placed on the main layer, so the
                        ' drawing shows them without letting them be dragged.
                        copiedShape.MoveLocked = True
                        copiedShape.Refresh()
                    Next
                Next
            End If
        End If

        ' The Where query is lazy. It is evaluated when the loop below runs, after the riser
        ' copies have been added, and those copies sit on mainLayer rather than layerKey.
        Dim layerShapes As IEnumerable(Of SdoShape) = _ts.SdoPage.Shapes.Where(Function(s) s.LayerKey = layerKey)
        For Each layerShape As SdoShape In layerShapes
            If layerShape.Tag IsNot Nothing Then
                ' A shape can land in more than one list only if its Tag matches more than one of
                ' these types. The checks are independent Ifs, not ElseIfs.
                If TypeOf layerShape.Tag Is IndoorUnit Then
                    indoorUnitShapes.Add(layerShape)
                End If
                If TypeOf layerShape.Tag Is Ventilator Then
                    ventilatorShapes.Add(layerShape)
                End If
                If TypeOf layerShape.Tag Is ERVKit Then
                    ventilatorShapes.Add(layerShape)
                End If
                ' Only the first outdoor-unit shape found on the layer is kept. Any later ones are
                ' ignored for model-number drawing.
                If outdoorUnitShape Is Nothing AndAlso TypeOf layerShape.Tag Is OutdoorUnit Then
                    outdoorUnitShape = layerShape
                End If
            End If
        Next

        ' The devices are drawn in a fixed order: flow-selector unit, then its leak-detector
        ' interface, then shutoff valve, then its interface, then the standalone leak-detector
        ' interface, then the indoor-unit option interface.
        drawFSUnit(floorkey)
        drawFSOptionLeakDetectorIF(floorkey)
        drawShutoffValve(floorkey)
        drawSVOptionLeakDetectorIF(floorkey)
        drawLeakDetectorIF(floorkey)
        drawIUOptionLeakDetectorIF(floorkey)

        For Each indoorUnitShape As SdoShape In indoorUnitShapes
            ' drawModelNo returns the label shapes it created. Each label is moved to the
            ' decoration layer and refreshed so the change shows.
            Dim modelNoShapes As List(Of SdoShape) = drawModelNo(indoorUnitShape, False)
            For Each modelNoShape As SdoShape In modelNoShapes
                modelNoShape.LayerKey = decorationLayer
                modelNoShape.Refresh()
            Next
        Next

        If outdoorUnitShape IsNot Nothing Then
            Dim outdoorModelNoShapes As List(Of SdoShape) = drawModelNo(outdoorUnitShape, False)
            For Each modelNoShape As SdoShape In outdoorModelNoShapes
                modelNoShape.LayerKey = decorationLayer
                modelNoShape.Refresh()
            Next
        End If
    End Sub

    ''' <summary>
    ''' The line color is a fixed RGB value (161, 71, 6) held as Object rather than Color.
    ''' </summary>
    Private ReadOnly defaultLineColor As Object = Color.FromArgb(161, 71, 6)
    Private Const PullBoxSize As Integer = 10
    Private Const MoveMFSOffsetX As Integer = 20
    Private Const MoveMFSOffsetY As Integer = 10
    Private drawnFlowSelectorKeys As New List(Of Integer)
    Private isDrawSystem As Boolean = True
    ''' <summary>
    ''' The power-supply link counter starts at 1.
    ''' </summary>
    Private powerSupplyLinkNumber As Integer = 1

    ''' <summary>
    ''' The three fields below keep their defaults unless the constructor enables the current-rating
    ''' display.
    ''' </summary>
    Private isShowMcaMocp As Boolean = False
    Private mcaMocpTextFormat As String = ""
    Private ampereUnit As String = ""

    ''' <summary>
    ''' isShowMcaMocp is copied into the field before anything checks it. The text resources are
    ''' loaded only when the display is enabled.
    ''' </summary>
    Public Sub New(ts As TubingSystem, Optional isShowMcaMocp As Boolean = False)
        MyBase.New(ts)
        Me.isShowMcaMocp = isShowMcaMocp
        If Me.isShowMcaMocp Then
            ' The format is built by joining with spaces, giving "<first resource> {0} / <second
            ' resource> {1}". For example, String.Format with 15 and 20 fills the two placeholders
            ' with those numbers.
            mcaMocpTextFormat = String.Join(" ", ResourceUtility.GetInstance.GetString("D0001F1283"), "{0}", "/",
                                            ResourceUtility.GetInstance.GetString("D0001F1284"), "{1}")
            ' When the display is off, both mcaMocpTextFormat and ampereUnit keep their "" initial
            ' values.
            ampereUnit = ResourceUtility.GetInstance.GetString("D0037F0009")
        End If
    End Sub

End Class
