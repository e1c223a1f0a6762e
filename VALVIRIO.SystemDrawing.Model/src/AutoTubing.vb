' Lays out the outdoor and indoor unit shapes of one tubing system on its drawing page, then hands
' that layout to the routines that draw the connecting tubes. Create is the entry point: it uses
' the operation mode, the region and the system type to pick one of several builders, and
' CreateQuotationAndDragDrop and CreateDesign are two of them. Both builders work on a grid of
' 200-unit blocks with Y growing upward. The outdoor unit sits in the top row and indoor units
' fill the rows below it, UnitPerLow to a row, and the canvas is grown or shifted to fit. All
' state lives in the TubingSystem passed to the constructor, and the offset, range and capacity
' fields are shared with the rest of the class.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.Types

Partial Public Class AutoTubing

    '**************************************************************************************

#Region "Member"
    '**************************************************************************************

    Private _ts As TubingSystem = Nothing

    '--------------------------------------------------------------------------------------
    ' 配管自動引き回し関数_entryArtwork
    '--------------------------------------------------------------------------------------
    Protected _iuOffsetY As Double = 20
    ''' <summary>
    ''' Vertical offsets for indoor units, outdoor units and the _itsu group; the last two, and
    ''' _headerOffset, start from other members of the class (_branchWidth, _returnOffset3).
    ''' </summary>
    Protected _ouOffsetY As Double = 20
    Protected _itsuOffsetY As Double = _branchWidth
    Protected _headerOffset As Double = _returnOffset3

    ' Center X value which outdoor unit is located on. 
    Protected _ouDestX As Double
    ' Center Y value which outdoor unit is located on. 
    Protected _ouDestY As Double
    ' Center X value which indoor unit is located on. 
    Protected _iuDestX As Double

    ' Maximal range rectangle 'Iw.Drawing.Stencil.RangeRect'
    Protected _ouRangeRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
    ''' <summary>
    ''' Built with the same argument order as the range rectangle in CreateDesign, whose first and
    ''' fourth values are Left and Bottom; starting them at Double.MaxValue lets a minimum search
    ''' replace them on the first block.
    ''' </summary>
    Protected _iuRangeRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
    Protected _itsuRangeRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)

    '--------------------------------------------------------------------------------------
    ' 定数
    '--------------------------------------------------------------------------------------
    Protected Const _gridPitch As Double = 10 '座標取得の刻み幅
    Protected Const _returnOffset2 As Double = 20
    Protected Const _returnOffset9 As Double = 90
    Protected Const _hjOffsetX As Double = 20
    Protected Const _hjOffsetY As Double = 20
    Protected Const _fsMultiOffsetX As Double = 10
    Protected Const _fsMultiOffsetY As Double = 10
    Protected Const _fsMulti12PortOffSet As Double = 20


    '--------------------------------------------------------------------------------------
    ' フローセレクタ最大台数
    '--------------------------------------------------------------------------------------
    Protected _maxCapacityCode4Port As Decimal = 0
    ''' <summary>
    ''' Together with the 4-port field, these hold the running maximum CapacityHP of multi-port flow
    ''' selectors for each branch count, filled by CreateQuotationAndDragDrop for 3-way systems; a
    ''' branch count with no selector stays 0.
    ''' </summary>
    Protected _maxCapacityCode6Port As Decimal = 0
    Protected _maxCapacityCode8Port As Decimal = 0
    Protected _maxCapacityCode12Port As Decimal = 0

#End Region

    '**************************************************************************************

#Region "Constructor"
    '**************************************************************************************
    Public Sub New(ByVal ts As TubingSystem)
        ' Every method here reads and changes the page, the units and the canvas through this
        ' system.
        _ts = ts
    End Sub

#End Region

    '**************************************************************************************

