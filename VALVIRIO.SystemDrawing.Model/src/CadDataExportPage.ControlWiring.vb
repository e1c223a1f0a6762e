' Draws the control wiring for one tubing system onto pages whose unit shapes are already placed.
' The drawing has two phases. First, short lead lines are dropped from outdoor units and from the
' indoor-unit, leak-detector and LDI shapes in UnitList. Each lead end is recorded by page,
' rounded Y and X in sysNewShapeStartY. A final pass then joins those ends into rows, return lines
' and risers, and adds row labels, wire-count marks and numbered circles. In between, links are
' drawn between members of the same group name, and extra wires run from flow selectors and
' shut-off valves to one chosen indoor unit each. The LDI shapes in optLdifShapes are moved before
' being appended to UnitList, so their drops start from the new positions.
Option Strict On

Imports Belnedex.DrawingObjects
Imports VALVIRIO.DrawingObjects.Model.BaseSymbolUtility
Imports VALVIRIO.SystemDrawing.Model.CadDataExportPage
Imports VALVIRIO.SystemDrawing.Model.CadUnitLinkTree
Imports CulLib

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' sysShapeDic maps each CadNode to the shape already placed for it, and a unit with no entry
    ''' gets no wire. systemGroupKey defaults to Nothing, which for an Integer is 0, so outdoor-unit
    ''' leads are drawn unless a positive key is passed.
    ''' </summary>
    Private Sub AddControlWiring(sysShapeDic As Dictionary(Of CadNode, SdoShape),
                                 sys As TubingSystem, Optional systemGroupKey As Integer = Nothing)

        ' vx is the gap between an outdoor unit's edge and its lead end. vStartX is where each
        ' row's lead-in starts and where the left risers run. NewUnitStartX replaces vStartX for
        ' the last row on pages after the first. vNewUnitUpperStartY is the length of each
        ' indoor-unit drop.
        Dim vx As Double = 30
        Dim vStartX As Double = ConstructionParam.ControlWiringStartX
        Dim NewUnitStartX As Double = 146
        Dim vNewUnitUpperStartY As Double = 60
        ' vtArrow is subtracted from the Y of a row whose drops all come from LDI shapes to place
        ' that row's return line. vNewLineOffset is how far past the row's largest X such a row
        ' may be extended instead of running to ControlWiringRightStartX.
        Dim vtArrow As Double = 200
        Dim vNewLineOffset As Double = 100

        ' Systems flagged IsLC or IsRAC draw on the power-source layer and all others on the
        ' control-wiring layer. The final pass compares layerName against both names to choose
        ' which labels and marks a row gets.
        Dim layerName As String = ControlWiringLayerName

        If sys.IsLC Then
            layerName = PowerSourceLayerName
        ElseIf sys.IsRAC Then
            layerName = PowerSourceLayerName
        End If


        Dim vpt As SdoPoint = New SdoPoint
        Dim vlne As SdoPolylineShape = Nothing
        Dim vlne2 As SdoPolylineShape = Nothing
        Dim outDoorUnitCnt As Integer = 0

        'Nodeの座標と、その配下の制御配線をディクショナリーで管理する
        Dim sysNewShapeStartY As Dictionary(Of SdoPage, SortedList(Of Integer, SortedSet(Of Double))) =
            New Dictionary(Of SdoPage, SortedList(Of Integer, SortedSet(Of Double)))

        ' outDoorUnitList maps each page to its outdoor-unit shapes. sysNewShapeStartY, declared
        ' above, holds each page's rows keyed by rounded Y, each with the sorted X of every lead
        ' end on that row. The final pass walks rows in ascending Y and the X values in ascending
        ' order.
        Dim outDoorUnitList As Dictionary(Of SdoPage, List(Of SdoShape)) = New Dictionary(Of SdoPage, List(Of SdoShape))

        Dim outDoorUnitGvlCount As Integer = 0
        '上位系統だけの室外機も描画対象にする。
        If systemGroupKey <= 0 Then
            ' With any key of 0 or less, the outdoor units are fetched here. With a positive key
            ' outDoorUnitList stays empty, so no outdoor leads are drawn and no rows are seeded
            ' from them.
            outDoorUnitList = GetOutDoorUnits(sys.OutdoorUnits, sysShapeDic)
        End If

        ' When outDoorUnitGvlCount is positive, the lead gap, both lead-in start X values and the
        ' indoor drop length are all widened by twice _intervals per count. The drop length also
        ' gets 24 more.
        If outDoorUnitGvlCount > 0 Then
            vx += outDoorUnitGvlCount * _intervals * 2
            vStartX += outDoorUnitGvlCount * _intervals * 2
            NewUnitStartX += outDoorUnitGvlCount * _intervals * 2
            vNewUnitUpperStartY += outDoorUnitGvlCount * _intervals * 2 + 24
        End If

        Dim pageIdx As Integer = 0
        For Each sdopg In outDoorUnitList.Keys
            ' Each outdoor shape on a page gets one lead, and every shape but the last on its page
            ' gets a second lead. Adjacent units therefore leave two ends on the same row, which
            ' the final pass joins pairwise.
            For i As Integer = 0 To outDoorUnitList(sdopg).Count - 1
                Dim outDoorUnitShape As SdoShape = outDoorUnitList(sdopg)(i)
                vlne = sdopg.Shapes.AddPolyline(-1)
                InitializeShape(vlne, layerName)

                vlne.Vertexes.Add(New SdoPoint(outDoorUnitShape.Pin.X, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2)))
                ' The lead ends 14 left of the pin, and the size term lines up units of different
                ' heights. Example: Pin (500, 1000), Height 40, _outDoorUnitSize.Height 60, vx 30
                ' gives a start of (500, 980) and an end of (486, 980 − 30 − 10 = 940). A 60-high
                ' unit at the same Pin also ends at Y 940.
                vpt = New SdoPoint(outDoorUnitShape.Pin.X - 14, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2) - vx - (_outDoorUnitSize.Height - outDoorUnitShape.Height) / 2)
                vlne.Vertexes.Add(vpt)
                vlne.Refresh()

                ' Rows are keyed by the Y rounded to an integer, so ends that differ only by
                ' fractions share a row. The unrounded X goes into a SortedSet, where adding an X
                ' already present has no effect.
                If sysNewShapeStartY.ContainsKey(sdopg) = False Then
                    sysNewShapeStartY.Add(sdopg, New SortedList(Of Integer, SortedSet(Of Double)))
                End If

                If sysNewShapeStartY(sdopg).ContainsKey(CType(ConvertValue.Round(vpt.Y, 0), Integer)) = False Then
                    sysNewShapeStartY(sdopg).Add(CType(ConvertValue.Round(vpt.Y, 0), Integer), New SortedSet(Of Double))
                End If

                sysNewShapeStartY(sdopg)(CType(ConvertValue.Round(vpt.Y, 0), Integer)).Add(vpt.X)

                If i <> outDoorUnitList(sdopg).Count - 1 Then
                    vlne2 = sdopg.Shapes.AddPolyline(-1)
                    InitializeShape(vlne2, layerName)
                    ' The first unit's second lead starts 12 right of its pin and ends 26 right;
                    ' later units start at the pin and end 14 right. Continuing the example with i
                    ' = 0, the lead runs from (512, 980) to (526, 940), so row 940 now holds X 486
                    ' and 526.
                    If i = 0 Then
                        vlne2.Vertexes.Add(New SdoPoint(outDoorUnitShape.Pin.X + 12, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2)))
                        vpt = New SdoPoint(outDoorUnitShape.Pin.X + 12 + 14, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2) - vx - (_outDoorUnitSize.Height - outDoorUnitShape.Height) / 2)
                    Else
                        vlne2.Vertexes.Add(New SdoPoint(outDoorUnitShape.Pin.X, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2)))
                        vpt = New SdoPoint(outDoorUnitShape.Pin.X + 14, outDoorUnitShape.Pin.Y - (outDoorUnitShape.Height / 2) - vx - (_outDoorUnitSize.Height - outDoorUnitShape.Height) / 2)
                    End If
                    vlne2.Vertexes.Add(vpt)
                    vlne2.Refresh()

                    If sysNewShapeStartY.ContainsKey(sdopg) = False Then
                        sysNewShapeStartY.Add(sdopg, New SortedList(Of Integer, SortedSet(Of Double)))
                    End If

                    If sysNewShapeStartY(sdopg).ContainsKey(CType(ConvertValue.Round(vpt.Y, 0), Integer)) = False Then
                        sysNewShapeStartY(sdopg).Add(CType(ConvertValue.Round(vpt.Y, 0), Integer), New SortedSet(Of Double))
                    End If

                    sysNewShapeStartY(sdopg)(CType(ConvertValue.Round(vpt.Y, 0), Integer)).Add(vpt.X)

                End If
            Next
            pageIdx += 1
        Next

        ' GroupUnitList holds, per page, the shapes visited by the group-name pass.
        ' GroupNameShapeList lists the member shapes of each group name. The Top, Middle and
        ' Bottom maps hold one shape per group, filled by GetGroupList. UnitList holds the shapes
        ' that receive drop lines later.
        Dim GroupUnitList As Dictionary(Of SdoPage, List(Of SdoShape)) = New Dictionary(Of SdoPage, List(Of SdoShape))
        Dim GroupNameShapeList As Dictionary(Of String, List(Of SdoShape)) = New Dictionary(Of String, List(Of SdoShape))

        Dim GroupNameTopShape As Dictionary(Of String, SdoShape) = New Dictionary(Of String, SdoShape)
        Dim GroupNameMiddleShape As Dictionary(Of String, SdoShape) = New Dictionary(Of String, SdoShape)
        Dim GroupNameBottomShape As Dictionary(Of String, SdoShape) = New Dictionary(Of String, SdoShape)

        Dim UnitList As Dictionary(Of SdoPage, List(Of SdoShape)) = New Dictionary(Of SdoPage, List(Of SdoShape))

        ' sys.Text picks the source collection. A "Ventilators" or "ERV" system uses only its own
        ' units. Any other system uses its indoor units plus the ventilators and ERV kits of
        ' sibling systems found through OwnerCollection.ItemOfText, so group links span those
        ' systems. UnitList is filled only in that last branch, apart from the LDI shapes appended
        ' further down.
        If sys.Text = "Ventilators" Then

            GetGroupUnitList(GroupUnitList, sys.Ventilators, sysShapeDic)

            For Each vent As Ventilator In sys.Ventilators
                GetGroupList(vent, vent.GroupName, sysShapeDic, GroupNameShapeList,
                             GroupNameTopShape, GroupNameMiddleShape, GroupNameBottomShape)
            Next
        ElseIf sys.Text = "ERV" Then

            GetGroupUnitList(GroupUnitList, sys.ERVKits, sysShapeDic)

            For Each vent As ERVKit In sys.ERVKits
                GetGroupList(vent, vent.GroupName, sysShapeDic, GroupNameShapeList,
                             GroupNameTopShape, GroupNameMiddleShape, GroupNameBottomShape)
            Next
        Else
            GetGroupUnitList(GroupUnitList, sys.IndoorUnits, sysShapeDic)

            For Each iu As IndoorUnit In sys.IndoorUnits
                GetGroupList(iu, iu.GroupName, sysShapeDic, GroupNameShapeList,
                             GroupNameTopShape, GroupNameMiddleShape, GroupNameBottomShape)
            Next

            If Not sys.OwnerCollection.ItemOfText("Ventilators") Is Nothing Then
                GetGroupUnitList(GroupUnitList, sys.OwnerCollection.ItemOfText("Ventilators").Ventilators, sysShapeDic)

                For Each vent As Ventilator In sys.OwnerCollection.ItemOfText("Ventilators").Ventilators
                    GetGroupList(vent, vent.GroupName, sysShapeDic, GroupNameShapeList,
                                 GroupNameTopShape, GroupNameMiddleShape, GroupNameBottomShape)
                Next
            End If

            If Not sys.OwnerCollection.ItemOfText("ERV") Is Nothing Then
                GetGroupUnitList(GroupUnitList, sys.OwnerCollection.ItemOfText("ERV").ERVKits, sysShapeDic)

                For Each vent As ERVKit In sys.OwnerCollection.ItemOfText("ERV").ERVKits
                    GetGroupList(vent, vent.GroupName, sysShapeDic, GroupNameShapeList,
                                 GroupNameTopShape, GroupNameMiddleShape, GroupNameBottomShape)
                Next
            End If

            ' Both calls fill the same UnitList dictionary, first with indoor units and then with
            ' leak-detector IF shapes.
            GetGroupUnitList(UnitList, sys.IndoorUnits, sysShapeDic)
            GetGroupUnitList(UnitList, sys.LeakDetectorIFs, sysShapeDic)

            ' Pages whose list ended up empty are removed. The loop runs backwards by index
            ' because ElementAt(i) on the dictionary would shift after a removal. Removed pages
            ' must not count toward sPtn or UnitList.Count later, since those decide which page is
            ' treated as last.
            For i As Integer = UnitList.Count - 1 To 0 Step -1
                Dim itm = UnitList.ElementAt(i)
                If itm.Value.Count = 0 Then UnitList.Remove(itm.Key)
            Next

        End If

        ' These map each flow selector to the indoor shape or shapes it is wired to: single
        ' 3-wire, single 2-wire, or dual with one shape per outgoing tube. They are filled only
        ' for a 3-way system division; otherwise they stay empty and the flow-selector branches
        ' below draw nothing.
        Dim FlowSelectorShapeList_Single3Wire As Dictionary(Of FlowSelector, SdoShape) = New Dictionary(Of FlowSelector, SdoShape)
        Dim FlowSelectorShapeList_Single2Wire As Dictionary(Of FlowSelector, SdoShape) = New Dictionary(Of FlowSelector, SdoShape)
        Dim FlowSelectorShapeList_Dual As Dictionary(Of FlowSelector, List(Of SdoShape)) = New Dictionary(Of FlowSelector, List(Of SdoShape))

        If Not sys.SystemDivision Is Nothing AndAlso sys.SystemDivision.Is3way Then

            For Each fs As FlowSelector In sys.FlowSelectors
                ' A master with more than one branch is dual; every other flow selector is handled
                ' as single.
                If fs.Master.BranchCount > 1 Then
                    FlowSelectorShapeList_Dual.Add(fs, New List(Of SdoShape))
                    Dim idx As Integer = 0
                    For idx = 0 To fs.OutItems.Count - 1
                        Dim itm As Object = fs.OutItems(idx)
                        ' For each Tube out item, a single bottom-connected unit is taken
                        ' directly. With several units, only grFree or Header units with a shape
                        ' count; they are keyed by Pin.X, and on equal X the one with the larger
                        ' Pin.Y is kept. The first SortedDictionary entry, the smallest X, wins.
                        ' Example: units at (300, 800), (300, 900) and (200, 700) keep 300→(300,
                        ' 900) and 200→(200, 700), and (200, 700) is chosen.
                        If TypeOf itm Is Tube Then
                            Dim tube As Tube = CType(itm, Tube)
                            Dim iuList As List(Of IndoorUnit) = sys.Connection.GetBottomConnectedIndoorUnits(tube, Nothing)
                            If iuList.Count = 1 Then
                                If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(iuList.First)) = True Then
                                    FlowSelectorShapeList_Dual(fs).Add(sysShapeDic(_cadUnitLinkTree.NodeDic(iuList.First)))
                                End If
                            ElseIf iuList.Count >= 2 Then
                                Dim iuDic As SortedDictionary(Of Double, IndoorUnit) = New SortedDictionary(Of Double, IndoorUnit)
                                For Each iu As IndoorUnit In iuList
                                    Select Case iu.GroupControl
                                        Case GlobalModule.GroupControlStats.grFree, GlobalModule.GroupControlStats.Header
                                            If Not iu.Shape Is Nothing Then
                                                If iuDic.ContainsKey(CType(iu.Shape, SdoShape).Pin.X) = False Then
                                                    iuDic.Add(CType(iu.Shape, SdoShape).Pin.X, iu)
                                                Else
                                                    If CType(iuDic(CType(iu.Shape, SdoShape).Pin.X).Shape, SdoShape).Pin.Y < CType(iu.Shape, SdoShape).Pin.Y Then
                                                        iuDic(CType(iu.Shape, SdoShape).Pin.X) = iu
                                                    End If
                                                End If
                                            End If
                                    End Select
                                Next
                                If iuDic.Count > 0 AndAlso sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(iuDic.First.Value)) = True Then
                                    FlowSelectorShapeList_Dual(fs).Add(sysShapeDic(_cadUnitLinkTree.NodeDic(iuDic.First.Value)))
                                End If
                            End If
                        End If
                    Next
                Else
                    'Single
                    Dim iuList As List(Of IndoorUnit) = sys.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                    ' A single flow selector is recorded only when more than one indoor unit is
                    ' connected below it. The unit with the largest Pin.Y wins, and ties go to the
                    ' smaller Pin.X. Example: (300, 800), (200, 800) and (400, 700) select (200,
                    ' 800).
                    If iuList.Count > 1 Then
                        Dim targetIuObj As IndoorUnit = Nothing

                        targetIuObj = iuList _
                                                .OrderByDescending(Function(item) CType(item.Shape, SdoShape).Pin.Y) _
                                                .ThenBy(Function(item) CType(item.Shape, SdoShape).Pin.X) _
                                                .First()

                        If _cadUnitLinkTree.NodeDic.ContainsKey(targetIuObj) = True Then
                            If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(targetIuObj)) = True Then
                                ' SeriesKey 3 goes to the 3-wire map and keys 4, 1 and 5 go to the
                                ' 2-wire map. A flow selector with any other key gets no wire.
                                If fs.Master.SeriesKey = 3 Then
                                    FlowSelectorShapeList_Single3Wire.Add(fs, sysShapeDic(_cadUnitLinkTree.NodeDic(targetIuObj)))
                                ElseIf fs.Master.SeriesKey = 4 OrElse fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5 Then
                                    FlowSelectorShapeList_Single2Wire.Add(fs, sysShapeDic(_cadUnitLinkTree.NodeDic(targetIuObj)))
                                End If
                            End If
                        End If

                    End If
                End If ' If fs.Master.BranchCount > 1
            Next

        End If '  If Not sys.SystemDivision Is Nothing AndAlso sys.SystemDivision.Is3way

        Dim ShutOffValveShapeList As Dictionary(Of ShutoffValve, SdoShape) = New Dictionary(Of ShutoffValve, SdoShape)

        For Each svObj As ShutoffValve In sys.ShutoffValves
            Dim iuList As List(Of IndoorUnit) = sys.Connection.GetBottomConnectedIndoorUnits(svObj, Nothing)
            'ＯＰＴＲＬＤＩ：LDIセット制御は複数を判定する
            If iuList.Count > 1 Then
                Dim targetIuObj As IndoorUnit = Nothing

                targetIuObj = iuList _
                                        .OrderByDescending(Function(item) CType(item.Shape, SdoShape).Pin.Y) _
                                        .ThenBy(Function(item) CType(item.Shape, SdoShape).Pin.X) _
                                        .First()

                If _cadUnitLinkTree.NodeDic.ContainsKey(targetIuObj) = True Then
                    If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(targetIuObj)) = True Then
                        ShutOffValveShapeList.Add(svObj, sysShapeDic(_cadUnitLinkTree.NodeDic(targetIuObj)))
                    End If
                End If
            End If

        Next

        'ＯＰＴＲＬＤＩ:排水用ＬＤＩ取り回し処理時に上方から下方に回り込む前に、位置XY座標が常に上方にあるラインを計算して全体を下方にシフトする
        For Each sdopg In optLdifShapes.Keys
            ' VerticalAbLineMovePos is the current run's anchor Y, where 0 means no anchor yet.
            ' LastYPos is the Pin.Y of the previously visited shape. Both restart for each page.
            Dim VerticalAbLineMovePos As Double = 0
            Dim LastYPos As Double = 0
            ' Shapes are visited from the largest Pin.Y down. The anchor Y is taken from the first
            ' LDI shape at the start, after any non-LDI shape, or after a drop of 10 or more from
            ' the previous shape, and each following LDI shape in that run is measured against it.
            For Each fssv As SdoShape In optLdifShapes(sdopg).OrderByDescending(Function(x) x.Pin.Y).ToList
                Dim optldi = TryCast(fssv.Tag, FsSvOptLDI)
                If optldi Is Nothing Then
                    VerticalAbLineMovePos = 0
                    LastYPos = fssv.Pin.Y
                    Continue For
                End If

                ' Example: LDI shapes at Y 500, 495 and 480 are visited in that order. 500 sets
                ' the anchor at 500. For 495, 505 is not ≤ 500, so the anchor stays and movesa is
                ' −5. For 480, 490 ≤ 495, so a new anchor of 480 starts with movesa 0.
                If VerticalAbLineMovePos = 0 OrElse (fssv.Pin.Y + 10) <= LastYPos Then
                    VerticalAbLineMovePos = fssv.Pin.Y
                End If

                'Vertical相対移動量
                Dim movesa As Double = fssv.Pin.Y - VerticalAbLineMovePos

                'Verticakライン位置更新
                LastYPos = fssv.Pin.Y

                'Ventilaorsは上方移動済み(上方に接続されている)
                If optldi.IsUpperSide Then
                    ' An upper-side shape off its anchor is snapped to the anchor Y, and its
                    ' OtherShapes move the opposite way by the same amount. In the example, the
                    ' shape at 495 moves to 500 and each of its OtherShapes gains 5 in Y. A shape
                    ' already on the anchor moves nothing.
                    If Not movesa = 0 Then
                        '自身の移動
                        fssv.Pin = New SdoPoint(fssv.Pin.X, VerticalAbLineMovePos)
                        fssv.Refresh()
                        'FSF分を上方、下方両方に移動させる場合に、IUが上方にあるFSF分を下に下げる
                        For Each shp In optldi.OtherShapes
                            shp.Pin = New SdoPoint(shp.Pin.X, shp.Pin.Y - movesa)
                            shp.Refresh()
                        Next
                    End If
                Else
                    '室内機に接続されていないVent,ERV用のLDI配線だけ上方移動
                    If Not optldi.NearIndoorUnit Then
                        ' The anchor Y stored in UvLineY is read later when the drop end is
                        ' computed for an LDI shape that is neither near an indoor unit nor
                        ' upper-side.
                        optldi.UvLineY = VerticalAbLineMovePos
                    End If
                End If

                'このあと制御配線情報に追加するため、上下移動されたフロースライダーを、制御ライン用の
                '追加処理を行いので順番に気を付けること
                If UnitList.ContainsKey(sdopg) = False Then
                    ' A page holding only LDI shapes gets its own UnitList entry here, so it also
                    ' takes part in the drop pass and is counted among the pages in the final
                    ' pass.
                    UnitList(sdopg) = New List(Of SdoShape)
                End If
                Dim ins As Integer = UnitList(sdopg).FindIndex(Function(x) fssv Is x)
                If ins >= 0 Then
                    UnitList(sdopg).Insert(ins, fssv)
                Else
                    UnitList(sdopg).Add(fssv)
                End If

            Next
        Next


        ' sPtn is the page ordinal used by the later passes. tCnt, saCnt and svCnt are running
        ' label numbers for 3-wire flow selectors, 2-wire flow selectors and shut-off valves, kept
        ' across all pages. tHe is added to the Y of group-link labels.
        Dim sPtn As Integer = 0
        Dim vpt0 As SdoPoint = New SdoPoint
        Dim tCnt As Integer = 0
        Dim saCnt As Integer = 0
        Dim tHe As Integer = 6
        Dim svCnt As Integer = 0

        ' The resource text is loaded once and used as the second line of the middle and bottom
        ' group labels.
        Dim ang45 As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0002F0021")

        For Each sdopg In GroupUnitList.Keys

            For i As Integer = 0 To GroupUnitList(sdopg).Count - 1
                Dim iu As SdoShape = GroupUnitList(sdopg)(i)
                Dim isdone As Boolean = False

                Dim orglayerName As String = AbLineLayerName

                ' Every group containing iu is handled. A shape in several groups gets one link
                ' per group, and one extra lead per group in which it is the middle or bottom
                ' shape.
                For Each gn As String In GroupNameShapeList.Keys
                    If GroupNameShapeList(gn).Contains(iu) Then
                        ' When a shape is stored for the group, a link runs from that stored shape
                        ' (FsSv) to iu. iu then becomes the stored shape, so each later member in
                        ' visiting order is linked from the one before it.
                        If Not GroupNameTopShape(gn) Is Nothing Then

                            Dim FsSv As SdoShape = GroupNameTopShape(gn)

                            Dim line0Idx As Integer = 0
                            Dim line2Idx As Integer = 1

                            Dim VlnePin2 As SdoLineShape = Nothing
                            Dim vpt20 As SdoPoint = New SdoPoint(0, 0)
                            Dim text2 As SdoTextShape = Nothing

                            ' The flag is set when iu is on FsSv's page at the same Y and exactly
                            ' XOffset to its right. Example: with FsSv at (1000, 500) and an
                            ' XOffset of 100, iu at (1100, 500) sets it. The FsSv side then gets
                            ' no wavy line and puts its mark at the link's end, and the iu side
                            ' draws two lines with no mark or label.
                            Dim u5u6flag As Boolean = (iu.OwnerCollection.Page Is FsSv.OwnerCollection.Page AndAlso iu.Pin.Y = FsSv.Pin.Y AndAlso iu.Pin.X = FsSv.Pin.X + ConstructionParam.XOffset)

                            ' pinst3 sits 26 right of FsSv's pin on the edge at Pin.Y − Height/2.
                            ' pinst0 is 40 further right at Pin.Y − 60. Example: FsSv (1000, 500)
                            ' with Height 40 gives pinst3 (1026, 480) and pinst0 (1066, 440).
                            Dim pinst3 = New SdoPoint(FsSv.Pin.X + 26, FsSv.Pin.Y - (FsSv.Height / 2))
                            Dim targsp As SdoPage = FsSv.OwnerCollection.Page

                            Dim pinst0X As Double = pinst3.X + 40
                            Dim pinst0Y As Double = FsSv.Pin.Y - 60

                            ' line2Idx is 1, so this block runs for every link. It draws a
                            ' diagonal from pinst3 to pinst0, then a horizontal to pinst3.X +
                            ' XOffset/2, which is 12 less when iu lies beyond FsSv + XOffset.
                            ' Example with an XOffset of 100: the horizontal ends at 1076, and the
                            ' mark and label sit at 1071.
                            If line2Idx <> 0 Then
                                VlnePin2 = targsp.Shapes.AddLine(pinst3.X, pinst3.Y, pinst0X, pinst0Y, -1)
                                InitializeShape(VlnePin2, orglayerName)
                                vpt = New SdoPoint(pinst3.X + ConstructionParam.XOffset / 2, pinst0Y)
                                If iu.Pin.X > FsSv.Pin.X + ConstructionParam.XOffset Then
                                    vpt.X -= 12
                                End If
                                VlnePin2 = targsp.Shapes.AddLine(pinst0X, pinst0Y, vpt.X, vpt.Y, -1)
                                InitializeShape(VlnePin2, orglayerName)
                                vpt20.X = pinst0X + (vpt.X - pinst0X) / 2
                                vpt20.Y = pinst0Y
                                If u5u6flag Then vpt20.X = vpt.X Else AddWavyLine(targsp, New SdoPoint(vpt.X, vpt.Y), True, orglayerName)
                                AddMarkForPowerSupplyWiring(targsp, vpt20, WireTypeKeys.二本, orglayerName, False, 1)
                                vpt20.Y -= 12
                                ' The label is anchored RightMiddle, so it ends at the mark's X.
                                ' Its Y is the mark Y − 12 + tHe; in the example, 440 − 12 + 6 =
                                ' 434.
                                text2 = targsp.Shapes.AddText(vpt20.X, vpt20.Y + tHe, "*" + gn, -1)
                                text2.TextFontName = _textFontName
                                text2.TextFontHeight = 13
                                text2.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.RightMiddle
                                InitializeShape(text2, orglayerName)
                                text2.Refresh()
                            End If

                            If line0Idx <> 0 Then
                                Dim vpt2 As New SdoPoint(pinst3.X - 40, pinst0Y)
                                VlnePin2 = sdopg.Shapes.AddLine(pinst3, vpt2, -1)
                                InitializeShape(VlnePin2, orglayerName)
                                Dim vpt21 As SdoPoint = New SdoPoint(vpt2.X + 26 - ConstructionParam.XOffset / 3, pinst0Y)
                                VlnePin2 = sdopg.Shapes.AddLine(vpt21, vpt2, -1)
                                InitializeShape(VlnePin2, orglayerName)
                                vpt20.X = vpt21.X + (vpt2.X - vpt21.X) / 2
                                vpt20.Y = pinst0Y
                                AddWavyLine(sdopg, vpt21, False, orglayerName)
                                AddMarkForPowerSupplyWiring(sdopg, vpt20, WireTypeKeys.二本, orglayerName, False, 1)
                                vpt20.Y -= 12
                                text2 = sdopg.Shapes.AddText(vpt20.X, vpt20.Y + tHe, "*" + gn, -1)
                                text2.TextFontName = _textFontName
                                text2.TextFontHeight = 13
                                text2.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.RightMiddle
                                InitializeShape(text2, orglayerName)
                                text2.Refresh()
                            End If

                            If Not isdone Then

                                ' On iu's side, a diagonal runs from 26 right of its pin on its
                                ' edge to 40 further left at Pin.Y − 60. The horizontal then
                                ' returns toward the start: by XOffset/2 with the flag set, 12
                                ' further right when iu lies beyond FsSv + XOffset, or by
                                ' XOffset/3 otherwise.
                                Dim vpt20X As Double = iu.Pin.X + 26
                                vpt = New SdoPoint(vpt20X, iu.Pin.Y - (iu.Height / 2))

                                If u5u6flag Then

                                    pinst0Y = iu.Pin.Y - 60

                                    Dim pinst4X As Double = vpt.X - 40

                                    VlnePin2 = sdopg.Shapes.AddLine(vpt.X, vpt.Y, pinst4X, pinst0Y, -1)
                                    InitializeShape(VlnePin2, orglayerName)

                                    vpt = New SdoPoint(vpt.X - ConstructionParam.XOffset / 2, pinst0Y)
                                    If iu.Pin.X > FsSv.Pin.X + ConstructionParam.XOffset Then
                                        vpt.X += 12
                                    End If

                                    VlnePin2 = sdopg.Shapes.AddLine(vpt.X, vpt.Y, pinst4X, pinst0Y, -1)
                                    InitializeShape(VlnePin2, orglayerName)

                                Else

                                    ' Example without the flag: iu (1300, 500) with Height 40 and
                                    ' an XOffset of 90 gives a diagonal from (1326, 480) to (1286,
                                    ' 440). The horizontal runs to (1296, 440), with the wavy line
                                    ' at 1296 and the mark and label at 1291.
                                    pinst0Y = iu.Pin.Y - 60

                                    Dim pinst4X As Double = vpt.X - 40

                                    VlnePin2 = sdopg.Shapes.AddLine(vpt.X, vpt.Y, pinst4X, pinst0Y, -1)
                                    InitializeShape(VlnePin2, orglayerName)

                                    vpt = New SdoPoint(vpt.X - ConstructionParam.XOffset / 3, pinst0Y)
                                    VlnePin2 = sdopg.Shapes.AddLine(vpt.X, vpt.Y, pinst4X, pinst0Y, -1)
                                    InitializeShape(VlnePin2, orglayerName)
                                    vpt20.X = vpt.X + (pinst4X - vpt.X) / 2
                                    vpt20.Y = vpt.Y
                                    AddWavyLine(sdopg, New SdoPoint(vpt.X, vpt.Y), False, orglayerName)
                                    AddMarkForPowerSupplyWiring(sdopg, vpt20, WireTypeKeys.二本, orglayerName, False, 1)

                                    vpt20.Y -= 12 'てきとう
                                    text2 = sdopg.Shapes.AddText(vpt20.X, vpt20.Y + tHe, "*" + gn, -1)
                                    text2.TextFontName = _textFontName
                                    text2.TextFontHeight = 13
                                    text2.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.RightMiddle
                                    InitializeShape(text2, orglayerName)
                                    text2.Refresh()

                                End If

                            End If

                        End If
                        GroupNameTopShape(gn) = iu
                    End If

                    If GroupNameMiddleShape.ContainsKey(gn) AndAlso GroupNameMiddleShape(gn) Is iu Then

                        Dim VlnePin2 As SdoLineShape = Nothing
                        Dim vpt20 As New SdoPoint(0, 0)
                        Dim text2 As SdoTextShape = Nothing


                        Dim pinst0Y As Double = iu.Pin.Y - 60

                        vpt0 = New SdoPoint(iu.Pin.X + 26, iu.Pin.Y - (iu.Height / 2))
                        vpt = New SdoPoint(vpt0.X - 40, pinst0Y)
                        VlnePin2 = iu.OwnerCollection.Page.Shapes.AddLine(vpt0, vpt, -1)
                        InitializeShape(VlnePin2, orglayerName)

                        Dim vpt21 As New SdoPoint(vpt0.X - ConstructionParam.XOffset / 3, pinst0Y)
                        VlnePin2 = iu.OwnerCollection.Page.Shapes.AddLine(vpt, vpt21, -1)
                        InitializeShape(VlnePin2, orglayerName)

                        vpt20.X = (vpt.X + vpt21.X) / 2
                        vpt20.Y = vpt21.Y

                        AddWavyLine(iu.OwnerCollection.Page, New SdoPoint(vpt21.X - 5, vpt21.Y), True, orglayerName)
                        AddMarkForPowerSupplyWiring(iu.OwnerCollection.Page, vpt20, WireTypeKeys.二本, orglayerName, False, 1)

                        vpt20.X = Math.Min(vpt.X, vpt21.X) - 10
                        vpt20.Y -= 12 'てきとう

                        Dim iuObj As IndoorUnit = TryCast(iu.Tag, IndoorUnit)
                        Dim textAlign As SdoShapePinTypes = SdoShapePinTypes.LeftTop
                        Dim strText1 As String = ang45
                        ' For an indoor unit with remote controllers, the text's " sys" is
                        ' replaced by a line break before "sys". The label's X offset is 0 with
                        ' exactly two controllers and 10 otherwise.
                        If Not iuObj Is Nothing Then
                            If iuObj.RemoteControllers.Any Then
                                vpt20.X = Math.Min(vpt.X, vpt21.X) - If(iuObj.RemoteControllers.Count = 2, 0, 10)
                                strText1 = ang45.Replace(" sys", vbCrLf & "sys")
                                textAlign = SdoShapePinTypes.LeftTop
                            End If
                        End If

                        Dim errTxt = "*" + gn + vbCrLf + strText1
                        text2 = iu.OwnerCollection.Page.Shapes.AddText(vpt20.X, vpt20.Y, errTxt, -1)
                        text2.TextFontName = _textFontName
                        text2.TextFontHeight = 13
                        text2.PinType = textAlign
                        InitializeShape(text2, orglayerName)
                        text2.Refresh()

                    End If

                    ' The bottom shape mirrors the middle one to the right. Its diagonal goes 40
                    ' right and its line returns to XOffset/3 right of the start, with the wavy
                    ' line placed at that end. The label starts at the smaller X with no extra
                    ' offset and no remote-controller variant.
                    If GroupNameBottomShape.ContainsKey(gn) AndAlso GroupNameBottomShape(gn) Is iu Then

                        Dim VlnePin2 As SdoLineShape = Nothing
                        Dim vpt20 As New SdoPoint(0, 0)
                        Dim text2 As SdoTextShape = Nothing

                        Dim pinst0Y As Double = iu.Pin.Y - 60

                        vpt0 = New SdoPoint(iu.Pin.X + 26, iu.Pin.Y - (iu.Height / 2))

                        vpt = New SdoPoint(vpt0.X + 40, pinst0Y)
                        VlnePin2 = iu.OwnerCollection.Page.Shapes.AddLine(vpt0, vpt, -1)
                        InitializeShape(VlnePin2, orglayerName)

                        Dim vpt21 As New SdoPoint(vpt0.X + ConstructionParam.XOffset / 3, pinst0Y)

                        VlnePin2 = iu.OwnerCollection.Page.Shapes.AddLine(vpt, vpt21, -1)
                        InitializeShape(VlnePin2, orglayerName)

                        vpt20.X = (vpt.X + vpt21.X) / 2
                        vpt20.Y = vpt21.Y

                        AddWavyLine(iu.OwnerCollection.Page, vpt21, True, orglayerName)
                        AddMarkForPowerSupplyWiring(iu.OwnerCollection.Page, vpt20, WireTypeKeys.二本, orglayerName, False, 1)

                        vpt20.X = Math.Min(vpt.X, vpt21.X)
                        vpt20.Y -= 12 'てきとう
                        text2 = iu.OwnerCollection.Page.Shapes.AddText(vpt20.X, vpt20.Y, "*" + gn + vbCrLf + ang45, -1)
                        text2.TextFontName = _textFontName
                        text2.TextFontHeight = 13
                        text2.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
                        InitializeShape(text2, orglayerName)
                        text2.Refresh()

                    End If

                Next

                'Single3wire
                If FlowSelectorShapeList_Single3Wire.ContainsValue(iu) Then

                    Dim fsLayerName As String = SingleFS3WireLayerName

                    For Each fs As FlowSelector In FlowSelectorShapeList_Single3Wire.Keys
                        If FlowSelectorShapeList_Single3Wire(fs) Is iu Then

                            Dim Vline As SdoShape = Nothing
                            Dim VlabelA As SdoShape = Nothing

                            Dim pointList As List(Of SdoPoint) = New List(Of SdoPoint)

                            Dim FSSVStringName As String = ""

                            ' On the flow selector's side, two wires leave at X − 5 and X + 5.
                            ' They run to Pin.Y + Height/2 + 40 and + 25, then across to X + 30,
                            ' marked 五本 and 三本 respectively. Labels are "n-name-1" and "n-name-2"
                            ' with n = tCnt + 1, or "n-1" and "n-2" when the name is empty; for
                            ' example, tCnt 0 and name "A" give "1-A-1" and "1-A-2".
                            If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(fs)) = True Then

                                Dim fsyshape As SdoShape = sysShapeDic(_cadUnitLinkTree.NodeDic(fs))

                                'フロースライダーに出ている配線ライン
                                Vline = fsyshape.OwnerCollection.AddPolyline(-1)

                                pointList = New List(Of SdoPoint)
                                pointList.Add(New SdoPoint(fsyshape.Pin.X - 5, fsyshape.Pin.Y))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X - 5, fsyshape.Pin.Y + fsyshape.Height / 2 + 40))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 30, fsyshape.Pin.Y + fsyshape.Height / 2 + 40))
                                ProcessPointList(fsyshape, Nothing, pointList)

                                Vline.Vertexes.AddRange(pointList)
                                InitializeShape(Vline, fsLayerName)
                                Vline.Refresh()

                                AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.五本, fsLayerName)

                                If fs.Name.Length > 0 Then
                                    FSSVStringName = String.Format("{0}-{1}-1", tCnt + 1, fs.Name)
                                Else
                                    FSSVStringName = String.Format("{0}-1", tCnt + 1)
                                End If

                                VlabelA = DirectCast(AddText(sdopg, FSSVStringName,
                                                  fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 5, pointList(pointList.Count - 1).Y),
                                                  SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                ' After placement the label is shifted right by half its own
                                ' width.
                                VlabelA.Pin = New SdoPoint(VlabelA.Pin.X + VlabelA.Width / 2, VlabelA.Pin.Y)
                                InitializeShape(VlabelA, fsLayerName)

                                'フロースライダーに出ている配線ライン
                                Vline = fsyshape.OwnerCollection.AddPolyline(-1)

                                pointList = New List(Of SdoPoint)
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 5, fsyshape.Pin.Y))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 5, fsyshape.Pin.Y + fsyshape.Height / 2 + 25))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 30, fsyshape.Pin.Y + fsyshape.Height / 2 + 25))
                                ProcessPointList(fsyshape, Nothing, pointList)

                                Vline.Vertexes.AddRange(pointList)
                                InitializeShape(Vline, fsLayerName)
                                Vline.Refresh()

                                AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.三本, fsLayerName)

                                If fs.Name.Length > 0 Then
                                    FSSVStringName = String.Format("{0}-{1}-2", tCnt + 1, fs.Name)
                                Else
                                    FSSVStringName = String.Format("{0}-2", tCnt + 1)
                                End If

                                VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 5, pointList(pointList.Count - 1).Y), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                VlabelA.Pin = New SdoPoint(VlabelA.Pin.X + VlabelA.Width / 2, VlabelA.Pin.Y)
                                InitializeShape(VlabelA, fsLayerName)

                            End If

                            'フロースライダーに出ている配線ライン
                            Vline = sdopg.Shapes.AddPolyline(-1)

                            pointList = New List(Of SdoPoint)
                            pointList.Add(New SdoPoint(iu.Pin.X, iu.Pin.Y))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 20, iu.Pin.Y - 20))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 40, iu.Pin.Y - 20))

                            ProcessPointList(iu, Nothing, pointList)


                            Vline.Vertexes.AddRange(pointList)
                            InitializeShape(Vline, fsLayerName)
                            Vline.Refresh()

                            AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.五本, fsLayerName)

                            If fs.Name.Length > 0 Then
                                FSSVStringName = String.Format("{0}-{1}-1", tCnt + 1, fs.Name)
                            Else
                                FSSVStringName = String.Format("{0}-1", tCnt + 1)
                            End If
                            VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 10, pointList(pointList.Count - 1).Y + 10), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)

                            'フロースライダーに出ている配線ライン
                            Vline = sdopg.Shapes.AddPolyline(-1)

                            pointList = New List(Of SdoPoint)
                            pointList.Add(New SdoPoint(iu.Pin.X, iu.Pin.Y))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 10, iu.Pin.Y - 40))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 40, iu.Pin.Y - 40))

                            ProcessPointList(iu, Nothing, pointList)


                            Vline.Vertexes.AddRange(pointList)
                            InitializeShape(Vline, fsLayerName)
                            Vline.Refresh()

                            AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.三本, fsLayerName)

                            If fs.Name.Length > 0 Then
                                FSSVStringName = String.Format("{0}-{1}-2", tCnt + 1, fs.Name)
                            Else
                                FSSVStringName = String.Format("{0}-2", tCnt + 1)
                            End If
                            VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 10, pointList(pointList.Count - 1).Y + 10), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)

                            ' tCnt advances once per flow selector drawn, not once per wire, so
                            ' both wire pairs of one flow selector share a number.
                            tCnt += 1

                            Exit For
                        End If
                    Next

                ElseIf FlowSelectorShapeList_Single2Wire.ContainsValue(iu) Then

                    ' A 2-wire flow selector gets one wire on its own side, marked 二本 and labelled
                    ' with ABStr. It also gets a numbered label "n-name", or just "n" when the
                    ' name is empty, where n = saCnt + 1.
                    Dim fsLayerName As String = AbLineLayerName

                    For Each fs As FlowSelector In FlowSelectorShapeList_Single2Wire.Keys
                        If FlowSelectorShapeList_Single2Wire(fs) Is iu Then

                            Dim Vline As SdoShape = Nothing
                            Dim VlabelA As SdoShape = Nothing

                            Dim pointList As List(Of SdoPoint) = New List(Of SdoPoint)

                            Dim FSSVStringName As String = ""

                            If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(fs)) = True Then

                                Dim fsyshape As SdoShape = sysShapeDic(_cadUnitLinkTree.NodeDic(fs))

                                'フロースライダーに出ている配線ライン
                                Vline = fsyshape.OwnerCollection.AddPolyline(-1)

                                pointList = New List(Of SdoPoint)
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 5, fsyshape.Pin.Y))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 5, fsyshape.Pin.Y + fsyshape.Height / 2 + 25))
                                pointList.Add(New SdoPoint(fsyshape.Pin.X + 30, fsyshape.Pin.Y + fsyshape.Height / 2 + 25))
                                ProcessPointList(fsyshape, Nothing, pointList)

                                Vline.Vertexes.AddRange(pointList)
                                InitializeShape(Vline, fsLayerName)
                                Vline.Refresh()

                                AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.二本, fsLayerName)

                                VlabelA = DirectCast(AddText(fsyshape.OwnerCollection.Page, ABStr, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 10, pointList(pointList.Count - 1).Y + 15), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)

                                InitializeShape(VlabelA, fsLayerName)

                                If fs.Name.Length > 0 Then
                                    FSSVStringName = String.Format("{0}-{1}", saCnt + 1, fs.Name)
                                Else
                                    FSSVStringName = String.Format("{0}", saCnt + 1)
                                End If
                                VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 5, pointList(pointList.Count - 1).Y), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                VlabelA.Pin = New SdoPoint(VlabelA.Pin.X + VlabelA.Width / 2, VlabelA.Pin.Y)
                                InitializeShape(VlabelA, fsLayerName)

                            End If

                            'フロースライダーに出ている配線ライン
                            Vline = sdopg.Shapes.AddPolyline(-1)

                            pointList = New List(Of SdoPoint)
                            ' The wire from iu leaves 26 right of the pin on its edge, goes to
                            ' Width/2 + 25 left of the pin at Pin.Y − 30, then runs along that X
                            ' to Pin.Y + 10 + Height/2. Example: iu (600, 300), Width 60, Height
                            ' 40 gives (626, 280), (545, 270) and (545, 330). The mark sits at the
                            ' midpoint of the last segment, (545, 300).
                            pointList.Add(New SdoPoint(iu.Pin.X + 26, iu.Pin.Y - (iu.Height / 2)))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y - 30))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y + 10 + iu.Height / 2))

                            ProcessPointList(iu, Nothing, pointList)

                            Vline.Vertexes.AddRange(pointList)
                            InitializeShape(Vline, fsLayerName)
                            Vline.Refresh()

                            Dim sump As SdoPoint = New SdoPoint((pointList(pointList.Count - 1).X + pointList(pointList.Count - 2).X) / 2, (pointList(pointList.Count - 1).Y + pointList(pointList.Count - 2).Y) / 2)
                            AddMarkForPowerSupplyWiring(sdopg, sump, WireTypeKeys.二本, fsLayerName, True, 1)

                            VlabelA = DirectCast(AddText(sdopg, ABStr, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 20, pointList(pointList.Count - 1).Y - 5), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)

                            If fs.Name.Length > 0 Then
                                FSSVStringName = String.Format("{0}-{1}", saCnt + 1, fs.Name)
                            Else
                                FSSVStringName = String.Format("{0}", saCnt + 1)
                            End If
                            VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X, pointList(pointList.Count - 1).Y + 10), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)

                            saCnt += 1

                            Exit For
                        End If
                    Next

                ElseIf FlowSelectorShapeList_Dual.Count > 0 Then
                    For Each fs As FlowSelector In FlowSelectorShapeList_Dual.Keys
                        If FlowSelectorShapeList_Dual(fs).Contains(iu) Then
                            ' fsIndex is iu's position in this flow selector's list, and it fans
                            ' the wires out so they nest. Example with three shapes: index 0
                            ' leaves at X − 4, drops Height/2 + 25 + 2·_intervals and runs 38
                            ' across. Index 2 leaves at X + 4, drops Height/2 + 25 and runs 30
                            ' across.
                            Dim fsIndex = FlowSelectorShapeList_Dual(fs).IndexOf(iu)
                            Dim Vline As SdoShape = Nothing
                            Dim VlabelA As SdoShape = Nothing

                            Dim pointList As List(Of SdoPoint) = New List(Of SdoPoint)

                            Dim FSSVStringName As String = ""

                            Dim fsLayerName As String = AbLineLayerName

                            If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(fs)) = True Then

                                Dim fsyshape As SdoShape = sysShapeDic(_cadUnitLinkTree.NodeDic(fs))

                                'フロースライダーに出ている配線ライン
                                Vline = fsyshape.OwnerCollection.AddPolyline(-1)

                                pointList = New List(Of SdoPoint)
                                pointList.Add(New SdoPoint(fsyshape.Pin.X - 4 + 4 * fsIndex, fsyshape.Pin.Y))
                                pointList.Add(New SdoPoint(pointList(0).X, fsyshape.Pin.Y + fsyshape.Height / 2 + 25 + _intervals * (FlowSelectorShapeList_Dual(fs).Count - 1 - fsIndex)))
                                pointList.Add(New SdoPoint(pointList(0).X + 30 + 4 * (FlowSelectorShapeList_Dual(fs).Count - 1 - fsIndex), pointList(1).Y))
                                ProcessPointList(fsyshape, Nothing, pointList)

                                Vline.Vertexes.AddRange(pointList)
                                InitializeShape(Vline, fsLayerName)
                                Vline.Refresh()

                                AddMarkForPowerSupplyWiring(fsyshape.OwnerCollection.Page, SdoTools.GetMiddlePoint(pointList(1), pointList(2)), WireTypeKeys.二本, fsLayerName, False, 1)

                                If fs.Name.Length > 0 Then
                                    ' The number is fs.IndexOf + 1 rather than a running counter,
                                    ' followed by fsIndex + 1. For example, IndexOf 0, name "A"
                                    ' and fsIndex 1 give "1-A-2".
                                    FSSVStringName = String.Format("{0}-{1}-{2}", fs.IndexOf + 1, fs.Name, fsIndex + 1)
                                Else
                                    FSSVStringName = String.Format("{0}-{1}", fs.IndexOf + 1, fsIndex + 1)
                                End If

                                VlabelA = DirectCast(AddText(fsyshape.OwnerCollection.Page, FSSVStringName,
                                                  fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 5, pointList(pointList.Count - 1).Y),
                                                  SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                VlabelA.Pin = New SdoPoint(VlabelA.Pin.X + VlabelA.Width / 2, VlabelA.Pin.Y)

                                InitializeShape(VlabelA, fsLayerName)

                            End If

                            'フロースライダーに出ている配線ライン
                            Vline = sdopg.Shapes.AddPolyline(-1)

                            pointList = New List(Of SdoPoint)
                            pointList.Add(New SdoPoint(iu.Pin.X + 26, iu.Pin.Y - (iu.Height / 2)))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y - 30))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y + 10 + iu.Height / 2))

                            ProcessPointList(iu, Nothing, pointList)

                            Vline.Vertexes.AddRange(pointList)
                            InitializeShape(Vline, fsLayerName)
                            Vline.Refresh()

                            Dim sump As SdoPoint = New SdoPoint((pointList(pointList.Count - 1).X + pointList(pointList.Count - 2).X) / 2, (pointList(pointList.Count - 1).Y + pointList(pointList.Count - 2).Y) / 2)

                            AddMarkForPowerSupplyWiring(sdopg, sump, WireTypeKeys.二本, fsLayerName, True, 1)

                            VlabelA = DirectCast(AddText(sdopg, ABStr, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 15, pointList(pointList.Count - 1).Y - 5), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)
                            VlabelA = DirectCast(AddText(sdopg, FSSVStringName, fsLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 5, pointList(pointList.Count - 1).Y + 10), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, fsLayerName)

                            Exit For
                        End If
                    Next

                End If

                ' Shut-off valves are checked in a separate If after the flow-selector chain, so
                ' one indoor shape can receive both a flow-selector wire and a valve wire.
                If ShutOffValveShapeList.ContainsValue(iu) Then

                    Dim svLayerName As String = AbLineLayerName

                    For Each sv As ShutoffValve In ShutOffValveShapeList.Keys
                        If ShutOffValveShapeList(sv) Is iu Then

                            Dim Vline As SdoShape = Nothing
                            Dim VlabelA As SdoShape = Nothing

                            Dim pointList As List(Of SdoPoint) = New List(Of SdoPoint)

                            Dim SVStringName As String = ""

                            ' The layout matches the 2-wire flow selector on both the valve side
                            ' and iu's side. The label is only svCnt + 1, and svCnt advances once
                            ' per valve drawn.
                            If sysShapeDic.ContainsKey(_cadUnitLinkTree.NodeDic(sv)) = True Then

                                Dim svshape As SdoShape = sysShapeDic(_cadUnitLinkTree.NodeDic(sv))

                                Vline = svshape.OwnerCollection.AddPolyline(-1)

                                pointList = New List(Of SdoPoint)
                                pointList.Add(New SdoPoint(svshape.Pin.X + 5, svshape.Pin.Y))
                                pointList.Add(New SdoPoint(svshape.Pin.X + 5, svshape.Pin.Y + svshape.Height / 2 + 25))
                                pointList.Add(New SdoPoint(svshape.Pin.X + 30, svshape.Pin.Y + svshape.Height / 2 + 25))
                                ProcessPointList(svshape, Nothing, pointList)

                                Vline.Vertexes.AddRange(pointList)
                                InitializeShape(Vline, svLayerName)
                                Vline.Refresh()

                                AddMarkForPowerSupplyWiring(Vline, WireTypeKeys.二本, svLayerName)

                                VlabelA = DirectCast(AddText(svshape.OwnerCollection.Page, ABStr, svLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 10, pointList(pointList.Count - 1).Y + 15), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                InitializeShape(VlabelA, svLayerName)

                                SVStringName = String.Format("{0}", svCnt + 1)
                                VlabelA = DirectCast(AddText(sdopg, SVStringName, svLayerName, New SdoPoint(pointList(pointList.Count - 1).X + 5, pointList(pointList.Count - 1).Y), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                                VlabelA.Pin = New SdoPoint(VlabelA.Pin.X + VlabelA.Width / 2, VlabelA.Pin.Y)
                                InitializeShape(VlabelA, svLayerName)

                            End If

                            Vline = sdopg.Shapes.AddPolyline(-1)

                            pointList = New List(Of SdoPoint)
                            pointList.Add(New SdoPoint(iu.Pin.X + 26, iu.Pin.Y - (iu.Height / 2)))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y - 30))

                            pointList.Add(New SdoPoint(iu.Pin.X - iu.Width / 2 - 25, iu.Pin.Y + 10 + iu.Height / 2))

                            ProcessPointList(iu, Nothing, pointList)

                            Vline.Vertexes.AddRange(pointList)
                            InitializeShape(Vline, svLayerName)
                            Vline.Refresh()

                            Dim sump As SdoPoint = New SdoPoint((pointList(pointList.Count - 1).X + pointList(pointList.Count - 2).X) / 2, (pointList(pointList.Count - 1).Y + pointList(pointList.Count - 2).Y) / 2)
                            AddMarkForPowerSupplyWiring(sdopg, sump, WireTypeKeys.二本, svLayerName, True, 1)

                            VlabelA = DirectCast(AddText(sdopg, ABStr, svLayerName, New SdoPoint(pointList(pointList.Count - 1).X - 20, pointList(pointList.Count - 1).Y - 5), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, svLayerName)

                            SVStringName = String.Format("{0}", svCnt + 1)
                            VlabelA = DirectCast(AddText(sdopg, SVStringName, svLayerName, New SdoPoint(pointList(pointList.Count - 1).X, pointList(pointList.Count - 1).Y + 10), SdoShapePinTypes.LeftMiddle, 1), SdoTextShape)
                            InitializeShape(VlabelA, svLayerName)

                            svCnt += 1

                            Exit For
                        End If
                    Next
                End If

            Next

            pageIdx += 1
        Next

        ' FreePolarityUploadPoint is set by the LC branch and read by the final pass to place the
        ' LC riser. It keeps whichever value was set last across all pages.
        Dim FreePolarityUploadPoint As SdoPoint = New SdoPoint(0, 0)

        ' For each page and rounded drop-end Y, the flag stays True only while every drop ending
        ' on that row came from an LDI shape not near an indoor unit. Any other drop on the row
        ' turns it False.
        Dim sysLdiShapeGroupXY As Dictionary(Of SdoPage, Dictionary(Of Double, Boolean)) = New Dictionary(Of SdoPage, Dictionary(Of Double, Boolean))

        ' LC systems add nothing to sysNewShapeStartY here. Instead, the units on each page are
        ' chained to their neighbours and one of them is tied to FreePolarityUploadPoint.
        If sys.IsLC Then
            sPtn = 0
            For Each sdopg In UnitList.Keys

                Dim sd1 As New List(Of SdoPoint)
                Dim sd2 As New List(Of SdoPoint)

                ' NoGroupHeader is True when no shape on the page is tagged with an IndoorUnit
                ' whose GroupControl is Header.
                Dim NoGroupHeader = Not UnitList(sdopg).Where(Function(item) Not item.Tag Is Nothing AndAlso TypeOf item.Tag Is IndoorUnit AndAlso CType(item.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Header).Any()

                Dim GroupPtn As Integer = 0
                For j As Integer = 0 To UnitList(sdopg).Count - 1
                    Dim iu As SdoShape = UnitList(sdopg)(j)
                    Dim isGvlHeader As Boolean = False
                    Dim iuObj As IndoorUnit = TryCast(iu.Tag, IndoorUnit)
                    If Not iuObj Is Nothing AndAlso iuObj.GroupControl = GlobalModule.GroupControlStats.Header Then
                        isGvlHeader = True
                    End If

                    Dim HorzUpperOn As Boolean = True
                    Dim HorzLowerOn As Boolean = True
                    If j = 0 Then HorzUpperOn = False
                    If j = UnitList(sdopg).Count - 1 Then HorzLowerOn = False

                    Dim shp = New SdoPoint(0, 0)
                    ' shp is the unit's connection point, 10 right of its pin on the edge at Pin.Y
                    ' + Height/2.
                    shp.X = iu.Pin.X + 10
                    shp.Y = iu.Pin.Y + (iu.Height / 2)

                    Dim BackLine As Boolean = False

                    ' The collection point is 80 past shp. It is taken at the first shape when the
                    ' page has no Header unit, and otherwise at the first Header shape; GroupPtn
                    ' stops later Header shapes from resetting it. A line joins shp to the point
                    ' only for that shape.
                    If NoGroupHeader AndAlso j = 0 Then
                        FreePolarityUploadPoint = New SdoPoint(shp.X, shp.Y + 80)
                        BackLine = True
                    End If

                    If GroupPtn = 0 Then
                        If isGvlHeader Then
                            FreePolarityUploadPoint = New SdoPoint(shp.X, shp.Y + 80)
                            BackLine = True
                            GroupPtn += 1
                        End If
                    End If

                    If BackLine Then
                        Dim vlne3 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne3, layerName)
                        vlne3.Vertexes.Add(shp)
                        vlne3.Vertexes.Add(FreePolarityUploadPoint)
                        vlne3.Refresh()
                    End If

                    Dim yy = shp.Y + 20

                    ' Every shape but the first gets an upper stub, 20 left and 20 out from shp
                    ' and then 40 further, whose end goes to sd2. Every shape but the last gets a
                    ' lower stub 20 to the right, whose end goes to sd1. Example: Pin (300, 800)
                    ' with Height 40 gives shp (310, 820), an upper stub ending at (290, 880) and
                    ' a lower stub ending at (330, 880).
                    If HorzUpperOn Then
                        Dim shp2 = New SdoPoint(0, yy)
                        shp2.X = shp.X - 20
                        Dim vlne3 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne3, layerName)
                        vlne3.Vertexes.Add(shp)
                        vlne3.Vertexes.Add(shp2)
                        vlne3.Refresh()

                        Dim vlne4 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne4, layerName)
                        vlne4.Vertexes.Add(shp2)
                        Dim shp21 As New SdoPoint(shp2.X, shp2.Y + 40)
                        vlne4.Vertexes.Add(shp21)
                        vlne4.Refresh()
                        sd2.Add(shp21)
                    End If

                    If HorzLowerOn Then
                        Dim shp2 = New SdoPoint(0, yy)
                        shp2.X = shp.X + 20
                        Dim vlne3 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne3, layerName)
                        vlne3.Vertexes.Add(shp)
                        vlne3.Vertexes.Add(shp2)
                        vlne3.Refresh()

                        Dim vlne4 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne4, layerName)
                        vlne4.Vertexes.Add(shp2)
                        Dim shp21 As New SdoPoint(shp2.X, shp2.Y + 40)
                        vlne4.Vertexes.Add(shp21)
                        vlne4.Refresh()
                        sd1.Add(shp21)
                    End If

                Next

                ' With n shapes on the page, each list holds n − 1 points. sd1(k) comes from shape
                ' k and sd2(k) from shape k + 1, so each joined line links neighbouring units. In
                ' the example, (330, 880) joins the next unit's (390, 880) when that unit has its
                ' pin at (400, 800).
                If sd1.Count = sd2.Count Then
                    For k As Integer = 0 To sd1.Count - 1
                        Dim shp1 As SdoPoint = sd1(k)
                        Dim shp2 As SdoPoint = sd2(k)

                        Dim vlne3 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne3, layerName)
                        vlne3.Vertexes.Add(shp1)
                        vlne3.Vertexes.Add(shp2)
                        vlne3.Refresh()
                        AddMarkForPowerSupplyWiring(vlne3, WireTypeKeys.二本)
                    Next
                End If

                sPtn += 1
            Next
        Else
            sPtn = 0
            For Each sdopg In UnitList.Keys
                Dim tmpCounter As Integer = 0
                For j As Integer = 0 To UnitList(sdopg).Count - 1
                    Dim iu As SdoShape = UnitList(sdopg)(j)

                    ' Shapes for which IsDrawFlexAirDetailsObject(tag, True) returns True get no
                    ' drop and leave no row entry.
                    If Not IsDrawFlexAirDetailsObject(iu.Tag, True) Then

                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)

                        Dim startPin As SdoPoint
                        Dim orgEndPin As SdoPoint
                        '間に空ユニットがある場合、右にずらす
                        If outDoorUnitGvlCount > 0 Then
                            startPin = New SdoPoint(iu.Pin.X + 12 + outDoorUnitGvlCount * _intervals, iu.Pin.Y + (iu.Height / 2))
                            orgEndPin = New SdoPoint(iu.Pin.X + 12 + outDoorUnitGvlCount * _intervals, iu.Pin.Y + (iu.Height / 2) + vNewUnitUpperStartY + (_inDoorUnitSize.Height - iu.Height) / 2)
                        Else
                            ' Example: Pin (300, 800), Height 40, _inDoorUnitSize.Height 60,
                            ' vNewUnitUpperStartY 60 gives a drop from (326, 820) to (326, 820 +
                            ' 60 + 10 = 890). Shorter units get longer drops, so the ends line up
                            ' on one row.
                            startPin = New SdoPoint(iu.Pin.X + 26, iu.Pin.Y + (iu.Height / 2))
                            orgEndPin = New SdoPoint(iu.Pin.X + 26, iu.Pin.Y + (iu.Height / 2) + vNewUnitUpperStartY + (_inDoorUnitSize.Height - iu.Height) / 2)
                        End If

                        ' ldiflg marks a drop that counts toward an LDI-only row. It stays True
                        ' only for LDI shapes not near an indoor unit.
                        Dim ldiflg As Boolean = True

                        Dim warnLdi As FsSvOptLDI = TryCast(iu.Tag, FsSvOptLDI)
                        If Not warnLdi Is Nothing Then
                            'x座票はすべてユニット位置に統一しておく
                            startPin.X = iu.Pin.X + 4
                            orgEndPin.X = iu.Pin.X + 4
                            ' For an LDI shape near an indoor unit, the end Y is taken from the
                            ' first LDI shape in the page list that is also near an indoor unit.
                            ' That can be the shape itself, so all such drops on a page end on one
                            ' row.
                            If warnLdi.NearIndoorUnit Then
                                Dim iiu = UnitList(sdopg).FirstOrDefault(Function(x) Not x.Tag Is Nothing AndAlso TypeOf x.Tag Is FsSvOptLDI AndAlso CType(x.Tag, FsSvOptLDI).NearIndoorUnit = warnLdi.NearIndoorUnit)
                                If Not iiu Is Nothing Then
                                    orgEndPin.Y = iiu.Pin.Y + (iiu.Height / 2) + vNewUnitUpperStartY + (_inDoorUnitSize.Height - iiu.Height) / 2
                                End If
                                ldiflg = False
                            ElseIf warnLdi.IsUpperSide Then
                                'Verticalラインが移動されていることを考慮して短くする
                                orgEndPin.Y -= 10
                            Else
                                'UV下方に移動している
                                orgEndPin.Y = warnLdi.UvLineY + (iu.Height / 2) + vNewUnitUpperStartY + (_inDoorUnitSize.Height - iu.Height) / 2 - 10
                            End If
                        Else
                            ldiflg = False
                        End If

                        ' A row's flag is set by its first drop and can only change from True to
                        ' False afterwards, never back.
                        If Not sysLdiShapeGroupXY.ContainsKey(sdopg) Then
                            sysLdiShapeGroupXY(sdopg) = New Dictionary(Of Double, Boolean)
                        End If
                        Dim ypos = ConvertValue.Round(orgEndPin.Y, 0)
                        If Not sysLdiShapeGroupXY(sdopg).ContainsKey(ypos) Then
                            sysLdiShapeGroupXY(sdopg)(ypos) = ldiflg
                        Else
                            If ldiflg = False Then
                                sysLdiShapeGroupXY(sdopg)(ypos) = False
                            End If
                        End If
                        vlne.Vertexes.Add(startPin)
                        vlne.Vertexes.Add(orgEndPin)
                        vlne.Refresh()

                        If Not sysNewShapeStartY.ContainsKey(sdopg) Then
                            sysNewShapeStartY.Add(sdopg, New SortedList(Of Integer, SortedSet(Of Double)))
                        End If

                        If Not sysNewShapeStartY(sdopg).ContainsKey(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer)) Then
                            sysNewShapeStartY(sdopg).Add(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer), New SortedSet(Of Double))
                        End If

                        sysNewShapeStartY(sdopg)(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer)).Add(orgEndPin.X)

                        Dim extshp As Boolean = False
                        ' Every drop except the last unit's on the last page gets a second line
                        ' from the same start to 26 further right on the same row. In the example
                        ' it ends at (352, 890), so row 890 holds X 326 and 352.
                        If j <> UnitList(sdopg).Count - 1 OrElse sPtn <> UnitList.Count - 1 Then
                            extshp = True
                        End If

                        If extshp Then

                            vlne2 = sdopg.Shapes.AddPolyline(-1)
                            InitializeShape(vlne2, layerName)


                            vlne2.Vertexes.Add(startPin)
                            orgEndPin = New SdoPoint(orgEndPin.X + 26, orgEndPin.Y)
                            vlne2.Vertexes.Add(orgEndPin)
                            vlne2.Refresh()

                            If Not sysNewShapeStartY.ContainsKey(sdopg) Then
                                sysNewShapeStartY.Add(sdopg, New SortedList(Of Integer, SortedSet(Of Double)))
                            End If

                            If Not sysNewShapeStartY(sdopg).ContainsKey(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer)) Then
                                sysNewShapeStartY(sdopg).Add(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer), New SortedSet(Of Double))
                            End If
                            sysNewShapeStartY(sdopg)(CType(ConvertValue.Round(orgEndPin.Y, 0), Integer)).Add(orgEndPin.X)

                        End If

                        tmpCounter += 1
                    End If

                Next

                sPtn += 1

            Next

        End If


        ' sPtn restarts at 0 and counts pages in the dictionary's enumeration order, and the last
        ' page is the one with sPtn = Count − 1. Within a page, rows come in ascending Y from the
        ' SortedList, and tmpCounter is the row's index.
        sPtn = 0
        For Each sdopg In sysNewShapeStartY.Keys

            ' 縦方向
            Dim tmpCounter As Integer = 0

            For Each keyY As Double In sysNewShapeStartY(sdopg).Keys


                For k As Integer = 0 To sysNewShapeStartY(sdopg)(CInt(keyY)).Count - 1

                    ' Segments are drawn for k = 0 and for odd k that is not the last X, from X(k)
                    ' to X(k + 1). Example: row X values {326, 352, 426, 452} give vStartX→326 and
                    ' 352→426. Each unit's own pair of ends is left unjoined, while neighbouring
                    ' units are linked.
                    If k = 0 OrElse (k Mod 2 = 1 AndAlso k < sysNewShapeStartY(sdopg)(CInt(keyY)).Count - 1) Then
                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)

                        If k = 0 Then
                            ' On pages after the first, the last row's lead-in starts at
                            ' NewUnitStartX instead of vStartX.
                            If sPtn > 0 AndAlso tmpCounter = sysNewShapeStartY(sdopg).Keys.Count - 1 Then
                                vlne.Vertexes.Add(NewUnitStartX, keyY)
                                vlne.Vertexes.Add(sysNewShapeStartY(sdopg)(CInt(keyY))(k), keyY)
                            Else
                                vlne.Vertexes.Add(vStartX, keyY)
                                vlne.Vertexes.Add(sysNewShapeStartY(sdopg)(CInt(keyY))(k), keyY)
                            End If
                        Else
                            If (k Mod 2 = 1 AndAlso k < sysNewShapeStartY(sdopg)(CInt(keyY)).Count - 1) Then
                                vlne.Vertexes.Add(sysNewShapeStartY(sdopg)(CInt(keyY))(k), keyY)
                                vlne.Vertexes.Add(sysNewShapeStartY(sdopg)(CInt(keyY))(k + 1), keyY)
                            End If
                        End If

                        vlne.Refresh()

                        ' For LC systems, a riser runs from the lead-in's first vertex to
                        ' FreePolarityUploadPoint.Y, marked 三本, or 四本 when
                        ' GetLCOutdoorUnitControlWireCount returns 4, and then across to the
                        ' point. Exit For ends the row's X loop, so LC rows get only their lead-in
                        ' and no row label.
                        If sys.IsLC Then

                            Dim po = vlne.Vertexes.Item(0)
                            Dim po2 = New SdoPoint(po.X, FreePolarityUploadPoint.Y)

                            Dim vlne3 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                            InitializeShape(vlne3, layerName)
                            vlne3.Vertexes.Add(po)
                            vlne3.Vertexes.Add(po2)
                            vlne3.Refresh()

                            Dim wtk = WireTypeKeys.三本
                            If sys.GetLCOutdoorUnitControlWireCount() = 4 Then wtk = WireTypeKeys.四本
                            AddMarkForPowerSupplyWiring(vlne3, wtk)

                            Dim vlne4 As SdoPolylineShape = sdopg.Shapes.AddPolyline(-1)
                            InitializeShape(vlne4, layerName)
                            vlne4.Vertexes.Add(po2)
                            vlne4.Vertexes.Add(FreePolarityUploadPoint)
                            Exit For
                        End If

                    Else
                        Continue For
                    End If

                    If vlne.Vertexes.Count <= 1 Then Continue For

                    ' The longest segment's angle decides labelling. Lines whose longest segment
                    ' lies between 45 and 135 or between 225 and 315 degrees get no label or mark.
                    Dim maxline = vlne.Vertexes.GetMaxDistanceLine(False)
                    Dim linewidth = vlne.LineWidth
                    Dim MidP = maxline.GetMiddlePoint
                    Dim deg = SdoMath.Degrees(maxline.GetAngle)

                    If deg > 45 AndAlso deg < 135 Then Continue For
                    If deg > 225 AndAlso deg < 315 Then Continue For

                    Dim someobj As SdoTextShape = Nothing

                    ' The first page's last row gets the U5U6Str label for segments after the
                    ' lead-in. Other rows, and the last row on later pages, get U1U2Str. Both
                    ' apply only on the control-wiring layer and also set the matching class flag.
                    ' On the power-source layer, non-lead-in segments get only the 二本 mark.
                    If tmpCounter = sysNewShapeStartY(sdopg).Count - 1 AndAlso k <> 0 AndAlso sPtn = 0 Then
                        If layerName = ControlWiringLayerName Then
                            someobj = sdopg.Shapes.AddText(0, 0, U5U6Str, -1)
                            AddMarkForPowerSupplyWiring(vlne, WireTypeKeys.二本, layerName)
                            _u5u6ExistFlag = True
                        End If
                    ElseIf (tmpCounter <> sysNewShapeStartY(sdopg).Keys.Count - 1) OrElse (sPtn <> 0 AndAlso tmpCounter = sysNewShapeStartY(sdopg).Keys.Count - 1) Then
                        If layerName = ControlWiringLayerName Then
                            someobj = sdopg.Shapes.AddText(0, 0, U1U2Str, -1)
                            AddMarkForPowerSupplyWiring(vlne, WireTypeKeys.二本, layerName)
                            _u1u2ExistFlag = True
                        End If
                        'PowerSourceLayerは入室機構排出設定にかかわらず従来通りの動作
                        If layerName = PowerSourceLayerName Then
                            If k <> 0 Then
                                AddMarkForPowerSupplyWiring(vlne, WireTypeKeys.二本)
                            End If
                        End If
                    End If

                    If Not someobj Is Nothing Then
                        InitializeShape(someobj, layerName)
                        someobj.PinType = SdoShapePinTypes.LeftMiddle
                        someobj.TextFontName = _textFontName
                        someobj.TextFontHeight = 15
                        someobj.Refresh()
                        ' The U5U6Str label is placed half the line's width right of its pin and
                        ' half its own height plus 3 off the line. The U1U2Str label is pulled
                        ' back left by 12 plus twice _powerSupplyWireMarkSize.Width, so it clears
                        ' the mark.
                        If tmpCounter = sysNewShapeStartY(sdopg).Count - 1 AndAlso k <> 0 AndAlso sPtn = 0 Then
                            someobj.Pin = New SdoPoint(vlne.Pin.X + vlne.Width / 2, vlne.Pin.Y + (someobj.Height / 2) + 3)
                        Else
                            someobj.Pin = New SdoPoint(vlne.Pin.X + vlne.Width / 2 - 12 - _powerSupplyWireMarkSize.Width * 2, vlne.Pin.Y + (someobj.Height / 2))
                        End If
                        someobj.Refresh()
                    End If

                Next

                ' Every row is extended right from its largest X except two: the last row of the
                ' first page and the first row of the last page.
                Dim NewLineFlg = True
                If sPtn = 0 AndAlso tmpCounter = sysNewShapeStartY(sdopg).Count - 1 Then
                    NewLineFlg = False
                ElseIf sPtn = sysNewShapeStartY.Count - 1 AndAlso tmpCounter = 0 Then
                    NewLineFlg = False
                End If
                If NewLineFlg Then
                    'New Line
                    Dim newLineStartXY As Integer = ConstructionParam.ControlWiringRightStartX

                    ' For an LDI-only row, other than the first row of a page that is not last,
                    ' the extension stops at the row's largest X + vNewLineOffset when that is
                    ' nearer than ControlWiringRightStartX. Example: a largest X of 852 gives 952.
                    If tmpCounter <> 0 OrElse sPtn = sysNewShapeStartY.Count - 1 Then
                        'Ldi線がある -> ConstructionParam.ControlWiringRightStartY位置まで延長する
                        If sysLdiShapeGroupXY.ContainsKey(sdopg) AndAlso sysLdiShapeGroupXY(sdopg).ContainsKey(keyY) AndAlso sysLdiShapeGroupXY(sdopg)(keyY) Then
                            newLineStartXY = CType(Math.Min(newLineStartXY, sysNewShapeStartY(sdopg)(CInt(keyY)).Max + vNewLineOffset), Integer)
                        End If
                    End If

                    vlne = sdopg.Shapes.AddPolyline(-1)
                    InitializeShape(vlne, layerName)
                    vlne.Vertexes.Add(sysNewShapeStartY(sdopg)(CInt(keyY))(sysNewShapeStartY(sdopg)(CInt(keyY)).Count - 1), keyY)
                    vlne.Vertexes.Add(newLineStartXY, keyY)
                    vlne.Refresh()

                    ' The first row of every page but the last also gets a circle of radius 10 at
                    ' a fixed point, joined from ControlWiringRightStartX on the row. Its text
                    ' fills the resource format with sPtn + 2, so the first page shows 2.
                    If tmpCounter = 0 AndAlso sPtn <> sysNewShapeStartY.Count - 1 Then

                        Dim cc = sdopg.Shapes.AddCircle(New SdoPoint(0, 0), 10, -1)
                        InitializeShape(cc, layerName)
                        cc.Pin = New SdoPoint(CType(ConstructionParam.ControlWiringRightStartX, Double), CType(2770 - ConstructionParam.IndoorUnitStartHeight2 - 126, Double))
                        cc.Refresh()

                        Dim txt = sdopg.Shapes.AddText(0, 0, String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0002F0015"), (sPtn + 2).ToString()), -1)
                        InitializeShape(txt, UnitLayerName)
                        txt.PinType = SdoShapePinTypes.LeftMiddle
                        txt.TextFontName = _textFontName
                        txt.TextFontHeight = 15
                        txt.Refresh()
                        txt.Pin = New SdoPoint(cc.Pin.X, cc.Pin.Y - (txt.Height / 2) - 40)
                        txt.Refresh()

                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)
                        vlne.Vertexes.Add(CType(ConstructionParam.ControlWiringRightStartX, Double), keyY)
                        vlne.Vertexes.Add(cc.Pin)
                        vlne.Refresh()

                    End If

                End If

                ' On pages after the first that have a _newShapeStartY entry, the last row gets a
                ' circle at NewUnitStartX and that stored Y, labelled with sPtn and joined to the
                ' row's lead-in start.
                If sPtn > 0 AndAlso tmpCounter = sysNewShapeStartY(sdopg).Keys.Count - 1 Then

                    If _newShapeStartY.ContainsKey(sdopg) Then

                        Dim cc = sdopg.Shapes.AddCircle(New SdoPoint(0, 0), 10, -1)
                        InitializeShape(cc, layerName)

                        ' NewUnitStartYは、ConstructionParam.Sys1Ystartとユニット内に配置されている
                        ' HorizontalArrowの高さ最大値を比較してYシフト数を計算している為、本来・なるべく同じ位置に配置するほうがよい
                        ' しかし、NewUnitStartY は座標を共通クラスに逃がすために全てに影響が出る為、
                        ' 今回は変更しないこととする（この部分はチーム共通方針）
                        'かならず上の方法でYシフト数を計算を行っていること。
                        cc.Pin = New SdoPoint(NewUnitStartX, CType(_newShapeStartY(sdopg), Double))
                        cc.Refresh()

                        Dim txt = sdopg.Shapes.AddText(0, 0, String.Format(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0002F0016"), sPtn.ToString()), -1)
                        InitializeShape(txt, UnitLayerName)
                        txt.PinType = SdoShapePinTypes.LeftMiddle
                        txt.TextFontName = _textFontName
                        txt.TextFontHeight = 15
                        txt.Refresh()
                        txt.Pin = New SdoPoint(cc.Pin.X, cc.Pin.Y + (txt.Height / 2) + 33)
                        txt.Refresh()

                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)
                        vlne.Vertexes.Add(cc.Pin)
                        vlne.Vertexes.Add(NewUnitStartX, keyY)
                        vlne.Refresh()

                    End If

                End If

                tmpCounter += 1

            Next

            ' 横方向
            If sPtn = 0 AndAlso sysNewShapeStartY(sdopg).Count >= 3 OrElse sPtn > 0 AndAlso sysNewShapeStartY(sdopg).Count >= 2 Then

                Dim tmpCounter2 As Integer = 0
                For Each sp As Double In sysNewShapeStartY(sdopg).Keys

                    Dim isAddy As Boolean = True

                    If tmpCounter2 = 0 Then
                        isAddy = False
                    ElseIf sPtn = 0 AndAlso tmpCounter2 = sysNewShapeStartY(sdopg).Count - 1 Then
                        isAddy = False
                    End If

                    If isAddy Then

                        Dim newLineStartXY As Integer = ConstructionParam.ControlWiringRightStartX
                        Dim lastYPos As Integer = 2770 - ConstructionParam.NewLineHeight

                        ' An LDI-only row's return sits vtArrow before its own Y and may stop
                        ' short of ControlWiringRightStartX. Example: row 890 with a largest X of
                        ' 852 gets a vertical at 952 from 890 to 690 and a return at 690 from
                        ' vStartX to 952. Here newLineStartXY is recomputed without the row and
                        ' page limits used in the row loop.
                        If sysLdiShapeGroupXY.ContainsKey(sdopg) AndAlso sysLdiShapeGroupXY(sdopg).ContainsKey(sp) AndAlso sysLdiShapeGroupXY(sdopg)(sp) Then
                            newLineStartXY = CType(Math.Min(newLineStartXY, sysNewShapeStartY(sdopg)(CType(sp, Integer)).Max + vNewLineOffset), Integer)
                            lastYPos = CType(sp - vtArrow, Integer)
                        End If

                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)
                        vlne.Vertexes.Add(vStartX, lastYPos)
                        vlne.Vertexes.Add(newLineStartXY, lastYPos)
                        vlne.Refresh()

                        vlne = sdopg.Shapes.AddPolyline(-1)
                        InitializeShape(vlne, layerName)
                        vlne.Vertexes.Add(newLineStartXY, sp)
                        vlne.Vertexes.Add(newLineStartXY, lastYPos)
                        vlne.Refresh()

                    End If

                    tmpCounter2 += 1

                Next

            End If

            ' On the first page, the last two rows are joined directly by a vertical at vStartX.
            ' This line gets the 三本 mark on the power-source layer, and the loop below stops
            ' before that pair.
            If sPtn = 0 AndAlso sysNewShapeStartY(sdopg).Count >= 2 Then
                vlne = sdopg.Shapes.AddPolyline(-1)
                InitializeShape(vlne, layerName)
                vlne.Vertexes.Add(vStartX, sysNewShapeStartY(sdopg).Keys(sysNewShapeStartY(sdopg).Keys.Count - 1))
                vlne.Vertexes.Add(vStartX, sysNewShapeStartY(sdopg).Keys(sysNewShapeStartY(sdopg).Keys.Count - 2))
                vlne.Refresh()

                If layerName = PowerSourceLayerName Then
                    AddMarkForPowerSupplyWiring(vlne, WireTypeKeys.三本)
                End If
            End If

            ' Each row is joined at vStartX to the next row's return line, or to the fixed return
            ' Y when the next row is not LDI-only. Example: rows 500 and 890 on a later page, with
            ' 890 LDI-only, give a vertical at vStartX from 500 to 690. It meets the return line
            ' drawn at 690 above.
            For k As Integer = 0 To sysNewShapeStartY(sdopg).Count - 2
                If sPtn = 0 AndAlso k = sysNewShapeStartY(sdopg).Count - 2 Then Exit For
                Dim yp1 As Integer = sysNewShapeStartY(sdopg).Keys(k + 1)
                Dim yp2 As Integer = sysNewShapeStartY(sdopg).Keys(k)

                If sysLdiShapeGroupXY.ContainsKey(sdopg) AndAlso sysLdiShapeGroupXY(sdopg).ContainsKey(yp1) AndAlso sysLdiShapeGroupXY(sdopg)(yp1) Then
                    yp1 = CType(yp1 - vtArrow, Integer)
                Else
                    yp1 = 2770 - ConstructionParam.NewLineHeight
                End If

                vlne = sdopg.Shapes.AddPolyline(-1)
                InitializeShape(vlne, layerName)
                vlne.Vertexes.Add(vStartX, yp1)
                vlne.Vertexes.Add(vStartX, yp2)
                vlne.Refresh()

            Next

            sPtn += 1
        Next

    End Sub
End Class
