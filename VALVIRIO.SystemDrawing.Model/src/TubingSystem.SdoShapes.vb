' Sizes and places equipment image shapes, and keeps the polyline shapes for tubes, control wires
' and power wires in step with their model objects. Each polyline is linked both ways to its model
' object: Tag points to the model object and the model object's Shape points back. The other
' methods here branch on the type of that Tag. SplitSdoPolyline calls PointOnSdoPolyline to find
' where to cut, then rebuilds both pieces from a copy of the original vertexes. Split and combine
' both record undo entries for the shapes they change, and both read class state such as
' _inputMode, isLargePAC and the zoom fields.
Imports VALVIRIO.ElectronicCatalog

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "Private Field"

#End Region

#Region "SdoImageShape関連メソッド"
    ''' <summary>
    ''' Chooses a display size from shapeType, the image's aspect ratio and the zoom fields, then
    ''' passes that size to the overload that takes a size. Unit-like types scale to fit a base
    ''' length plus 10 per zoom step; small fittings get fixed sizes.
    ''' </summary>
    Public Function SpgAddSdoImageShape(shapes As Belnedex.DrawingObjects.SdoShapeCollection, ByVal pt As Belnedex.DrawingObjects.SdoPoint, ByVal imageName As String, ByVal shapeType As ObjectTypeKeys, Optional ByVal layerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit, Optional ByVal isFlexAirStand As Boolean = False) As Belnedex.DrawingObjects.SdoImageShape
        ' The image's Width and Height are used only as a ratio, so the shape keeps the image's
        ' proportions.
        Dim image As Image = Document.ImageManager.GetImage(imageName)
        ' For a shapeType with no Case below, Size keeps its default structure value and is passed
        ' on unchanged.
        Dim Size As Belnedex.DrawingObjects.SdoSize
        Select Case shapeType
            Case ObjectTypeKeys.室外機
                ' The longer side gets the zoomed length. For example, with _outdoorUnitZoom = 2
                ' that length is 80 + 20 = 100, so a 300x150 image becomes 100x50 and a 150x300
                ' image becomes 50x100.
                If image.Width > image.Height Then
                    Dim tmpWidth As Double = 80 + 10 * _outdoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpWidth, tmpWidth * image.Height / image.Width)
                Else
                    Dim tmpHeight As Double = 80 + 10 * _outdoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                End If
            Case ObjectTypeKeys.室内機,
                ObjectTypeKeys.全熱交換ユニット,
                ObjectTypeKeys.ERVKit
                ' isFlexAirStand always sizes by height with base 80, whatever the image
                ' orientation.
                If isFlexAirStand Then
                    Dim tmpHeight As Double = 80 + 10 * _indoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                Else
                    ' isLargePAC is a class member, so it applies to every indoor-type shape added
                    ' while it is set; these shapes are sized by height with base 70.
                    If isLargePAC Then
                        Dim tmpHeight As Double = 70 + 10 * _indoorUnitZoom
                        Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                    Else
                        ' Other indoor-type shapes are fitted like the outdoor case but with base
                        ' 60. For example, zoom 1 gives 70, so a 140x70 image becomes 70x35.
                        If image.Width > image.Height Then
                            Dim tmpWidth As Double = 60 + 10 * _indoorUnitZoom
                            Size = New Belnedex.DrawingObjects.SdoSize(tmpWidth, tmpWidth * image.Height / image.Width)
                        Else
                            Dim tmpHeight As Double = 60 + 10 * _indoorUnitZoom
                            Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                        End If
                    End If
                End If
            Case ObjectTypeKeys.ヘッダー
                ' The header size depends on the image name; any other header image gets 90x30.
                If imageName = "tc_header4_d" Then
                    Size = New Belnedex.DrawingObjects.SdoSize(50, 30)
                ElseIf imageName = "tc_header3_d" Then
                    Size = New Belnedex.DrawingObjects.SdoSize(40, 30)
                Else
                    Size = New Belnedex.DrawingObjects.SdoSize(90, 30)
                End If
            Case ObjectTypeKeys.電磁弁,
                 ObjectTypeKeys.シャットオフバルブ
                Size = New Belnedex.DrawingObjects.SdoSize(12, 12)
            Case ObjectTypeKeys.ボールバルブ,
                 ObjectTypeKeys.ガス管弁キット,
                 ObjectTypeKeys.EEEバルブ,
                 ObjectTypeKeys.レデューサー,
                 ObjectTypeKeys.PMVキット,
                 ObjectTypeKeys.エンドキャップ
                Size = New Belnedex.DrawingObjects.SdoSize(15, 15)
            Case ObjectTypeKeys.PageBreak
                Size = New Belnedex.DrawingObjects.SdoSize(20, 20)
            Case ObjectTypeKeys.立ち管
                Size = New Belnedex.DrawingObjects.SdoSize(26, 38)
            Case ObjectTypeKeys.分岐菅
                ' A branch drawn with the "tc_header3_d" image reuses that header's 40x30 size;
                ' every other branch image is 20x20.
                If imageName = "tc_header3_d" Then
                    Size = New Belnedex.DrawingObjects.SdoSize(40, 30)
                Else
                    Size = New Belnedex.DrawingObjects.SdoSize(20, 20)
                End If
            Case ObjectTypeKeys.トリプル
                Size = New Belnedex.DrawingObjects.SdoSize(40, 40)
            ' Uses the outdoor zoom with a larger base of 120. For example, zoom 0 makes a wide
            ' image 120 wide.
            Case ObjectTypeKeys.マルチコントローラ
                If image.Width > image.Height Then
                    Dim tmpWidth As Double = 120 + 10 * _outdoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpWidth, tmpWidth * image.Height / image.Width)
                Else
                    Dim tmpHeight As Double = 120 + 10 * _outdoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                End If
            Case ObjectTypeKeys.電源開閉器
                Size = New Belnedex.DrawingObjects.SdoSize(20, 20)
            ' Sized exactly like a plain indoor unit: base 60 plus the indoor zoom, fitted on the
            ' longer side.
            Case ObjectTypeKeys.LeakDetectorIF
                If image.Width > image.Height Then
                    Dim tmpWidth As Double = 60 + 10 * _indoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpWidth, tmpWidth * image.Height / image.Width)
                Else
                    Dim tmpHeight As Double = 60 + 10 * _indoorUnitZoom
                    Size = New Belnedex.DrawingObjects.SdoSize(tmpHeight * image.Width / image.Height, tmpHeight)
                End If
        End Select
        ' The image object, not just its name, is passed on, together with the computed size and
        ' the layer.
        Return (SpgAddSdoImageShape(shapes, pt, Size, image, shapeType, layerKey, imageName))
    End Function

#End Region

#Region "配管・配線関連メソッド"

    ''' <summary>
    ''' ポリライン上の任意の線分一つを選択し、その中点を求める（配線描画時の配線種別を表示する座標）
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="lineDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSdoPolylineHalfPoint(shape As Belnedex.DrawingObjects.SdoShape, Optional ByRef lineDir As LineDirectionKeys = LineDirectionKeys.Slant) As Belnedex.DrawingObjects.SdoPoint
        ' maxLength serves both longest-segment scans. Vertex1 and Vertex2 end up holding the
        ' chosen segment, which also decides lineDir at the end of the method.
        Dim maxLength As Double = 0
        Dim pt As New Belnedex.DrawingObjects.SdoPoint()
        Dim Vertex1 As Belnedex.DrawingObjects.SdoPoint
        Dim Vertex2 As Belnedex.DrawingObjects.SdoPoint
        ' Set when one of the connection-specific rules has placed pt. Otherwise the midpoint of
        ' the longest segment is used.
        Dim _isGetCoordinates As Boolean = False

        If TypeOf shape.Tag Is Tube Then
            Dim tube As Tube
            tube = CType(shape.Tag, Tube)
            '室外機ー~~線の時
            If tube.InItems.Count > 0 AndAlso TypeOf tube.InItems.Item(0) Is OutdoorUnit Then
                If tube.OutItems.Count > 0 AndAlso Not TypeOf tube.OutItems.Item(0) Is IndoorUnit Then
                    Dim ou As OutdoorUnit = CType(tube.InItems.Item(0), OutdoorUnit)
                    If Not ou.Shape Is Nothing Then
                        ' Whichever end of the polyline coincides with the pin becomes Vertex1,
                        ' and its neighbour becomes Vertex2.
                        If shape.Vertexes.Item(0).Identical(ou.Shape.Pin) Then
                            Vertex1 = shape.Vertexes.Item(0)
                            Vertex2 = shape.Vertexes.Item(1)
                        Else
                            Vertex1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                            Vertex2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                        End If

                        ' The special rule applies only when Vertex1.X Mod 200 is 100. For
                        ' example, X = 300 qualifies, while X = 400 gives 0 and falls back to the
                        ' longest segment.
                        If Vertex1.X Mod 200 = 100 Then
                            '間の点が縦方向の時（室外機ー~~線）
                            If Vertex1.IdenticalX(Vertex2.X) Then
                                ' On a vertical end segment the point moves 50 from Vertex1 toward
                                ' Vertex2. For example, Vertex1 (300,500) and Vertex2 (300,200)
                                ' give (300,450).
                                Dim shiftY As Double = If(Vertex1.Y > Vertex2.Y, -50, 50)
                                pt = New Belnedex.DrawingObjects.SdoPoint((Vertex1.X + Vertex2.X) / 2, Vertex1.Y + shiftY)
                            Else
                                pt = New Belnedex.DrawingObjects.SdoPoint((Vertex1.X + Vertex2.X) / 2, (Vertex1.Y + Vertex2.Y) / 2)
                            End If
                            _isGetCoordinates = True
                        End If
                    End If
                End If

            ElseIf tube.OutItems.Count > 0 AndAlso TypeOf tube.OutItems.Item(0) Is IndoorUnit Then
                ' In the 3-way case with a multi master, only horizontal segments are measured;
                ' all others count as length 0. Because the test is >=, the last of equal lengths
                ' wins, so with no horizontal segment the final segment is chosen. The point is
                ' the right-hand end (larger X) of that segment, not its midpoint.
                If SystemDivision.Is3way AndAlso tube.InItems.Count > 0 AndAlso TypeOf tube.InItems.Item(0) Is FlowSelector AndAlso CType(tube.InItems.Item(0), FlowSelector).Master IsNot Nothing AndAlso CType(tube.InItems.Item(0), FlowSelector).Master.IsMulti Then
                    '3way制御 かつ 室内機 ー チェックユニットブランチの時
                    '座標が横になっている時のみ置く（縦の座標ではなく横になっている座標の真ん中に置く）
                    For i As Integer = 0 To shape.Vertexes.Count - 2
                        Dim vertexDistance As Double = 0
                        If shape.Vertexes.Item(i).Y = shape.Vertexes.Item(i + 1).Y Then
                            vertexDistance = Belnedex.DrawingObjects.SdoTools.GetPointDistance(shape.Vertexes.Item(i), shape.Vertexes.Item(i + 1))
                        End If
                        If vertexDistance >= maxLength Then
                            maxLength = vertexDistance
                            Vertex1 = shape.Vertexes.Item(i)
                            Vertex2 = shape.Vertexes.Item(i + 1)
                        End If
                    Next
                    pt = New Belnedex.DrawingObjects.SdoPoint(Math.Max(Vertex1.X, Vertex2.X), Vertex1.Y)
                Else
                    '通常時
                    Dim iu As IndoorUnit = CType(tube.OutItems.Item(0), IndoorUnit)
                    ' If the indoor unit has no shape of its own, the shape of another indoor unit
                    ' with the same ShapeGroupKey is used. The last such match in the loop wins.
                    Dim ouShape As Belnedex.DrawingObjects.SdoShape = Nothing
                    If Not iu.Shape Is Nothing Then
                        ouShape = iu.Shape
                    Else
                        Dim iu2 As IndoorUnit
                        For Each iu2 In IndoorUnits.GetIndoorUnits
                            If Not iu2.Shape Is Nothing AndAlso iu.ShapeGroupKey = iu2.ShapeGroupKey Then
                                ouShape = iu2.Shape
                            End If
                        Next
                    End If
                    If shape.Vertexes.Item(0).Identical(ouShape.Pin) Then
                        Vertex1 = shape.Vertexes.Item(0)
                        Vertex2 = shape.Vertexes.Item(1)
                    Else
                        Vertex1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                        Vertex2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                    End If

                    Dim x As Double = 0
                    Dim y As Double = 0
                    ' The point is offset from the end vertex by half the unit shape's size. For
                    ' example, with a width of 60 and a horizontal end at (400,300), it lands at
                    ' (370,300). A vertical end moves down by half the height, and a slanted end
                    ' uses the midpoint.
                    If Vertex1.X = Vertex2.X Then
                        x = Vertex1.X
                        y = Vertex1.Y + ouShape.Height / 2
                    ElseIf Vertex1.Y = Vertex2.Y Then
                        x = Vertex1.X - ouShape.Width / 2
                        y = Vertex1.Y
                    Else
                        x = (Vertex1.X + Vertex2.X) / 2
                        y = (Vertex1.Y + Vertex2.Y) / 2
                    End If

                    pt = New Belnedex.DrawingObjects.SdoPoint(x, y)
                End If
                _isGetCoordinates = True
            End If
        End If
        ' A large PAC connection discards any point placed above and always takes the generic
        ' midpoint below.
        If isLargePAC Then
            '大パからの接続時には特殊な処理はしない。    
            _isGetCoordinates = False
        End If
        If Not _isGetCoordinates Then
            ' Fallback: the midpoint of the longest segment. Because the test is >=, for lengths
            ' 100 and 100 the second segment is chosen.
            For i As Integer = 0 To shape.Vertexes.Count - 2
                Dim vertexDistance As Double = Belnedex.DrawingObjects.SdoTools.GetPointDistance(shape.Vertexes.Item(i), shape.Vertexes.Item(i + 1))
                If vertexDistance >= maxLength Then
                    maxLength = vertexDistance
                    Vertex1 = shape.Vertexes.Item(i)
                    Vertex2 = shape.Vertexes.Item(i + 1)
                End If
            Next

            pt = New Belnedex.DrawingObjects.SdoPoint((Vertex1.X + Vertex2.X) / 2, (Vertex1.Y + Vertex2.Y) / 2)
        End If

        ' lineDir is returned ByRef and describes whichever segment was chosen: the end segment,
        ' the longest horizontal one, or the longest overall.
        If Vertex1.Y = Vertex2.Y Then
            lineDir = LineDirectionKeys.Horizontal
        ElseIf Vertex1.X = Vertex2.X Then
            lineDir = LineDirectionKeys.Vertical
        Else
            lineDir = LineDirectionKeys.Slant
        End If

        Return pt
    End Function

    ''' <summary>
    ''' 配管のインスタンスを作成する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddTubeByShape(shape As Belnedex.DrawingObjects.SdoShape) As Tube
        ' Both links must be set. The split, combine and label methods find the model object
        ' through shape.Tag, and the model object reaches its drawing through Shape.
        Dim tube As Tube = _tubes.Add
        shape.Tag = tube
        tube.Shape = shape
        Return tube
    End Function

    ''' <summary>
    ''' 操作配線のインスタンスを作成する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddControlWireByShape(shape As Belnedex.DrawingObjects.SdoShape) As ControlWire
        Dim controlWire As ControlWire = _controlWires.Add
        shape.Tag = controlWire
        controlWire.Shape = shape
        Return controlWire
    End Function

    ''' <summary>
    ''' 電源配線のインスタンスを作成する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddPowerSupplyWireByShape(shape As Belnedex.DrawingObjects.SdoShape) As PowerWire
        Dim powerSupplyWire As PowerWire = _powerWires.Add
        ' The wire type is taken from PowerSupplyWireTypeByMainWindow at the moment of creation.
        ' SplitSdoPolyline later overwrites it with the original wire's type.
        powerSupplyWire.Type = PowerSupplyWireTypeByMainWindow
        shape.Tag = powerSupplyWire
        powerSupplyWire.Shape = shape
        Return powerSupplyWire
    End Function

    ''' <summary>
    '''  指定された座標が、ポリラインのどの線分上にいるのかを判定
    ''' </summary>
    ''' <param name="p">判定座標</param>
    ''' <param name="polyline">ポリラインオブジェクト</param>
    ''' <param name="pointOnVertex"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 返り値が -1 の時は直線上にいない
    ''' それ以外の数値はpolylineのIndexとして返す
    ''' </remarks>
    Protected Function PointOnSdoPolyline(ByRef p As Belnedex.DrawingObjects.SdoPoint, ByRef polyline As Belnedex.DrawingObjects.SdoShape, Optional ByRef pointOnVertex As Boolean = False) As Integer
        Dim returnIndex As Integer
        Dim index As Integer = -1

        ' The final vertex is tested first, because no segment index can equal Count - 1. A point
        ' on the last vertex returns Count - 1 with pointOnVertex set.
        If p.Identical(polyline.Vertexes.Item(polyline.Vertexes.Count - 1)) Then
            pointOnVertex = True
            Return polyline.Vertexes.Count - 1
        End If

        Dim i As Integer
        Dim loopTo As Integer = polyline.Vertexes.Count - 1
        ' At each index the vertex test comes before the segment test. A point lying on vertex i
        ' can therefore still be reported as segment i - 1 if the previous segment test already
        ' matched it.
        For i = 0 To loopTo
            If p.Identical(polyline.Vertexes.Item(i)) Then
                ' pointOnVertex is only ever set to True, never reset, so callers must initialise
                ' it to False, as SplitSdoPolyline does.
                pointOnVertex = True
                index = i
                Exit For
            Else
                ' The last vertex has no following segment, so the scan stops before reading index
                ' i + 1.
                If i > polyline.Vertexes.Count - 2 Then
                    Exit For
                End If
                ' The polyline's LineWidth is passed to Tube.PointOnLine. For example, with
                ' vertexes (0,0), (100,0), (100,100) and a thin line, p = (100,50) returns 1 with
                ' pointOnVertex False.
                If Tube.PointOnLine(p, polyline.Vertexes.Item(i), polyline.Vertexes.Item(i + 1), polyline.LineWidth) Then
                    index = i
                    Exit For
                End If
            End If
        Next
        returnIndex = index

        Return returnIndex
    End Function

    ''' <summary>
    '''  指定されたSdoPolylineを、Pointの座標で分割する
    ''' </summary>
    ''' <param name="shapes"></param>
    ''' <param name="polyline">ポリラインオブジェクト</param>
    ''' <param name="splitPt">分割する座標</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function SplitSdoPolyline(shapes As Belnedex.DrawingObjects.SdoShapeCollection, polyline As Belnedex.DrawingObjects.SdoShape,
                                        splitPt As Belnedex.DrawingObjects.SdoPoint, undo As Belnedex.DrawingObjects.SdoUndoBuffer) As Boolean
        Dim pointOnVertex As Boolean = False
        ' A result of -1 means the point is not on the polyline, and the method returns False
        ' without changing anything.
        Dim pointOnPolyIndex As Integer = Me.PointOnSdoPolyline(splitPt, polyline, pointOnVertex)
        If pointOnPolyIndex >= 0 Then

            ' Splitting at the first or last vertex would leave one piece with nothing to its
            ' side, so these cases are refused.
            If pointOnPolyIndex = polyline.Vertexes.Count - 1 Or (pointOnPolyIndex = 0 And pointOnVertex) Then
                Return False
            End If

            ' A point at zero distance from either endpoint is refused too. This covers a segment
            ' hit reported at the very start or end.
            If Belnedex.DrawingObjects.SdoTools.GetPointDistance(polyline.Vertexes.Item(0), splitPt) = 0 Or
               Belnedex.DrawingObjects.SdoTools.GetPointDistance(polyline.Vertexes.Item(polyline.Vertexes.Count - 1), splitPt) = 0 Then
                Return False
            End If

            ' This copy is taken before polyline.Vertexes is cleared; both halves are rebuilt from
            ' it.
            Dim polyVertexes As New Belnedex.DrawingObjects.SdoPointCollection(polyline.Vertexes)
            Dim isFirstIndividual As Boolean = False

            If TypeOf polyline.Tag Is Tube Then
                Dim t As Tube = CType(polyline.Tag, Tube)
                ' Finds where the tube's first in-item connects. This is either the item's pin or
                ' the function point that coincides with either end of t.Shape. diffPoint stays
                ' (0,0) if nothing is found.
                If t.InItems.Count > 0 Then
                    Dim OUPoint As Belnedex.DrawingObjects.SdoPoint = CType(t.Shape, Belnedex.DrawingObjects.SdoShape).Vertexes.Item(0)
                    Dim IUPoint As Belnedex.DrawingObjects.SdoPoint = CType(t.Shape, Belnedex.DrawingObjects.SdoShape).Vertexes.Item(CType(t.Shape, Belnedex.DrawingObjects.SdoShape).Vertexes.Count - 1)
                    Dim diffObject As Object = t.InItems.Item(0)
                    Dim diffPoint As New Belnedex.DrawingObjects.SdoPoint(0, 0)
                    Select Case GetObjectType(diffObject)
                        Case ObjectTypeKeys.室外機
                            If Not CType(diffObject, OutdoorUnit).Shape Is Nothing Then
                                diffPoint = CType(diffObject, OutdoorUnit).Shape.Pin
                            End If
                        Case ObjectTypeKeys.分岐菅
                            Dim branch As Branch = CType(diffObject, Branch)
                            If Not branch.Shape Is Nothing Then
                                diffPoint = branch.Shape.Pin
                            Else
                                ' A branch with no shape of its own, listed in _ouConnectBranches,
                                ' takes the pin of the first outdoor unit that has a shape.
                                If _ouConnectBranches.Contains(branch) Then
                                    For Each ou As OutdoorUnit In _outdoorUnits
                                        If Not ou.Shape Is Nothing Then
                                            diffPoint = ou.Shape.Pin
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Case ObjectTypeKeys.ヘッダー
                            If Not CType(diffObject, HeaderJoint).Shape Is Nothing Then
                                For Each fp As Belnedex.DrawingObjects.SdoFunctionPoint In CType(diffObject, HeaderJoint).Shape.FunctionPoints
                                    If fp.Location.Identical(OUPoint) OrElse fp.Location.Identical(IUPoint) Then
                                        diffPoint = fp.Location
                                        Exit For
                                    End If
                                Next
                            End If
                        Case ObjectTypeKeys.電磁弁
                            Dim SV As FlowSelector = CType(diffObject, FlowSelector)
                            If Not SV.Shape Is Nothing Then
                                If SV.Master IsNot Nothing AndAlso SV.Master.IsMulti Then
                                    For Each fp As Belnedex.DrawingObjects.SdoFunctionPoint In CType(diffObject, FlowSelector).Shape.FunctionPoints
                                        If fp.Location.Identical(OUPoint) OrElse fp.Location.Identical(IUPoint) Then
                                            diffPoint = fp.Location
                                            Exit For
                                        End If
                                    Next
                                Else
                                    diffPoint = SV.Shape.Pin
                                End If
                            End If
                        Case ObjectTypeKeys.シャットオフバルブ
                            Dim SO As ShutoffValve = CType(diffObject, ShutoffValve)
                            If Not SO.Shape Is Nothing Then
                                diffPoint = SO.Shape.Pin
                            End If
                        Case ObjectTypeKeys.立ち管
                            If Not CType(diffObject, Riser).Shape Is Nothing Then
                                diffPoint = CType(diffObject, Riser).Shape.Pin
                            End If
                    End Select

                    ' If the in-item sits on the last vertex, the original polyline keeps the
                    ' piece from the split to the end. Its Tube therefore stays attached to that
                    ' in-item, and the new shape takes the first piece.
                    If diffPoint.Identical(IUPoint) Then
                        isFirstIndividual = True
                    End If
                End If
            End If
            Dim inputModeByLine As InputModeTypes = _inputMode
            ' The new piece's input mode is chosen from the original's shape type. A ポリライン under
            ' 冷媒配管 is created with 冷媒配管_斜め.
            If _inputMode = InputModeTypes.冷媒配管 AndAlso polyline.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.ポリライン Then
                inputModeByLine = InputModeTypes.冷媒配管_斜め
            End If
            Dim newShape As Belnedex.DrawingObjects.SdoPolylineShape = SpgAddSdoPolylineShape(shapes, inputModeByLine, 0)
            ' A new wire piece copies the original's wire type, colour, style and width, and its
            ' print widths are cleared, so both halves look the same.
            If _inputMode = InputModeTypes.操作配線 Then
                Dim CloneCtrlWire As ControlWire = TryCast(polyline.Tag, ControlWire)
                Dim NewCtrlWire As ControlWire = TryCast(newShape.Tag, ControlWire)
                If Not CloneCtrlWire Is Nothing AndAlso Not NewCtrlWire Is Nothing Then
                    NewCtrlWire.Type = CloneCtrlWire.Type
                End If
                newShape.LineColor = polyline.LineColor
                newShape.LineStyle = polyline.LineStyle
                newShape.LineWidth = polyline.LineWidth
                newShape.LinePrintWidth.Items.Clear()
                newShape.Refresh()
            End If
            If _inputMode = InputModeTypes.電源配線 Then
                Dim CloneCtrlWire As PowerWire = TryCast(polyline.Tag, PowerWire)
                Dim NewCtrlWire As PowerWire = TryCast(newShape.Tag, PowerWire)
                If Not CloneCtrlWire Is Nothing AndAlso Not NewCtrlWire Is Nothing Then
                    NewCtrlWire.Type = CloneCtrlWire.Type
                End If
                newShape.LineColor = polyline.LineColor
                newShape.LineStyle = polyline.LineStyle
                newShape.LineWidth = polyline.LineWidth
                newShape.LinePrintWidth.Items.Clear()
                newShape.Refresh()
            End If

            ' Example with vertexes A, B, C, D and S on segment 1 (B to C): here the original
            ' becomes S, C, D and the new shape A, B, S. If the point is on vertex B, they become
            ' B, C, D and A, B. In both cases the pieces share the split point.
            If isFirstIndividual Then
                ' The Edit entry for the original is recorded before its vertexes are cleared, and
                ' the Add entry for the new shape after it is filled.
                undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Edit, polyline.Key, False, False)
                polyline.Vertexes.Clear()
                If pointOnVertex Then
                    polyline.Vertexes.Add(polyVertexes.Item(pointOnPolyIndex))
                Else
                    polyline.Vertexes.Add(splitPt)
                End If
                For i As Integer = pointOnPolyIndex + 1 To polyVertexes.Count - 1
                    polyline.Vertexes.Add(polyVertexes.Item(i))
                Next
                For i As Integer = 0 To pointOnPolyIndex
                    newShape.Vertexes.Add(polyVertexes.Item(i))
                Next
                If Not pointOnVertex Then
                    newShape.Vertexes.Add(splitPt)
                End If
                newShape.Refresh()
                undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Add, newShape.Key, False, False)
            Else
                ' In this branch the same example gives a new shape S, C, D and an original A, B,
                ' S. The original keeps its start.
                If pointOnVertex Then
                    newShape.Vertexes.Add(polyVertexes.Item(pointOnPolyIndex))
                Else
                    newShape.Vertexes.Add(splitPt)
                End If
                For i As Integer = pointOnPolyIndex + 1 To polyVertexes.Count - 1
                    newShape.Vertexes.Add(polyVertexes.Item(i))
                Next
                newShape.Refresh()
                undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Add, newShape.Key, False, False)
                undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Edit, polyline.Key, False, False)
                polyline.Vertexes.Clear()
                For i As Integer = 0 To pointOnPolyIndex
                    polyline.Vertexes.Add(polyVertexes.Item(i))
                Next
                If Not pointOnVertex Then
                    polyline.Vertexes.Add(splitPt)
                End If

            End If

            polyline.Refresh()


            If TypeOf polyline.Tag Is Tube Then
                ' Flags the tube's size text for reset because its geometry has changed.
                CType(polyline.Tag, Tube).SizeTextResetFlg = True
            End If
            ' The new control wire inherits the floor and its floor layer (ConvertToFloorLayerKey
            ' with 2). Both wires then re-read their shape parameters.
            If TypeOf newShape.Tag Is ControlWire AndAlso TypeOf polyline.Tag Is ControlWire Then
                Dim newControlWire As ControlWire = CType(newShape.Tag, ControlWire)
                Dim controlWire As ControlWire = CType(polyline.Tag, ControlWire)
                newControlWire.FloorKey = controlWire.FloorKey
                newShape.LayerKey = ConvertToFloorLayerKey(2, controlWire.FloorKey)
                newControlWire.TakeInShapeParam()
                controlWire.TakeInShapeParam()

                ' The first undo entry for the new shape is forced to Add, or an Add entry is
                ' created if none exists, so undo removes the new piece.
                Dim bufNewControlWire As Belnedex.DrawingObjects.SdoUndoBufferItem = undo.Where(Function(d) d.ShapeKey = newShape.Key).FirstOrDefault
                If Not bufNewControlWire Is Nothing Then
                    bufNewControlWire.Action = Belnedex.DrawingObjects.SdoUndoActionTypes.Add
                Else
                    undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Add, newShape.Key, False, False)
                End If
            End If

            If TypeOf newShape.Tag Is PowerWire AndAlso TypeOf polyline.Tag Is PowerWire Then
                Dim newPowerWire As PowerWire = CType(newShape.Tag, PowerWire)
                Dim powerWire As PowerWire = CType(polyline.Tag, PowerWire)
                newPowerWire.FloorKey = powerWire.FloorKey
                ' Same as for control wires, but with layer 4. DrawColorType is saved before
                ' TakeInShapeParam and written back to both wires afterwards, so both pieces keep
                ' the original's colour type.
                newShape.LayerKey = ConvertToFloorLayerKey(4, powerWire.FloorKey)
                Dim colortype As PowerBaseData.ColorType = powerWire.DrawColorType
                newPowerWire.TakeInShapeParam()
                powerWire.TakeInShapeParam()
                newPowerWire.DrawColorType = colortype
                powerWire.DrawColorType = colortype
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' shape1 と shape2 を結合する
    ''' </summary>
    ''' <param name="shapes">shapeが格納されているコレクション（shapesコレクションから、共通点を抽出する）</param>
    ''' <param name="shape1">結合される方のshape（Undo時にこれを作ることになる）</param>
    ''' <param name="shape2">結合する方のshape（Undo時にこれを消すことになる）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CombineSdoPolyline(shapes As Belnedex.DrawingObjects.SdoShapeCollection, shape1 As Belnedex.DrawingObjects.SdoShape, shape2 As Belnedex.DrawingObjects.SdoShape, undo As Belnedex.DrawingObjects.SdoUndoBuffer) As Boolean

        Dim srcShape = shape1
        Dim srcCombineShape = shape2
        ' When a 直角ポリライン is combined with a ポリライン, the roles swap so the ポリライン survives and takes
        ' in the other's vertexes.
        If srcShape.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.直角ポリライン AndAlso srcCombineShape.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.ポリライン Then
            srcShape = shape2
            srcCombineShape = shape1
        End If

        ' The base vertexes are copied because srcShape.Vertexes is cleared below. combineVertexes
        ' refers to the other shape's live collection, which is not cleared.
        Dim baseVertexes As New Belnedex.DrawingObjects.SdoPointCollection(srcShape.Vertexes)
        Dim combineVertexes As Belnedex.DrawingObjects.SdoPointCollection = srcCombineShape.Vertexes

        '結合始点start、終点endインデックスを求める
        Dim addStartIndex As Integer
        Dim addEndIndex As Integer
        Dim addStep As Integer = 1
        ' If the base's last vertex meets either end of the other shape, the base keeps its order.
        ' If its first vertex meets, the base is reversed so the shared point comes last. With no
        ' shared endpoint the method returns False before any change.
        If baseVertexes.Item(baseVertexes.Count - 1).Identical(combineVertexes.Item(0)) Or baseVertexes.Item(baseVertexes.Count - 1).Identical(combineVertexes.Item(combineVertexes.Count - 1)) Then
            addStartIndex = 0
            addEndIndex = baseVertexes.Count - 1
            addStep = 1
        ElseIf baseVertexes.Item(0).Identical(combineVertexes.Item(0)) Or baseVertexes.Item(0).Identical(combineVertexes.Item(combineVertexes.Count - 1)) Then
            addStartIndex = baseVertexes.Count - 1
            addEndIndex = 0
            addStep = -1
        Else
            Return False
        End If

        Dim existMergeInUndo As Boolean = False
        If Not undo Is Nothing Then
        ' Walks backward because entries are removed during the loop. If the absorbed shape was
        ' added within this undo buffer, its Add entry is dropped and no Delete is recorded for it
        ' later.
        For i As Integer = undo.Count - 1 To 0 Step -1
            Dim shapeUndo As Belnedex.DrawingObjects.SdoUndoBufferItem = undo.Item(i)
            If shapeUndo.Action = Belnedex.DrawingObjects.SdoUndoActionTypes.Add AndAlso shapeUndo.ShapeKey = srcCombineShape.Key Then
                '結合後、undoアクションが作成が一つ減るように
                undo.Remove(shapeUndo)
                existMergeInUndo = True
            End If
        Next
        End If
        ' The Edit entry is recorded before the surviving shape's vertexes are cleared.
        If Not undo Is Nothing Then undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Edit, srcShape.Key, False, False)
        srcShape.Vertexes.Clear()
        For i As Integer = addStartIndex To addEndIndex Step addStep
            srcShape.Vertexes.Add(baseVertexes.Item(i))
        Next

        ' The shared vertex is skipped so it is not duplicated. For example, base A, B, C with
        ' other C, D, E appends from index 1 forward, and other E, D, C appends from Count - 2
        ' backward. Both give A, B, C, D, E.
        If srcCombineShape.Vertexes.Item(0).Identical(baseVertexes.Item(0)) Or srcCombineShape.Vertexes.Item(0).Identical(baseVertexes.Item(baseVertexes.Count - 1)) Then
            addStartIndex = 1
            addEndIndex = srcCombineShape.Vertexes.Count - 1
            addStep = 1
        Else
            addStartIndex = srcCombineShape.Vertexes.Count - 2
            addEndIndex = 0
            addStep = -1
        End If

        For i As Integer = addStartIndex To addEndIndex Step addStep
            srcShape.Vertexes.Add(srcCombineShape.Vertexes.Item(i))
        Next

        srcShape.Refresh()

        If TypeOf srcShape.Tag Is Tube Then
            CType(srcShape.Tag, Tube).SizeTextResetFlg = True
        End If

        If TypeOf srcShape.Tag Is Tube AndAlso TypeOf srcCombineShape.Tag Is Tube Then
            Dim AddBaseTube As Tube = CType(srcShape.Tag, Tube)
            Dim AddCombineTube As Tube = CType(srcCombineShape.Tag, Tube)
            ' The absorbed tube's Length is added to the surviving tube's Length.
            AddBaseTube.Length += AddCombineTube.Length
        End If

        If Not existMergeInUndo AndAlso Not undo Is Nothing Then undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Delete, srcCombineShape.Key, False, False)

        ' RemoveLineConnectedObject runs on the absorbed shape before it is removed from the
        ' collection.
        RemoveLineConnectedObject(srcCombineShape)
        ' この図形の削除（コレクション内での）
        shapes.Remove(srcCombineShape, True)

        Return True
    End Function


#End Region

End Class
