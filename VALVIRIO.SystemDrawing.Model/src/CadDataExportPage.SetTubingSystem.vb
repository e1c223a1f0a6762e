' Lays out one tubing system onto drawing pages by walking a grid of blocks. Rows are the outer
' loop. For each cell it creates shapes for the branches, headers, flow selectors, shutoff valves
' and units found there, and records every shape against its tree node in sysShapeDic. The first
' page takes grid rows 0 to 2 and each later page takes two rows, with pages added on demand. Each
' cell remembers its first shape and node, so an input already drawn on another page gets numbered
' circles and page labels on both pages. Afterwards the outdoor-unit caption and title go on page
' 1, the markers are aligned, and a start Y is stored per page.
Option Strict Off
Partial Public Class CadDataExportPage

#Region "系統"
    ''' <summary>
    '''  系統を設定します。
    ''' </summary>
    '''<param name="sysShapeDic">シェイプObjectとNodeを格納するStructure</param>
    '''<param name="bc">BlockCollection Object</param> 
    '''<param name="minScale">最小の拡大率</param> 
    '''<param name="ouSpace">外部機の間隔</param> 
    Private Sub SetTubingSystem(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, Belnedex.DrawingObjects.SdoShape) _
                              , ByVal bc As BlockCollection _
                              , ByVal minScale As Double _
                              , ByVal ouSpace As Double)
        ' sdoPage starts as the first entry of _sdoPageList, so the list must hold at least one
        ' page on entry. Every occupied cell below reassigns sdoPage to the page chosen for that
        ' cell's row before anything is drawn on it.
        Dim sdoPage As Belnedex.DrawingObjects.SdoPage = _sdoPageList(0)
        ' sdoPageNo is 1-based and is recomputed from the grid row for each occupied cell. It is
        ' later compared with 1 to decide whether cross-page markers are drawn, so page 1 never
        ' receives master-side markers.
        Dim sdoPageNo As Integer = 1
        'x座標のカウンター
        Dim sysCount As Integer = 0
        ' pageRowCount is the row position inside the current page: 0, 1 or 2 on page 1, and 1 or
        ' 2 on later pages. Zero occurs only for grid row 0, which is why the _pageRowDic update
        ' further down ignores it.
        Dim pageRowCount As Integer = 0
        ' Both start heights begin at the page-row-1 values. Grid row 0 is the first row visited
        ' and never changes them, so rows 0 and 1 of page 1 are drawn with the same branch and
        ' unit heights.
        Dim branchStartHeight As Integer = ConstructionParam.BranchStartHeight
        Dim unitStartHeight As Integer = ConstructionParam.IndoorUnitStartHeight
        ' Latches once the first outdoor unit has been drawn. As a result
        ' AddLeakDetectorWithOutDoorUnits runs at most once per call, anchored to whichever
        ' outdoor unit comes first in row-then-column order.
        Dim isAddOutDoorUnit As Boolean = False
        ' Per-page lists of cross-page marker shapes. The master lists hold circles and labels
        ' placed on the page of the cell whose input lives elsewhere. The slave lists hold those
        ' placed on the page where that input was drawn. Both sets are reordered and aligned after
        ' the grid loop.
        Dim newLineMasterShapeDic As New Dictionary(Of Belnedex.DrawingObjects.SdoPage, List(Of Belnedex.DrawingObjects.SdoShape))
        Dim newLineSlaveShapeDic As New Dictionary(Of Belnedex.DrawingObjects.SdoPage, List(Of Belnedex.DrawingObjects.SdoShape))
        ' Per-page lists of 1-based partner page numbers that already have a label. Each page
        ' therefore gets one label per partner page, however many connections run between the two
        ' pages.
        Dim newLineMasterPageDic As New Dictionary(Of Belnedex.DrawingObjects.SdoPage, List(Of Integer))
        Dim newLineSlavePageDic As New Dictionary(Of Belnedex.DrawingObjects.SdoPage, List(Of Integer))
        '系統ごとのどれだけのユニットが使用できるか、ボックスの数、許容の段数の計算
        Dim blockCount As Integer = ConstructionParam.BlockCount
        ' blockCount, the number of grid rows scanned, can only grow here. It grows only when the
        ' system has at least one indoor unit and the configured block count is at least 3;
        ' otherwise the configured value is used unchanged.
        If _systemItem.IndoorUnits.Count >= 1 AndAlso ConstructionParam.BlockCount >= 3 Then
            ' Under Option Strict Off the "/" is floating-point division, and the Double result is
            ' converted to Integer by rounding to nearest, with halves going to even. For example,
            ' 10 indoor units with LineIndoorUnitCount 4 give 1 + 9/4 + 1 = 4.25, stored as 4.
            ' Eleven units give 4.5, which also becomes 4.
            Dim compareBlockCount As Integer = 1 + ((_systemItem.IndoorUnits.Count - 1) / ConstructionParam.LineIndoorUnitCount) + 1
            If blockCount < compareBlockCount Then
                blockCount = compareBlockCount
            End If
        End If
        ' Read once for the whole call. When it is set, every unit type below looks up its floor
        ' CAD name instead of its system CAD name.
        Dim showTopView As Boolean = _systemItem.Document.Properties.ShowTopView
        ' Both FlexAir node maps belong to this page object and are emptied on every call, then
        ' refilled by the FlexAir path below. Piping nodes are keyed by the first internal branch
        ' or header shape, and wiring nodes are keyed by indoor unit.
        _flexAirPipingNodeDic.Clear()
        _flexAirWiringNodeDic.Clear()
        ' Zero means unset. The first indoor unit, FlexAir unit, leak detector, ventilator or ERV
        ' kit drawn stores its height here. Every later unit text in the call reuses that height,
        ' so all labels share one reference size.
        Dim indoorUnitH As Double = 0
        ' Rows are the outer loop so that page rows, start heights and page creation advance in
        ' step. It also means every cell in earlier rows is already in sysShapeDic when a later
        ' cell looks up its inputs for row counting and cross-page checks.
        For j As Integer = 0 To blockCount - 1
            'YジョイントとCassetteはブロックの中
            For i As Integer = 0 To ConstructionParam.BlockCount - 1
                'ボックスの内存在するかチェックしてください
                If bc.ContainsKey(New Point(i, j)) Then
                    'sdoPageの行、用紙、列を見つけ出す
                    If j < 3 Then
                        ' On page 1 the page row simply equals the grid row, giving rows 0, 1 and
                        ' 2.
                        pageRowCount = j Mod 3
                        sdoPageNo = 1
                    Else
                        ' Later pages take two grid rows each. For j = 3 the row is ((3 - 1) Mod
                        ' 2) + 1 = 1 on page RoundDown(1) + 1 = 2. For j = 4 it is row 2 on page
                        ' RoundDown(1.5) + 1 = 2. For j = 5 it is row 1 on page 3.
                        pageRowCount = ((j - 1) Mod 2) + 1
                        sdoPageNo = ConvertValue.RoundDown((j - 1) / 2, 0) + 1
                    End If
                    ' AddSdoPage is called only once here, so this step relies on the required
                    ' page being no more than one past the current end of _sdoPageList.
                    If sdoPageNo > _sdoPageList.Count Then
                        AddSdoPage()
                    End If
                    sdoPage = _sdoPageList(sdoPageNo - 1)
                    ' Page rows 1 and 2 use separate start heights from ConstructionParam. Row 0
                    ' keeps whatever values are current, which are the row-1 values.
                    If pageRowCount = 1 Then
                        branchStartHeight = ConstructionParam.BranchStartHeight
                        unitStartHeight = ConstructionParam.IndoorUnitStartHeight
                    ElseIf pageRowCount = 2 Then
                        branchStartHeight = ConstructionParam.BranchStartHeight2
                        unitStartHeight = ConstructionParam.IndoorUnitStartHeight2
                    End If
                    'BlockItemからBranchItemを見つけ出す
                    Dim blockItem As BlockObject = bc(New Point(i, j))
                    ' branchStartShape and branchNode capture the first thing drawn in this cell.
                    ' A flow selector is preferred, then a shutoff valve, then the branch, header
                    ' or unit itself. The cross-page check at the end of the cell starts from
                    ' them.
                    Dim branchStartShape As Belnedex.DrawingObjects.SdoShape = Nothing
                    Dim branchNode As CadUnitLinkTree.CadNode = Nothing
                    '配置済みの分岐の数
                    Dim itemIndex As Integer = 0
                    'BranchItemからshapeを作成します
                    For k As Integer = 0 To 59
                        If blockItem.BranchItems.Length > k Then
                            Dim nodeItem As CadUnitLinkTree.CadNode = blockItem.BranchItems(k)
                            If nodeItem IsNot Nothing Then
                                ' A Branch that has a Master is drawn only when the piping or
                                ' wiring view is on. Anything else falls through to the header
                                ' joint and flow selector checks in the Else part.
                                Dim branchItem As Branch = TryCast(nodeItem.SystemObject, Branch)
                                If branchItem IsNot Nothing AndAlso branchItem.Master IsNot Nothing AndAlso (ViewPiping OrElse ViewWiring) Then
                                    If ViewPiping = True Then '配管ビューの場合
                                        Dim flowSelectorShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        ' The kind is Y by default and T when the branch connects
                                        ' to an outdoor unit. The string only selects the template
                                        ' in the Select Case.
                                        Dim branchKind As String = "branchy_left"  'Branchのkind
                                        If branchItem.IsOuConnect Then  '室外機Connection
                                            branchKind = "brancht_top"
                                        End If
                                        'テンプレートを読む
                                        Dim branchShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        Select Case branchKind
                                            Case "branchy_left"
                                                branchShape = CreateYBranch(sdoPage)
                                                ' The Y branch gets three connect points: one on its
                                                ' left edge at -6, and two on its right edge at -6
                                                ' and -18, which are 12 apart.
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, 0, -6, 0, False, False, "")
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, _YbranchSize.Width, -6, 0, False, False, "")
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, _YbranchSize.Width, -18, 0, False, False, "")
                                            Case "brancht_top"
                                                branchShape = CreateTBranch(sdoPage)
                                                ' The T branch gets a point at its top centre and
                                                ' one on each side at -(Height - 6).
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, _TbranchSize.Width / 2, 0, 0, False, False, "")
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, 0, -(_TbranchSize.Height - 6), 0, False, False, "")
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, _TbranchSize.Width, -(_TbranchSize.Height - 6), 0, False, False, "")
                                            Case Else
                                                branchShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0),
                                                                           New Belnedex.DrawingObjects.SdoPoint(_YbranchSize.Width, _YbranchSize.Height), -1)
                                                InitializeShape(branchShape, BranchLayerName)
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, 0, 0, 0, False, False, "")
                                        End Select
                                        ' T branches for outdoor units are pinned by their
                                        ' left-top corner in the outdoor-unit column band. Every
                                        ' other branch is pinned by its left-middle point in the
                                        ' indoor area.
                                        If branchItem.IsOuConnect = True Then
                                            branchShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                                            ' X follows the outdoor-unit column. For example, with
                                            ' i = 2 and an outdoor unit width of 100, X is 598 +
                                            ' 200 + 30 = 828. Y is a fixed TBranchStartHeight
                                            ' subtracted from 2770.
                                            branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(598 + (i * _outDoorUnitSize.Width) + 30, 2770 - ConstructionParam.TBranchStartHeight)
                                        Else
                                            branchShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftMiddle
                                            ' X advances by XOffset per column from column 2, and
                                            ' by branch width + 20 for each item already counted
                                            ' in the cell. Y shrinks by _intervals per slot. For
                                            ' example, with XOffset 150, width 30, i = 3 and
                                            ' itemIndex 1, X is 648 + 150 + 50 = 848.
                                            branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(648 + ((i - 2) * ConstructionParam.XOffset + (_YbranchSize.Width + 20) * itemIndex), (2770 - branchStartHeight - _intervals * k))
                                        End If
                                        ' The branch is refreshed after its pin is set and before
                                        ' its RectRegion is read for the label position.
                                        branchShape.Refresh()
                                        ' Dictionary.Add throws if the node already has a shape,
                                        ' so each branch node must reach this line only once per
                                        ' call.
                                        sysShapeDic.Add(nodeItem, branchShape)
                                        '分岐名称
                                        Dim branchText As Belnedex.DrawingObjects.SdoTextShape = CreateText(sdoPage, branchItem, New Belnedex.DrawingObjects.SdoPoint(branchShape.RectRegion.X1 - 20, branchShape.RectRegion.Y1), branchShape.Height, BranchLayerName)

                                        ' Flow selectors are drawn only for 3-way system
                                        ' divisions, and only when the block collection maps this
                                        ' branch node to one.
                                        If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way AndAlso
                                    bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                            ' For the first item in a cell, the selector sits 45
                                            ' plus one branch width left of the branch pin, and
                                            ' half a branch height away in Y.
                                            If itemIndex = 0 Then
                                                flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - _YbranchSize.Width - 45, branchShape.Pin.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))
                                            Else
                                                ' For later items, the selector goes into the gap
                                                ' after the previous branch: 20 right of the default
                                                ' spot and 12 further in Y. The branch and its label
                                                ' then move 36 right. The selector's X is computed
                                                ' from the pin before that move.
                                                flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - _YbranchSize.Width + 20, branchShape.Pin.Y + _YbranchSize.Height / 2 + 12), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))
                                                branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X + 36, branchShape.Pin.Y)
                                                branchText.Pin = New Belnedex.DrawingObjects.SdoPoint(branchText.Pin.X + 36, branchText.Pin.Y)
                                            End If
                                            ' The selector is registered under its own tree node,
                                            ' looked up through NodeDic, not under the branch
                                            ' node. This keeps the branch and its selector as
                                            ' separate entries in sysShapeDic.
                                            sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem)), flowSelectorShape)
                                        End If
                                        '止め弁がある場合
                                        If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                            If itemIndex = 0 Then
                                                shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - _YbranchSize.Width - 45, branchShape.Pin.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))
                                            Else
                                                shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - _YbranchSize.Width + 20, branchShape.Pin.Y + _YbranchSize.Height / 2 + 12), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))
                                                branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X + 36, branchShape.Pin.Y)
                                                branchText.Pin = New Belnedex.DrawingObjects.SdoPoint(branchText.Pin.X + 36, branchText.Pin.Y)
                                            End If
                                            sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem)), shutoffValveShape)
                                        End If
                                        ' Only the first drawn item of the cell sets the start.
                                        ' When a selector or valve exists, that shape becomes the
                                        ' start instead of the branch, and branchNode becomes that
                                        ' element's own tree node.
                                        If branchStartShape Is Nothing Then
                                            If flowSelectorShape IsNot Nothing Then
                                                '３ウェイがあります場合
                                                branchStartShape = flowSelectorShape
                                                If bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                                    branchNode = _cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem))
                                                End If
                                            ElseIf shutoffValveShape IsNot Nothing Then
                                                branchStartShape = shutoffValveShape
                                                If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                                    branchNode = _cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem))
                                                End If
                                            Else
                                                branchStartShape = branchShape
                                                branchNode = nodeItem
                                            End If
                                        End If
                                    Else
                                        '配線ビューの場合
                                        Dim isOuConnect As Boolean = branchItem.IsOuConnect
                                        Dim flowSelectorShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        ' In wiring view no branch shape is drawn. branchPoint
                                        ' repeats the piping pin formula only so that any selector
                                        ' or valve can be placed.
                                        Dim branchPoint As Belnedex.DrawingObjects.SdoPoint
                                        If branchItem.IsOuConnect = True Then
                                            branchPoint = New Belnedex.DrawingObjects.SdoPoint(598 + (i * _outDoorUnitSize.Width) + 30, 2770 - ConstructionParam.TBranchStartHeight)
                                        Else
                                            branchPoint = New Belnedex.DrawingObjects.SdoPoint(648 + ((i - 2) * ConstructionParam.XOffset + (_YbranchSize.Width + 20) * itemIndex), (2770 - branchStartHeight - _intervals * k))
                                        End If

                                        If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way AndAlso
  bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then  '3wayユニットがある場合
                                            If itemIndex = 0 Then
                                                flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchPoint.X - _YbranchSize.Width - 45, branchPoint.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))
                                            Else
                                                ' Unlike the piping view, later items place the
                                                ' selector at branch X minus one branch width, with
                                                ' no extra offsets. Nothing is shifted, because no
                                                ' branch shape exists here.
                                                flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchPoint.X - _YbranchSize.Width, branchPoint.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))
                                            End If
                                            sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem)), flowSelectorShape)
                                        End If
                                        '止め弁がある場合
                                        If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                            If itemIndex = 0 Then
                                                shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchPoint.X - _YbranchSize.Width - 45, branchPoint.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))
                                            Else
                                                shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                              New Belnedex.DrawingObjects.SdoPoint(branchPoint.X - _YbranchSize.Width, branchPoint.Y + _YbranchSize.Height / 2), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))
                                            End If
                                            ' This wiring branch path never sets branchStartShape.
                                            ' In wiring view, a cell's start therefore comes from
                                            ' a flow selector unit or from the cell's unit.
                                            sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem)), shutoffValveShape)
                                        End If
                                    End If
                                Else
                                    ' Objects that are not drawable branches are tried first as
                                    ' header joints, then as flow selector units.
                                    Dim headerJointItem As HeaderJoint = TryCast(nodeItem.SystemObject, HeaderJoint)  'ヘッダージョイント
                                    If headerJointItem IsNot Nothing AndAlso (ViewPiping OrElse ViewWiring) Then
                                        ' The header's source shape is required, because its
                                        ' number of function points decides the drawn size.
                                        If headerJointItem.Shape IsNot Nothing Then
                                            If ViewPiping = True Then '配管ビューの場合
                                                Dim headerSize As New Belnedex.DrawingObjects.SdoPoint
                                                'header4サイズ
                                                If headerJointItem.Shape.FunctionPoints.Count = 6 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_header4Size.Height, _header4Size.Width)
                                                    'header8サイズ
                                                ElseIf headerJointItem.Shape.FunctionPoints.Count = 10 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_header8Size.Height, _header8Size.Width)
                                                ElseIf headerJointItem.Shape.FunctionPoints.Count = 5 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_tripleSize.Height, _tripleSize.Width)
                                                End If
                                                'テンプレートを読む
                                                Dim branchShape As Belnedex.DrawingObjects.SdoShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0),
                                                                       headerSize, -1)
                                                Dim flowSelectorShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                                Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                                InitializeShape(branchShape, BranchLayerName)
                                                branchShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                                                ' One inlet point is added, then functionCount + 1
                                                ' outlets stacked _intervals apart on the right. A
                                                ' source with 6 points gives functionCount 3 and
                                                ' four outlets. The first outlet is at Y/2 - (6 + 3
                                                ' * _intervals) and the last at Y/2 - 6.
                                                Dim functionCount As Integer = headerJointItem.Shape.FunctionPoints.Count - 3
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, headerSize.X / 2, headerSize.Y / 2 - 6, 0, False, False, "")
                                                For f As Integer = 0 To functionCount
                                                    branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, headerSize.X + headerSize.X / 2, headerSize.Y / 2 - (6 + (functionCount - f) * _intervals), 0, False, False, "")
                                                Next
                                                ' X uses the same rule as a Y branch. Y is one
                                                ' _intervals larger than a Y branch in the same slot
                                                ' would get, and this pin is the header's left-top
                                                ' corner.
                                                branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(648 + ((i - 2) * ConstructionParam.XOffset + (_YbranchSize.Width + 20) * itemIndex), 2770 - (branchStartHeight + _intervals * k) + _intervals)
                                                branchShape.Refresh()
                                                sysShapeDic.Add(nodeItem, branchShape)
                                                ' The header label is centred horizontally on the
                                                ' shape, 10 less than the centre's Y.
                                                CreateText(sdoPage, headerJointItem, New Belnedex.DrawingObjects.SdoPoint(branchShape.RectRegion.Center.X, branchShape.RectRegion.Center.Y - 10), branchShape.Height, BranchLayerName)
                                                ' A header's selector and valve use the same spot:
                                                ' header width plus 12 left of the pin, at the pin's
                                                ' Y. Each is registered under its own node.
                                                If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way AndAlso
                                                bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                                    flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                                  New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - headerSize.X - 12, branchShape.Pin.Y), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))
                                                    sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem)), flowSelectorShape)
                                                End If
                                                '止め弁がある場合
                                                If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                                    shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                                  New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X - headerSize.X - 12, branchShape.Pin.Y), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))
                                                    sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem)), shutoffValveShape)
                                                End If
                                                ' The start preference here matches the branch path:
                                                ' selector, then valve, then the header itself.
                                                If branchStartShape Is Nothing Then
                                                    If flowSelectorShape IsNot Nothing Then
                                                        '3wayユニットがある場合
                                                        branchStartShape = flowSelectorShape
                                                        If bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                                            branchNode = _cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem))
                                                        End If
                                                    ElseIf shutoffValveShape IsNot Nothing Then
                                                        '止め弁がある場合
                                                        branchStartShape = shutoffValveShape
                                                        If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                                            branchNode = _cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem))
                                                        End If
                                                    Else
                                                        branchStartShape = branchShape
                                                        branchNode = nodeItem
                                                    End If
                                                End If
                                            Else
                                                '配線ビューの場合
                                                Dim headerSize As New Belnedex.DrawingObjects.SdoPoint
                                                If headerJointItem.Shape.FunctionPoints.Count = 6 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_header4Size.Height, _header4Size.Width)
                                                ElseIf headerJointItem.Shape.FunctionPoints.Count = 10 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_header8Size.Height, _header8Size.Width)
                                                ElseIf headerJointItem.Shape.FunctionPoints.Count = 5 Then
                                                    headerSize = New Belnedex.DrawingObjects.SdoPoint(_tripleSize.Height, _tripleSize.Width)
                                                End If
                                                Dim flowSelectorShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                                Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                                Dim headerPoint As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(648 + ((i - 2) * ConstructionParam.XOffset + (_YbranchSize.Width + 20) * itemIndex), 2770 - (branchStartHeight + _intervals * k) + _intervals)
                                                '3wayユニットがある場合
                                                If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way AndAlso bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                                    flowSelectorShape = AddFlowSelectorWithBranch(sdoPage,
                                                                                                  New Belnedex.DrawingObjects.SdoPoint(headerPoint.X - headerSize.X - 12, headerPoint.Y), UnitLayerName, bc.NodeFlowSelectorDic(nodeItem))

                                                    sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem)), flowSelectorShape)
                                                End If
                                                If bc.NodeShutoffValveDic.ContainsKey(nodeItem) Then
                                                    '止め弁がある場合
                                                    shutoffValveShape = AddShutoffValveWithBranch(sdoPage,
                                                                                                  New Belnedex.DrawingObjects.SdoPoint(headerPoint.X - headerSize.X - 12, headerPoint.Y), UnitLayerName, bc.NodeShutoffValveDic(nodeItem))

                                                    sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(nodeItem)), shutoffValveShape)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A flow selector unit in the slot is drawn as a
                                        ' header-like rectangle whenever it has a Master. The view
                                        ' flags are not checked on this path.
                                        Dim fs3item As FlowSelector = TryCast(nodeItem.SystemObject, FlowSelector) '3way changeユニット
                                        If fs3item IsNot Nothing AndAlso fs3item.Master IsNot Nothing Then
                                            Dim fsHeaderSize As New Belnedex.DrawingObjects.SdoPoint
                                            ' BranchCount picks the size: 4 and 8 reuse the header
                                            ' sizes, 6 uses the 6-way size, and a count equal to
                                            ' _intervals uses the 12-way size. Any other count
                                            ' keeps the default point.
                                            If fs3item.Master.BranchCount = 4 Then
                                                fsHeaderSize = New Belnedex.DrawingObjects.SdoPoint(_header4Size.Height, _header4Size.Width)
                                            ElseIf fs3item.Master.BranchCount = 6 Then
                                                fsHeaderSize = New Belnedex.DrawingObjects.SdoPoint(_fs6Size.Height, _fs6Size.Width)
                                            ElseIf fs3item.Master.BranchCount = 8 Then
                                                fsHeaderSize = New Belnedex.DrawingObjects.SdoPoint(_header8Size.Height, _header8Size.Width)
                                            ElseIf fs3item.Master.BranchCount = _intervals Then
                                                fsHeaderSize = New Belnedex.DrawingObjects.SdoPoint(_fs12Size.Height, _fs12Size.Width)
                                            End If
                                            'テンプレートを読む
                                            Dim branchShape As Belnedex.DrawingObjects.SdoShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0),
                                                                   fsHeaderSize, -1)
                                            Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                            InitializeShape(branchShape, BranchLayerName)
                                            branchShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                                            ' Adds an inlet plus one outlet per branch, stacked
                                            ' _intervals apart. BranchCount 6 gives outlets from
                                            ' Y/2 - (6 + 5 * _intervals) up to Y/2 - 6.
                                            branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, fsHeaderSize.X / 2, fsHeaderSize.Y / 2 - 6, 0, False, False, "")
                                            For f As Integer = 0 To fs3item.Master.BranchCount - 1
                                                branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, fsHeaderSize.X + fsHeaderSize.X / 2, fsHeaderSize.Y / 2 - (6 + (fs3item.Master.BranchCount - 1 - f) * _intervals), 0, False, False, "")
                                            Next
                                            branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(648 + ((i - 2) * ConstructionParam.XOffset + (_YbranchSize.Width + 20) * itemIndex), 2770 - (branchStartHeight + _intervals * k) + _intervals)
                                            branchShape.Refresh()
                                            sysShapeDic.Add(nodeItem, branchShape)
                                            CreateText(sdoPage, fs3item, New Belnedex.DrawingObjects.SdoPoint(branchShape.RectRegion.Center.X, branchShape.RectRegion.Center.Y - 10), branchShape.Height, BranchLayerName)
                                            ' Optional icons and leak detector marks for the
                                            ' selector unit are attached to its shape. False is
                                            ' passed in both calls.
                                            addFsSvOptionaIcon(sdoPage, branchShape, fs3item, False)
                                            addFsSvLeakDetector(sdoPage, branchShape, fs3item, False)

                                            ' When nothing earlier in the cell set the start, this
                                            ' selector unit's header shape and its node become the
                                            ' start.
                                            If branchStartShape Is Nothing Then
                                                If shutoffValveShape IsNot Nothing Then
                                                    '止め弁がある場合
                                                    branchStartShape = shutoffValveShape
                                                    If bc.NodeFlowSelectorDic.ContainsKey(nodeItem) Then
                                                        branchNode = _cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(nodeItem))
                                                    End If
                                                Else
                                                    branchStartShape = branchShape
                                                    branchNode = nodeItem
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' itemIndex counts every non-empty slot, whether or not it was
                                ' drawn. It sets the X step for later items in the same cell.
                                itemIndex += 1
                            End If
                        End If
                    Next

                    ' After the branch slots, the cell's unit is drawn. It is tried in turn as an
                    ' outdoor unit, an indoor unit, a leak detector interface, a ventilator and an
                    ' ERV kit.
                    If blockItem.UnitItem IsNot Nothing Then
                        Dim outdoorUnitItem As OutdoorUnit = TryCast(blockItem.UnitItem.SystemObject, OutdoorUnit)
                        If outdoorUnitItem IsNot Nothing Then
                            '室外機
                            Dim unitShapes As New Belnedex.DrawingObjects.SdoShapeList
                            Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                            Dim cadName As String = ""
                            ' The CAD file name comes from the Master, or from its floor variant
                            ' in top view. The division master is consulted only when that name is
                            ' still empty.
                            If outdoorUnitItem.Master IsNot Nothing Then
                                cadName = outdoorUnitItem.Master.CadNameSys
                                If showTopView Then
                                    cadName = outdoorUnitItem.Master.CadNameFloor
                                End If
                            End If
                            If cadName.Length = 0 AndAlso outdoorUnitItem.MasterDivision IsNot Nothing Then
                                cadName = outdoorUnitItem.MasterDivision.CadNameSys
                                If showTopView Then
                                    cadName = outdoorUnitItem.MasterDivision.CadNameFloor
                                End If
                            End If
                            ' Any failure while loading or copying the DXF is swallowed and leaves
                            ' unitShapes empty. That empty list triggers the plain rectangle just
                            ' below.
                            If cadName.Length > 0 Then
                                Try
                                    unitShapes = sdoPage.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), sdoPage.Layers.ItemOfText(UnitLayerName), Nothing, True)
                                Catch ex As Exception
                                End Try
                            End If
                            ' The fallback rectangle uses the outdoor unit box size, so placement
                            ' and registration still proceed without a drawing file.
                            If unitShapes.Count = 0 Then
                                unitShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), New Belnedex.DrawingObjects.SdoPoint(_outDoorUnitSize.Width, _outDoorUnitSize.Height), -1)
                                unitShapes.Add(unitShape)
                            End If
                            ' A DXF copy can contain nested shapes. All of them get the unit
                            ' layer, but only shapes that are their own TopMost are scaled,
                            ' placed, labelled and registered. If there are several top-level
                            ' shapes, the last one stays in unitShape.
                            For Each shapeItem As Belnedex.DrawingObjects.SdoShape In unitShapes
                                InitializeShape(shapeItem, UnitLayerName)
                                If shapeItem Is shapeItem.TopMost() Then
                                    unitShape = shapeItem
                                    InitializeShape(unitShape, UnitLayerName)
                                    ' The outdoor unit is scaled by minScale about its pin. The
                                    ' same caller-supplied factor is used for every outdoor unit
                                    ' in the call.
                                    unitShape.ChangeScale(unitShape.Pin, minScale, minScale)
                                    ' Columns after the first get the extra ouSpace gap. For
                                    ' example, with width 100 and ouSpace 20, column 2 sits at 598
                                    ' + 200 + 20 = 818, while column 0 sits at 598.
                                    If i > 0 Then
                                        unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(598 + i * _outDoorUnitSize.Width + ouSpace, 2770 - ConstructionParam.OutDoorUnitStartHeight)
                                    Else
                                        unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(598 + i * _outDoorUnitSize.Width, 2770 - ConstructionParam.OutDoorUnitStartHeight)
                                    End If
                                    unitShape.Refresh()
                                    ' In IMS mode, connect points are padded up to the model
                                    ' shape's count, placed 20 apart by index from the pin. A copy
                                    ' with 2 points and a model with 5 gains indices 2, 3 and 4 at
                                    ' pin X + 40, 60 and 80.
                                    If IsIMS Then
                                        Dim functionPointCount As Integer = unitShape.FunctionPoints.Count
                                        For pointIndex As Integer = functionPointCount To outdoorUnitItem.Shape.FunctionPoints.Count - 1
                                            unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X + pointIndex * 20, unitShape.Pin.Y, 0, False, False, "")
                                        Next
                                        unitShape.Refresh()
                                    End If
                                    CreateText(sdoPage, outdoorUnitItem, unitShape, UnitLayerName)
                                    ' Units sharing a shape group key are all mapped to this one
                                    ' shape. ContainsKey stops Add from throwing for a unit
                                    ' already mapped. Each grouped indoor unit's remotes are
                                    ' attached to the outdoor shape.
                                    sysShapeDic.Add(blockItem.UnitItem, unitShape)
                                    If outdoorUnitItem.ShapeGroupKey.Length > 0 Then
                                        Dim groupUnitList As ArrayList = _systemItem.GetShapeGroupUnitList(outdoorUnitItem)
                                        For Each groupUnit As Object In groupUnitList
                                            If Not sysShapeDic.ContainsKey(groupUnit) Then
                                                sysShapeDic.Add(groupUnit, unitShape)
                                            End If
                                            Dim groupIndoorUnit As IndoorUnit = TryCast(groupUnit, IndoorUnit)
                                            If groupIndoorUnit IsNot Nothing Then
                                                AddRemote(unitShape, groupIndoorUnit.RemoteControllers, groupIndoorUnit.WirelessSender, groupIndoorUnit.ScheduleTimer)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                            ' An outdoor unit becomes the cell's start only if no branch item in
                            ' the cell set one first.
                            If branchStartShape Is Nothing Then
                                branchStartShape = unitShape
                                branchNode = blockItem.UnitItem
                            End If
                            ' sysCount ends as the largest column holding an outdoor unit. After
                            ' the grid, it places the outdoor-units caption one unit width past
                            ' that column, plus 100.
                            If sysCount < i Then
                                sysCount = i
                            End If
                            If Not isAddOutDoorUnit Then
                                AddLeakDetectorWithOutDoorUnits(sdoPage, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X, unitShape.Pin.Y), UnitLayerName, outdoorUnitItem, unitShape.Width, unitShape.Height, unitShape)
                                isAddOutDoorUnit = True
                            End If
                        Else
                            Dim indoorUnitItem As IndoorUnit = TryCast(blockItem.UnitItem.SystemObject, IndoorUnit)
                            If indoorUnitItem IsNot Nothing Then
                                ' FlexAir stands are drawn in detail only when the system asks for
                                ' FlexAir multi details. Otherwise they go through the ordinary
                                ' indoor unit path further down.
                                If _systemItem.FlexAirMultiDetails AndAlso indoorUnitItem.IsFlexAirStand Then
                                    'フレックスエアー
                                    Dim flexAirShapes As Belnedex.DrawingObjects.SdoShapeList = Nothing
                                    Dim flexAirUnitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                    Dim flexAirNode As CadNodeSimple = Nothing
                                    ' pointSpace is the gap between header connect points.
                                    ' branchOffsetX and headerOffsetX move the internal branch or
                                    ' header left of the column X. textOffsetY is set only in the
                                    ' Y branch cases and is added to the unit text's Y.
                                    Dim pointSpace As Double = 8
                                    Dim branchOffsetX As Double = -20
                                    Dim headerOffsetX As Double = -35
                                    Dim textOffsetY As Double = 0
                                    Dim wiringLayerName As String = AbLineLayerName
                                    ' Loads the fixed FlexAir model drawing into flexAirShapes and
                                    ' flexAirUnitShape at the default unit size. That shape is
                                    ' reused as the first unit in the loop below.
                                    LoadDxfFile(flexAirShapes, flexAirUnitShape, sdoPage, "RPA-AP281UH", _flexAirDefaultUnitSize.X, _flexAirDefaultUnitSize.Y)
                                    If ViewPiping Then
                                        Select Case indoorUnitItem.FlexAirUseBranch
                                            Case GlobalModule.FlexAirInternalBranch.BranchY
                                                Dim prevNode As CadNodeSimple = Nothing
                                                ' A stand with Count units needs Count - 1 Y
                                                ' branches, stacked by _flexAirUnitBetweenSpaceY.
                                                ' For example, three units give branches 0 and 1.
                                                For branchIndex As Integer = 0 To indoorUnitItem.FlexAirUnits.Count - 2
                                                    Dim halfWidth As Double = _YbranchSize.Width * 0.5
                                                    Dim halfHeight As Double = _YbranchSize.Height * 0.5
                                                    Dim branchShape As Belnedex.DrawingObjects.SdoShape = sdoPage.Shapes.AddRightAnglePolylineShape(-1)
                                                    InitializeShape(branchShape, BranchLayerName)
                                                    ' The three vertices form a closed right-angle
                                                    ' outline around the shape's centre. The three
                                                    ' connect points are the inlet and two outlets, 12
                                                    ' apart.
                                                    branchShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(-halfWidth + 6, halfHeight + 0))
                                                    branchShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(-halfWidth + 0, halfHeight + -_YbranchSize.Height))
                                                    branchShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(-halfWidth + _YbranchSize.Width, halfHeight + -_YbranchSize.Height))
                                                    branchShape.Closed = True
                                                    branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, -halfWidth + 6, halfHeight + 0, 0, False, False, "")
                                                    branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, -halfWidth + 6, halfHeight + -_YbranchSize.Height, 0, False, False, "")
                                                    branchShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, -halfWidth + 18, halfHeight + -_YbranchSize.Height, 0, False, False, "")
                                                    ' Center is set first, then Pin sets the final
                                                    ' location. X is the column X plus branchOffsetX. Y
                                                    ' is reduced by the standard branch space plus one
                                                    ' between-space per branch index.
                                                    branchShape.Center = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                                    branchShape.Tag = indoorUnitItem
                                                    branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset + branchOffsetX, 2770 - unitStartHeight - (_flexAirBranchStdSpaceY + _flexAirUnitBetweenSpaceY * branchIndex))
                                                    branchShape.Refresh()
                                                    ' The first branch represents the unit in
                                                    ' sysShapeDic and roots the piping node chain in
                                                    ' _flexAirPipingNodeDic. Each later branch is linked
                                                    ' both ways to the previous one, so the chain
                                                    ' follows stacking order.
                                                    If branchIndex = 0 Then
                                                        sysShapeDic.Add(blockItem.UnitItem, branchShape)
                                                        flexAirNode = New CadNodeSimple(ObjectTypeKeys.分岐菅, branchShape)
                                                        _flexAirPipingNodeDic.Add(branchShape, flexAirNode)
                                                        prevNode = flexAirNode
                                                        textOffsetY = _flexAirBranchStdSpaceY
                                                    Else
                                                        Dim nextNode As New CadNodeSimple(ObjectTypeKeys.分岐菅, branchShape)
                                                        nextNode.InItems.Add(prevNode)
                                                        prevNode.OutItems.Add(nextNode)
                                                        prevNode = nextNode
                                                    End If
                                                    ' Each branch's model name is read from
                                                    ' FlexAirInnerBranch at the same index. It is placed
                                                    ' right-aligned, 12 left of the branch pin, in a
                                                    ' 13-high font.
                                                    If _systemItem.Document.Properties.ShowBranchName Then
                                                        Dim modelName As String = indoorUnitItem.FlexAirInnerBranch(branchIndex).ModelName
                                                        Dim branchNameText As Belnedex.DrawingObjects.SdoTextShape = sdoPage.Shapes.AddText(branchShape.Pin.X - 12, branchShape.Pin.Y - 8, modelName, -1)
                                                        InitializeShape(branchNameText, BranchLayerName)
                                                        branchNameText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.RightMiddle
                                                        branchNameText.TextFontName = _textFontName
                                                        branchNameText.TextFontHeight = 13
                                                        branchNameText.Refresh()
                                                    End If
                                                Next
                                            Case GlobalModule.FlexAirInternalBranch.Header4way
                                                Dim headerSize As New Belnedex.DrawingObjects.SdoPoint(_header4Size.Height, _header4Size.Width)
                                                Dim headerShape As Belnedex.DrawingObjects.SdoShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), headerSize, -1)
                                                InitializeShape(headerShape, BranchLayerName)
                                                headerShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                                                ' The header inlet is on the right edge, pointSpace
                                                ' from the middle. Four outlets sit half a width
                                                ' further right, pointSpace apart, so with
                                                ' pointSpace 8 they are 0, 8, 16 and 24 below the
                                                ' inlet's Y.
                                                Dim startPoint As New Belnedex.DrawingObjects.SdoPoint(headerSize.X, headerSize.Y * 0.5 - pointSpace)
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X, startPoint.Y, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 1, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 2, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 3, 0, False, False, "")
                                                headerShape.Center = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                                headerShape.Tag = indoorUnitItem
                                                headerShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset + headerOffsetX, 2770 - unitStartHeight)
                                                headerShape.Refresh()
                                                ' The header alone represents the unit in
                                                ' sysShapeDic and becomes the single piping node.
                                                ' Every FlexAir unit below is attached to it.
                                                sysShapeDic.Add(blockItem.UnitItem, headerShape)
                                                flexAirNode = New CadNodeSimple(ObjectTypeKeys.ヘッダー, headerShape)
                                                _flexAirPipingNodeDic.Add(headerShape, flexAirNode)
                                                If _systemItem.Document.Properties.ShowBranchName Then
                                                    Dim modelName As String = indoorUnitItem.FlexAirInnerHeader.ModelName
                                                    Dim headerNameText As Belnedex.DrawingObjects.SdoTextShape = sdoPage.Shapes.AddText(headerShape.Pin.X, headerShape.Pin.Y - 20, modelName, -1)
                                                    InitializeShape(headerNameText, BranchLayerName)
                                                    headerNameText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftMiddle
                                                    headerNameText.TextFontName = _textFontName
                                                    headerNameText.TextFontHeight = 13
                                                    headerNameText.Refresh()
                                                End If
                                            ' The 8-way case differs only in size: it gets the
                                            ' same five connect points as the 4-way header.
                                            Case GlobalModule.FlexAirInternalBranch.Header8way
                                                Dim headerSize As New Belnedex.DrawingObjects.SdoPoint(_header8Size.Height, _header8Size.Width)
                                                Dim headerShape As Belnedex.DrawingObjects.SdoShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), headerSize, -1)
                                                InitializeShape(headerShape, BranchLayerName)
                                                headerShape.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                                                Dim startPoint As New Belnedex.DrawingObjects.SdoPoint(headerSize.X, headerSize.Y * 0.5 - pointSpace)
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X, startPoint.Y, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 1, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 2, 0, False, False, "")
                                                headerShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, startPoint.X + headerSize.X * 0.5, startPoint.Y - pointSpace * 3, 0, False, False, "")
                                                headerShape.Center = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                                headerShape.Tag = indoorUnitItem
                                                headerShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset + headerOffsetX, 2770 - unitStartHeight)
                                                headerShape.Refresh()
                                                sysShapeDic.Add(blockItem.UnitItem, headerShape)
                                                flexAirNode = New CadNodeSimple(ObjectTypeKeys.ヘッダー, headerShape)
                                                _flexAirPipingNodeDic.Add(headerShape, flexAirNode)
                                                If _systemItem.Document.Properties.ShowBranchName Then
                                                    Dim modelName As String = indoorUnitItem.FlexAirInnerHeader.ModelName
                                                    Dim headerNameText As Belnedex.DrawingObjects.SdoTextShape = sdoPage.Shapes.AddText(headerShape.Pin.X, headerShape.Pin.Y - 20, modelName, -1)
                                                    InitializeShape(headerNameText, BranchLayerName)
                                                    headerNameText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftMiddle
                                                    headerNameText.TextFontName = _textFontName
                                                    headerNameText.TextFontHeight = 13
                                                    headerNameText.Refresh()
                                                End If
                                        End Select
                                    Else
                                        ' In wiring view, an undrawn point shape, sized like the
                                        ' internal branch or header, stands in for the unit in
                                        ' sysShapeDic at the header position.
                                        Dim pointPosition As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset + headerOffsetX, 2770 - unitStartHeight)
                                        Dim pointShape As Belnedex.DrawingObjects.SdoPointShape = sdoPage.Shapes.AddPoint(pointPosition.X, pointPosition.Y, -1)
                                        Select Case indoorUnitItem.FlexAirUseBranch
                                            Case GlobalModule.FlexAirInternalBranch.BranchY
                                                pointShape.Width = _YbranchSize.Width
                                                pointShape.Height = _YbranchSize.Height
                                                textOffsetY = _flexAirBranchStdSpaceY
                                            Case GlobalModule.FlexAirInternalBranch.Header4way
                                                pointShape.Width = _header4Size.Width
                                                pointShape.Height = _header4Size.Height
                                            Case GlobalModule.FlexAirInternalBranch.Header8way
                                                pointShape.Width = _header8Size.Width
                                                pointShape.Height = _header8Size.Height
                                        End Select
                                        pointShape.LineDraw = False
                                        pointShape.Center = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                        pointShape.Tag = indoorUnitItem
                                        pointShape.Pin = pointPosition
                                        pointShape.Refresh()
                                        sysShapeDic.Add(blockItem.UnitItem, pointShape)
                                    End If
                                    Dim prevWiringNode As CadNodeSimple = Nothing
                                    Dim firstWiringNode As CadNodeSimple = Nothing
                                    ' Draws every FlexAir unit stacked down the column. Each unit
                                    ' is linked into the piping graph, the wiring graph, or both,
                                    ' according to the active views.
                                    For unitIndex As Integer = 0 To indoorUnitItem.FlexAirUnits.Count - 1
                                        Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        ' The first unit reuses the drawing loaded above. Each
                                        ' further unit loads its own copy through LoadDxfFile.
                                        If unitIndex = 0 Then
                                            unitShape = flexAirUnitShape
                                        Else
                                            LoadDxfFile(flexAirShapes, unitShape, sdoPage, "RPA-AP281UH", _flexAirDefaultUnitSize.X, _flexAirDefaultUnitSize.Y)
                                        End If
                                        InitializeShape(unitShape, UnitLayerName)
                                        ' Unit X is the column X plus _flexAirUnitStdSpaceX. Y is
                                        ' reduced by the unit standard space plus one
                                        ' between-space per index, the same per-index step the Y
                                        ' branches use.
                                        unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset + _flexAirUnitStdSpaceX, 2770 - unitStartHeight - _flexAirUnitStdSpaceY - _flexAirUnitBetweenSpaceY * unitIndex)
                                        unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                        unitShape.Refresh()
                                        unitShape.Tag = indoorUnitItem
                                        ' FlexAirUnits is indexed by unit position, which starts
                                        ' at 1, hence 1 + unitIndex. The name is placed at the
                                        ' unit's left-top corner, 12 beyond half its height.
                                        Dim unitName As String = indoorUnitItem.FlexAirUnits(CType(1 + unitIndex, GlobalModule.FlexAirUnitPos)).Name
                                        CType(AddText(sdoPage, unitName, UnitLayerName, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X - unitShape.Width * 0.5, unitShape.Pin.Y - unitShape.Height * 0.5 - 12), Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, 1), Belnedex.DrawingObjects.SdoTextShape).Refresh()
                                        If unitIndex = 0 Then
                                            flexAirUnitShape = unitShape
                                        End If
                                        If ViewPiping Then
                                            ' GetFlexAirUnitConnectNode picks, from the piping
                                            ' root, the node this unit hangs from. The link is
                                            ' recorded in both directions.
                                            Dim connectNode As CadNodeSimple = GetFlexAirUnitConnectNode(flexAirNode, unitIndex)
                                            Dim unitNode As New CadNodeSimple(ObjectTypeKeys.室内機, unitShape)
                                            unitNode.InItems.Add(connectNode)
                                            connectNode.OutItems.Add(unitNode)
                                        End If
                                        ' Wiring links the units in a simple chain in drawing
                                        ' order. The first node is stored in _flexAirWiringNodeDic
                                        ' under the indoor unit, so the whole chain is reachable
                                        ' from that entry.
                                        If ViewWiring Then
                                            If unitIndex = 0 Then
                                                firstWiringNode = New CadNodeSimple(ObjectTypeKeys.室内機, unitShape)
                                                _flexAirWiringNodeDic.Add(indoorUnitItem, firstWiringNode)
                                                prevWiringNode = firstWiringNode
                                            Else
                                                Dim wiringNode As New CadNodeSimple(ObjectTypeKeys.室内機, unitShape)
                                                wiringNode.InItems.Add(prevWiringNode)
                                                prevWiringNode.OutItems.Add(wiringNode)
                                                prevWiringNode = wiringNode
                                            End If
                                            Dim flexAirUnitItem As IndoorUnit.FlexAirUnit = indoorUnitItem.FlexAirUnits(CType(1 + unitIndex, GlobalModule.FlexAirUnitPos))
                                            ' Each unit's first and second remote controllers get
                                            ' a remote shape 50 right of the unit, offset by plus
                                            ' and minus half a remote height in Y. Each remote
                                            ' also gets a two-wire polyline from the unit's right
                                            ' edge and an AB label.
                                            If flexAirUnitItem.Remocon1st IsNot Nothing Then
                                                Dim remoconShape As Belnedex.DrawingObjects.SdoShape = CreateFlexAirRemoconShape(sdoPage)
                                                InitializeShape(remoconShape, UnitLayerName)
                                                remoconShape.Pin = New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X + unitShape.Width * 0.5 + 50, unitShape.Pin.Y + _flexAirRemoconSize.Y * 0.5)
                                                remoconShape.Refresh()
                                                Dim wireShape As Belnedex.DrawingObjects.SdoPolylineShape = sdoPage.Shapes.AddPolyline(-1)
                                                InitializeShape(wireShape, wiringLayerName)
                                                wireShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X + unitShape.Width * 0.5, unitShape.Pin.Y + _flexAirRemoconSize.Y * 0.5))
                                                wireShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(remoconShape.Pin.X - remoconShape.Width * 0.5, remoconShape.Pin.Y))
                                                wireShape.Refresh()
                                                AddMarkForPowerSupplyWiring(wireShape, WireTypeKeys.二本, wiringLayerName)
                                                CType(AddText(sdoPage, ABStr, wiringLayerName, New Belnedex.DrawingObjects.SdoPoint(remoconShape.Pin.X + 5, remoconShape.Pin.Y - 8), Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, 1), Belnedex.DrawingObjects.SdoTextShape).Refresh()
                                            End If
                                            If flexAirUnitItem.Remocon2nd IsNot Nothing Then
                                                Dim remoconShape As Belnedex.DrawingObjects.SdoShape = CreateFlexAirRemoconShape(sdoPage)
                                                InitializeShape(remoconShape, UnitLayerName)
                                                remoconShape.Pin = New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X + unitShape.Width * 0.5 + 50, unitShape.Pin.Y - _flexAirRemoconSize.Y * 0.5)
                                                remoconShape.Refresh()
                                                Dim wireShape As Belnedex.DrawingObjects.SdoPolylineShape = sdoPage.Shapes.AddPolyline(-1)
                                                InitializeShape(wireShape, wiringLayerName)
                                                ' Both wires start at the same point on the unit's
                                                ' right edge. Only their end points, at each
                                                ' remote's left edge, differ.
                                                wireShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X + unitShape.Width * 0.5, unitShape.Pin.Y + _flexAirRemoconSize.Y * 0.5))
                                                wireShape.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(remoconShape.Pin.X - remoconShape.Width * 0.5, remoconShape.Pin.Y))
                                                wireShape.Refresh()
                                                AddMarkForPowerSupplyWiring(wireShape, WireTypeKeys.二本, wiringLayerName)
                                                CType(AddText(sdoPage, ABStr, wiringLayerName, New Belnedex.DrawingObjects.SdoPoint(remoconShape.Pin.X + 5, remoconShape.Pin.Y + 10), Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, 1), Belnedex.DrawingObjects.SdoTextShape).Refresh()
                                            End If
                                        End If
                                    Next
                                    ' The text is anchored on the first unit: its left edge minus
                                    ' the unit space, plus the configured indoor text offset.
                                    ' textOffsetY and one further space, chosen by branch type,
                                    ' are then added.
                                    Dim textPoint As New Belnedex.DrawingObjects.SdoPoint
                                    textPoint.X = flexAirUnitShape.Pin.X - flexAirUnitShape.Width * 0.5 - _flexAirUnitStdSpaceX + ConstructionParam.IndoorUnitTextOffset.X
                                    textPoint.Y = flexAirUnitShape.Pin.Y + ConstructionParam.IndoorUnitTextOffset.Y - _remoteSize.Height + textOffsetY
                                    ' When FlexAirUseBranch is 0, the branch standard space plus
                                    ' 10 is added. Every other value adds the unit standard space.
                                    If indoorUnitItem.FlexAirUseBranch = 0 Then
                                        textPoint.Y += _flexAirBranchStdSpaceY + 10
                                    Else
                                        textPoint.Y += _flexAirUnitStdSpaceY
                                    End If
                                    If indoorUnitH = 0 Then
                                        indoorUnitH = flexAirUnitShape.Height
                                    End If
                                    CreateIndoorUnitText(sdoPage, indoorUnitItem, textPoint, indoorUnitH)
                                    ' The indoor leak detector is attached to the first FlexAir
                                    ' unit only.
                                    AddLeakDetectorWithInDoorUnits(sdoPage, New Belnedex.DrawingObjects.SdoPoint(flexAirUnitShape.Pin.X, flexAirUnitShape.Pin.Y), UnitLayerName, indoorUnitItem, flexAirUnitShape.Width, flexAirUnitShape.Height, flexAirUnitShape)
                                Else
                                    '室内機
                                    Dim flowSelectorShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                    Dim shutoffValveShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                    Dim unitShapes As New Belnedex.DrawingObjects.SdoShapeList
                                    Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                    Dim cadName As String = ""
                                    ' Uses the same name lookup as the outdoor unit, through
                                    ' Master(False), with the division master as fallback.
                                    If indoorUnitItem.Master(False) IsNot Nothing Then
                                        cadName = indoorUnitItem.Master(False).CadNameSys
                                        If showTopView Then
                                            cadName = indoorUnitItem.Master(False).CadNameFloor
                                        End If
                                    End If
                                    If cadName.Length = 0 AndAlso indoorUnitItem.MasterDivision IsNot Nothing Then
                                        cadName = indoorUnitItem.MasterDivision.CadNameSys
                                        If showTopView Then
                                            cadName = indoorUnitItem.MasterDivision.CadNameFloor
                                        End If
                                    End If
                                    If cadName.Length > 0 Then
                                        Try
                                            unitShapes = sdoPage.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), sdoPage.Layers.ItemOfText(UnitLayerName), Nothing, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' The fallback rectangle uses the standard indoor unit box
                                    ' size.
                                    If unitShapes.Count = 0 Then
                                        unitShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), New Belnedex.DrawingObjects.SdoPoint(_inDoorUnitSize.Width, _inDoorUnitSize.Height), -1)
                                        unitShapes.Add(unitShape)
                                    End If
                                    Dim textOffsetX As Integer = 0
                                    ' In diagram type 1, the unit text moves 35 left when a flow
                                    ' selector sits beside the unit in a 3-way division, or a
                                    ' shutoff valve in other divisions. In 3-way divisions a valve
                                    ' alone does not move it.
                                    If ConstructionParam.DiagramTypes = 1 Then
                                        If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way Then
                                            If bc.NodeFlowSelectorDic.ContainsKey(blockItem.UnitItem) Then
                                                textOffsetX = -35
                                            End If
                                        ElseIf bc.NodeShutoffValveDic.ContainsKey(blockItem.UnitItem) Then
                                            textOffsetX = -35
                                        End If
                                    End If
                                    For Each shapeItem As Belnedex.DrawingObjects.SdoShape In unitShapes
                                        InitializeShape(shapeItem, UnitLayerName)
                                        If shapeItem Is shapeItem.TopMost() Then
                                            unitShape = shapeItem
                                            InitializeShape(unitShape, UnitLayerName)
                                            Dim scale As Double = 0
                                            ' Scales uniformly to fit the standard indoor box. For
                                            ' example, a 200 by 100 drawing fitted into an 80 by
                                            ' 60 box gives min(0.4, 0.6) = 0.4, which yields 80 by
                                            ' 40.
                                            scale = Math.Min(_inDoorUnitSize.Width / unitShape.RectRegion.Width, _inDoorUnitSize.Height / unitShape.RectRegion.Height)
                                            unitShape.ChangeScale(unitShape.Pin, scale, scale)
                                            ' The pin is reset to the origin and refreshed before
                                            ' the real position is set. The final X places column
                                            ' 1 at _xStart and adds XOffset per column.
                                            unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(0, 0)
                                            unitShape.Refresh()
                                            unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                            Dim unitPin As Belnedex.DrawingObjects.SdoPoint = unitShape.Pin
                                            unitShape.Refresh()
                                            Dim groupUnitList As ArrayList = Nothing
                                            ' Grouped units get one connect point per member, up
                                            ' to three, a quarter height apart around the pin. For
                                            ' example, two members give pin Y - H/4 and pin Y.
                                            ' Groups of any other size get no point here.
                                            If indoorUnitItem.ShapeGroupKey.Length > 0 Then
                                                groupUnitList = _systemItem.GetShapeGroupUnitList(indoorUnitItem)
                                                Dim quarterHeight As Decimal = CDec(unitShape.Height / 4)
                                                If groupUnitList.Count = 1 Then
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                                ElseIf groupUnitList.Count = 2 Then
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y - CDbl(quarterHeight), 0, False, False, "")
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                                ElseIf groupUnitList.Count = 3 Then
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y - CDbl(quarterHeight), 0, False, False, "")
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y + CDbl(quarterHeight), 0, False, False, "")
                                                End If
                                            Else
                                                ' An ungrouped unit gets a single connect point at
                                                ' its pin.
                                                unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitPin.X, unitPin.Y, 0, False, False, "")
                                            End If
                                            unitShape.Refresh()
                                            Dim textPoint As New Belnedex.DrawingObjects.SdoPoint
                                            textPoint.X = unitShape.Pin.X - unitShape.Width / 2 + ConstructionParam.IndoorUnitTextOffset.X + textOffsetX
                                            textPoint.Y = unitShape.Pin.Y + ConstructionParam.IndoorUnitTextOffset.Y - _remoteSize.Height
                                            If indoorUnitH = 0 Then
                                                indoorUnitH = unitShape.Height
                                            End If
                                            CreateIndoorUnitText(sdoPage, indoorUnitItem, textPoint, indoorUnitH)
                                            sysShapeDic.Add(blockItem.UnitItem, unitShape)
                                            ' Every group member maps to this shape unless it is
                                            ' already mapped. Remotes are taken from the first
                                            ' member that has remote controllers, and are added
                                            ' only once per group.
                                            If groupUnitList IsNot Nothing Then
                                                Dim isAddRemote As Boolean = False
                                                For Each groupUnit As Object In groupUnitList
                                                    If Not sysShapeDic.ContainsKey(groupUnit) Then
                                                        sysShapeDic.Add(groupUnit, unitShape)
                                                    End If
                                                    If Not isAddRemote Then
                                                        Dim groupIndoorUnit As IndoorUnit = TryCast(groupUnit, IndoorUnit)
                                                        If groupIndoorUnit IsNot Nothing AndAlso groupIndoorUnit.RemoteControllers.Count > 0 Then
                                                            AddRemote(unitShape, groupIndoorUnit.RemoteControllers, groupIndoorUnit.WirelessSender, groupIndoorUnit.ScheduleTimer)
                                                            isAddRemote = True
                                                        End If
                                                    End If
                                                Next
                                            Else
                                                AddRemote(unitShape, indoorUnitItem.RemoteControllers, indoorUnitItem.WirelessSender, indoorUnitItem.ScheduleTimer)
                                            End If
                                        End If
                                    Next
                                    '3wayユニットがある場合
                                    If _systemItem.SystemDivision IsNot Nothing AndAlso _systemItem.SystemDivision.Is3way AndAlso bc.NodeFlowSelectorDic.ContainsKey(blockItem.UnitItem) Then
                                        Dim offsetY As Double = 56
                                        If _systemItem.PMVKits.Where(Function(kit) kit.OwnerIndoorUnit Is indoorUnitItem).Any() Then
                                            offsetY = 164
                                        End If
                                        flowSelectorShape = AddFlowSelectorWithInDoorUnits(sdoPage, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X - 45, unitShape.Pin.Y + offsetY), UnitLayerName, bc.NodeFlowSelectorDic(blockItem.UnitItem), unitShape)
                                        sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(blockItem.UnitItem)), flowSelectorShape)
                                    End If
                                    '止め弁がある場合
                                    If bc.NodeShutoffValveDic.ContainsKey(blockItem.UnitItem) Then
                                        Dim offsetY As Double = 56
                                        If _systemItem.PMVKits.Where(Function(kit) kit.OwnerIndoorUnit Is indoorUnitItem).Any() Then
                                            offsetY = 164
                                        End If
                                        Dim pipeShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        ' A pipe shape is passed along only when the unit's first
                                        ' input is a pipe node that is already in sysShapeDic.
                                        ' Otherwise Nothing is passed.
                                        If blockItem.UnitItem.InItems.Any() Then
                                            Dim pipeNode As CadUnitLinkTree.CadNode = blockItem.UnitItem.InItems(0)
                                            If pipeNode.ObjectType = ObjectTypeKeys.配管 AndAlso sysShapeDic.ContainsKey(pipeNode) Then
                                                pipeShape = sysShapeDic(pipeNode)
                                            End If
                                        End If
                                        shutoffValveShape = AddShutoffValveWithInDoorUnits(sdoPage, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X - 45, unitShape.Pin.Y + offsetY), UnitLayerName, bc.NodeShutoffValveDic(blockItem.UnitItem), unitShape, pipeShape)
                                        sysShapeDic.Add(_cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(blockItem.UnitItem)), shutoffValveShape)
                                    End If
                                    ' Same start preference again: selector, then valve, then the
                                    ' unit itself, and only if no branch item in the cell set one.
                                    If branchStartShape Is Nothing Then
                                        If flowSelectorShape IsNot Nothing Then
                                            branchStartShape = flowSelectorShape
                                            If bc.NodeFlowSelectorDic.ContainsKey(blockItem.UnitItem) Then
                                                branchNode = _cadUnitLinkTree.NodeDic(bc.NodeFlowSelectorDic(blockItem.UnitItem))
                                            End If
                                        ElseIf shutoffValveShape IsNot Nothing Then
                                            branchStartShape = shutoffValveShape
                                            If bc.NodeShutoffValveDic.ContainsKey(blockItem.UnitItem) Then
                                                branchNode = _cadUnitLinkTree.NodeDic(bc.NodeShutoffValveDic(blockItem.UnitItem))
                                            End If
                                        Else
                                            branchStartShape = unitShape
                                            branchNode = blockItem.UnitItem
                                        End If
                                    End If
                                    ' The indoor leak detector is anchored at the unit pin and
                                    ' sized from the unit's width and height.
                                    AddLeakDetectorWithInDoorUnits(sdoPage, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X, unitShape.Pin.Y), UnitLayerName, indoorUnitItem, unitShape.Width, unitShape.Height, unitShape)
                                End If
                            Else
                                ' Leak detector interfaces use only the Master's system CAD name,
                                ' with no floor variant and no division fallback.
                                Dim leakDetectorItem As LeakDetectorIF = TryCast(blockItem.UnitItem.SystemObject, LeakDetectorIF)
                                If leakDetectorItem IsNot Nothing Then
                                    '漏洩検知器
                                    Dim unitShapes As New Belnedex.DrawingObjects.SdoShapeList
                                    Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                    If leakDetectorItem.Master IsNot Nothing AndAlso leakDetectorItem.Master.CadNameSys.Length > 0 Then
                                        Try
                                            unitShapes = sdoPage.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(leakDetectorItem.Master.CadNameSys, "DETAIL"), sdoPage.Layers.ItemOfText(UnitLayerName), Nothing, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    If unitShapes.Count = 0 Then
                                        unitShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), New Belnedex.DrawingObjects.SdoPoint(_inDoorUnitSize.Width, _inDoorUnitSize.Height), -1)
                                        unitShapes.Add(unitShape)
                                    End If
                                    For Each shapeItem As Belnedex.DrawingObjects.SdoShape In unitShapes
                                        InitializeShape(shapeItem, UnitLayerName)
                                        If shapeItem Is shapeItem.TopMost() Then
                                            unitShape = shapeItem
                                            InitializeShape(unitShape, UnitLayerName)
                                            Dim scale As Double = 0
                                            scale = Math.Min(_inDoorUnitSize.Width / unitShape.RectRegion.Width, _inDoorUnitSize.Height / unitShape.RectRegion.Height)
                                            unitShape.ChangeScale(unitShape.Pin, scale, scale)
                                            unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(0, 0)
                                            unitShape.Refresh()
                                            unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                            Dim unitPin As Belnedex.DrawingObjects.SdoPoint = unitShape.Pin
                                            unitShape.Refresh()
                                            unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitPin.X, unitPin.Y, 0, False, False, "")
                                            unitShape.Refresh()
                                            Dim textPoint As New Belnedex.DrawingObjects.SdoPoint
                                            textPoint.X = unitShape.Pin.X - unitShape.Width / 2 + ConstructionParam.IndoorUnitTextOffset.X
                                            textPoint.Y = unitShape.Pin.Y + ConstructionParam.IndoorUnitTextOffset.Y - _remoteSize.Height
                                            If indoorUnitH = 0 Then
                                                indoorUnitH = unitShape.Height
                                            End If
                                            CreateLeakDetectorIFText(sdoPage, leakDetectorItem, textPoint, indoorUnitH)
                                            sysShapeDic.Add(blockItem.UnitItem, unitShape)
                                        End If
                                    Next
                                    If branchStartShape Is Nothing Then
                                        branchStartShape = unitShape
                                        branchNode = blockItem.UnitItem
                                    End If
                                    ' Leak detector marks for the interface are attached to its
                                    ' shape, at its pin.
                                    AddLeakDetectorWithLdIFs(sdoPage, New Belnedex.DrawingObjects.SdoPoint(unitShape.Pin.X, unitShape.Pin.Y), UnitLayerName, leakDetectorItem, unitShape.Width, unitShape.Height, unitShape)
                                Else
                                    Dim ventilatorItem As Ventilator = TryCast(blockItem.UnitItem.SystemObject, Ventilator)
                                    If ventilatorItem IsNot Nothing Then
                                        '換気扇
                                        Dim unitShapes As New Belnedex.DrawingObjects.SdoShapeList
                                        Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                        Dim cadName As String = ""
                                        If ventilatorItem.Master IsNot Nothing Then
                                            cadName = ventilatorItem.Master.CadNameSys
                                            If showTopView Then
                                                cadName = ventilatorItem.Master.CadNameFloor
                                            End If
                                        End If
                                        If cadName.Length = 0 AndAlso ventilatorItem.MasterDivision IsNot Nothing Then
                                            cadName = ventilatorItem.MasterDivision.CadNameSys
                                            If showTopView Then
                                                cadName = ventilatorItem.MasterDivision.CadNameFloor
                                            End If
                                        End If
                                        If cadName.Length > 0 Then
                                            Try
                                                unitShapes = sdoPage.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), sdoPage.Layers.ItemOfText(UnitLayerName), Nothing, True)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        If unitShapes.Count = 0 Then
                                            unitShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), New Belnedex.DrawingObjects.SdoPoint(_inDoorUnitSize.Width, _inDoorUnitSize.Height), -1)
                                            unitShapes.Add(unitShape)
                                        End If
                                        For Each shapeItem As Belnedex.DrawingObjects.SdoShape In unitShapes
                                            InitializeShape(shapeItem, UnitLayerName)
                                            If shapeItem Is shapeItem.TopMost() Then
                                                unitShape = shapeItem
                                                InitializeShape(unitShape, UnitLayerName)
                                                Dim scale As Double = 0
                                                scale = Math.Min(_inDoorUnitSize.Width / unitShape.RectRegion.Width, _inDoorUnitSize.Height / unitShape.RectRegion.Height)
                                                unitShape.ChangeScale(unitShape.Pin, scale, scale)
                                                unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(0, 0)
                                                unitShape.Refresh()
                                                unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                                unitShape.Refresh()
                                                unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                                unitShape.Refresh()
                                                Dim textPoint As New Belnedex.DrawingObjects.SdoPoint
                                                ' Ventilator text uses VentilatorTextOffset instead
                                                ' of the indoor text offset, and does not apply the
                                                ' 35 selector or valve shift.
                                                textPoint.X = unitShape.Pin.X - unitShape.Width / 2 + ConstructionParam.VentilatorTextOffset.X
                                                textPoint.Y = unitShape.Pin.Y - _remoteSize.Height + ConstructionParam.VentilatorTextOffset.Y
                                                If indoorUnitH = 0 Then
                                                    indoorUnitH = unitShape.Height
                                                End If
                                                CreateVentilatorText(sdoPage, ventilatorItem, textPoint, indoorUnitH)
                                                sysShapeDic.Add(blockItem.UnitItem, unitShape)
                                                ' Ventilators and ERV kits pass Nothing for the
                                                ' wireless sender.
                                                AddRemote(unitShape, ventilatorItem.RemoteControllers, Nothing, ventilatorItem.ScheduleTimer)
                                            End If
                                        Next
                                        If branchStartShape Is Nothing Then
                                            branchStartShape = unitShape
                                            branchNode = blockItem.UnitItem
                                        End If
                                    Else
                                        Dim ervKitItem As ERVKit = TryCast(blockItem.UnitItem.SystemObject, ERVKit)
                                        If ervKitItem IsNot Nothing Then
                                            'ERVキット
                                            Dim unitShapes As New Belnedex.DrawingObjects.SdoShapeList
                                            Dim unitShape As Belnedex.DrawingObjects.SdoShape = Nothing
                                            Dim cadName As String = ""
                                            If ervKitItem.Master IsNot Nothing Then
                                                cadName = ervKitItem.Master.CadNameSys
                                                If showTopView Then
                                                    cadName = ervKitItem.Master.CadNameFloor
                                                End If
                                            End If
                                            If cadName.Length = 0 AndAlso ervKitItem.MasterDivision IsNot Nothing Then
                                                cadName = ervKitItem.MasterDivision.CadNameSys
                                                If showTopView Then
                                                    cadName = ervKitItem.MasterDivision.CadNameFloor
                                                End If
                                            End If
                                            If cadName.Length > 0 Then
                                                Try
                                                    unitShapes = sdoPage.Shapes.AddShapeCopy(_unitDxfManager.CreateUnitShapeFromFileName(cadName, "DETAIL"), sdoPage.Layers.ItemOfText(UnitLayerName), Nothing, True)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            If unitShapes.Count = 0 Then
                                                unitShape = sdoPage.Shapes.AddRectangle(New Belnedex.DrawingObjects.SdoPoint(0, 0), New Belnedex.DrawingObjects.SdoPoint(_inDoorUnitSize.Width, _inDoorUnitSize.Height), -1)
                                                unitShapes.Add(unitShape)
                                            End If
                                            For Each shapeItem As Belnedex.DrawingObjects.SdoShape In unitShapes
                                                InitializeShape(shapeItem, UnitLayerName)
                                                If shapeItem Is shapeItem.TopMost() Then
                                                    unitShape = shapeItem
                                                    InitializeShape(unitShape, UnitLayerName)
                                                    Dim scale As Double = 0
                                                    scale = Math.Min(_inDoorUnitSize.Width / unitShape.RectRegion.Width, _inDoorUnitSize.Height / unitShape.RectRegion.Height)
                                                    unitShape.ChangeScale(unitShape.Pin, scale, scale)
                                                    unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(0, 0)
                                                    unitShape.Refresh()
                                                    unitShape.Pin = New Belnedex.DrawingObjects.SdoPoint(_xStart + (i - 1) * ConstructionParam.XOffset, 2770 - unitStartHeight)
                                                    unitShape.Refresh()
                                                    unitShape.FunctionPoints.Add(Belnedex.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, unitShape.Pin.X, unitShape.Pin.Y, 0, False, False, "")
                                                    unitShape.Refresh()
                                                    Dim textPoint As New Belnedex.DrawingObjects.SdoPoint
                                                    textPoint.X = unitShape.Pin.X - unitShape.Width / 2 + ConstructionParam.VentilatorTextOffset.X
                                                    textPoint.Y = unitShape.Pin.Y - _remoteSize.Height + ConstructionParam.VentilatorTextOffset.Y
                                                    If indoorUnitH = 0 Then
                                                        indoorUnitH = unitShape.Height
                                                    End If
                                                    CreateERVKitText(sdoPage, ervKitItem, textPoint, indoorUnitH)
                                                    sysShapeDic.Add(blockItem.UnitItem, unitShape)
                                                    AddRemote(unitShape, ervKitItem.RemoteControllers, Nothing, ervKitItem.ScheduleTimer)
                                                End If
                                            Next
                                            If branchStartShape Is Nothing Then
                                                branchStartShape = unitShape
                                                branchNode = blockItem.UnitItem
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' _pageRowDic keeps the first non-zero page row on each page that drew a
                        ' unit. Grid row 0 is never recorded, so page 1's entry comes from row 1
                        ' or row 2.
                        If pageRowCount <> 0 AndAlso Not _pageRowDic.ContainsKey(sdoPage) Then
                            _pageRowDic.Add(sdoPage, pageRowCount)
                        End If
                    End If

                    '改行数を数える
                    If j > 0 Then
                        Dim rowIndex As Integer = j
                        If rowIndex > 1 Then
                            If Not _newLinePageDic.ContainsKey(sdoPage) Then
                                _newLinePageDic.Add(sdoPage, 0)
                            End If
                            If blockItem.UnitItem IsNot Nothing Then
                                For Each inNode As CadUnitLinkTree.CadNode In CadUnitLinkTree.GetNonTubeInItemList(blockItem.UnitItem)
                                    If bc.SysItemPointDic.ContainsKey(inNode) Then
                                        ' rowIndex is the grid row and is compared with the
                                        ' input's grid Y. The input's shape must sit on this same
                                        ' page.
                                        If bc.SysItemPointDic(inNode).Y <> rowIndex AndAlso sysShapeDic.ContainsKey(inNode) AndAlso sysShapeDic(inNode).OwnerCollection.Page Is sdoPage Then
                                            _newLinePageDic(sdoPage) += 1
                                        ElseIf sysShapeDic.ContainsKey(inNode) AndAlso sysShapeDic(inNode).OwnerCollection.Page IsNot sdoPage AndAlso pageRowCount = 2 AndAlso _pageRowDic(sdoPage) = 1 Then
                                            _newLinePageDic(sdoPage) += 1
                                        End If
                                    End If
                                Next
                            End If
                            ' Applies the same count to the inputs of each branch slot in the
                            ' cell.
                            For k As Integer = 0 To 59
                                If blockItem.BranchItems.Length > k Then
                                    Dim nodeItem As CadUnitLinkTree.CadNode = blockItem.BranchItems(k)
                                    If nodeItem IsNot Nothing Then
                                        For Each inNode As CadUnitLinkTree.CadNode In CadUnitLinkTree.GetNonTubeInItemList(nodeItem)
                                            If bc.SysItemPointDic.ContainsKey(inNode) Then
                                                If bc.SysItemPointDic(inNode).Y <> rowIndex AndAlso sysShapeDic.ContainsKey(inNode) AndAlso sysShapeDic(inNode).OwnerCollection.Page Is sdoPage Then
                                                    _newLinePageDic(sdoPage) += 1
                                                ElseIf sysShapeDic.ContainsKey(inNode) AndAlso sysShapeDic(inNode).OwnerCollection.Page IsNot sdoPage AndAlso pageRowCount = 2 AndAlso _pageRowDic(sdoPage) = 1 Then
                                                    _newLinePageDic(sdoPage) += 1
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If

                    '別ページとの接続
                    Dim isNewLine As Boolean = False
                    Dim newLinePage As Belnedex.DrawingObjects.SdoPage = Nothing
                    If branchStartShape IsNot Nothing AndAlso branchNode IsNot Nothing Then
                        For Each inNode As CadUnitLinkTree.CadNode In CadUnitLinkTree.GetNonTubeInItemList(branchNode)
                            If sysShapeDic.ContainsKey(inNode) AndAlso branchStartShape.OwnerCollection IsNot sysShapeDic(inNode).OwnerCollection Then
                                isNewLine = True
                                newLinePage = sysShapeDic(inNode).OwnerCollection.Page
                            End If
                        Next
                    End If
                    ' Markers are drawn only for cells on page 2 or later. The slave page is where
                    ' the input was drawn, and the master page is this one.
                    If isNewLine AndAlso sdoPageNo > 1 Then
                        ' _newLineShapeDic collects each start shape's circles, slave circle first
                        ' and then master circle. It is not cleared in this method.
                        If Not _newLineShapeDic.ContainsKey(branchStartShape) Then
                            _newLineShapeDic.Add(branchStartShape, New List(Of Belnedex.DrawingObjects.SdoShape))
                        End If
                        If Not newLineMasterShapeDic.ContainsKey(sdoPage) Then
                            newLineMasterShapeDic.Add(sdoPage, New List(Of Belnedex.DrawingObjects.SdoShape))
                        End If
                        If Not newLineSlaveShapeDic.ContainsKey(newLinePage) Then
                            newLineSlaveShapeDic.Add(newLinePage, New List(Of Belnedex.DrawingObjects.SdoShape))
                        End If
                        If Not newLineMasterPageDic.ContainsKey(sdoPage) Then
                            newLineMasterPageDic.Add(sdoPage, New List(Of Integer))
                        End If
                        If Not newLineSlavePageDic.ContainsKey(newLinePage) Then
                            newLineSlavePageDic.Add(newLinePage, New List(Of Integer))
                        End If
                        Dim pageText As Belnedex.DrawingObjects.SdoTextShape = Nothing
                        ' Gives one label per partner page. The slave page gets a label naming
                        ' this page's 1-based number, formatted from resource D0002F0015, only the
                        ' first time the pair meets.
                        If Not newLineSlavePageDic(newLinePage).Contains(_sdoPageList.IndexOf(sdoPage) + 1) Then
                            pageText = newLinePage.Shapes.AddText(0, 0, String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0015"), _sdoPageList.IndexOf(sdoPage) + 1).ToString(), -1)
                            InitializeShape(pageText, UnitLayerName)
                            newLineSlavePageDic(newLinePage).Add(_sdoPageList.IndexOf(sdoPage) + 1)
                            newLineSlaveShapeDic(newLinePage).Add(pageText)
                            pageText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle
                            pageText.TextFontName = _textFontName
                            pageText.TextFontHeight = 15
                            pageText.Refresh()
                            ' The label is positioned after it is added, so Count includes the
                            ' label itself. The first label on a page goes to PipeRightStartX + 2
                            ' * 3 * _intervals, and every listed shape takes one 3 * _intervals
                            ' step.
                            pageText.Pin = New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeRightStartX + (newLineSlaveShapeDic(newLinePage).Count + 1) * _intervals * 3, 2770 - ConstructionParam.IndoorUnitStartHeight2 - pageText.Height / 2 - 166)
                            pageText.Refresh()
                        End If
                        Dim slaveCircle As Belnedex.DrawingObjects.SdoCircleShape = newLinePage.Shapes.AddCircle(New Belnedex.DrawingObjects.SdoPoint(0, 0), 10, -1)
                        InitializeShape(slaveCircle, RefrigerantPipeLayerName)
                        ' Each circle sits one step right of the previous slave marker. For
                        ' example, with _intervals 12 and two shapes already listed, X is
                        ' PipeRightStartX + 3 * 36 = PipeRightStartX + 108.
                        slaveCircle.Pin = New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeRightStartX + (newLineSlaveShapeDic(newLinePage).Count + 1) * _intervals * 3, 2770 - ConstructionParam.IndoorUnitStartHeight2 - 126)
                        slaveCircle.Refresh()
                        _newLineShapeDic(branchStartShape).Add(slaveCircle)
                        newLineSlaveShapeDic(newLinePage).Add(slaveCircle)
                        ' The master page likewise gets one label per source page, formatted from
                        ' resource D0002F0016.
                        If Not newLineMasterPageDic(sdoPage).Contains(_sdoPageList.IndexOf(newLinePage) + 1) Then
                            pageText = sdoPage.Shapes.AddText(0, 0, String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0016"), _sdoPageList.IndexOf(newLinePage) + 1).ToString(), -1)
                            InitializeShape(pageText, UnitLayerName)
                            newLineMasterPageDic(sdoPage).Add(_sdoPageList.IndexOf(newLinePage) + 1)
                            newLineMasterShapeDic(sdoPage).Add(pageText)
                            pageText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle
                            pageText.TextFontName = _textFontName
                            pageText.TextFontHeight = 15
                            pageText.Refresh()
                            ' Master markers run along the outdoor-unit row from _newShapeMainX,
                            ' one 3 * _intervals step per listed shape. The label moves half its
                            ' width right and adds half its height plus 33 to its Y.
                            pageText.Pin = New Belnedex.DrawingObjects.SdoPoint((newLineMasterShapeDic(sdoPage).Count + 1) * _intervals * 3 + _newShapeMainX + pageText.Width / 2, 2770 - ConstructionParam.OutDoorUnitStartHeight + pageText.Height / 2 + 33)
                            pageText.Refresh()
                        End If
                        Dim masterCircle As Belnedex.DrawingObjects.SdoCircleShape = sdoPage.Shapes.AddCircle(New Belnedex.DrawingObjects.SdoPoint(0, 0), 10, -1)
                        InitializeShape(masterCircle, RefrigerantPipeLayerName)
                        masterCircle.Pin = New Belnedex.DrawingObjects.SdoPoint((newLineMasterShapeDic(sdoPage).Count + 1) * _intervals * 3 + _newShapeMainX, 2770 - ConstructionParam.OutDoorUnitStartHeight)
                        masterCircle.Refresh()
                        _newLineShapeDic(branchStartShape).Add(masterCircle)
                        newLineMasterShapeDic(sdoPage).Add(masterCircle)
                    End If
                End If
            Next
        Next

        'create outdoor units text
        Dim outDoorUnitsTextShape As Belnedex.DrawingObjects.SdoShape = CreateOutDootUnitsText(_sdoPageList(0), New Belnedex.DrawingObjects.SdoPoint(598 + ((sysCount + 1) * _outDoorUnitSize.Width) + 100, 2770 - ConstructionParam.OutDoorUnitStartHeight + _outDoorUnitSize.Height / 2), UnitLayerName)
        'create title
        CreateTitle(_sdoPageList(0), New Belnedex.DrawingObjects.SdoPoint(outDoorUnitsTextShape.Pin.X, outDoorUnitsTextShape.Pin.Y + outDoorUnitsTextShape.Height))
        ' _commentPoint is set below the outdoor-units caption: its Y is the caption's height plus
        ' 23 less than the caption pin's Y.
        _commentPoint = New Belnedex.DrawingObjects.SdoPoint(outDoorUnitsTextShape.Pin.X, outDoorUnitsTextShape.Pin.Y - outDoorUnitsTextShape.Height - 23)

        ' Post-processes each master page's markers after every cell has been drawn.
        For Each sdoPageKey As Belnedex.DrawingObjects.SdoPage In newLineMasterShapeDic.Keys
            Dim newShapeY As Integer = 0
            Dim sameXmin As Integer = Integer.MaxValue
            Dim sameXmax As Integer = Integer.MinValue
            ' Reversing puts each label after its circles. Every label is added just before a
            ' circle, so after reversal at least one circle precedes each label, and the MaxValue
            ' and MinValue seeds are always replaced before they are used.
            newLineMasterShapeDic(sdoPageKey).Reverse()
            For Each newLineShape As Belnedex.DrawingObjects.SdoShape In newLineMasterShapeDic(sdoPageKey)
                If TypeOf newLineShape Is Belnedex.DrawingObjects.SdoTextShape Then
                    ' A label is centred over the circles met since the previous label, and then
                    ' the range resets. Circles are grouped by creation order, not by partner
                    ' page.
                    newLineShape.Pin = New Belnedex.DrawingObjects.SdoPoint((sameXmin + sameXmax) / 2, newLineShape.Pin.Y)
                    newLineShape.Refresh()
                    sameXmin = Integer.MaxValue
                    sameXmax = Integer.MinValue
                Else
                    If sameXmin > newLineShape.Pin.X Then
                        ' Pin.X is a Double, and assigning it to an Integer rounds it to the
                        ' nearest whole number under Option Strict Off.
                        sameXmin = newLineShape.Pin.X
                    End If
                    If sameXmax < newLineShape.Pin.X Then
                        sameXmax = newLineShape.Pin.X
                    End If
                End If
                ' When a page has more than eight marker shapes, every shape's Y grows by the
                ' excess times 3 * _intervals. For example, 10 shapes with _intervals 12 add 2 *
                ' 36 = 72 to each Y.
                If newLineMasterShapeDic(sdoPageKey).Count > 8 Then
                    If TypeOf newLineShape Is Belnedex.DrawingObjects.SdoCircleShape Then
                        ' newShapeY ends as the Y of the last circle visited, which is the
                        ' earliest created circle after reversal, shifted when the eight-shape
                        ' limit applies.
                        newShapeY = newLineShape.Pin.Y + (newLineMasterShapeDic(sdoPageKey).Count - 8) * _intervals * 3
                    End If
                    newLineShape.Pin = New Belnedex.DrawingObjects.SdoPoint(newLineShape.Pin.X, newLineShape.Pin.Y + (newLineMasterShapeDic(sdoPageKey).Count - 8) * _intervals * 3)
                    newLineShape.Refresh()
                Else
                    If TypeOf newLineShape Is Belnedex.DrawingObjects.SdoCircleShape Then
                        newShapeY = newLineShape.Pin.Y
                    End If
                End If
            Next
            ' Dictionary.Add throws if the page already has a start Y, so _newShapeStartY must not
            ' hold these pages on entry.
            _newShapeStartY.Add(sdoPageKey, newShapeY)
        Next

        ' Pages after the first get the outdoor-unit row as their start Y, but only when they
        ' have no entry stored yet.
        For i As Integer = 0 To _sdoPageList.Count - 1
            ' Master markers are made only on pages numbered above 1, so page 1 never gets an
            ' entry from either loop.
            If i <> 0 AndAlso Not _newShapeStartY.ContainsKey(_sdoPageList(i)) Then
                _newShapeStartY.Add(_sdoPageList(i), 2770 - ConstructionParam.OutDoorUnitStartHeight)
            End If
        Next

        ' Slave pages get the same label centring, but no shift past eight shapes and no stored
        ' start Y.
        For Each sdoPageKey As Belnedex.DrawingObjects.SdoPage In newLineSlaveShapeDic.Keys
            Dim sameXmin As Integer = Integer.MaxValue
            Dim sameXmax As Integer = Integer.MinValue
            newLineSlaveShapeDic(sdoPageKey).Reverse()
            For Each newLineShape As Belnedex.DrawingObjects.SdoShape In newLineSlaveShapeDic(sdoPageKey)
                If TypeOf newLineShape Is Belnedex.DrawingObjects.SdoTextShape Then
                    newLineShape.Pin = New Belnedex.DrawingObjects.SdoPoint((sameXmin + sameXmax) / 2, newLineShape.Pin.Y)
                    newLineShape.Refresh()
                    sameXmin = Integer.MaxValue
                    sameXmax = Integer.MinValue
                Else
                    If sameXmin > newLineShape.Pin.X Then
                        sameXmin = newLineShape.Pin.X
                    End If
                    If sameXmax < newLineShape.Pin.X Then
                        sameXmax = newLineShape.Pin.X
                    End If
                End If
            Next
        Next
    End Sub

#End Region

End Class