#Region "Create"
    '**************************************************************************************
    ''' <summary>
    ''' Creates the artwork. 
    ''' </summary>
    <CLSCompliant(False)>
    Public Function Create(Optional ByVal FlwOptNoReset As Boolean = False) As Boolean

        ' Stays False for any operation mode other than Design, Quotation and DragDrop.
        Create = False

        Select Case _ts.OperationMode

            Case OperationModeKeys.Design
                Create = CreateDesign()

            Case OperationModeKeys.Quotation, OperationModeKeys.DragDrop

                ' Only the Japanese region has a large-PAC builder; elsewhere large PAC systems
                ' fall through to CreateQuotationAndDragDrop unless they are LC, RAC or IMS.
                Select Case GetBuildRegionKey()
                    Case FirstRegionKeys.Japanese

                        If _ts.IsLC OrElse _ts.IsRAC Then
                            ' FlwOptNoReset is passed on only here; the non-Japanese custom call
                            ' always passes False.
                            Create = CreateCustom(FlwOptNoReset)
                        ElseIf _ts.IsIMS Then
                            Create = CreateIMS()
                        ElseIf _ts.isLargePAC Then
                            Create = CreateLargePAC()
                        Else
                            Create = CreateQuotationAndDragDrop()
                        End If

                    Case Else

                        If _ts.IsLC OrElse _ts.IsRAC Then
                            If _ts.OperationMode = OperationModeKeys.Quotation Then
                                Create = CreateCustom(False)
                            Else
                                ' Outside the Japanese region, LC and RAC systems in DragDrop mode
                                ' use CreateLC instead of CreateCustom.
                                Create = CreateLC()
                            End If
                        ElseIf _ts.IsIMS Then
                            Create = CreateIMS()
                        Else
                            Create = CreateQuotationAndDragDrop()
                        End If

                End Select

        End Select

    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)>
    Public Function CreateQuotationAndDragDrop() As Boolean

        ' With no outdoor unit there is nothing to route from, so this is the only path that
        ' returns False.
        If _ts.OutdoorUnits.Count = 0 Then Return False
        ' A first installation is assumed unless a unit-layer shape (layer key Mod 1000 = 10)
        ' already carries one of this system's outdoor or indoor units as its Tag; the first match
        ' ends the scan.
        Dim firstOuInistalatiion As Boolean = True
        For Each shape As Belnedex.DrawingObjects.SdoShape In _ts.SdoPage.Shapes
            If shape.LayerKey Mod 1000 = 10 Then
                If shape.Tag IsNot Nothing Then
                    Select Case GetObjectType(shape.Tag)
                        Case ObjectTypeKeys.室外機
                            If _ts.OutdoorUnits.Contains(TryCast(shape.Tag, OutdoorUnit)) Then
                                firstOuInistalatiion = False
                                Exit For
                            End If
                        Case ObjectTypeKeys.室内機
                            If _ts.IndoorUnits.Contains(TryCast(shape.Tag, IndoorUnit)) Then
                                firstOuInistalatiion = False
                                Exit For
                            End If
                    End Select
                End If
            End If
        Next

        ' 室外機の配置
        Dim ouIu As Belnedex.DrawingObjects.SdoImageShape = Nothing
        Dim blkList As New List(Of Belnedex.DrawingObjects.SdoImageShape)
        Dim usefs As Boolean = (_ts.UseFsUnit = 0 OrElse _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse _ts.UseFsUnit = UseFsUnits.Multiport_Useries) AndAlso _ts.SystemDivision.Is3way

        ' Scans every fixed flow selector; only multi-port ones with 4, 6, 8 or 12 branches update
        ' their port count's maximum.
        If _ts.SystemDivision.Is3way Then
            For Each fs As FixedFlowSelector In FixedDatas.FlowSelectors
                If fs.IsMulti Then
                    If fs.BranchCount = 6 Then
                        _maxCapacityCode6Port = Math.Max(fs.CapacityHP, _maxCapacityCode6Port)
                    ElseIf fs.BranchCount = 4 Then
                        _maxCapacityCode4Port = Math.Max(fs.CapacityHP, _maxCapacityCode4Port)
                    ElseIf fs.BranchCount = 8 Then
                        _maxCapacityCode8Port = Math.Max(fs.CapacityHP, _maxCapacityCode8Port)
                    ElseIf fs.BranchCount = 12 Then
                        _maxCapacityCode12Port = Math.Max(fs.CapacityHP, _maxCapacityCode12Port)
                    End If
                End If
            Next
        End If

        '初期インスト処理
        Dim iuCount As Integer = _ts.IndoorUnits.Count
        ' Only Quotation mode lays out new shapes. On a first installation in DragDrop mode ouIu
        ' stays Nothing, and if the outdoor unit is on the active floor the routing step below is
        ' skipped.
        If firstOuInistalatiion Then
            If _ts.OperationMode = OperationModeKeys.Quotation Then
                ' The width is one row of units plus two spare blocks. The rows needed are the
                ' ceiling of iuCount / UnitPerLow, doubled for 3-way, plus one for the outdoor
                ' unit. With 10 units and UnitPerLow 4: X = 6, rows = 3, Y = 4 (2-way) or 7
                ' (3-way).
                _ts.CanvasBlockCount_X = _ts.UnitPerLow + 2
                Dim lowOuInstalationCount As Integer = (iuCount - 1) \ _ts.UnitPerLow + 1
                If _ts.SystemDivision.Is3way Then
                    _ts.CanvasBlockCount_Y = lowOuInstalationCount * 2 + 1
                Else
                    _ts.CanvasBlockCount_Y = lowOuInstalationCount + 1
                End If

                'キャンバスを縮小した場合には、本配管システム内のオブジェクト全体を移動させる。
                Dim deltaY As Integer = _ts.CanvasBlockCount_Y - 8
                ' Eight blocks is the reference height, and shapes move by 200 per block of
                ' difference: Y = 4 gives deltaY = -4 and a shift of -800. A width over 8 also
                ' triggers the move and refresh when deltaY is 0.
                If deltaY <> 0 OrElse _ts.CanvasBlockCount_X > 8 Then
                    _ts.SdoPage.Shapes.MoveOffset(0, deltaY * 200)
                    _ts.RefreshDrawArea(Nothing)
                    _ts.SdoPage.SetWindowVScrollBarScroll(0)
                End If

                '室外機の配置
                Dim point As New SdoPoint(_returnOffset10, 200 * _ts.CanvasBlockCount_Y - 100)
                Dim viewName As String = ""
                ' Any failure to resolve the view name is swallowed, and the shape is added with
                ' viewName left as it was.
                Try
                    If _ts.SetOutdoorUnit IsNot Nothing Then
                        viewName = _ts.SetOutdoorUnit.ImageViewName(_ts.Document.Properties.ShowTopView)
                    Else
                        viewName = _ts.OutdoorUnits.Typical.Master.ImageViewName(_ts.Document.Properties.ShowTopView)
                    End If
                Catch ex As Exception
                End Try

                ouIu = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, point, viewName, ObjectTypeKeys.室外機, ReservedLayerKeys.Unit, False)
                ' The first outdoor unit and its shape are linked both ways, which is what the
                ' first-install scan finds on later calls.
                ouIu.Tag = _ts.OutdoorUnits.First
                _ts.OutdoorUnits.First.Shape = ouIu
                ouIu.Refresh()

                '室内機の配置
                Dim start As Integer = 1
                ' IIf returns Object, so endCount is late bound; it counts rows below the outdoor
                ' unit, starting at one for 2-way and two for 3-way.
                Dim endCount As Object = IIf(_ts.SystemDivision.Is3way, 2, 1)
                For Each Iu As IndoorUnit In _ts.IndoorUnits
                    Dim view As String = Iu.Master(False).ImageViewName(_ts.Document.Properties.ShowTopView)
                    ' When the master gives no view name, the master division's view is tried
                    ' instead.
                    If view.Length <= 0 AndAlso Iu.MasterDivision IsNot Nothing Then
                        view = Iu.MasterDivision.ImageViewName(_ts.Document.Properties.ShowTopView)
                    End If
                    ' With UnitPerLow 4 in a 2-way system, units 1 to 4 sit at point.X + 200..800
                    ' and point.Y - 200, and unit 5 wraps to point.X + 200 and point.Y - 400. In
                    ' 3-way systems rows step by 400, leaving an empty block row between unit
                    ' rows.
                    Dim iuPoint As New SdoPoint(point.X + 200 * start, point.Y - (200 * endCount))

                    Dim blk As Belnedex.DrawingObjects.SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, iuPoint, view, ObjectTypeKeys.室内機, ReservedLayerKeys.Unit, False)
                    blk.Tag = Iu
                    Iu.Shape = blk
                    ' When a master exists, its default panel becomes the unit's ceiling panel.
                    If Iu.Master(False) IsNot Nothing Then
                        Iu.CeilingPanel = DirectCast(Iu.Master(False).DefaultPanel, FixedIndoorUnit_Option)
                    End If
                    blk.Refresh()
                    blkList.Add(blk)
                    If _ts.SystemDivision.Is3way Then
                        If start Mod _ts.UnitPerLow = 0 Then
                            endCount += 2
                            start = 1
                        Else
                            start += 1
                        End If
                    Else
                        If start Mod _ts.UnitPerLow = 0 Then
                            endCount += 1
                            start = 1
                        Else
                            start += 1
                        End If
                    End If
                Next
            End If
        Else

            ' On a repeat run, the shapes linked by an earlier layout are reused as they are.
            ouIu = _ts.OutdoorUnits.First.Shape
            For Each Iu As IndoorUnit In _ts.IndoorUnits
                blkList.Add(Iu.Shape)
            Next

        End If

        ' ドラッグドロップにおいて室外機設置階と異なる階に配置している場合
        Dim ouIuTemp As Belnedex.DrawingObjects.SdoImageShape = Nothing
        ' Tubing starts from the outdoor unit when it is on the floor being shown; otherwise it
        ' starts from the riser that connects that floor to the outdoor unit.
        If _ts.OutdoorUnits.First.FloorKey = _ts.ActiveFloorKey Then
            ouIuTemp = ouIu
        Else
            ouIuTemp = _ts.Risers.GetRiserConnectOutdoorUnit(_ts.ActiveFloorKey).Shape
        End If

        ' 室内機の配置
        Dim blkListTemp As New List(Of Belnedex.DrawingObjects.SdoImageShape)
        ' The route targets are this floor's indoor units plus every riser on this floor except
        ' the one used as the start.
        For Each Iu As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits
            ' 表示階が異なるか？
            If Iu.FloorKey = _ts.ActiveFloorKey Then
                blkListTemp.Add(Iu.Shape)
            End If
        Next
        For Each Ri As Riser In _ts.Risers
            ' 表示階が異なるか？
            If Ri.FloorKey = _ts.ActiveFloorKey AndAlso Not Ri.Shape.Equals(ouIuTemp) Then
                blkListTemp.Add(Ri.Shape)
            End If
        Next

        ' Routing runs only when there is a start shape and at least one target.
        If ouIuTemp IsNot Nothing AndAlso blkListTemp.Any Then

            ''階がまたぐときのことを考慮し、すべてのシェイプのピンを丸める
            For Each pShape As SdoShape In _ts.SdoPage.Shapes
                If pShape.LayerKey Mod 1000 = 10 Then
                    pShape.Pin = pShape.Pin.ToRoundPoint
                    pShape.Refresh()
                End If
            Next

            '他の階に追加したため、席を更新
            With _ts
                Select Case .OperationMode
                    Case OperationModeKeys.Quotation, OperationModeKeys.DragDrop, OperationModeKeys.Design
                        ' The range rectangles are set from the start and the targets before any
                        ' routing routine runs.
                        SetRangeRect(ouIuTemp, blkListTemp)
                        If _ts.IsVRF OrElse _ts.isFlexAir Then

                            Dim use3WayFsUnit As Boolean = _ts.is3way AndAlso (_ts.UseFsUnit = 0 OrElse _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse _ts.UseFsUnit = UseFsUnits.Multiport_Useries)

                            ' With one target, a start that is a riser rather than an outdoor
                            ' unit, and no 3-way flow selector unit, old tubing is cleared and an
                            ' L-shaped run is drawn: across at the start's Y, then vertically to
                            ' the target. A start at (400, 700) and a target at (600, 300) give a
                            ' corner at (600, 700).
                            If blkListTemp.Count = 1 AndAlso (Not TypeOf ouIuTemp.Tag Is OutdoorUnit) AndAlso Not use3WayFsUnit Then      ' 室内機１台の場合

                                'tag(@@1）室内機だけの時はまっすぐ引く
                                _ts.ClearTubingObjects(False)

                                Dim iuPin As New Belnedex.DrawingObjects.SdoPoint(blkListTemp.First.Pin.X, ouIuTemp.Pin.Y)

                                ConnectVertices(ouIuTemp.Pin, iuPin)
                                ConnectVertices(iuPin, blkListTemp.First.Pin)
                                SetSingleFlowSelector(blkListTemp)

                            Else
                                ' Otherwise the routine is chosen by 3-way versus 2-way and by
                                ' whether the piping pattern is Branch.
                                If _ts.SystemDivision.Is3way Then      ' 3管式の場合
                                    If _ts.PipingPattern = PipingPattern.Branch Then
                                        BasicAutoTubing_3Way_Branch(ouIuTemp, blkListTemp)
                                    Else
                                        BasicAutoTubing_3Way(ouIuTemp, blkListTemp)
                                    End If
                                Else
                                    If _ts.PipingPattern = PipingPattern.Branch Then
                                        BasicAutoTubing_2Way_Branched(ouIuTemp, blkListTemp)       ' 2管式＋分岐集中管理の場合
                                    Else
                                        BasicAutoTubing_2Way(ouIuTemp, blkListTemp)      ' 基本的な2管式の配管
                                    End If

                                End If
                            End If
                        End If
                End Select
            End With
        End If

        Return True
    End Function

    ''' <summary>
    ''' デザイン用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)>
    Public Function CreateDesign() As Boolean

        ' Design needs an outdoor unit that already has a shape. Indoor units with shapes keep
        ' their place, and those without are placed below the existing layout.
        If _ts.OutdoorUnits.Count = 0 OrElse _ts.OutdoorUnits.First.Shape Is Nothing Then Return False

        Dim unitPerLow As Integer = _ts.UnitPerLow
        ' A UnitPerLow of zero would make the \ and Mod below divide by zero, so 8 to a row is
        ' used instead.
        If unitPerLow = 0 Then unitPerLow = 8
        Dim ouIu As Belnedex.DrawingObjects.SdoImageShape = Nothing
        Dim blkList As New List(Of Belnedex.DrawingObjects.SdoImageShape)

        ouIu = _ts.OutdoorUnits.First.Shape
        blkList.Add(ouIu)
        Dim ius As New List(Of IndoorUnit)
        For Each Iu As IndoorUnit In _ts.IndoorUnits
            If Iu.Shape IsNot Nothing Then
                blkList.Add(Iu.Shape)
            Else
                ius.Add(Iu)
            End If
        Next

        ' The sides start at opposite extremes so the first block's rectangle replaces all four.
        ' After the loop, Left and Bottom are minimums and Top and Right are maximums over the
        ' outdoor unit and the placed indoor units.
        Dim rangeRect As New SdoRectangle(Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue)
        For Each blk As Belnedex.DrawingObjects.SdoImageShape In blkList
            If blk IsNot Nothing Then
                Dim blkRect As SdoRectangle
                blkRect = GetBlockRect(blk.Pin)
                If blkRect.Left < rangeRect.Left Then rangeRect.Left = blkRect.Left
                If blkRect.Top > rangeRect.Top Then rangeRect.Top = blkRect.Top
                If blkRect.Right > rangeRect.Right Then rangeRect.Right = blkRect.Right
                If blkRect.Bottom < rangeRect.Bottom Then rangeRect.Bottom = blkRect.Bottom
            End If
        Next

        Dim use3WayFsUnit As Boolean = (_ts.UseFsUnit = 0 OrElse _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse _ts.UseFsUnit = UseFsUnits.Multiport_Useries) AndAlso _ts.SystemDivision.Is3way

        Dim iuCount As Integer = ius.Count
        Dim lowOuInstalationCount As Integer = 0

        ' Rows needed for unplaced units: 10 units at 8 to a row need 2 rows, or 4 in a 3-way
        ' system where each unit row has a spare row; with none, 0.
        If _ts.SystemDivision.Is3way Then
            If ius.Count > 0 Then
                lowOuInstalationCount = ((iuCount - 1) \ unitPerLow + 1) * 2
            End If

        Else
            If ius.Count > 0 Then
                lowOuInstalationCount = (ius.Count - 1) \ unitPerLow + 1
            End If
        End If

        'キャンバスを縮小した場合には、本配管システム内のオブジェクト全体を移動させる。
        Dim beforeCanvasBlockCount_Y As Integer = _ts.CanvasBlockCount_Y
        ' Bottom \ 200 is the number of whole block rows below the layout; if that is short of
        ' what is needed, the canvas grows by the shortfall. Bottom 150 with 2 rows needed gives 0
        ' < 2, so the canvas grows by 2 and moved comments rise by 2 * 200 - 150 = 250.
        If CLng(rangeRect.Bottom) \ 200 < lowOuInstalationCount Then
            _ts.CanvasBlockCount_Y += (lowOuInstalationCount - CLng(rangeRect.Bottom) \ 200)
            For Each co As Comment In Me._ts.Comments
                ' Comments still at the default point are left alone.
                If Not co.InitialPoint.Identical(New SdoPoint) Then
                    co.InitialPoint = New SdoPoint(co.InitialPoint.X, co.InitialPoint.Y + (lowOuInstalationCount * 200) - rangeRect.Bottom)
                End If
            Next
            _ts.RefreshDrawArea(Nothing)
        End If

        'キャンバスを縮小した場合には、本配管システム内のオブジェクト全体を移動させる。
        Dim deltaY As Integer = _ts.CanvasBlockCount_Y - beforeCanvasBlockCount_Y
        ' All shapes move by 200 per added row, e.g. 400 for two rows, to open room below the
        ' existing layout.
        If deltaY <> 0 Then
            _ts.SdoPage.Shapes.MoveOffset(0, deltaY * 200)
            _ts.RefreshDrawArea(Nothing)
            _ts.SdoPage.SetWindowVScrollBarScroll(0)
        End If

        ' Recomputed because the shapes have just moved.
        rangeRect = New SdoRectangle(Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue)
        For Each blk As Belnedex.DrawingObjects.SdoImageShape In blkList
            If blk IsNot Nothing Then
                Dim blkRect As SdoRectangle
                blkRect = GetBlockRect(blk.Pin)
                If blkRect.Left < rangeRect.Left Then rangeRect.Left = blkRect.Left
                If blkRect.Top > rangeRect.Top Then rangeRect.Top = blkRect.Top
                If blkRect.Right > rangeRect.Right Then rangeRect.Right = blkRect.Right
                If blkRect.Bottom < rangeRect.Bottom Then rangeRect.Bottom = blkRect.Bottom
            End If
        Next

        Dim start As Integer = 1
        Dim endCount As Object = IIf(_ts.SystemDivision.Is3way, 2, 1)

        Dim iuMaxPoint As Decimal = 0
        For Each Iu As IndoorUnit In ius

            Dim view As String = Iu.Master(False).ImageViewName(_ts.Document.Properties.ShowTopView)
            If view.Length <= 0 AndAlso Iu.MasterDivision IsNot Nothing Then
                view = Iu.MasterDivision.ImageViewName(_ts.Document.Properties.ShowTopView)
            End If
            ' Placement starts one block right of the layout's left edge plus _returnOffset10, and
            ' one row (2-way) or two rows (3-way) below its bottom. It then wraps after unitPerLow
            ' units, as in the quotation layout.
            Dim iuPoint As New SdoPoint(rangeRect.Left + _returnOffset10 + 200 * start, rangeRect.Bottom + _returnOffset10 - (200 * endCount))
            If iuPoint.X > iuMaxPoint Then iuMaxPoint = iuPoint.X
            ' Each new shape goes on the unit layer of its own floor rather than the shared unit
            ' layer.
            Dim blk As Belnedex.DrawingObjects.SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, iuPoint, view, ObjectTypeKeys.室内機, CType(_ts.ConvertToFloorLayerKey(10, Iu.FloorKey), ReservedLayerKeys), False)
            blk.Tag = Iu
            Iu.Shape = blk
            blk.Refresh()
            If _ts.SystemDivision.Is3way Then
                If start Mod unitPerLow = 0 Then
                    endCount += 2
                    start = 1
                Else
                    start += 1
                End If
            Else
                If start Mod unitPerLow = 0 Then
                    endCount += 1
                    start = 1
                Else
                    start += 1
                End If
            End If
        Next

        '室内機が一番右の室外機に配置されたとき、インデックス番号が右の方に拡張され見えるので、
        'その場合、キャンバスサイズ再計算
        If _ts.CanvasBlockCount_X * 200 < iuMaxPoint + 100 + 200 Then
            _ts.CanvasBlockCount_X = CLng(iuMaxPoint + 100) \ 200 + 1
            _ts.RefreshDrawArea(Nothing)
        End If

        Return True

    End Function


#End Region


End Class
