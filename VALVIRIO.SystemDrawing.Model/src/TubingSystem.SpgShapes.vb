' Adds drawing shapes for a tubing system. Equipment images get connection points laid out from
' their type, width or image key, and lines and polylines get layer, color, width and dash style
' from an input mode. SpgAddSdoPolylineShape ties the polyline steps together: it picks a free or
' right-angle polyline, styles it through InitializeSpgSdoPolylineShape, then passes it to the
' tube, control-wire or power-wire registration call for that mode. Every method that takes an
' optional inputMode falls back to the instance field _inputMode when the argument equals the
' enum's zero value. Connection points are absolute coordinates built as fixed offsets from the
' placement point.
Imports Belnedex.DrawingObjects
Imports ST.Common.LanguageResourceManager
Imports System.Drawing.Drawing2D
Imports ST.Common.XML
Imports MultiLanguageUtility

Partial Public Class TubingSystem
	Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "図面追加"
       ''' <summary>
       ''' Creates an image shape at pt and adds one or more ConnectPoint function points for the
       ''' equipment type. It then sets the layer, locks the size and refreshes the shape. Types
       ''' without a Case here, and triple pipes with an unlisted imageKey, get no connection points
       ''' at all. For branch pipes and triple pipes, imageKey selects the layout, so the key must
       ''' match the image being placed.
       ''' </summary>
       Public Function SpgAddSdoImageShape(shapes As SdoShapeCollection, pt As SdoPoint, size As SdoSize, image As Image, shapeType As ObjectTypeKeys,
                                           Optional layerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit, Optional imageKey As String = "") As SdoImageShape

           Dim shape As SdoImageShape = shapes.AddImage(pt, size, image, -1)

           With shape
               ' With a center-middle pin, pt is the image's center, and every offset below is
               ' measured from that center.
               .PinType = SdoShapePinTypes.CenterMiddle
               Select Case shapeType
                   Case ObjectTypeKeys.室外機
                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                   Case ObjectTypeKeys.室内機
                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                   Case ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit

                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                   Case ObjectTypeKeys.氷蓄熱ユニット
                       ' The division comes from the outdoor unit's DivisionOld when an outdoor
                       ' unit is set, and otherwise from SystemDivision. A null division falls
                       ' through to the two-point layout.
                       Dim division As FixedSystemDivision = Nothing
                       If SetOutdoorUnit IsNot Nothing Then
                           division = SetOutdoorUnit.DivisionOld
                       Else
                           division = SystemDivision
                       End If
                       ' When a pattern other than None is set, the unit gets a single center
                       ' point. Otherwise it gets a left and a right point, 10 apart from the
                       ' center on each side. For example, pt=(200,100) gives (190,100) and
                       ' (210,100).
                       If division IsNot Nothing AndAlso division.IceThemalStorageUnitModeKey <> GlobalModule.IceThermalStorageUnitPatternKeys.None Then
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                       Else
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 10, pt.Y, 0, False, False, "")
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 10, pt.Y, 0, False, False, "")
                       End If
                   Case ObjectTypeKeys.ヘッダー
                       ' Each header has two end points 5 below center at ±half the width, plus a
                       ' row of top points spaced 10 apart and 15 above center. For width 90 at
                       ' pt=(100,100), the ends are (55,105) and (145,105), and the eight top
                       ' points run x=65..135 at y=85. Width 50 gives four top points from -15 to
                       ' +15. Width 40 gives three top points from -10 to +10. Any other width
                       ' adds no points.
                       Dim offsetY As Integer = 5
                       If size.Width = 90 Then
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 45, pt.Y + offsetY, 0, False, False, "")
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 45, pt.Y + offsetY, 0, False, False, "")
                           For i As Integer = 0 To 7
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 45 + 10 * (1 + i), pt.Y - 10 - offsetY, 0, False, False, "")
                           Next
                       ElseIf size.Width = 50 Then
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 25, pt.Y + offsetY, 0, False, False, "")
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 25, pt.Y + offsetY, 0, False, False, "")
                           For i As Integer = 0 To 3
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 25 + 10 * (i + 1), pt.Y - 10 - offsetY, 0, False, False, "")
                           Next
                       ElseIf size.Width = 40 Then
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y + offsetY, 0, False, False, "")
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y + offsetY, 0, False, False, "")
                           For i As Integer = 0 To 2
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20 + 10 * (i + 1), pt.Y - 10 - offsetY, 0, False, False, "")
                           Next
                       End If
                   Case ObjectTypeKeys.電磁弁

                       ' This test reads the shape's own Width rather than the size argument, and
                       ' .Width / 2 is floating-point division. For width 70 at pt.X=100, the left
                       ' point is x=65 and the six top points are x=75..125 at pt.Y-10.
                       If .Width = 70 Then '幅が70の場合入り口が3本の電磁弁になる
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - .Width / 2, pt.Y, 0, False, False, "")
                           For i As Integer = 0 To 5
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - .Width / 2 + 10 * (i + 1), pt.Y - 10, 0, False, False, "")
                           Next
                       ' Gives one left point at -25 and four top points at -15, -5, +5 and +15,
                       ' 10 above center.
                       ElseIf .Width = 50 Then '幅が50の場合入り口が2本の電磁弁になる
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - .Width / 2, pt.Y, 0, False, False, "")
                           For i As Integer = 0 To 3
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - .Width / 2 + 10 * (i + 1), pt.Y - 10, 0, False, False, "")
                           Next
                       Else '入り口が1本の電磁弁
                           .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                       End If
                   Case ObjectTypeKeys.シャットオフバルブ
                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                   Case ObjectTypeKeys.分岐菅
                       ' Each branch key produces three points: the trunk end 20 from center on
                       ' the named side, the straight-through end 20 on the opposite side, and a
                       ' branch end 10 off that opposite end. The flip variants mirror the branch
                       ' to the other side, and they list it before the straight end instead of
                       ' after it.
                       Select Case imageKey
                           Case "branchy_left"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y - 10, 0, False, False, "")
                           Case "branchy_leftflip"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y + 10, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                           Case "branchy_right"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y - 10, 0, False, False, "")
                           Case "branchy_rightflip"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y + 10, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                           ' For the vertical keys the roles swap axes. Trunk and straight-through
                           ' ends sit ±20 in Y, and the branch end is shifted 10 in X.
                           Case "branchy_top"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 10, pt.Y - 20, 0, False, False, "")
                           Case "branchy_topflip"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 10, pt.Y - 20, 0, False, False, "")
                           Case "branchy_bottomflip"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 10, pt.Y + 20, 0, False, False, "")
                           Case "branchy_bottom"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 10, pt.Y + 20, 0, False, False, "")
                           ' This key reproduces the width-40 header layout on a branch-pipe
                           ' shape. It has end points at ±20 and 5 below center, and three top
                           ' points at x offsets -10, 0 and +10, 15 above center.
                           Case "tc_header3_d"
                               Dim offsetY As Integer = 5
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y + offsetY, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y + offsetY, 0, False, False, "")
                               For i As Integer = 0 To 2
                                   .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20 + 10 + i * 10, pt.Y - 10 - offsetY, 0, False, False, "")
                               Next
                           ' Any other image key on a branch pipe gets a single center point.
                           Case Else
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                       End Select
                   Case ObjectTypeKeys.立ち管
                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
                   Case ObjectTypeKeys.トリプル
                       ' Each triple-pipe key gives four points. One sits 20 from center on the
                       ' named side, and three sit on the opposite side, spread 10 apart across
                       ' the other axis. For triple_left at pt=(100,100), the points are (80,100),
                       ' (120,110), (120,100) and (120,90). This Select has no Case Else.
                       Select Case imageKey
                           Case "triple_left"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y + 10, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y - 10, 0, False, False, "")
                           Case "triple_top"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 10, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 10, pt.Y - 20, 0, False, False, "")
                           Case "triple_right"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y + 10, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 20, pt.Y - 10, 0, False, False, "")
                           Case "triple_bottom"
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y - 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X - 10, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y + 20, 0, False, False, "")
                               .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X + 10, pt.Y + 20, 0, False, False, "")
                       End Select

                   Case ObjectTypeKeys.電源開閉器
                       .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pt.X, pt.Y, 0, False, False, "")
               End Select

               ' The layer is taken as passed and is not mapped to the active floor, unlike
               ' refrigerant tubing in the line methods. Refresh is called only after all points
               ' and properties are set.
               .LayerKey = CInt(layerKey)
               .SizeLocked = True
               .Refresh()

           End With

           Return shape
	End Function

       ''' <summary>
       ''' Applies layer, dash style, width and color to a polyline according to the input mode.
       ''' CType throws if the shape is not an SdoPolylineShape. Modes other than the three handled
       ''' here leave the shape unchanged.
       ''' </summary>
       Public Sub InitializeSpgSdoPolylineShape(shape As SdoShape, Optional inputMode As GlobalModule.InputModeTypes = Nothing, Optional optionData As Integer = Nothing)

           Dim objShape As SdoPolylineShape = CType(shape, SdoPolylineShape)
           ' An enum parameter defaulting to Nothing holds 0. An explicit argument whose value is
           ' 0 is therefore also replaced by _inputMode.
           If inputMode = Nothing Then
               inputMode = Me._inputMode
           End If
           Select Case inputMode
               Case GlobalModule.InputModeTypes.冷媒配管, GlobalModule.InputModeTypes.冷媒配管_斜め
                   ' Only tubing goes through ConvertToActiveFloorLayerKey. Wiring and power
                   ' supply use their reserved layer keys directly.
                   objShape.LayerKey = ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Tubing)
                   objShape.LineStyle = DashStyle.Solid
                   objShape.LineWidth = 3
                   objShape.LinePrintWidth.Items.Clear()
                   ' optionData defaults to 0, so the 2-way color is used only when 0 is not
                   ' ONE_PATTERN's value or when ONE_PATTERN is passed. Every other value selects
                   ' the 3-way color.
                   If optionData = GlobalModule.TubingOptionTypes.ONE_PATTERN Then
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.RefrigerantTube_2way
                   Else
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.RefrigerantTube_3way
                   End If
               Case GlobalModule.InputModeTypes.操作配線
                   objShape.LayerKey = GlobalModule.ReservedLayerKeys.Wiring
                   objShape.LineStyle = DashStyle.Solid
                   objShape.LineWidth = 1
                   ' Control wiring colors depend on the wiring option. An unrecognized or omitted
                   ' option falls back to the plain ControlWire color.
                   Select Case optionData
                       Case GlobalModule.WiroptionTypes.OPEN_CLOSED
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire
                       Case GlobalModule.WiroptionTypes.OPEN
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_U3U4
                       Case GlobalModule.WiroptionTypes.U5U6
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_U5U6
                       Case GlobalModule.WiroptionTypes.RS485
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_RS485
                       Case GlobalModule.WiroptionTypes.ETHERNET
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_CentralControl_Ethernet
                       Case GlobalModule.WiroptionTypes.TCCLINK
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_CentralControl_TccLink
                       Case GlobalModule.WiroptionTypes.CC_RS485
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_CentralControl_RS485
                       Case GlobalModule.WiroptionTypes.SCHE_TIME
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_CentralControl_ScheduleTimerWiring
                       Case GlobalModule.WiroptionTypes.SERIAL
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire_シリアル
                           ' Serial wiring is the only case that overrides the solid style set
                           ' above with a dotted line.
                           objShape.LineStyle = DashStyle.Dot
                       Case Else
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire
                   End Select
               Case GlobalModule.InputModeTypes.電源配線
                   objShape.LayerKey = GlobalModule.ReservedLayerKeys.PowerSupply
                   objShape.LineStyle = DashStyle.Solid
                   objShape.LineWidth = 3
                   ' There is no Case Else here. An unlisted option leaves LineColor at whatever
                   ' the shape already had.
                   Select Case optionData
                       Case GlobalModule.WiroptionTypes.CLOSED
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_Single
                       Case GlobalModule.WiroptionTypes.MULTIPLE
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_Multiple
                       Case GlobalModule.WiroptionTypes.OUT_IN
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_OutIn
                       Case GlobalModule.WiroptionTypes.Indoor
                           objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_IndoorUnits
                   End Select
           End Select
       End Sub

       ''' <summary>
       ''' This is the straight-line counterpart of InitializeSpgSdoPolylineShape, with simpler
       ''' rules. Only plain refrigerant tubing is handled, not the diagonal mode. Control wiring is
       ''' always dashed with one color. Power wiring picks the single color for option 0 and the
       ''' multiple color for any other value.
       ''' </summary>
       Public Sub InitializeSpgSdoLineShape(shape As SdoShape, Optional inputMode As GlobalModule.InputModeTypes = Nothing, Optional optionData As Integer = Nothing)
           Dim objShape As SdoLineShape = CType(shape, SdoLineShape)
           If inputMode = Nothing Then
               inputMode = Me._inputMode
           End If
           Select Case inputMode
               Case GlobalModule.InputModeTypes.冷媒配管
                   objShape.LayerKey = ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Tubing)
                   objShape.LineStyle = DashStyle.Solid
                   objShape.LineWidth = 3
                   objShape.LinePrintWidth.Items.Clear()
                   If optionData = GlobalModule.TubingOptionTypes.ONE_PATTERN Then
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.RefrigerantTube_2way
                   Else
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.RefrigerantTube_3way
                   End If
               Case GlobalModule.InputModeTypes.操作配線
                   objShape.LayerKey = GlobalModule.ReservedLayerKeys.Wiring
                   objShape.LineStyle = DashStyle.Dash
                   objShape.LineWidth = 1
                   objShape.LineColor = GlobalModule.SpgDrawingConfig.ControlWire
               Case GlobalModule.InputModeTypes.電源配線
                   objShape.LayerKey = GlobalModule.ReservedLayerKeys.PowerSupply
                   objShape.LineStyle = DashStyle.Solid
                   objShape.LineWidth = 3
                   If optionData = 0 Then
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_Single
                   Else
                       objShape.LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_Multiple
                   End If
           End Select
       End Sub
       ''' <summary>
       ''' Creates a polyline in the given shape collection, styles it, and registers it for its
       ''' mode. Control wiring, power wiring and diagonal tubing get a free-form polyline. Every
       ''' other mode, including plain refrigerant tubing, gets a right-angle polyline.
       ''' </summary>
       Public Function SpgAddSdoPolylineShape(shapes As SdoShapeCollection, Optional inputMode As GlobalModule.InputModeTypes = Nothing, Optional optionData As Integer = Nothing) As SdoPolylineShape

           Dim shape As SdoPolylineShape = Nothing

           If inputMode = Nothing Then
               inputMode = Me._inputMode
           End If
           If inputMode = GlobalModule.InputModeTypes.操作配線 Then
               shape = shapes.AddPolyline(-1)
           ElseIf inputMode = GlobalModule.InputModeTypes.電源配線 Then
               shape = shapes.AddPolyline(-1)
           ElseIf inputMode = GlobalModule.InputModeTypes.冷媒配管_斜め Then
               shape = shapes.AddPolyline(-1)
           Else
               shape = shapes.AddRightAnglePolylineShape(-1)
           End If

           ' The styling call re-checks inputMode, but the value is already resolved here, so the
           ' fallback there does not apply again.
           Me.InitializeSpgSdoPolylineShape(shape, inputMode, optionData)

           ' Only the tubing, control-wiring and power-wiring modes are registered. A shape made
           ' in any other mode stays in the collection unstyled and unregistered.
           Select Case inputMode
               Case GlobalModule.InputModeTypes.冷媒配管, GlobalModule.InputModeTypes.冷媒配管_斜め
                   AddTubeByShape(shape)
               Case GlobalModule.InputModeTypes.操作配線
                   AddControlWireByShape(shape)
               Case GlobalModule.InputModeTypes.電源配線
                   AddPowerSupplyWireByShape(shape)
           End Select

           ' The shape is returned whatever the mode, so callers receive it even when no
           ' registration call ran.
           Return shape

       End Function

#End Region
   End Class
