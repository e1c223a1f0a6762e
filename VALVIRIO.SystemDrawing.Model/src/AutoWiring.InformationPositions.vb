' Computes the corner points of an automatically routed wiring line around an outdoor unit, a
' master unit and the indoor units of a drawing. The constructor snaps every shape pin to a
' 200-unit block grid, and the edge, row, column and band queries compare those snapped points. A
' route is built as a pen walk: LinePoint holds the current position, AddHorizontalLine and
' AddVerticalLine move it along one axis, and stored points in LineItems are clamped into the
' canvas by NormalizationPoint. The Detour routines and SetLeftBestPosition chain these moves to
' pass around units, and AddFinishLine ends the walk at the master's direct connection point.
' LineItems must already hold a starting point before any horizontal move or the finish line,
' since both read its last element.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.Extensions
Imports VALVIRIO.SystemDrawing.Model.Extensions
Imports VALVIRIO.SystemDrawing.Model.SDOConvert

''' <summary>
''' 自動配線
''' </summary>
Partial Public Class AutoWiring

    ''' <summary>
    ''' 自動配線情報
    ''' </summary>
    Partial Public Class AutoWiringInformation
        ''' <summary>
        ''' Every shape passed to the constructor, outdoor unit included; the point lists below are
        ''' derived from it.
        ''' </summary>
        Private _BaseShapeList As List(Of SdoShape)
        Private _BaseSdoPoints As List(Of SdoPoint)
        ''' <summary>
        ''' Snapped pins of shapes whose Tag is not an OutdoorUnit; every band, row and column query
        ''' in this class searches this list.
        ''' </summary>
        Private _IndoorSdoPoints As List(Of SdoPoint)
        Private _AllSdoPoints As List(Of SdoPoint)
        Private _OffsetValue As Double
        Private _Margin As Double
        Private _TubingSystem As TubingSystem
        Private _AutoWiring As AutoWiring

        ''' <summary>
        ''' Current pen position of the route. Point is a structure, so moves change this field in
        ''' place while LineItems receives copies.
        ''' </summary>
        Public LinePoint As Point

        Private _LineFeedPosition As Double

        ''' <summary>
        ''' Picks the rightmost snapped X among units on or above the outdoor row (larger Y is
        ''' higher, as IsTopEnd_Ou shows), then turns it into a clearance X to the right of that
        ''' unit.
        ''' </summary>
        Public ReadOnly Property AllUnit_TopEnd_RightEnd As Double
            Get
                '押し出し位置(the far right side position.)を求める.
                Dim outputItems As IEnumerable(Of SdoPoint) = Me._BaseSdoPoints.Where(Function(data) data.Y >= Me.OutdoorBlockPoint.Y)
                Dim outputItem As Double = 0
                ' No unit reaches the outdoor row, so the highest row present and its rightmost X
                ' are used instead.
                If outputItems.Count() = 0 Then
                    Dim MaxPointY_Base As Double = Me._BaseSdoPoints.Max(Function(data) data.Y)
                    Dim MaxPoint_X As Double = Me._BaseSdoPoints.Where(Function(data) data.Y = MaxPointY_Base).Max(Function(data) data.X)
                    outputItem = MaxPoint_X
                Else
                    outputItem = outputItems.Max(Function(data) data.X)
                End If
                '押し出し座標を返却する. 
                Dim returnData As Double = 0
                ' A result of 0, or one left of the master column, falls back to the master's
                ' direct connection X.
                If outputItem = 0 Then
                    returnData = Me.MasterDirectConnection_Horizontal
                ElseIf outputItem < Me.MasterBlockPoint.X Then
                    returnData = Me.MasterDirectConnection_Horizontal
                Else
                    ' outputItem is already a multiple of 200, so GetBlockNumber keeps it; e.g.
                    ' 600 gives 600 + GRID_SIZE - 1 + OutdoorHorizontalMargin, clearing the unit's
                    ' block.
                    returnData = GetBlockNumber(outputItem) + GRID_SIZE - 1 + Me.OutdoorHorizontalMargin
                End If

                Return returnData
            End Get
        End Property

        ''' <summary>
        ''' Outer left edge of the layout: the outdoor side when the outdoor unit lies left of every
        ''' indoor unit, otherwise the leftmost indoor side. The right and top properties below
        ''' follow the same pattern.
        ''' </summary>
        Public ReadOnly Property AllUnit_LeftEnd As Double
            Get
                Return If(IsLeftEnd_Ou, Outdoor_LeftSide, LeftEnd_Indoor_LeftSide)
            End Get
        End Property

        Public ReadOnly Property AllUnit_RightEnd As Double
            Get
                Return If(IsRightEnd_Ou, Outdoor_RightSide, RightEnd_Indoor_RightSide)
            End Get
        End Property

        Public ReadOnly Property AllUnit_TopEnd As Double
            Get
                Return If(IsTopEnd_Ou, Outdoor_UpSide, TopEnd_Indoor_UpSide)
            End Get
        End Property

        ''' <summary>
        ''' Uses the same minus-1-minus-margin offset as GetLeftEnd_Between_OuMu, so the two can be
        ''' compared directly in the Min calls of SetLeftBestPosition.
        ''' </summary>
        Public ReadOnly Property Master_LeftSide As Double
            Get
                Return Me.MasterBlockPoint.X - 1 - Me.OutdoorHorizontalMargin
            End Get
        End Property

        ''' <summary>
        ''' Finds the clearance X just left of the leftmost indoor unit in the vertical band between
        ''' the outdoor and master rows. With isAboveBelow both boundary rows belong to the band;
        ''' without it only rows strictly between count. Returns 0 for an empty band, and callers
        ''' read that 0 as no obstacle.
        ''' </summary>
        Public Function GetLeftEnd_Between_OuMu(Optional isAboveBelow As Boolean = False) As Double
            Dim outdoorUpper As Double = 0
            Dim outdoorLower As Double = 0
            ' Orders the two rows so the band test works whichever unit is higher.
            If Me.OutdoorBlockPoint.Y > Me.MasterBlockPoint.Y Then
                outdoorUpper = Me.MasterBlockPoint.Y
                outdoorLower = Me.OutdoorBlockPoint.Y
            Else
                outdoorUpper = Me.OutdoorBlockPoint.Y
                outdoorLower = Me.MasterBlockPoint.Y
            End If

            Dim listPoint As List(Of SdoPoint)
            If isAboveBelow Then
                listPoint = Me._IndoorSdoPoints.Where(Function(data) data.Y >= outdoorUpper AndAlso data.Y <= outdoorLower).ToList
            Else
                listPoint = Me._IndoorSdoPoints.Where(Function(data) data.Y > outdoorUpper AndAlso data.Y < outdoorLower).ToList
            End If

            If listPoint.Count = 0 Then
                Return 0
            End If
            ' e.g. band units at X 400 and 800 give 400 - 1 - OutdoorHorizontalMargin.
            Return listPoint.Min(Function(data) data.X) - 1 - Me.OutdoorHorizontalMargin
        End Function

        ''' <summary>
        ''' Right-side counterpart of GetLeftEnd_Between_OuMu, but the boundary rows are excluded
        ''' when the outdoor unit is on or above the master row and included when it is below.
        ''' Returns 0 for an empty band.
        ''' </summary>
        Public Function GetRightEnd_Between_OuMu() As Double
            Dim outdoorUpper As Double = 0
            Dim outdoorLower As Double = 0
            If Me.OutdoorBlockPoint.Y > Me.MasterBlockPoint.Y Then
                outdoorUpper = Me.MasterBlockPoint.Y
                outdoorLower = Me.OutdoorBlockPoint.Y
            Else
                outdoorUpper = Me.OutdoorBlockPoint.Y
                outdoorLower = Me.MasterBlockPoint.Y
            End If

            Dim IndoorDeviceArea As List(Of SdoPoint)
            If IsOuUpSideMu Then
                '上側設置
                IndoorDeviceArea = Me._IndoorSdoPoints.Where(Function(data) data.Y > outdoorUpper AndAlso data.Y < outdoorLower).ToList
            Else
                IndoorDeviceArea = Me._IndoorSdoPoints.Where(Function(data) data.Y >= outdoorUpper AndAlso data.Y <= outdoorLower).ToList
                '下側設置. 
            End If

            If IndoorDeviceArea.Count = 0 Then
                Return 0
            End If
            Dim MaxData As Double = IndoorDeviceArea.Max(Function(data) data.X)
            ' Rounds up to the next grid line strictly past the unit: an X of exactly 2 *
            ' GRID_SIZE, or anything between 2 and 3 grid sizes, becomes 3 * GRID_SIZE.
            MaxData = (System.Math.Truncate(MaxData / GRID_SIZE) + 1) * GRID_SIZE

            Return MaxData
        End Function


        ''' <summary>
        ''' 垂直方向のトップである判定を行う
        ''' </summary>
        Public ReadOnly Property IsTopEnd_Ou As Boolean
            Get
                ' Top means larger Y: true when the outdoor pin lies above every indoor pin. Raw
                ' pin Y values are compared here, not snapped points.
                Return Me.OutdoorUnitShape.Pin.Y > Me.IndoorShapes.Max(Function(data) data.Pin.Y)
            End Get
        End Property


        ''' <summary>
        ''' 垂直方向のボトムである判定を行う
        ''' </summary>
        Public ReadOnly Property IsBottomEnd_Ou As Boolean
            Get
                Return Me.OutdoorUnitShape.Pin.Y < Me.IndoorShapes.Min(Function(data) data.Pin.Y)
            End Get
        End Property

        ''' <summary>
        ''' 水平方向の左側である判定を行う
        ''' </summary>
        Public ReadOnly Property IsLeftEnd_Ou As Boolean
            Get
                ' Strict comparison: an outdoor unit in the same column as the leftmost indoor
                ' unit is not the left end. IsRightEnd_Ou works the same way on the right.
                Return Me.Base_LeftEnd_Indoor > Me.OutdoorBlockPoint.X
            End Get
        End Property

        ''' <summary>
        ''' 水平方向の右側である判定を行う
        ''' </summary>
        Public ReadOnly Property IsRightEnd_Ou As Boolean
            Get
                Return Me.OutdoorBlockPoint.X > Me.Base_RightEnd_Indoor
            End Get
        End Property

        ''' <summary>
        ''' Exact equality with the snapped indoor edge, so the master counts as leftmost only when
        ''' it shares that extreme column; IsRightEnd_Mu matches this.
        ''' </summary>
        Public ReadOnly Property IsLeftEnd_Mu As Boolean
            Get
                Return Me.Base_LeftEnd_Indoor = Me.MasterBlockPoint.X
            End Get
        End Property

        Public ReadOnly Property IsRightEnd_Mu As Boolean
            Get
                Return Me.MasterBlockPoint.X = Me.Base_RightEnd_Indoor
            End Get
        End Property

        Public ReadOnly Property IsSameHorizontal_TopMost_Mu As Boolean
            Get
                ' True when no indoor unit sits in the master's snapped column above it, i.e. the
                ' master is topmost in its column.
                Return Me._IndoorSdoPoints.Where(Function(data) data.X = Me.MasterBlockPoint.X AndAlso data.Y > Me.MasterBlockPoint.Y).Count() = 0
            End Get
        End Property

        Public ReadOnly Property SameVerticalCount_Mu As Integer
            Get
                ' Number of indoor units on the master's snapped row.
                Return Me._IndoorSdoPoints.Where(Function(data) data.Y = Me.MasterBlockPoint.Y).Count()
            End Get
        End Property

        Public ReadOnly Property SameVerticalCount_Ou As Integer
            Get
                ' Number of indoor units on the outdoor unit's row; SetLeftBestPosition treats 0
                ' as that row holding no indoor unit.
                Return Me._IndoorSdoPoints.Where(Function(data) data.Y = Me.OutdoorBlockPoint.Y).Count()
            End Get
        End Property

        Public ReadOnly Property IsOuRightSideMu As Boolean
            Get
                Return Me.OutdoorBlockPoint.X > Me.MasterBlockPoint.X
            End Get
        End Property

        Public ReadOnly Property IsOuLeftSideMu As Boolean
            Get
                Return Me.OutdoorBlockPoint.X < Me.MasterBlockPoint.X
            End Get
        End Property

        Public ReadOnly Property IsOuUpSideMu As Boolean
            Get
                ' Uses >=, so a shared row counts as up side; IsOuLowerSideMu is its exact
                ' complement.
                Return Me.OutdoorBlockPoint.Y >= Me.MasterBlockPoint.Y
            End Get
        End Property

        Public ReadOnly Property IsTopEnd_Mu As Boolean
            Get
                Return Me.MasterBlockPoint.Y = Base_TopEnd_Indoor
            End Get
        End Property

        Public ReadOnly Property IsSameVertical_OuMu As Boolean
            Get
                Return Me.OutdoorBlockPoint.Y = Me.MasterBlockPoint.Y
            End Get
        End Property

        Public ReadOnly Property IsSameHorizontal_OuMu As Boolean
            Get
                Return Me.OutdoorBlockPoint.X = Me.MasterBlockPoint.X
            End Get
        End Property

        Public ReadOnly Property IsOuLowerSideMu As Boolean
            Get
                Return Me.OutdoorBlockPoint.Y < Me.MasterBlockPoint.Y
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ処理
        ''' </summary>
        Sub New(ByVal autoWiring As AutoWiring, ByVal rootLists As List(Of SdoShape))
            Me._AutoWiring = autoWiring
            ' _TubingSystem is set first because NormalizationPoint reads its canvas block counts.
            Me._TubingSystem = Me._AutoWiring._ts
            Me._BaseShapeList = rootLists
            ' Pins are snapped in both axes so that equality tests on rows and columns line up
            ' across units.
            Me._BaseSdoPoints = Me._BaseShapeList.Select(Function(data) Me.GetConvertBlockLineSdoPoint(data.Pin, True)).ToList
            Me._IndoorSdoPoints = Me._BaseShapeList.Where(Function(data) Not TypeOf data.Tag Is OutdoorUnit).Select(Function(data) Me.GetConvertBlockLineSdoPoint(data.Pin, True)).ToList
            Me._AllSdoPoints = Me._BaseShapeList.Select(Function(data) Me.GetConvertBlockLineSdoPoint(data.Pin, True)).ToList

            ' _Margin is 60 percent of GRID_SIZE truncated to a whole number; _OffsetValue is 10
            ' percent and keeps its fraction.
            Me._Margin = System.Math.Truncate(GRID_SIZE * 0.6)

            Me._OffsetValue = GRID_SIZE * 0.1

            ' LineItems starts empty; a first point must be added before AddHorizontalLine or
            ' AddFinishLine, whose Last calls throw InvalidOperationException on an empty list.
            Me.LineItems = New List(Of Point)
        End Sub

        Private Function GetBlockNumber(value As Double) As Double
            ' Snaps to a multiple of 200 by truncating toward zero: 450 gives 400, -250 gives -200
            ' and -50 gives 0.
            Return System.Math.Truncate(value / 200) * 200
        End Function

        ''' <summary>
        ''' The row is always snapped; X is snapped only when isConvertX is set, as the constructor
        ''' does.
        ''' </summary>
        Public Function GetConvertBlockLineSdoPoint(location As SdoPoint, Optional isConvertX As Boolean = False) As SdoPoint
            location.Y = Me.GetBlockNumber(location.Y)
            If isConvertX Then
                location.X = Me.GetBlockNumber(location.X)
            End If
            Return location
        End Function

        ''' <summary>
        ''' 上記の判定が必要なケース
        '''    ・起点が全ユニットの一番上の時
        '''      →このケースの場合は、MasterDirectConnectionの後に、屋外機を超えて線が書かれている
        '''    ・起点が上2Fで2番目（屋外機よりも起点が上にある）
        '''      →このケースの場合は、MasterDirectConnectionの後に、屋外機を超えて線が書かれている
        ''' </summary>
        Public Function IsOverrunVerticalLine() As Boolean
            ' True when the pen's row and the master's upper side fall in different 200 blocks; Y
            ' values 410 and 590 both snap to 400 and give False.
            Return Me.IsDifferentPoint(Me.LinePoint.Y, Me.Master_UpSide)
        End Function

        Private Function IsDifferentPoint(value1 As Double, value2 As Double) As Boolean
            Dim Value1_Temp As Double = Me.GetBlockNumber(value1)
            Dim Value2_Temp As Double = Me.GetBlockNumber(value2)
            Return Value1_Temp <> Value2_Temp
        End Function


        ''' <summary>
        ''' 水平線を追加する
        ''' </summary>
        Public Function AddHorizontalLine(value As Double, Optional chkOverrun As Boolean = False) As Point
            ' With chkOverrun the move happens only while IsOverrunVerticalLine holds; otherwise
            ' it is unconditional. When skipped, LinePoint is returned unchanged.
            Dim isDraw As Boolean = False
            If chkOverrun Then
                '屋外機を超えている判定が入っている場合は、　追加を行う
                If Me.IsOverrunVerticalLine Then
                    isDraw = True
                End If
            Else
                '無条件の場合は、　追加を行う
                isDraw = True
            End If

            If isDraw Then
                If Me.LinePoint.X <> value Then
                    ' If the pen changed row since the last stored point, a corner at the previous
                    ' X and the new Y is stored first, so each stored segment stays horizontal or
                    ' vertical.
                    If Not Me.LinePoint.Y = Me.LineItems.Last.Y Then
                        Dim addPoint As Point = Me.NormalizationOutdoorPoint(Me.LinePoint)
                        addPoint.X = Me.LineItems.Last.X
                        Me.LineItems.Add(addPoint)
                    End If
                End If
                ' value is a Double assigned to an Integer coordinate, so it is rounded to the
                ' nearest whole number, ties to even.
                Me.LinePoint.X = value
                Me.LineItems.Add(Me.NormalizationOutdoorPoint(Me.LinePoint))
            End If

            Return Me.LinePoint
        End Function

        ''' <summary>
        ''' 垂直線を追加する
        ''' </summary>
        Public Function AddVerticalLine(value As Double) As Point
            ' The row change reaches LineItems through the corner point that the next
            ' AddHorizontalLine or AddFinishLine inserts.
            Me.LinePoint.Y = value
            Dim afterPoint As Point = Me.NormalizationOutdoorPoint(Me.LinePoint)
            If Me.LinePoint.X <> afterPoint.X OrElse Me.LinePoint.Y <> afterPoint.Y Then
                Me.LineItems.Add(afterPoint)
            End If
            Return Me.LinePoint
        End Function

        Public Function NormalizationOutdoorPoint(ByRef linePoint As Point) As Point
            ' Outdoor routes stay 20 units inside the canvas edges; the indoor variant below keeps
            ' 30.
            Return Me.NormalizationPoint(linePoint, 2, 2)
        End Function

        Public Function NormalizationIndoorPoint(ByRef linePoint As Point) As Point
            Return Me.NormalizationPoint(linePoint, 3, 3)
        End Function


        ''' <summary>
        ''' Stored value set by callers; IsOverLineFeed compares it with the outdoor column.
        ''' </summary>
        Public Property LineFeedPosition As Double
            Get
                Return Me._LineFeedPosition
            End Get
            Set(value As Double)
                Me._LineFeedPosition = value
            End Set
        End Property

        ''' <summary>
        ''' Clamps each axis separately into a canvas of the tubing system's block counts times
        ''' GRID_SIZE. linePoint is ByRef, so the caller's variable, the LinePoint field included,
        ''' is clamped in place as well as returned. Example: marginX 2 turns X -5 into 20, and X at
        ''' or past canvasX into canvasX - 20.
        ''' </summary>
        Public Function NormalizationPoint(ByRef linePoint As Point, marginX As Integer, marginY As Integer) As Point
            Dim canvasX As Integer = Me._TubingSystem.CanvasBlockCount_X * GRID_SIZE
            Dim canvasY As Integer = Me._TubingSystem.CanvasBlockCount_Y * GRID_SIZE

            If linePoint.X < 0 Then
                linePoint.X = marginX * 10
            ElseIf linePoint.X >= canvasX Then
                linePoint.X = canvasX - (marginX * 10)
            End If

            If linePoint.Y < 0 Then
                linePoint.Y = marginY * 10
            ElseIf linePoint.Y >= canvasY Then
                linePoint.Y = canvasY - (marginY * 10)
            End If
            Return linePoint
        End Function

        ''''' <summary>
        ''' 屋外機の右端の場合の迂回処理
        ''' </summary>
        Public Sub DetourUpperRight_OuRightEnd()

            ' Goes right to the outdoor unit's right side; only when the outdoor unit is right of
            ' the master does the route rise above all units and turn back left, and that last leg
            ' also needs an overrun.
            Me.AddHorizontalLine(Me.Outdoor_RightSide)
            If Me.IsOuRightSideMu Then
                Me.AddVerticalLine(Me.AllUnit_TopEnd)
                Me.AddHorizontalLine(Me.AllUnit_TopEnd_LeftEnd, True)
            End If
        End Sub

        ''''' <summary>
        ''' 三角チェックの右側ケースの右上迂回処理
        ''' </summary>
        Public Sub DetourUpperRight()
            Dim leftEnd As Double = Me.GetLeftEnd_Between_OuMu()
            ' Climbs over the top without any overrun check: out to the right clearance, up to the
            ' overall top, then back to the top-end left position.
            Me.AddHorizontalLine(Me.AllUnit_TopEnd_RightEnd)
            Me.AddVerticalLine(Me.AllUnit_TopEnd)
            Me.AddHorizontalLine(Me.AllUnit_TopEnd_LeftEnd)
        End Sub

        ''''' <summary>
        ''' 三角チェックの左側ケースの左上迂回処理
        ''' </summary>
        Public Sub DetourUpperLeft()
            ' Moves left to whichever lies further left, the bottom-end left clearance or the band
            ' clearance; a band result of 0 means no unit in the band, so t is used. Example:
            ' leftEnd 300 and t 500 give 300. The move happens only on overrun.
            Dim t As Double = Me.AllUnit_BottomEnd_LeftEnd
            Dim leftEnd As Double = Me.GetLeftEnd_Between_OuMu()
            If leftEnd = 0 Then
                Me.AddHorizontalLine(t, True)
            ElseIf leftEnd < t Then
                Me.AddHorizontalLine(leftEnd, True)
            Else
                Me.AddHorizontalLine(t, True)
            End If

        End Sub

        Public Sub DetourFromTop()
            ' Nothing happens when the master is on the top indoor row, or when it is leftmost, in
            ' the outdoor unit's column and topmost in that column.
            If Not Me.IsTopEnd_Mu Then
                If Me.IsLeftEnd_Mu AndAlso Me.IsSameHorizontal_OuMu AndAlso Me.IsSameHorizontal_TopMost_Mu Then
                    Return
                Else
                    Dim leftEnd As Double = Me.GetLeftEnd_Between_OuMu(True)
                    Dim leftEnd2 As Double = Me.GetLeftEnd_Between_OuMu(False)
                    ' With units strictly between the rows, move only if their clearance is at or
                    ' left of the outdoor left side; with none, use the smaller of the inclusive
                    ' band clearance and the outdoor left side.
                    If leftEnd2 <> 0 Then
                        If leftEnd2 <= Me.Outdoor_LeftSide Then
                            Me.AddHorizontalLine(leftEnd2, True)
                        End If
                    Else
                        Me.AddHorizontalLine(System.Math.Min(leftEnd, Outdoor_LeftSide), True)
                    End If
                End If
            End If
        End Sub

        Public Sub SetLeftBestPosition()
            Dim leftEnd As Double = Me.GetLeftEnd_Between_OuMu()
            Dim leftEnd2 As Double = Me.GetLeftEnd_Between_OuMu(True)

            ' flg marks layouts with the outdoor unit on or above the master row where the left
            ' detour can be skipped; any one of the three tests sets it.
            Dim flg As Boolean = False

            If Not Me.IsOuLowerSideMu Then
                If Me.IsTopEnd_Mu AndAlso Me.SameVerticalCount_Ou = 0 Then
                    flg = True
                End If

                If Not Me.IsSameVertical_OuMu AndAlso Me.IsLeftEnd_Mu AndAlso Me.IsSameHorizontal_TopMost_Mu Then
                    flg = True
                End If

                If leftEnd = 0 AndAlso Me.IsSameHorizontal_OuMu AndAlso Me.IsSameHorizontal_TopMost_Mu Then
                    flg = True
                End If
            End If

            ' The skip applies only when the rows differ, so with flg set it means the outdoor
            ' unit is strictly above the master.
            If flg AndAlso Not Me.IsSameVertical_OuMu Then
                '何もしない
            Else
                If leftEnd <> 0 Then
                    ' Band clearance lies right of the outdoor left side: the target then depends
                    ' on whether the master is leftmost and on which side of it the outdoor unit
                    ' lies.
                    If leftEnd > Me.Outdoor_LeftSide Then
                        If Me.IsLeftEnd_Mu Then
                            If Me.IsOuLowerSideMu Then
                                Me.AddHorizontalLine(Me.Master_LeftSide, True)
                            Else
                                Me.AddHorizontalLine(Me.MasterDirectConnection_Horizontal, True)
                            End If
                        Else
                            If Me.IsOuLowerSideMu Then
                                Me.AddHorizontalLine(Me.Outdoor_LeftSide, True)
                            Else
                                '上側の場合は、設定しない
                                Return
                            End If
                        End If
                    Else
                        ' Band clearance is at or left of the outdoor side, so the smaller of it
                        ' and the master's left side is used.
                        Me.AddHorizontalLine(System.Math.Min(leftEnd, Me.Master_LeftSide), True)
                    End If
                Else
                    ' No unit strictly between the rows: fall back to the inclusive band
                    ' clearance, capped by the outdoor left side.
                    Me.AddHorizontalLine(System.Math.Min(leftEnd2, Me.Outdoor_LeftSide), True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same directions count as over the feed when LineFeedPosition is right of the outdoor
        ''' column, opposite directions when it is at or left of it. Example: Left and Left with
        ''' position 800 and outdoor X 600 give True. Any other enum value gives False.
        ''' </summary>
        Public Function IsOverLineFeed(ByVal outdoorDirection As AutoWiringInformation.LineFeedDirection, ByVal masterDirection As AutoWiringInformation.LineFeedDirection) As Boolean
            Dim IsOverLineFeed_temp As Boolean = False
            Select Case outdoorDirection
                Case LineFeedDirection.Left
                    Select Case masterDirection
                        Case LineFeedDirection.Left
                            IsOverLineFeed_temp = Me.LineFeedPosition > Me.OutdoorBlockPoint.X
                        Case LineFeedDirection.Right
                            IsOverLineFeed_temp = Me.LineFeedPosition <= Me.OutdoorBlockPoint.X
                    End Select
                Case LineFeedDirection.Right
                    Select Case masterDirection
                        Case LineFeedDirection.Left
                            IsOverLineFeed_temp = Me.LineFeedPosition <= Me.OutdoorBlockPoint.X
                        Case LineFeedDirection.Right
                            IsOverLineFeed_temp = Me.LineFeedPosition > Me.OutdoorBlockPoint.X
                    End Select
            End Select
            Return IsOverLineFeed_temp
        End Function

        ''' <summary>
        ''' Ends the route at the master's direct connection: horizontal to
        ''' MasterDirectConnection_Horizontal, then vertical to MasterDirectConnection_Vertical.
        ''' Both end points are added even when they repeat stored ones.
        ''' </summary>
        Public Sub AddFinishLine()
            Me.LinePoint.X = Me.MasterDirectConnection_Horizontal
            ' Unlike AddHorizontalLine this compares with the last stored X, not the pen's
            ' previous X, before inserting the corner for a row change.
            If Not Me.LinePoint.X = Me.LineItems.Last.X Then
                If Not Me.LinePoint.Y = Me.LineItems.Last.Y Then
                    Dim addPoint As Point = Me.NormalizationOutdoorPoint(Me.LinePoint)
                    addPoint.X = Me.LineItems.Last.X
                    Me.LineItems.Add(addPoint)
                End If
            End If
            Me.LineItems.Add(Me.NormalizationOutdoorPoint(Me.LinePoint))

            Me.LinePoint.Y = Me.MasterDirectConnection_Vertical
            Me.LineItems.Add(Me.NormalizationOutdoorPoint(Me.LinePoint))

        End Sub

        ''' <summary>
        ''' 垂直線の方向
        ''' </summary>
        Public Enum LineFeedDirection
            ''' <summary>
            ''' IsOverLineFeed handles only Left and Right.
            ''' </summary>
            Left = 0
            Right = 1
        End Enum

    End Class

    Partial Public Class FloorPositionParam

        Public _topFloor As Boolean
        Public _lowestFloor As Boolean

    End Class
End Class
