' Rebuilds the power-wiring connections of one floor of the drawing and recolours the wiring to
' match. It first resets the floor's power wires, circuit breakers, decoration lines and supply
' texts, and deletes the floor's pull boxes. It then links each wire's start and end points to
' other wires and to nearby equipment, using padded rectangles as hit areas. Next, each wire still
' marked 未処理 is classified into a ColorType and key by walking its network with the
' GetPowerWireConnet… helpers, and the result is stored through SetPowerWireConnetInfomation.
' Decoration lines and texts then inherit colours, RepairPowerWire may run, and pull boxes are
' redrawn where three wires cross.
Imports VALVIRIO.Base.Constants

Imports Belnedex.Win.Drawing
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Imports Belnedex
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook
Imports Belnedex.DrawingObjects
Imports VALVIRIO.Base
Imports VALVIRIO.Base.Helper
Imports VALVIRIO.Base.Master
Imports VALVIRIO.SystemDrawing.Model.TubingSystem
Imports MultiLanguageUtility
Imports System.IO.Compression
Imports System.Collections.Generic

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' 電源BOX数調整
    ''' </summary>
    ''' <param name="floorKey">対象の階Key (省略した場合は、現在の表示レイヤ)</param>
    ''' <param name="undo">アンドゥバッファ(省略した場合は追加を行わない)</param>
    ''' <returns>処理の成否</returns>
    Public Function RefreshPowerWireInOuts(Optional floorKey As Integer = -1, Optional undo As SdoUndoBuffer = Nothing, Optional actRepair As Boolean = True) As Boolean

        '****************************************
        '電源線の接続情報を更新
        '****************************************
        If _tubingSystem.OutdoorUnits.Any() = False Then Return False
        ' Only the first outdoor unit in the collection is considered, whatever its floor.
        Dim ou As OutdoorUnit = _tubingSystem.OutdoorUnits.First()
        ' This exit and the one above return False before any connection state has been reset.
        If ou.Shape Is Nothing Then Return False

        ' The optional floorKey is -1 by default. Any negative value falls back to the active
        ' floor, while 0 and above is used as given.
        Dim targetFloorKey As Integer = _tubingSystem.ActiveFloorKey
        If floorKey >= 0 Then targetFloorKey = floorKey

        Dim ous As SdoShape = ou.Shape
        ' The outdoor unit's rectangle is copied before ous may be cleared. Setting ous to Nothing
        ' below then acts as the flag that skips the outdoor-unit hit test when the unit sits on
        ' another floor.
        Dim orr As New SdoRectRegion(ous.RectRegion)
        If ou.FloorKey <> targetFloorKey Then ous = Nothing

        ' Each unit's hit area is its rectangle grown by 10 on every side. For example, X1=100 and
        ' X2=160 becomes 90..170.
        Dim filteredIUs As IEnumerable(Of IndoorUnit) = _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) ((iu.FloorKey = targetFloorKey) AndAlso (iu.LdiKey <= 0)))   '現在レイヤで連動LDIが設定されていないもの
        Dim rrIUs As New Dictionary(Of IndoorUnit, SdoRectRegion)
        Dim rrIULDIs As New Dictionary(Of IndoorUnit, SdoRectRegion)
        For Each iu As IndoorUnit In filteredIUs
            Dim iurr As New SdoRectRegion(iu.Shape.RectRegion)
            iurr.X1 -= 10
            iurr.X2 += 10
            iurr.Y1 -= 10
            iurr.Y2 += 10
            rrIUs.Add(iu, iurr)
            If iu.HasLeakDetectorInterface Then
                ' The leak-detector symbol area is anchored at the unit's (X1, Y2) corner, moved
                ' by -10 in X and -4 in Y. A 30 by 30 region is built from that anchor and padded
                ' by 10 like the unit's own area.
                Dim ldip As New SdoPoint(iu.Shape.RectRegion.X1, iu.Shape.RectRegion.Y2)
                ldip.X -= 10
                ldip.Y -= 4
                Dim ldisz As New Size(30, 30)
                Dim ldirr As New SdoRectRegion(ldip.X - ldisz.Width, ldip.Y + ldisz.Height, ldip.X, ldip.Y)
                ldirr.X1 -= 10
                ldirr.X2 += 10
                ldirr.Y1 -= 10
                ldirr.Y2 += 10
                rrIULDIs.Add(iu, ldirr)
            End If
        Next

        ' Only interfaces on the target floor that are not tied to an indoor unit get their own
        ' padded hit area. Interfaces tied to an indoor unit are covered through rrIULDIs instead.
        Dim filteredLDIFs As IEnumerable(Of LeakDetectorIF) = _tubingSystem.LeakDetectorIFs.Where(Function(ldif As LeakDetectorIF) ((ldif.FloorKey = targetFloorKey) AndAlso (ldif.HasIndoorUnitInterface = False)))
        Dim rrLDIFs As New Dictionary(Of LeakDetectorIF, SdoRectRegion)
        For Each ldif As LeakDetectorIF In filteredLDIFs
            Dim ldifrr As New SdoRectRegion(ldif.Shape.RectRegion)
            ldifrr.X1 -= 10
            ldifrr.X2 += 10
            ldifrr.Y1 -= 10
            ldifrr.Y2 += 10
            rrLDIFs.Add(ldif, ldifrr)
        Next

        ' Only flow selectors with a leak-detector interface get a hit area. Multi masters shift
        ' the anchor by -15 in X and -4 in Y; others shift it by -25 in X only.
        Dim filteredFLSs As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(Function(flsi As FlowSelector) ((flsi.FloorKey = targetFloorKey)))
        Dim rrFLSs As New Dictionary(Of FlowSelector, SdoRectRegion)
        For Each fls As FlowSelector In filteredFLSs
            If fls.HasLeakDetectorInterface Then
                Dim flsp As New SdoPoint(fls.Shape.RectRegion.X1, fls.Shape.RectRegion.Y2)
                If fls.Master.IsMulti Then
                    flsp.X -= 15
                    flsp.Y -= 4
                Else
                    flsp.X -= 25
                End If
                Dim flssz As New Size(30, 30)
                Dim flsrr As New SdoRectRegion(flsp.X - flssz.Width, flsp.Y + flssz.Height, flsp.X, flsp.Y)
                flsrr.X1 -= 10
                flsrr.X2 += 10
                flsrr.Y1 -= 10
                flsrr.Y2 += 10
                rrFLSs.Add(fls, flsrr)
            End If
        Next

        ' Shutoff valves follow the same pattern as flow selectors, with the anchor shifted by -25
        ' in X only.
        Dim filteredSVs As IEnumerable(Of ShutoffValve) = _tubingSystem.ShutoffValves.Where(Function(svi As ShutoffValve) ((svi.FloorKey = targetFloorKey)))
        Dim rrSVs As New Dictionary(Of ShutoffValve, SdoRectRegion)
        For Each sv As ShutoffValve In filteredSVs
            If sv.HasLeakDetectorInterface Then
                Dim svp As New SdoPoint(sv.Shape.RectRegion.X1, sv.Shape.RectRegion.Y2)
                svp.X -= 25
                Dim svsz As New Size(30, 30)
                Dim svrr As New SdoRectRegion(svp.X - svsz.Width, svp.Y + svsz.Height, svp.X, svp.Y)
                svrr.X1 -= 10
                svrr.X2 += 10
                svrr.Y1 -= 10
                svrr.Y2 += 10
                rrSVs.Add(sv, svrr)
            End If
        Next

        ' filteredPowerWires is a LINQ query, so each For Each over it re-filters the live
        ' PowerWires collection rather than reusing a snapshot.
        Dim filteredPowerWires As IEnumerable(Of PowerWire) = _tubingSystem.PowerWires.Where(Function(pw As PowerWire) (pw.FloorKey = targetFloorKey))   '現在レイヤの従属している電源線
        For Each pw As PowerWire In filteredPowerWires
            ' Both link lists and both line-tip records are cleared so that links from a previous
            ' run cannot build up before they are rebuilt below.
            pw.InItems.Clear()
            pw.OutItems.Clear()
            If pw.Shape IsNot Nothing Then
                pw.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点)
                pw.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.[終点])
            End If
            ' Colours protected by CheckNotMoveColorType are kept as they are. Every other wire
            ' returns to 未処理 so the classification loop further down will process it again.
            If TubingSystem.PowerBaseData.CheckNotMoveColorType(pw.DrawColorType) = False Then
                pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理
                pw.SetOrderBack = False
            End If
            pw.ConnectOUKey = 0
            pw.ConnectIUKey = 0
        Next

        ' ConnectItems is cleared here because the endpoint pass below adds each wire that touches
        ' a breaker back into it.
        Dim filteredPowerCircuitBreakers As IEnumerable(Of TubingSystem.CircuitBreakerData) = _tubingSystem.CircuitBreakerDataList.Where(Function(cb As TubingSystem.CircuitBreakerData) (cb.FloorKey = targetFloorKey))
        For Each pcb As TubingSystem.CircuitBreakerData In filteredPowerCircuitBreakers
            If TubingSystem.PowerBaseData.CheckNotMoveColorType(pcb.DrawColorType) = False Then
                pcb.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理
            End If
            pcb.ConnectOUKey = 0
            pcb.ConnectIUKey = 0
            pcb.ConnectItems.Clear()
        Next

        ' Decoration lines are reset the same way, and regain a colour later only by touching a
        ' classified wire.
        Dim filteredPowerDecorationLines As IEnumerable(Of TubingSystem.PowerDecorationLineData) = _tubingSystem.PowerDecorationLineDataList.Where(Function(pdd As TubingSystem.PowerDecorationLineData) (pdd.FloorKey = targetFloorKey))
        For Each pdl As TubingSystem.PowerDecorationLineData In filteredPowerDecorationLines
            If TubingSystem.PowerBaseData.CheckNotMoveColorType(pdl.DrawColorType) = False Then
                pdl.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理
            End If
            pdl.ConnectOUKey = 0
            pdl.ConnectIUKey = 0
        Next

        ' Supply texts are reset the same way, and regain a colour later from their matching
        ' breaker.
        Dim filteredPowerSupplyTexts As IEnumerable(Of TubingSystem.PowerSupplyTextData) = _tubingSystem.PowerSupplyTextDataList.Where(Function(pst As TubingSystem.PowerSupplyTextData) (pst.FloorKey = targetFloorKey))
        For Each pstd As TubingSystem.PowerSupplyTextData In filteredPowerSupplyTexts
            If TubingSystem.PowerBaseData.CheckNotMoveColorType(pstd.DrawColorType) = False Then
                pstd.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理
            End If
            pstd.ConnectOUKey = 0
            pstd.ConnectIUKey = 0
        Next

        '***********************
        'データ処理
        '***********************
        Dim pbs As New List(Of TubingSystem.PullBoxData)
        ' The floor's pull boxes are gathered into a separate list first, so PullBoxDataList is
        ' not modified while it is being enumerated.
        For Each pbd1 In _tubingSystem.PullBoxDataList
            If (pbd1.FloorKey = targetFloorKey) Then pbs.Add(pbd1)
        Next
        For Each item In pbs
            ' Each pull-box shape is removed from the page and its reference dropped. Pull boxes
            ' are recreated at the end from the current wire crossings.
            _tubingSystem.SdoPage.Shapes.Remove(item.Shape, True)
            item.Shape = Nothing
            _tubingSystem.PullBoxDataList.Remove(item)
        Next

        ' With no wires on the floor, the method returns False, but the resets and pull-box
        ' removals above remain in effect.
        If filteredPowerWires.Any() = False Then Return False

        ' Only wires that have a shape take part in the link-building pass. Their first vertex is
        ' the start point and their last vertex is the end point.
        For Each pw As PowerWire In filteredPowerWires
            If pw.Shape IsNot Nothing Then
                Dim st As SdoPoint = pw.Shape.Vertexes.Item(0)
                Dim ed As SdoPoint = pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)

                For Each pw2 As PowerWire In filteredPowerWires
                    If ((pw2.Shape IsNot Nothing) AndAlso (pw IsNot pw2)) Then
                        Dim st2 As SdoPoint = pw2.Shape.Vertexes.Item(0)
                        Dim ed2 As SdoPoint = pw2.Shape.Vertexes.Item(pw2.Shape.Vertexes.Count - 1)
                        ' A partner wire whose first and last vertices are equal is skipped as a
                        ' partner.
                        If st2.Equals(ed2) = False Then
                            ' Only the first matching endpoint pairing is recorded for each pair.
                            ' A start point marks an In link and an end point marks an Out link on
                            ' each side. For example, if pw's start meets pw2's end, pw gets pw2
                            ' as In and pw2 gets pw as Out. The Contains checks matter because
                            ' every pair is visited twice, once from each wire.
                            If st.Identical(st2) Then
                                If pw.InItems.Contains(pw2) = False Then
                                    pw.InItems.Add(pw2)
                                End If
                                If pw2.InItems.Contains(pw) = False Then
                                    pw2.InItems.Add(pw)
                                End If
                            ElseIf st.Identical(ed2) Then
                                If pw.InItems.Contains(pw2) = False Then
                                    pw.InItems.Add(pw2)
                                End If
                                If pw2.OutItems.Contains(pw) = False Then
                                    pw2.OutItems.Add(pw)
                                End If
                            ElseIf ed.Identical(st2) Then
                                If pw.OutItems.Contains(pw2) = False Then
                                    pw.OutItems.Add(pw2)
                                End If
                                If pw2.InItems.Contains(pw) = False Then
                                    pw2.InItems.Add(pw)
                                End If
                            ElseIf ed.Identical(ed2) Then
                                If pw.OutItems.Contains(pw2) = False Then
                                    pw.OutItems.Add(pw2)
                                End If
                                If pw2.OutItems.Contains(pw) = False Then
                                    pw2.OutItems.Add(pw)
                                End If
                            End If
                        End If
                    End If
                Next

                ' A breaker's hit area is its rectangle grown by 2. If both of a wire's ends fall
                ' inside the same breaker, only the start is recorded.
                For Each pcb As CircuitBreakerData In filteredPowerCircuitBreakers
                    Dim trr As New SdoRectRegion(pcb.Shape.RectRegion)
                    trr.X1 -= 2
                    trr.X2 += 2
                    trr.Y1 -= 2
                    trr.Y2 += 2
                    If trr.InPoint(st) Then       '始点 当たり判定
                        pw.InItems.Add(pcb)
                        pcb.ConnectItems.Add(pw)

                    ElseIf trr.InPoint(ed) Then   '終点 当たり判定
                        pw.OutItems.Add(pcb)
                        pcb.ConnectItems.Add(pw)
                    End If
                Next


                ' Equipment is matched only for an end that has no link yet, so wire and breaker
                ' links take priority. After that, the order is indoor units, their leak-detector
                ' symbols, the outdoor unit, standalone interfaces, flow selectors and shutoff
                ' valves.
                For Each kvp1 In rrIUs
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        Dim lirr As SdoRectRegion = kvp1.Value
                        If lirr.InPoint(st) Then
                            pw.InItems.Add(kvp1.Key)
                            ' This Continue For moves to the next unit, so the end point is never
                            ' tested against the same unit that has just taken the start point.
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        Dim lirr As SdoRectRegion = kvp1.Value
                        If lirr.InPoint(ed) Then
                            pw.OutItems.Add(kvp1.Key)
                        End If
                    End If
                Next

                ' Leak-detector symbol areas of indoor units are tested only for ends that are
                ' still unlinked after the indoor-unit pass.
                For Each kvp2 In rrIULDIs
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        Dim lirr As SdoRectRegion = kvp2.Value
                        If lirr.InPoint(st) Then
                            pw.InItems.Add(kvp2.Key)
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        Dim lirr As SdoRectRegion = kvp2.Value
                        If lirr.InPoint(ed) Then
                            pw.OutItems.Add(kvp2.Key)
                        End If
                    End If
                Next

                ' ous is Nothing when the outdoor unit is on another floor, so no wire on this
                ' floor links to it.
                If ous IsNot Nothing Then
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        If orr.InPoint(st) Then
                            pw.InItems.Add(ou)
                            pw.ConnectOUKey = ou.Key
                            ' This Continue For belongs to the outer wire loop. Once an end links
                            ' to the outdoor unit, the rest of the hit tests for this wire are
                            ' skipped.
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        If orr.InPoint(ed) Then
                            pw.OutItems.Add(ou)
                            pw.ConnectOUKey = ou.Key
                            Continue For
                        End If
                    End If
                End If


                ' Interface, flow-selector and shutoff-valve areas are tested last, and only for
                ' ends still without any link.
                For Each kvp1 In rrLDIFs
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        Dim lirr As SdoRectRegion = kvp1.Value
                        If lirr.InPoint(st) Then
                            pw.InItems.Add(kvp1.Key)
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        Dim lirr As SdoRectRegion = kvp1.Value
                        If lirr.InPoint(ed) Then
                            pw.OutItems.Add(kvp1.Key)
                        End If
                    End If
                Next

                For Each kvp2 In rrFLSs
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        Dim lirr As SdoRectRegion = kvp2.Value
                        If lirr.InPoint(st) Then
                            pw.InItems.Add(kvp2.Key)
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        Dim lirr As SdoRectRegion = kvp2.Value
                        If lirr.InPoint(ed) Then
                            pw.OutItems.Add(kvp2.Key)
                        End If
                    End If
                Next

                For Each kvp3 In rrSVs
                    If pw.InItems.Count <= 0 Then   '始点 当たり判定
                        Dim lirr As SdoRectRegion = kvp3.Value
                        If lirr.InPoint(st) Then
                            pw.InItems.Add(kvp3.Key)
                            Continue For

                        End If
                    End If

                    If pw.OutItems.Count <= 0 Then   '終点 当たり判定
                        Dim lirr As SdoRectRegion = kvp3.Value
                        If lirr.InPoint(ed) Then
                            pw.OutItems.Add(kvp3.Key)
                        End If
                    End If
                Next
            End If
        Next


        '***************************************************
        '自動接続スタート（三相個別か、混在かを判定）
        '***************************************************
        Dim pws As New List(Of PowerWire)
        ' These lists are reused for every wire and are cleared at the start of each iteration.
        Dim rrs As New List(Of IndoorUnit)
        Dim ldpws As New List(Of PowerWire)
        Dim ositem As New List(Of Object)


        For Each pw As PowerWire In filteredPowerWires
            ' Wires whose colour was kept by CheckNotMoveColorType, or that no longer carry 未処理
            ' when they are reached, are not classified again.
            If pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then

                pws.Clear()
                rrs.Clear()
                ldpws.Clear()
                ositem.Clear()
                Dim hasSvdif As Boolean = False
                ' After this call, rrs is read as the indoor units reachable from pw, and hasSvdif
                ' is passed on to SetPowerWireConnetInfomation.
                GetPowerWireConnetIUList(pw, pws, rrs, hasSvdif, Nothing)

                ' These defaults (未接続 with key 0) are stored when nothing connected is found.
                Dim dct As PowerBaseData.ColorType = TubingSystem.PowerBaseData.ColorType.未接続
                Dim ct As Integer = 0

                If rrs.Count >= 1 Then
                    '室内機と連動していれば色を定める
                    GetPowerWireConnetObjectList(pw, ldpws, ositem, Nothing, False)

                    Dim filteredOUs As IEnumerable(Of Object) = ositem.Where(Function(item As Object) (TypeOf item Is OutdoorUnit))     'pwに接続されているすべての室外機
                    Dim filteredNULLs As IEnumerable(Of Object) = ositem.Where(Function(item As Object) (item Is Nothing))            'pwに接続されているすべての実体と切り離されているもの
                    Dim filteredRIUs As IEnumerable(Of IndoorUnit) = rrs.Where(Function(item As IndoorUnit) ((item.MasterDivision IsNot Nothing) AndAlso (item.MasterDivision.TypeEnum = DivisionTypes.分岐管)))  'pwに接続されている実体のある分岐管

                    ' The distinct supply texts across the connected units decide between 三相 and
                    ' 個別電源混在.
                    Dim lstPreName As New List(Of String)
                    For Each riu1 As IndoorUnit In rrs              'rrs - PowerWireに繋がっている室内機一覧
                        Dim iutext As String = AutoPowerSupply.GetIndoorUnitSupplyText(_tubingSystem, riu1, True)  '実体を持つ電源BOXの名前も含めてTextを取得する（規定パターンにマッチした場合返される）
                        If lstPreName.Contains(iutext) = False Then
                            lstPreName.Add(iutext)
                        End If
                    Next

                    ' Any outdoor unit in the network gives 室外機混在. Otherwise, if every connected
                    ' unit is a 分岐管 division, the result is 三相 when they share one supply text and
                    ' 個別電源混在 when they do not. None being a 分岐管 gives 通常室内機. Example: 3 units with
                    ' 2 of them 分岐管 gives 混在.
                    If filteredOUs.Count >= 1 Then
                        dct = TubingSystem.PowerBaseData.ColorType.室外機混在
                        ct = 0
                    ElseIf ((filteredNULLs.Count >= 1) AndAlso (rrs.Count <= 0)) Then
                        dct = TubingSystem.PowerBaseData.ColorType.未接続
                        ct = 0
                    ElseIf (rrs.Count = filteredRIUs.Count) Then
                        If (lstPreName.Count = 1) Then
                            dct = TubingSystem.PowerBaseData.ColorType.三相
                            ' For 三相 and 通常室内機, the key stored is that of the first unit in rrs;
                            ' the mixed types store 0.
                            ct = rrs.First().Key
                        Else
                            dct = TubingSystem.PowerBaseData.ColorType.個別電源混在
                            ct = 0
                        End If
                    ElseIf (filteredRIUs.Count = 0) Then
                        dct = TubingSystem.PowerBaseData.ColorType.通常室内機
                        ct = rrs.First().Key
                    Else
                        dct = TubingSystem.PowerBaseData.ColorType.混在
                        ct = 0
                    End If

                Else
                    ' With no indoor unit reachable, the search falls back to standalone
                    ' interfaces, then flow selectors, then shutoff valves. The first kind found
                    ' gives 通常室内機 with its first item's Key.
                    Dim pws2 As New List(Of PowerWire)
                    Dim ldifs2 As New List(Of LeakDetectorIF)
                    Dim hasSvdif2 As Boolean = False
                    GetPowerWireConnetLDIList(pw, pws2, ldifs2, hasSvdif2, Nothing)
                    ' hasSvdif is raised only when the fallback list is non-empty and that
                    ' search's own flag is set.
                    If ldifs2.Any() AndAlso hasSvdif2 Then
                        hasSvdif = True
                    End If

                    If ldifs2.Count >= 1 Then  '自動接続した分岐を含め余り線にLDIが居れば色を定める
                        dct = TubingSystem.PowerBaseData.ColorType.通常室内機
                        ct = ldifs2.First().Key
                    Else

                        Dim pws3 As New List(Of PowerWire)
                        Dim flss3 As New List(Of FlowSelector)
                        Dim hasSvdif3 As Boolean = False
                        GetPowerWireConnetFSList(pw, pws3, flss3, hasSvdif3, Nothing)
                        If flss3.Any() AndAlso hasSvdif3 Then
                            hasSvdif = True
                        End If

                        If flss3.Count >= 1 Then  '自動接続した分岐を含め余り線にLDI(Fls)が居れば色を定める
                            dct = TubingSystem.PowerBaseData.ColorType.通常室内機
                            ct = flss3.First().Key
                        Else

                            Dim pws4 As New List(Of PowerWire)
                            Dim svs3 As New List(Of ShutoffValve)
                            Dim hasSvdif4 As Boolean = False
                            GetPowerWireConnetSVList(pw, pws4, svs3, hasSvdif4, Nothing)
                            If svs3.Any() AndAlso hasSvdif4 Then
                                hasSvdif = True
                            End If

                            If svs3.Count >= 1 Then  '自動接続した分岐を含め余り線にLDI(Sv)が居れば色を定める
                                dct = TubingSystem.PowerBaseData.ColorType.通常室内機
                                ct = svs3.First().Key
                            End If

                        End If
                    End If


                End If

                ' This is called for every unprocessed wire, including those left at 未接続 with key
                ' 0.
                SetPowerWireConnetInfomation(pw, dct, ct, hasSvdif)    '途中から関連付けした電源線を置き換える

            End If
        Next

        ' A decoration line still at 未処理 takes the colour of the first floor wire whose first
        ' segment (vertices 0 and 1) touches its own first segment.
        For Each pdd In filteredPowerDecorationLines
            If ((pdd.Shape IsNot Nothing) AndAlso (pdd.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理)) Then
                For Each pw In filteredPowerWires
                    If SdoTools.LineContactLine(pdd.Shape.Vertexes.Item(0), pdd.Shape.Vertexes.Item(1), pw.Shape.Vertexes.Item(0), pw.Shape.Vertexes.Item(1)) = True Then
                        pdd.DrawColorType = pw.DrawColorType
                        Exit For
                    End If
                Next
            End If
        Next

        For Each pst In filteredPowerSupplyTexts
            If ((pst.Shape IsNot Nothing) AndAlso (pst.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理)) Then

                ' A text is coloured only when exactly one breaker on this floor has a
                ' UniqueKey equal to the text's CircuitBreakerKey.
                Dim filteredCBs As IEnumerable(Of TubingSystem.CircuitBreakerData) = filteredPowerCircuitBreakers.Where(Function(cb As TubingSystem.CircuitBreakerData) ((cb.UniqueKey = pst.CircuitBreakerKey)))
                If filteredCBs.Count = 1 Then
                    ' The text takes the breaker's colour, which was set during the link-building
                    ' and classification passes.
                    pst.DrawColorType = filteredCBs.First().DrawColorType
                    ' The text itself is replaced only when the text allows the indoor-unit colour
                    ' type and the breaker's ConnectIUKey exists in IndoorUnits.
                    If (pst.IsEnableConnectIUDrawColorType() AndAlso _tubingSystem.IndoorUnits.Contains(filteredCBs.First().ConnectIUKey)) Then
                        Dim iu1 As IndoorUnit = _tubingSystem.IndoorUnits.Item(filteredCBs.First().ConnectIUKey)
                        If iu1 IsNot Nothing Then
                            Dim puptext As String = AutoPowerSupply.GetIndoorUnitSupplyText(_tubingSystem, iu1, True)        '電源表記(接続もとの連動室内機の名前から推論する)
                            pst.Text = puptext
                        End If
                    End If
                End If
            End If
        Next

        ' When RepairPowerWire reports True, the method returns True straight away and skips
        ' pull-box creation. This is the only path that returns True.
        If actRepair Then
            If RepairPowerWire(filteredPowerWires, floorKey, undo) Then
                Return True
            End If
        End If

        Dim pwcpds As New Dictionary(Of List(Of Integer), SdoPoint)
        ' Each key is a list of wire keys that meet at a crossing point, and the value is that
        ' point.
        pwcpds = GetPowerWire3LineCrossPoint(filteredPowerWires)
        Dim plfk As Integer = _tubingSystem.ConvertToFloorLayerKey(ReservedLayerKeys.PullBox, targetFloorKey)
        For Each kvp In pwcpds
            ' The first wire in the key list supplies the fallback colour and the pull box's
            ' FloorKey.
            Dim npw As PowerWire = _tubingSystem.PowerWires(kvp.Key.Item(0))

            Dim pbdclrs As New List(Of TubingSystem.PowerBaseData.ColorType)
            For Each key2 In kvp.Key
                Dim npw2 As PowerWire = _tubingSystem.PowerWires(key2)
                pbdclrs.Add(npw2.DrawColorType)
            Next

            Dim drclr As TubingSystem.PowerBaseData.ColorType

            ' Colours are chosen by fixed priority: 特殊, then アクティブフィルタ, 室外機混在, 個別電源混在, 混在 and 未接続.
            ' Only when none of these is present is the first wire's colour used.
            If pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.特殊) Then
                drclr = TubingSystem.PowerBaseData.ColorType.特殊
            ElseIf (pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.アクティブフィルタ)) Then
                drclr = TubingSystem.PowerBaseData.ColorType.アクティブフィルタ
            ElseIf (pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.室外機混在)) Then
                drclr = TubingSystem.PowerBaseData.ColorType.室外機混在
            ElseIf (pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.個別電源混在)) Then
                drclr = TubingSystem.PowerBaseData.ColorType.個別電源混在
            ElseIf (pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.混在)) Then
                drclr = TubingSystem.PowerBaseData.ColorType.混在
            ElseIf (pbdclrs.Contains(TubingSystem.PowerBaseData.ColorType.未接続)) Then
                drclr = TubingSystem.PowerBaseData.ColorType.未接続
            Else
                drclr = npw.DrawColorType
            End If

            Dim drclr2 As Color = TubingSystem.PowerBaseData.GetDrawColor(drclr)
            ' The pull box is drawn on the pull-box layer key converted for the target floor. It
            ' is placed at the crossing point and drawn in the chosen colour.
            Dim npbgs As SdoGroupShape = drawPullBoxGroup(plfk, kvp.Value.ToPoint(), drclr2)
            Dim npbd As New TubingSystem.PullBoxData(npbgs, targetFloorKey, _tubingSystem.SdoPage)
            ' The new PullBoxData reads its parameters from the drawn group before its colour and
            ' floor are set. It is then added back to PullBoxDataList.
            npbd.TakeInShapeParam()
            npbd.DrawColorType = drclr
            npbd.FloorKey = npw.FloorKey
            _tubingSystem.PullBoxDataList.Add(npbd)
        Next

        ' A normal completion, with pull boxes rebuilt, also returns False.
        Return False
    End Function

End Class
