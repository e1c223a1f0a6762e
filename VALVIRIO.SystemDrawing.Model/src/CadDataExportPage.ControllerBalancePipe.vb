' Draws the piping-diagram extras for one tubing system onto the CAD export pages. These are relay
' wiring from the outdoor units to the units reached through the main outdoor unit, balance-pipe
' stubs joined by a horizontal line, and central-controller link wiring with a list of linked
' system names. Outdoor shapes come grouped per page from GetOutDoorUnits, and every unit shape is
' looked up in sysShapeDic by its link-tree node. Each new shape goes through InitializeShape with
' a layer name before Refresh. GetGroupList fills caller-owned dictionaries across repeated calls,
' and GetConnectController finds the controller image for a main node.
Imports ST.SystemDrawing.Model
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects.SdoShape

Partial Public Class CadDataExportPage

    '------------------------------------------------------------------------------
    '   配管図印刷基本処理用
    '------------------------------------------------------------------------------
#Region "配管図印刷基本処理用"


#Region "変数"

    '------------------------------------------------------------


    '------------------------------------------------------------

#End Region

    ''' <summary>
    ''' 2019.2.細部設計_セントラル結線図・中継線について.doc 参照
    ''' </summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="sys"></param>
    ''' <param name="mainOutDoorUnitItem"></param>
    ''' <remarks></remarks>
    Private Sub AddControlWiringIMS(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal sys As TubingSystem, ByVal mainOutDoorUnitItem As CadUnitLinkTree.CadNode, Optional ByVal systemGroupKey As Integer = 0)

        '中継線を入れるレイヤー
        Dim layerName As String = ControlWiringLayerName

        ' Relay wires for LC, RAC and IMS systems go on the power-source layer instead of the
        ' control-wiring layer.
        If sys.IsLC OrElse sys.IsRAC OrElse sys.IsIMS Then
            layerName = PowerSourceLayerName
        End If

        '中継線（引き回し線）
        Dim wiring As SdoPolylineShape = Nothing
        'メイン室外機+それ以外の室外機
        Dim objDic As Dictionary(Of SdoPage, List(Of SdoShape)) = Nothing
        ' A positive group key limits the run to that system group's outdoor units; zero or less
        ' takes every outdoor unit of the system.
        If systemGroupKey > 0 Then
            objDic = GetOutDoorUnits(sys.OutdoorUnits.GetSystemGroupOutdoorUnits(systemGroupKey), sysShapeDic)
        Else
            objDic = GetOutDoorUnits(sys.OutdoorUnits, sysShapeDic)
        End If
        '中継線経由ユニットリストを取得する
        Dim unitList As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(mainOutDoorUnitItem)
        ' The j-th function point of each outdoor shape on each page is wired to unitList(j), so
        ' the number of wires per shape is the smaller of its function-point count and
        ' unitList.Count. sysShapeDic must hold a shape for each of those units, or the dictionary
        ' indexer throws.
        If unitList.Count > 0 Then
            For Each page As SdoPage In objDic.Keys
                For i As Integer = 0 To objDic(page).Count - 1
                    Dim outDoorItem As SdoShape = objDic(page)(i)
                    For j As Integer = 0 To outDoorItem.FunctionPoints.Count - 1
                        If unitList.Count - 1 >= j Then
                            '中継線作成
                            wiring = page.Shapes.AddPolyline
                            InitializeShape(wiring, layerName)

                            ' The wire leaves 40 units to the left of the function point, at the
                            ' outdoor shape's half-height offset, and drops to the shared
                            ' horizontal run.
                            Dim outDoorUnitPoint As SdoPoint = New SdoPoint(outDoorItem.FunctionPoints(j).Location.X - 30 - 10, outDoorItem.FunctionPoints(j).Location.Y - outDoorItem.Height / 2)
                            ' The run's Y is the target unit's pin Y plus 260 plus 40 per index,
                            ' so wires stay apart. For example, j=0 runs at pin Y + 260 and j=2
                            ' runs at pin Y + 340.
                            Dim outDoorUnitPoint2 As SdoPoint = New SdoPoint(outDoorItem.FunctionPoints(j).Location.X - 30 - 10, sysShapeDic(unitList(j)).Pin.Y + 260 + j * 40)

                            ' The last two vertices sit 30 right of the unit's pin, first at the
                            ' run height and then at the unit's half-height edge, which makes the
                            ' final segment vertical.
                            Dim selfDevPoint As SdoPoint = New SdoPoint(sysShapeDic(unitList(j)).Pin.X + 30, sysShapeDic(unitList(j)).Pin.Y + 260 + j * 40)
                            Dim selfDevPoint2 As SdoPoint = New SdoPoint(sysShapeDic(unitList(j)).Pin.X + 30, sysShapeDic(unitList(j)).Pin.Y + sysShapeDic(unitList(j)).Height / 2)

                            wiring.Vertexes.Add(outDoorUnitPoint)
                            wiring.Vertexes.Add(outDoorUnitPoint2)
                            wiring.Vertexes.Add(selfDevPoint)
                            wiring.Vertexes.Add(selfDevPoint2)

                            ' The midpoint of the final vertical segment gets the three-wire mark.
                            ' For example, with a unit height of 100 and j=0, the segment spans
                            ' pin Y + 260 to pin Y + 50, so the mark sits at pin X + 30, pin Y +
                            ' 155.
                            Dim mipoint As SdoPoint = New SdoPoint(selfDevPoint.X + (selfDevPoint2.X - selfDevPoint.X) * 0.5, selfDevPoint.Y + (selfDevPoint2.Y - selfDevPoint.Y) * 0.5)
                            Dim wireTypeKey As WireTypeKeys = WireTypeKeys.三本
                            AddMarkForPowerSupplyWiring(wiring.OwnerCollection.Page, mipoint, wireTypeKey, layerName, True)
                            wiring.Refresh()
                        End If
                    Next
                Next
            Next
        End If


    End Sub


    ''' <summary>
    ''' グループのリスト情報、リストの内の最後の室内ユニット
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="groupName"></param>
    ''' <param name="sysShapeDic"></param>
    ''' <remarks></remarks>
    Private Sub GetGroupList(ByVal item As ISystemObject, ByVal groupName As String, _
                            ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), _
                            ByRef groupList As Dictionary(Of String, List(Of SdoShape)), ByRef groupLastList As Dictionary(Of String, SdoShape), _
                            ByRef groupFirstOtherTSList As Dictionary(Of String, SdoShape), ByRef groupEndOtherTSList As Dictionary(Of String, SdoShape))

        ' Items without a link-tree node, without a drawn shape, or with an empty group name are
        ' ignored. The ByRef dictionaries are only added to, so results build up over calls.
        If _cadUnitLinkTree.NodeDic.ContainsKey(item) Then
            Dim node As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
            If sysShapeDic.ContainsKey(node) AndAlso groupName.Length > 0 Then
                ' The first time a group name is seen, it gets an empty shape list and a Nothing
                ' placeholder in groupLastList. This method never sets that placeholder to a
                ' shape.
                If groupList.ContainsKey(groupName) = False Then
                    groupList.Add(groupName, New List(Of SdoShape))
                    groupLastList.Add(groupName, Nothing)
                End If
                groupList(groupName).Add(sysShapeDic(node))

                '同じ室内ユニットグループキーのがないか？
                If _systemItem.Document.GroupNumberManager.IsControlWiringGroupKeyUsedOtherTubingSystem(groupName) Then
                    ' The first/end dictionaries are touched only for group keys that are also
                    ' used by another tubing system.
                    Dim w_shp As SdoShape = sysShapeDic(node)
                    If groupFirstOtherTSList.ContainsKey(groupName) = False Then groupFirstOtherTSList.Add(groupName, Nothing)
                    If groupEndOtherTSList.ContainsKey(groupName) = False Then groupEndOtherTSList.Add(groupName, Nothing)
                    ' When this system is not the first one in the group, the shape with the
                    ' largest pin Y is kept, with ties going to the smaller X. For example,
                    ' holding (100,200) and seeing (50,200) replaces it with (50,200).
                    If _systemItem.Document.GroupNumberManager.IsFirstGroupingTubingSystem(groupName, _systemItem) = False Then
                        If (groupFirstOtherTSList.Item(groupName) Is Nothing) Then
                            groupFirstOtherTSList.Item(groupName) = w_shp
                        ElseIf (groupFirstOtherTSList.Item(groupName).Pin.Y < w_shp.Pin.Y) Then
                            groupFirstOtherTSList.Item(groupName) = w_shp
                        ElseIf groupFirstOtherTSList.Item(groupName).Pin.Y = w_shp.Pin.Y Then
                            If (groupFirstOtherTSList.Item(groupName).Pin.X > w_shp.Pin.X) Then
                                groupFirstOtherTSList.Item(groupName) = w_shp
                            End If
                        End If
                    End If
                    ' When this system is not the last one in the group, the mirror rule applies:
                    ' the smallest pin Y wins, with ties going to the larger X.
                    If _systemItem.Document.GroupNumberManager.IsLastGroupingTubingSystem(groupName, _systemItem) = False Then
                        If (groupEndOtherTSList.Item(groupName) Is Nothing) Then
                            groupEndOtherTSList.Item(groupName) = w_shp
                        ElseIf (groupEndOtherTSList.Item(groupName).Pin.Y > w_shp.Pin.Y) Then
                            groupEndOtherTSList.Item(groupName) = w_shp
                        ElseIf (groupEndOtherTSList.Item(groupName).Pin.Y = w_shp.Pin.Y) Then
                            If (groupEndOtherTSList.Item(groupName).Pin.X < w_shp.Pin.X) Then
                                groupEndOtherTSList.Item(groupName) = w_shp
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The result is simply the ViewWiring setting.
    ''' </summary>
    Private Function IsOutputTermDesc() As Boolean
        If Not ViewWiring Then Return False
        Return True
    End Function

    ''' <summary>均油管本体の追加</summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="sys"></param>
    ''' <remarks></remarks>
    Private Sub AddBalancePipe(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal sys As TubingSystem, Optional ByVal systemGroupkey As Integer = 0)

        Dim outDoorList As Dictionary(Of SdoPage, List(Of SdoShape))
        ' Only index 0 of these two-element arrays is used.
        Dim outDoorFirst(1) As SdoPoint
        Dim outDoorSecond(1) As SdoPoint

        '最も右にある矢印ライン
        Dim maxLineX As Decimal = Decimal.MinValue
        Dim minLineX As Decimal = Decimal.MaxValue
        Dim underLineY As Decimal = 0

        ' The outdoor units are always filtered by the group key, including the default of 0.
        outDoorList = GetOutDoorUnits(sys.OutdoorUnits.GetSystemGroupOutdoorUnits(systemGroupkey), sysShapeDic)
        Dim maxLines As SdoLineShape = Nothing
        For Each page As SdoPage In outDoorList.Keys
            Dim vLine As SdoLineShape
            ' The extremes are reset for each page, so every page gets its own horizontal line and
            ' size label.
            maxLineX = Decimal.MinValue
            minLineX = Decimal.MaxValue
            underLineY = 0
            maxLines = Nothing
            For i As Integer = 0 To outDoorList(page).Count - 1
                Dim outDoorItem As SdoShape = outDoorList(page)(i)
                ' Each outdoor shape gets a stub 13 units long, starting 30 left of its pin at its
                ' half-height edge.
                outDoorFirst(0) = New SdoPoint(outDoorItem.Pin.X - 30, outDoorItem.Pin.Y - outDoorItem.Height / 2)
                outDoorSecond(0) = New SdoPoint(outDoorItem.Pin.X - 30, outDoorItem.Pin.Y - outDoorItem.Height / 2 - 13)
                vLine = page.Shapes.AddLine(outDoorFirst(0), outDoorSecond(0))

                InitializeShape(vLine, BalancePipeLayerName)
                vLine.Refresh()

                ' The rightmost stub sets the horizontal line's Y and later anchors the leader
                ' line, and the leftmost stub sets the line's left end.
                If maxLineX < outDoorSecond(0).X Then
                    maxLineX = outDoorSecond(0).X
                    underLineY = outDoorSecond(0).Y
                    maxLines = vLine
                End If

                If minLineX > outDoorSecond(0).X Then
                    minLineX = outDoorSecond(0).X
                End If
            Next
            ' The horizontal line runs from the leftmost to the rightmost stub end, at the
            ' rightmost stub's Y. With a single outdoor unit it has zero length.
            Dim underLine As SdoLineShape = page.Shapes.AddLine(New SdoPoint(CDbl(minLineX), CDbl(underLineY)), New SdoPoint(CDbl(maxLineX), CDbl(underLineY)))

            InitializeShape(underLine, BalancePipeLayerName)
            underLine.Refresh()

            ' The size text and leader line are drawn only for a positive balance-pipe size.
            Dim tPipeSize As Decimal = sys.BalancePipeSize
            If tPipeSize > 0 Then

                Dim sizeTxt As String = FixedDatas.GetPipeDiameterText(sys.Document, tPipeSize, False)
                Dim tPipeSizeText As SdoTextShape = page.Shapes.AddText(0, 0, sizeTxt)
                InitializeShape(tPipeSizeText, BalancePipeLayerName)
                ' The text is pinned at its right-bottom corner and refreshed after the font is
                ' set. Width is read only after that.
                tPipeSizeText.PinType = SdoShapePinTypes.RightBottom
                tPipeSizeText.TextFontName = _textFontName
                tPipeSizeText.TextFontHeight = 15
                tPipeSizeText.Refresh()
                '水平管の長さとテキストの長さを足した分右に移動する
                tPipeSizeText.Pin = New SdoPoint(CDbl(maxLineX) + tPipeSizeText.Width + 50, CDbl(underLineY))
                ' The pin was moved to maxLineX + Width + 50 on the horizontal line's Y, which
                ' keeps the text clear of the rightmost stub.
                tPipeSizeText.Refresh()

                ' The leader line starts at an end of the rightmost stub and goes to the text pin
                ' shifted left by half the text width.
                Dim leaderLine As SdoLineShape = page.Shapes.AddLine _
                        (New SdoPoint(maxLines.Pin.X, maxLines.Pin.Y + maxLines.Height / 2), _
                         New SdoPoint(tPipeSizeText.Pin.X - (tPipeSizeText.Width / 2), tPipeSizeText.Pin.Y))
                InitializeShape(leaderLine, BalancePipeLayerName)
                leaderLine.Refresh()

            End If
        Next

    End Sub

    ''' <summary>コントローラーを表示</summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="sys"></param>
    ''' <param name="mainItem"></param>
    ''' <remarks></remarks>
    Private Sub AddController(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal sys As TubingSystem, ByVal mainItem As CadUnitLinkTree.CadNode, ByVal bc As BlockCollection)
        ' The link names are always drawn on the first export page.
        Dim Page1 As SdoPage = _sdoPageList(0)

        ' No link data means nothing is drawn for this system.
        Dim dic As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType)) = CentralControl.GetCADTCCLinkData(sys.Key, True)
        If Not dic.Count = 0 Then
            '中継線本数
            Dim ControlWiringCount As Integer = 0
            '室内ユニット間の中継線
            Dim spacer As Boolean = False

            'ｾﾝﾄﾗl Ａ－Ｂ(CloudUSB-MaxC)
            Dim parentMostCCAndParentMostCCUnit As CentralControllerImage = CentralControl.SearchParentMost(sys.Key, False)
            Dim parentMostBCAndParentMostBCUnit As CentralControllerImage = CentralControl.SearchParentMost(sys.Key, True)
            ' After the If below, this flag always equals "a BC parent exists". Both branches set
            ' it to True whenever parentMostBCAndParentMostBCUnit is not Nothing.
            Dim parentMostBOTCToExtenderB As Boolean = parentMostCCAndParentMostCCUnit Is Nothing AndAlso Not parentMostBCAndParentMostBCUnit Is Nothing


            ' The first system in the link data gets spacer True, unless it has only a BC parent.
            ' The wiring count works out to 0 when this system is first with no BC parent, 1 when
            ' it is not first with no BC parent, and 2 whenever a BC parent exists.
            If sys.Key = dic.First.Key AndAlso parentMostBOTCToExtenderB = False Then
                If parentMostBOTCToExtenderB = False AndAlso Not parentMostBCAndParentMostBCUnit Is Nothing Then
                    parentMostBOTCToExtenderB = True
                End If
                spacer = True
                '   室内ユニット間

                If parentMostBOTCToExtenderB = False Then
                    ControlWiringCount = 0
                Else
                    ControlWiringCount = 2
                End If
                Me.AddControllerWiring(sysShapeDic, sys, mainItem, sys.IsLC, bc, spacer, parentMostBOTCToExtenderB, False, Nothing)

            Else
                If parentMostBOTCToExtenderB = False AndAlso Not parentMostBCAndParentMostBCUnit Is Nothing Then
                    parentMostBOTCToExtenderB = True
                End If
                spacer = False

                If parentMostBOTCToExtenderB = False Then
                    ControlWiringCount = 1
                Else
                    ControlWiringCount = 2
                End If
                Me.AddControllerWiring(sysShapeDic, sys, mainItem, sys.IsLC, bc, spacer, parentMostBOTCToExtenderB, False, Nothing)
            End If


            ' This builds the display names of linked items, skipping this system itself, items
            ' outside the owner collection, and units on hidden tabs.
            Dim list As New List(Of String)
            Dim vs As TubingSystem = sys.OwnerCollection.ItemOfText("Ventilators")
            Dim es As TubingSystem = sys.OwnerCollection.ItemOfText("ERV")

            For Each pare As KeyValuePair(Of Integer, CentralControl.CADTCCLinkType) In dic
                Select Case pare.Value
                    Case Is = CentralControl.CADTCCLinkType.TubingSystem
                        If sys.OwnerCollection.Contains(pare.Key) Then
                            If sys.Key <> pare.Key Then
                                list.Add(sys.OwnerCollection.Item(pare.Key).Text)
                            End If
                        End If
                    Case Is = CentralControl.CADTCCLinkType.Ventilator
                        If Not vs Is Nothing Then
                            If vs.TabPage.TabVisible Then
                                ' A ventilator is listed by its unit name, or by its master model
                                ' name when the unit name is empty.
                                If vs.Ventilators.Contains(pare.Key) Then
                                    '全熱交ユニットの場合
                                    If vs.Ventilators(pare.Key).UnitName.Length > 0 Then
                                        list.Add(vs.Ventilators(pare.Key).UnitName)
                                    Else
                                        list.Add(vs.Ventilators(pare.Key).Master.ModelName)
                                    End If
                                End If
                            End If
                        End If
                    Case Is = CentralControl.CADTCCLinkType.ERVKit
                        If Not es Is Nothing Then
                            If es.TabPage.TabVisible Then
                                If es.ERVKits.Contains(pare.Key) Then
                                    '全熱交ユニットの場合
                                    list.Add(es.ERVKits(pare.Key).UnitName)

                                End If
                            End If
                        End If

                End Select
            Next
            ' The link data is still drawn with an empty name list when a BC parent exists.
            If list.Count > 0 OrElse parentMostBOTCToExtenderB Then
                Me.SetTCCLinkData(Page1, sysShapeDic,
                                  mainItem.SystemObject, list, Me.IsLC, bc, ControlWiringCount, spacer)
            End If

        End If

    End Sub

    ''' <summary>
    ''' 接続するCentralControllerを返す
    ''' </summary>
    ''' <param name="mainItem"></param>
    ''' <returns></returns>
    Private Function GetConnectController(ByVal mainItem As CadUnitLinkTree.CadNode) As CentralControllerImage
        Dim centralImage As CentralControllerImage = Nothing

        ' The lookup goes by node type: first the search with False, then a fallback with True.
        ' DirectCast requires SystemObject to match the type checked.
        If mainItem.ObjectType = ObjectTypeKeys.室外機 Then
            Dim outDoor As OutdoorUnit = DirectCast(mainItem.SystemObject, OutdoorUnit)

            '2.室外機を基点としてCCLVの検索 
            centralImage = CentralControl.SearchParentMost(outDoor.TubingSystem.Key)

            '3.BC に接続のリンクがある場合は、それを辿る
            If centralImage Is Nothing Then
                centralImage = CentralControl.SearchParentMost(outDoor.TubingSystem.Key, True)
            End If
        ElseIf mainItem.ObjectType = ObjectTypeKeys.全熱交換ユニット Then
            Dim ven As Ventilator = DirectCast(mainItem.SystemObject, Ventilator)

            centralImage = CentralControl.SearchParentMostVentilator(ven.Key, False)
            If centralImage Is Nothing Then
                centralImage = CentralControl.SearchParentMostVentilator(ven.Key, True)
            End If
        ElseIf mainItem.ObjectType = ObjectTypeKeys.ERVKit Then
            Dim erv As ERVKit = DirectCast(mainItem.SystemObject, ERVKit)
            centralImage = CentralControl.SearchParentMostERVKit(erv.Key, False)
            If centralImage Is Nothing Then
                centralImage = CentralControl.SearchParentMostERVKit(erv.Key, True)
            End If
        End If

        ' Any other node type, or a search that finds no parent, returns Nothing.
        Return centralImage
    End Function

#End Region

End Class
