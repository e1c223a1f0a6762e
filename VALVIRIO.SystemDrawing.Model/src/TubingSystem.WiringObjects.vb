' Keeps the control-wiring and power-wiring records of a tubing system in step with their drawing
' shapes on the shared page _sdoPage. Control wiring covers three lists: control wires, decoration
' lines and U1U2 text. Power wiring covers five: power wires, circuit breakers, power supply text,
' power decoration lines and pull boxes. A record holds a Shape on the page, or Nothing when it
' has none. The Clear methods either drop records together with their shapes, or (removeList
' False) call TakeInShapeParam and detach the shape, which leaves the record for
' RemakeShapeControlWiringObjects to redraw. A floorKey of 0 or less selects every floor, and a
' floor change rewrites both the record's FloorKey and its shape's layer key.
Imports System.Drawing.Drawing2D
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects.NumericExpression
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystem
  Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "制御配線関連"

  ''' <summary>
  ''' 制御配線オブジェクトを削除する
  ''' </summary>
  Public Sub ClearControlWiringObjects(Optional ByVal floorKey As Integer = 0, Optional ByVal removeList As Boolean = True)

    ' Records to drop are gathered here and removed after the loop. Removing them inside the For
    ' Each would change _controlWires while it is being enumerated.
    Dim controlWireList As New List(Of ControlWire)
    For Each controlWire As ControlWire In _controlWires
      If floorKey <= 0 OrElse controlWire.FloorKey = floorKey Then
        ' A record with no shape, or whose shape is no longer on the page, is only ever dropped.
        ' With removeList False it is left exactly as it is, including a stale Shape reference.
        If controlWire.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(controlWire.Shape) Then
          If removeList Then
            controlWireList.Add(controlWire)
          End If
        Else
          If removeList Then
            ' The record's Shape field is not cleared here because the whole record leaves
            ' _controlWires in the loop below.
            _sdoPage.Shapes.Remove(controlWire.Shape, True)
            controlWireList.Add(controlWire)
          Else
            ' TakeInShapeParam runs while the shape is still on the page, before the shape is
            ' removed and the reference set to Nothing. The Nothing Shape is what
            ' RemakeShapeControlWiringObjects later looks for.
            controlWire.TakeInShapeParam()
            _sdoPage.Shapes.Remove(controlWire.Shape, True)
            controlWire.Shape = Nothing
          End If
        End If
      End If
    Next
    For i As Integer = 0 To controlWireList.Count - 1
      _controlWires.Remove(controlWireList(i))
    Next

    ' Decoration lines go through the same filter and the same two branches as control wires.
    ' Their removal is likewise deferred until after enumeration.
    Dim decorationLineDataList As New List(Of DecorationLineData)
    For Each decorationLineData As DecorationLineData In _decorationLineDataList
      If floorKey <= 0 OrElse decorationLineData.FloorKey = floorKey Then
        If decorationLineData.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(decorationLineData.Shape) Then
          If removeList Then
            decorationLineDataList.Add(decorationLineData)
          End If
        Else
          If removeList Then
            _sdoPage.Shapes.Remove(decorationLineData.Shape, True)
            decorationLineDataList.Add(decorationLineData)
          Else
            decorationLineData.TakeInShapeParam()
            _sdoPage.Shapes.Remove(decorationLineData.Shape, True)
            decorationLineData.Shape = Nothing
          End If
        End If
      End If
    Next
    For i As Integer = 0 To decorationLineDataList.Count - 1
      _decorationLineDataList.Remove(decorationLineDataList(i))
    Next

    ' U1U2 text records follow the identical pattern. Their shapes are text shapes rather than
    ' polylines.
    Dim u1u2TextList As New List(Of U1U2TextData)
    For Each u1u2TextData As U1U2TextData In _u1u2TextDataList
      If floorKey <= 0 OrElse u1u2TextData.FloorKey = floorKey Then
        If u1u2TextData.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(u1u2TextData.Shape) Then
          If removeList Then
            u1u2TextList.Add(u1u2TextData)
          End If
        Else
          If removeList Then
            _sdoPage.Shapes.Remove(u1u2TextData.Shape, True)
            u1u2TextList.Add(u1u2TextData)
          Else
            u1u2TextData.TakeInShapeParam()
            _sdoPage.Shapes.Remove(u1u2TextData.Shape, True)
            u1u2TextData.Shape = Nothing
          End If
        End If
      End If
    Next
    For i As Integer = 0 To u1u2TextList.Count - 1
      _u1u2TextDataList.Remove(u1u2TextList(i))
    Next

    ' For a large PAC, CreateDefrostLine_PAC(False) runs after all three lists are processed. It
    ' runs whatever floorKey or removeList was passed.
    If isLargePAC Then
      Dim auto As New AutoWiring(Me)
      auto.CreateDefrostLine_PAC(False)
    End If
  End Sub

  ''' <summary>
  ''' Works like ClearControlWiringObjects but only touches items drawn in the
  ''' SpgDrawingConfig.ControlWire_U3U4 colour. It never calls AutoWiring afterwards.
  ''' </summary>
  Public Sub ClearControlWiring_Defrost(Optional ByVal floorKey As Integer = 0, Optional ByVal removeList As Boolean = True)

    Dim controlWireList As New List(Of ControlWire)
    For Each controlWire As ControlWire In _controlWires
      ' Colours are compared with ToArgb because Color equality also compares the colour's name. A
      ' named colour and an ARGB-built colour with the same value would otherwise differ.
      If controlWire.LineColor.ToArgb.Equals(SpgDrawingConfig.ControlWire_U3U4.ToArgb) Then
        If floorKey <= 0 OrElse controlWire.FloorKey = floorKey Then
          If controlWire.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(controlWire.Shape) Then
            If removeList Then
              controlWireList.Add(controlWire)
            End If
          Else
            If removeList Then
              _sdoPage.Shapes.Remove(controlWire.Shape, True)
              controlWireList.Add(controlWire)
            Else
              controlWire.TakeInShapeParam()
              _sdoPage.Shapes.Remove(controlWire.Shape, True)
              controlWire.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To controlWireList.Count - 1
      _controlWires.Remove(controlWireList(i))
    Next

    ' Decoration lines are matched on their shape's LineColor, not on a record field.
    Dim decorationLineDataList As New List(Of DecorationLineData)
    For Each decorationLineData As DecorationLineData In _decorationLineDataList
      ' The colour test needs a shape, so a decoration line without one is never selected. Only
      ' lines whose shape is off the page can reach the drop-only branch below.
      If decorationLineData.Shape IsNot Nothing AndAlso decorationLineData.Shape.LineColor.ToArgb.Equals(SpgDrawingConfig.ControlWire_U3U4.ToArgb) Then
        If floorKey <= 0 OrElse decorationLineData.FloorKey = floorKey Then
          If decorationLineData.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(decorationLineData.Shape) Then
            If removeList Then
              decorationLineDataList.Add(decorationLineData)
            End If
          Else
            If removeList Then
              _sdoPage.Shapes.Remove(decorationLineData.Shape, True)
              decorationLineDataList.Add(decorationLineData)
            Else
              decorationLineData.TakeInShapeParam()
              _sdoPage.Shapes.Remove(decorationLineData.Shape, True)
              decorationLineData.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To decorationLineDataList.Count - 1
      _decorationLineDataList.Remove(decorationLineDataList(i))
    Next

    Dim u1u2TextList As New List(Of U1U2TextData)
    For Each u1u2TextData As U1U2TextData In _u1u2TextDataList
      ' U1U2 text is matched on the shape's TextColor, so text records without a shape are
      ' likewise skipped here.
      If u1u2TextData.Shape IsNot Nothing AndAlso u1u2TextData.Shape.TextColor.ToArgb.Equals(SpgDrawingConfig.ControlWire_U3U4.ToArgb) Then
        If floorKey <= 0 OrElse u1u2TextData.FloorKey = floorKey Then
          If u1u2TextData.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(u1u2TextData.Shape) Then
            If removeList Then
              u1u2TextList.Add(u1u2TextData)
            End If
          Else
            If removeList Then
              _sdoPage.Shapes.Remove(u1u2TextData.Shape, True)
              u1u2TextList.Add(u1u2TextData)
            Else
              u1u2TextData.TakeInShapeParam()
              _sdoPage.Shapes.Remove(u1u2TextData.Shape, True)
              u1u2TextData.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To u1u2TextList.Count - 1
      _u1u2TextDataList.Remove(u1u2TextList(i))
    Next
  End Sub

  ''' <summary>
  ''' 制御配線オブジェクトのフロアキーを変更する
  ''' </summary>
  Public Sub SetFloorKeyControlWiringObjects(ByVal beforeFloorKey As Integer, ByVal afterFloorKey As Integer)

    ' Only records currently on beforeFloorKey change. For example, moving floor 3 to floor 5
    ' leaves floor-1 records untouched. The layer key for control wiring is derived with 2 as
    ' ConvertToFloorLayerKey's first argument.
    For Each controlWire As ControlWire In _controlWires
      If controlWire.FloorKey = beforeFloorKey Then
        controlWire.FloorKey = afterFloorKey
        ' A record without a shape only gets the new FloorKey. RemakeShapeControlWiringObjects
        ' later reads that FloorKey when it computes the layer.
        If controlWire.Shape IsNot Nothing Then
          controlWire.Shape.LayerKey = Me.ConvertToFloorLayerKey(2, afterFloorKey)
        End If
      End If
    Next

    For Each decorationLineData As DecorationLineData In _decorationLineDataList
      If decorationLineData.FloorKey = beforeFloorKey Then
        decorationLineData.FloorKey = afterFloorKey
        If decorationLineData.Shape IsNot Nothing Then
          decorationLineData.Shape.LayerKey = Me.ConvertToFloorLayerKey(2, afterFloorKey)
        End If
      End If
    Next

    For Each u1u2TextData As U1U2TextData In _u1u2TextDataList
      If u1u2TextData.FloorKey = beforeFloorKey Then
        u1u2TextData.FloorKey = afterFloorKey
        If u1u2TextData.Shape IsNot Nothing Then
          u1u2TextData.Shape.LayerKey = Me.ConvertToFloorLayerKey(2, afterFloorKey)
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Builds shapes only for entries whose Shape is Nothing, so entries that already have a shape
  ''' are never drawn twice. floorKey 0 or less covers every floor. The layer key is computed from
  ''' each entry's own floor.
  ''' </summary>
  Public Sub RemakeShapeControlWiringObjects(Optional ByVal floorKey As Integer = 0)

    For Each controlWire As ControlWire In _controlWires
      If controlWire.Shape Is Nothing Then
        If floorKey <= 0 OrElse controlWire.FloorKey = floorKey Then
          ' Each control wire becomes a polyline with exactly two vertices, from Pin1 to Pin2.
          Dim polylineShape As SdoPolylineShape = SdoPage.Shapes.AddPolyline(2)
          Me.InitializeSpgSdoPolylineShape(polylineShape, InputModeTypes.操作配線, 0)
          ' The Tag links the shape back to its record, so code holding only the shape can reach
          ' the record.
          polylineShape.Tag = controlWire
          polylineShape.Vertexes.Add(controlWire.Pin1.X, controlWire.Pin1.Y)
          polylineShape.Vertexes.Add(controlWire.Pin2.X, controlWire.Pin2.Y)
          polylineShape.LineColor = controlWire.LineColor
          polylineShape.LineWidth = 1
          ' These settings come after InitializeSpgSdoPolylineShape, so whatever width, print
          ' widths or dash style it set is overridden. Every rebuilt wire ends up solid and width
          ' 1.
          polylineShape.LinePrintWidth.Items.Clear()
          polylineShape.LineStyle = DashStyle.Solid
          polylineShape.LayerKey = Me.ConvertToFloorLayerKey(2, controlWire.FloorKey)
          polylineShape.Refresh()
          ' Shape is assigned last. A later call then sees a non-Nothing Shape and skips this
          ' record.
          controlWire.Shape = polylineShape
        End If
      End If
    Next

    For Each decorationLineData As DecorationLineData In _decorationLineDataList
      If decorationLineData.Shape Is Nothing Then
        If floorKey <= 0 OrElse decorationLineData.FloorKey = floorKey Then
          Dim polylineShape As SdoPolylineShape = SdoPage.Shapes.AddPolyline(2)
          Me.InitializeSpgSdoPolylineShape(polylineShape, InputModeTypes.操作配線, 0)
          polylineShape.Tag = decorationLineData
          polylineShape.Vertexes.Add(decorationLineData.Pin1.X, decorationLineData.Pin1.Y)
          polylineShape.Vertexes.Add(decorationLineData.Pin2.X, decorationLineData.Pin2.Y)
          ' A decoration line's colour is not stored as a Color, only as the IsBrownColor flag:
          ' True gives Brown, anything else DarkGreen. RefreshControlWiringObjects is what sets
          ' that flag.
          If decorationLineData.IsBrownColor Then
            polylineShape.LineColor = Color.Brown
          Else
            polylineShape.LineColor = Color.DarkGreen
          End If
          polylineShape.LineWidth = 1
          polylineShape.LinePrintWidth.Items.Clear()
          polylineShape.LineStyle = DashStyle.Solid
          polylineShape.LayerKey = Me.ConvertToFloorLayerKey(2, decorationLineData.FloorKey)
          polylineShape.Refresh()
          decorationLineData.Shape = polylineShape
        End If
      End If
    Next

    For Each u1u2TextData As TubingSystem.U1U2TextData In _u1u2TextDataList
      If u1u2TextData.Shape Is Nothing Then
        If floorKey <= 0 OrElse u1u2TextData.FloorKey = floorKey Then
          ' The text is placed at Pin with font height 10. With a LeftBottom pin, left alignment
          ' and bottom alignment, Pin is the text's lower-left corner.
          Dim textShape As SdoTextShape = SdoPage.Shapes.AddText(u1u2TextData.Pin.X, u1u2TextData.Pin.Y, u1u2TextData.Text, 2)
          textShape.Tag = u1u2TextData
          ' Text colour follows the same IsBrownColor rule as decoration lines.
          If u1u2TextData.IsBrownColor Then
            textShape.TextColor = Color.Brown
          Else
            textShape.TextColor = Color.DarkGreen
          End If
          textShape.TextFontName = SpgDrawingConfig.InformationFontName
          textShape.TextFontHeight = 10
          textShape.PinType = SdoShapePinTypes.LeftBottom
          textShape.TextHAligin = SdoTextHAlignTypes.左揃え
          textShape.TextVAligin = SdoTextVAlignTypes.下詰め
          textShape.LayerKey = Me.ConvertToFloorLayerKey(2, u1u2TextData.FloorKey)
          textShape.Refresh()
          u1u2TextData.Shape = textShape
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Recolours every drawn control-wiring item and drops records that have no shape. Shape-less
  ''' records are not rebuilt here.
  ''' </summary>
  Public Sub RefreshControlWiringObjects()
    Dim isLargePacFlg As Boolean = Me.isLargePAC
    Dim controlWireColor As Color = SpgDrawingConfig.ControlWire_U3U4
    Dim auto As New AutoWiring(Me)

    '制御線配置
    Dim BrownFlg As Boolean = True
    ' Brown is used for LC, RAC and IMS systems and DarkGreen for all others. BrownFlg records the
    ' same choice for the flag-based record types.
    Dim drawColor As Color = Color.DarkGreen
    If Me.IsLC OrElse Me.IsRAC OrElse Me.IsIMS Then
      drawColor = Color.Brown
      BrownFlg = True
    Else
      BrownFlg = False
    End If

    '制御配線色設定
    Dim controlWireList As New List(Of ControlWire)
    For Each controlWire As ControlWire In _controlWires
      If controlWire.Shape Is Nothing Then
        controlWireList.Add(controlWire)
      Else
        ' On a large PAC, items already drawn in ControlWire_U3U4 keep their colour, and all
        ' others are recoloured. For example, a large-PAC wire whose LineColor matches U3U4 gives
        ' True = False, so it is skipped. On a non-large PAC the And is always False, so every
        ' wire is recoloured.
        If (isLargePacFlg AndAlso controlWire.LineColor.ToArgb.Equals(controlWireColor.ToArgb)) = False Then
          ' Only the shape's LineColor changes. controlWire.LineColor keeps its value, and that
          ' record value is what the large-PAC test, ClearControlWiring_Defrost and
          ' RemakeShapeControlWiringObjects read.
          controlWire.Shape.LineColor = drawColor
          controlWire.Shape.Refresh()
        End If
      End If
    Next
    ' Shape-less control wires are removed after enumeration, so they vanish from the model rather
    ' than being redrawn.
    For Each controlWire As ControlWire In controlWireList
      _controlWires.Remove(controlWire)
    Next
    controlWireList.Clear()

    'デコレーションライン色設定
    Dim decorationLineList As New List(Of DecorationLineData)
    For Each decorationLineData As DecorationLineData In _decorationLineDataList
      If decorationLineData.Shape Is Nothing Then
        decorationLineList.Add(decorationLineData)
      Else
        ' Decoration lines are tested on the shape's current colour. Recolouring also sets
        ' IsBrownColor, so a later remake reproduces the same colour.
        If (isLargePacFlg AndAlso decorationLineData.Shape.LineColor.ToArgb.Equals(controlWireColor.ToArgb)) = False Then
          decorationLineData.IsBrownColor = BrownFlg
          decorationLineData.Shape.LineColor = drawColor
          decorationLineData.Shape.Refresh()
        End If
      End If
    Next
    For Each decorationLineData As DecorationLineData In decorationLineList
      _decorationLineDataList.Remove(decorationLineData)
    Next
    decorationLineList.Clear()

    '文字列設定
    Dim textList As New List(Of U1U2TextData)
    For Each u1u2TextData As U1U2TextData In _u1u2TextDataList
      If u1u2TextData.Shape Is Nothing Then
        textList.Add(u1u2TextData)
      Else
        ' Text skipped on a large PAC keeps its existing string. Text that is recoloured gets its
        ' content replaced with AutoWiring.U1U2Str as well.
        If (isLargePacFlg AndAlso u1u2TextData.Shape.TextColor.ToArgb.Equals(controlWireColor.ToArgb)) = False Then
          u1u2TextData.Shape.Text = auto.U1U2Str
          u1u2TextData.IsBrownColor = BrownFlg
          u1u2TextData.Shape.TextColor = drawColor
          u1u2TextData.Shape.Refresh()
        End If
      End If
    Next
    For Each u1u2TextData As U1U2TextData In textList
      _u1u2TextDataList.Remove(u1u2TextData)
    Next
    textList.Clear()

  End Sub

#End Region

#Region "電源配線関連"

  ''' <summary>
  ''' 電源配線オブジェクトを削除する
  ''' </summary>
  Public Sub ClearPowerWiringObjects(Optional ByVal clearNotMoveObj As Boolean = False, Optional ByVal floorKey As Integer = 0, Optional ByVal removeList As Boolean = True)

    ' Unlike the control-wiring clear, a shape whose DrawColorType passes
    ' PowerBaseData.CheckNotMoveColorType is kept unless clearNotMoveObj is True. A record with no
    ' shape, or whose shape is off the page, is still dropped when removeList is True, whatever
    ' its colour type.
    Dim powerWireList As New List(Of PowerWire)
    For Each powerWire As PowerWire In _powerWires
      If floorKey <= 0 OrElse powerWire.FloorKey = floorKey Then
        If powerWire.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(powerWire.Shape) Then
          If removeList Then
            powerWireList.Add(powerWire)
          End If
        Else
          If clearNotMoveObj = True OrElse Not PowerBaseData.CheckNotMoveColorType(powerWire.DrawColorType) Then
            If removeList Then
              ' The Contains check makes the removal tolerant of a shape already taken off the
              ' page. Shape is set to Nothing even though the record is about to leave the list.
              If _sdoPage.Shapes.Contains(powerWire.Shape) Then
                _sdoPage.Shapes.Remove(powerWire.Shape, True)
              End If
              powerWire.Shape = Nothing

              powerWireList.Add(powerWire)
            Else
              ' With removeList False the record stays in _powerWires with a Nothing Shape after
              ' TakeInShapeParam has run.
              powerWire.TakeInShapeParam()
              If _sdoPage.Shapes.Contains(powerWire.Shape) Then
                _sdoPage.Shapes.Remove(powerWire.Shape, True)
              End If
              powerWire.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To powerWireList.Count - 1
      _powerWires.Remove(powerWireList(i))
    Next

    ' Circuit breakers use the same filters and branches as power wires.
    Dim circuitBreakerList As New List(Of CircuitBreakerData)
    For Each circuitBreaker As CircuitBreakerData In _circuitBreakerDataList
      If floorKey <= 0 OrElse circuitBreaker.FloorKey = floorKey Then
        If circuitBreaker.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(circuitBreaker.Shape) Then
          If removeList Then
            circuitBreakerList.Add(circuitBreaker)
          End If
        Else
          If clearNotMoveObj = True OrElse Not PowerBaseData.CheckNotMoveColorType(circuitBreaker.DrawColorType) Then
            If removeList Then
              If _sdoPage.Shapes.Contains(circuitBreaker.Shape) Then
                _sdoPage.Shapes.Remove(circuitBreaker.Shape, True)
              End If
              circuitBreaker.Shape = Nothing

              circuitBreakerList.Add(circuitBreaker)
            Else
              circuitBreaker.TakeInShapeParam()
              If _sdoPage.Shapes.Contains(circuitBreaker.Shape) Then
                _sdoPage.Shapes.Remove(circuitBreaker.Shape, True)
              End If
              circuitBreaker.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To circuitBreakerList.Count - 1
      _circuitBreakerDataList.Remove(circuitBreakerList(i))
    Next

    ' Power supply text records use the same filters and branches as power wires.
    Dim powerSupplyTextList As New List(Of PowerSupplyTextData)
    For Each powerSupplyText As PowerSupplyTextData In _powerSupplyTextDataList
      If floorKey <= 0 OrElse powerSupplyText.FloorKey = floorKey Then
        If powerSupplyText.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(powerSupplyText.Shape) Then
          If removeList Then
            powerSupplyTextList.Add(powerSupplyText)
          End If
        Else
          If clearNotMoveObj = True OrElse Not PowerBaseData.CheckNotMoveColorType(powerSupplyText.DrawColorType) Then
            If removeList Then
              If _sdoPage.Shapes.Contains(powerSupplyText.Shape) Then
                _sdoPage.Shapes.Remove(powerSupplyText.Shape, True)
              End If
              powerSupplyText.Shape = Nothing

              powerSupplyTextList.Add(powerSupplyText)
            Else
              powerSupplyText.TakeInShapeParam()
              If _sdoPage.Shapes.Contains(powerSupplyText.Shape) Then
                _sdoPage.Shapes.Remove(powerSupplyText.Shape, True)
              End If
              powerSupplyText.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To powerSupplyTextList.Count - 1
      _powerSupplyTextDataList.Remove(powerSupplyTextList(i))
    Next

    ' Power decoration lines use the same filters and branches as power wires.
    Dim powerDecorationLineList As New List(Of PowerDecorationLineData)
    For Each powerDecorationLine As PowerDecorationLineData In _powerDecorationLineDataList
      If floorKey <= 0 OrElse powerDecorationLine.FloorKey = floorKey Then
        If powerDecorationLine.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(powerDecorationLine.Shape) Then
          If removeList Then
            powerDecorationLineList.Add(powerDecorationLine)
          End If
        Else
          If clearNotMoveObj = True OrElse Not PowerBaseData.CheckNotMoveColorType(powerDecorationLine.DrawColorType) Then
            If removeList Then
              If _sdoPage.Shapes.Contains(powerDecorationLine.Shape) Then
                _sdoPage.Shapes.Remove(powerDecorationLine.Shape, True)
              End If
              powerDecorationLine.Shape = Nothing

              powerDecorationLineList.Add(powerDecorationLine)
            Else
              powerDecorationLine.TakeInShapeParam()
              If _sdoPage.Shapes.Contains(powerDecorationLine.Shape) Then
                _sdoPage.Shapes.Remove(powerDecorationLine.Shape, True)
              End If
              powerDecorationLine.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To powerDecorationLineList.Count - 1
      _powerDecorationLineDataList.Remove(powerDecorationLineList(i))
    Next

    ' Pull boxes use the same filters, but their removal path skips the Contains recheck. When the
    ' record is dropped its Shape reference is left as it is.
    Dim pullBoxList As New List(Of PullBoxData)
    For Each pullBox As PullBoxData In _pullBoxDataList
      If floorKey <= 0 OrElse pullBox.FloorKey = floorKey Then
        If pullBox.Shape Is Nothing OrElse Not _sdoPage.Shapes.Contains(pullBox.Shape) Then
          If removeList Then
            pullBoxList.Add(pullBox)
          End If
        Else
          If clearNotMoveObj = True OrElse Not PowerBaseData.CheckNotMoveColorType(pullBox.DrawColorType) Then
            If removeList Then
              _sdoPage.Shapes.Remove(pullBox.Shape, True)
              pullBoxList.Add(pullBox)
            Else
              pullBox.TakeInShapeParam()
              _sdoPage.Shapes.Remove(pullBox.Shape, True)
              pullBox.Shape = Nothing
            End If
          End If
        End If
      End If
    Next
    For i As Integer = 0 To pullBoxList.Count - 1
      _pullBoxDataList.Remove(pullBoxList(i))
    Next
  End Sub

  ''' <summary>
  ''' 電源配線オブジェクトのフロアキーを変更する
  ''' </summary>
  Public Sub SetFloorKeyPowerWiringObjects(ByVal beforeFloorKey As Integer, ByVal afterFloorKey As Integer)

    ' Power wiring uses 4 as the first argument to ConvertToFloorLayerKey. Every moved record
    ' shares afterFloorKey, so the key is computed once before the loops.
    Dim layerKey As Integer = Me.ConvertToFloorLayerKey(4, afterFloorKey)
    For Each powerWire As PowerWire In _powerWires
      If powerWire.FloorKey = beforeFloorKey Then
        powerWire.FloorKey = afterFloorKey
        If powerWire.Shape IsNot Nothing Then
          powerWire.Shape.LayerKey = layerKey
        End If
      End If
    Next

    For Each circuitBreaker As CircuitBreakerData In _circuitBreakerDataList
      If circuitBreaker.FloorKey = beforeFloorKey Then
        circuitBreaker.FloorKey = afterFloorKey
        If circuitBreaker.Shape IsNot Nothing Then
          circuitBreaker.Shape.LayerKey = layerKey
        End If
      End If
    Next

    For Each powerSupplyText As PowerSupplyTextData In _powerSupplyTextDataList
      If powerSupplyText.FloorKey = beforeFloorKey Then
        powerSupplyText.FloorKey = afterFloorKey
        If powerSupplyText.Shape IsNot Nothing Then
          powerSupplyText.Shape.LayerKey = layerKey
        End If
      End If
    Next

    For Each powerDecorationLine As PowerDecorationLineData In _powerDecorationLineDataList
      If powerDecorationLine.FloorKey = beforeFloorKey Then
        powerDecorationLine.FloorKey = afterFloorKey
        If powerDecorationLine.Shape IsNot Nothing Then
          powerDecorationLine.Shape.LayerKey = layerKey
        End If
      End If
    Next

    ' Pull boxes are moved through their own SetFloorKey method instead of setting FloorKey and
    ' LayerKey here. Any shape update is up to PullBoxData.
    For Each pullBox As PullBoxData In _pullBoxDataList
      If pullBox.FloorKey = beforeFloorKey Then
        pullBox.SetFloorKey(afterFloorKey)
      End If
    Next

  End Sub

#End Region

End Class
