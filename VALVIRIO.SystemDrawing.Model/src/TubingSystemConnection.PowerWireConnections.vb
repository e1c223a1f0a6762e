' Walks a graph of PowerWire objects. Each wire's InItems and OutItems hold neighbouring wires,
' circuit breakers and units, and a CircuitBreakerData links further wires through its
' ConnectItems. Each collector method recurses depth-first from a start wire and records visited
' wires in a caller-supplied list, so no wire is entered twice. It adds the indoor units, outdoor
' units, breakers, leak detector interfaces or open ends it meets to a caller-supplied result
' list. The IU and LDI collectors also skip neighbours across a CheckNotMoveColorType boundary and
' report reaching an already visited wire through a ByRef flag. SetPowerWireConnetInfomation
' spreads a color, key and loop flag over every wire and breaker still at ColorType.未処理, and
' GetPowerWireConnetFirstUnit follows a single chain to classify what lies at its end.
Imports VALVIRIO.SystemDrawing.Model.TubingSystem

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' Powerの接続情報を取得する
    ''' </summary>
    Public Sub GetPowerWireConnetIUList(baseWire As PowerWire, checkWireList As List(Of PowerWire), iuList As List(Of IndoorUnit), ByRef isLoopWires As Boolean, Optional prevObject As Object = Nothing)

        '調査済リストにアイテムを保持
        If checkWireList.Contains(baseWire) = False Then
            ' The visited list is shared by the whole recursion and also detects loops. A wire is
            ' marked here before its neighbours are examined, so any later path that reaches it
            ' sees it as visited. Callers must reuse the same list instance throughout. iuList
            ' likewise only grows across calls.
            checkWireList.Add(baseWire)
        End If

        'カットされたアイテムは対象外とする
        Dim cutFlag As Boolean = False
        ' cutFlag records whether CheckNotMoveColorType is true for this wire. When it is, every
        ' neighbouring wire or breaker for which it is false is skipped below, so the walk stays
        ' among items on the same side of that boundary.
        If PowerBaseData.CheckNotMoveColorType(baseWire.DrawColorType) = True Then
            cutFlag = True
        End If

        '入出力にブレーカーが含まれていたら対象外にする
        Dim inCBFlag As Boolean = False
        ' When any breaker sits on the input side, direct wire-to-wire links on that side are not
        ' followed, but the breaker itself is still crossed through its ConnectItems. Example:
        ' InItems = {CB1, W2} means W2 is skipped while the wires attached to CB1 are visited.
        For Each item In baseWire.InItems
            If TypeOf (item) Is CircuitBreakerData Then
                inCBFlag = True
                Exit For
            End If
        Next

        ' Same test for the output side; outCBFlag only suppresses direct PowerWire neighbours in
        ' OutItems, not breakers.
        Dim outCBFlag As Boolean = False
        For Each item In baseWire.OutItems
            If TypeOf (item) Is CircuitBreakerData Then
                outCBFlag = True
                Exit For
            End If
        Next

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            ' prevObject is the wire or breaker the recursion came from. If it is on this wire's
            ' input side, the whole input side is skipped, so the walk never steps back to its
            ' caller and never mistakes the caller for a loop. The test does not depend on item,
            ' so it ends the loop on the first pass.
            If prevObject IsNot Nothing AndAlso baseWire.InItems.Contains(prevObject) = True Then
                Exit For
            End If

            If TypeOf (item) Is PowerWire Then

                '対象がプルボックスの場合

                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If inCBFlag = True Then
                    Continue For
                End If

                ' A neighbour already in the visited list means the graph closes back on itself.
                ' The flag is only ever set to True here, never reset, so the caller must
                ' initialise isLoopWires to False before the first call.
                If checkWireList.Contains(checkPowerWire) = True Then
                    '調査済にワイヤーがある場合はループ中と判断する
                    isLoopWires = True
                    Continue For
                End If

                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                    Continue For
                End If

                ' The current wire becomes prevObject for the neighbour, which is how the
                ' neighbour knows which of its sides to ignore.
                GetPowerWireConnetIUList(checkPowerWire, checkWireList, iuList, isLoopWires, baseWire)

            ElseIf TypeOf (item) Is CircuitBreakerData Then

                '対象がブレーカーの場合
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                    Continue For
                End If

                ' A breaker is not collected. It only bridges to the other wires in its
                ' ConnectItems. The current wire is normally among them and is passed over
                ' explicitly, so it is not reported as a loop.
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkPowerWire Is baseWire Then
                            Continue For
                        End If
                        If checkWireList.Contains(checkPowerWire) = True Then
                            '調査済にワイヤーがある場合はループ中と判断する
                            isLoopWires = True
                            Continue For
                        End If

                        'カットされているワイヤーの対象外
                        If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If

                        ' The breaker, not the current wire, is passed as prevObject, so the next
                        ' wire skips whichever of its sides holds that breaker.
                        GetPowerWireConnetIUList(checkPowerWire, checkWireList, iuList, isLoopWires, checkCB)
                    End If
                Next
            ElseIf TypeOf (item) Is IndoorUnit Then
                Dim checkIU As IndoorUnit = CType(item, IndoorUnit)
                ' Indoor units on either side are collected once each, whatever cutFlag says.
                If iuList.Contains(checkIU) = False Then
                    iuList.Add(checkIU)
                End If
            End If
        Next

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            ' Mirrors the input-side check. If the caller lies on the output side, the method ends
            ' here, since nothing follows the output loop.
            If prevObject IsNot Nothing AndAlso baseWire.OutItems.Contains(prevObject) = True Then
                Exit Sub
            End If

            If TypeOf (item) Is PowerWire Then

                '対象がプルボックスの場合
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)

                ' Direct output wires are ignored when a breaker shares the output side; the
                ' breaker branch below still runs.
                If outCBFlag = True Then
                    Continue For
                End If

                If checkWireList.Contains(checkPowerWire) = True Then
                    '調査済にワイヤーがある場合はループ中と判断する
                    isLoopWires = True
                    Continue For
                End If

                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                    Continue For
                End If

                GetPowerWireConnetIUList(checkPowerWire, checkWireList, iuList, isLoopWires, baseWire)

            ElseIf TypeOf (item) Is CircuitBreakerData Then

                '対象がブレーカーの場合
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                    Continue For
                End If

                ' Same breaker bridging as on the input side, again skipping the current wire and
                ' flagging already visited wires as a loop.
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkPowerWire Is baseWire Then
                            Continue For
                        End If
                        If checkWireList.Contains(checkPowerWire) = True Then
                            '調査済にワイヤーがある場合はループ中と判断する
                            isLoopWires = True
                            Continue For
                        End If

                        'カットされているワイヤーの対象外
                        If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If

                        GetPowerWireConnetIUList(checkPowerWire, checkWireList, iuList, isLoopWires, checkCB)
                    End If
                Next
            ElseIf TypeOf (item) Is IndoorUnit Then
                Dim checkIU As IndoorUnit = CType(item, IndoorUnit)
                If iuList.Contains(checkIU) = False Then
                    iuList.Add(checkIU)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' PowerWireの接続情報を取得する
    ''' </summary>
    Public Sub GetPowerWireConnetOUList(baseWire As PowerWire, checkWireList As List(Of PowerWire), ouList As List(Of OutdoorUnit))

        '調査済リストにアイテムを保持
        If checkWireList.Contains(baseWire) = False Then
            ' Has no loop flag and no CheckNotMoveColorType filter: every wire reachable directly
            ' or through breakers is visited once, and each OutdoorUnit on either side of a
            ' visited wire is added once. Example: W1.Out = {CB}, CB.ConnectItems = {W1, W2},
            ' W2.Out = {OU1} gives ouList = {OU1}. W1 is skipped inside the breaker because it is
            ' already visited.
            checkWireList.Add(baseWire)
        End If

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                ' Checking the visited list before recursing is what stops cycles here; the callee
                ' marks itself on entry.
                If checkWireList.Contains(checkPowerWire) = False Then
                    GetPowerWireConnetOUList(checkPowerWire, checkWireList, ouList)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                ' Every wire attached to an adjacent breaker is followed, so a walk passes through
                ' breakers freely in this method.
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkWireList.Contains(checkPowerWire) = False Then
                            GetPowerWireConnetOUList(checkPowerWire, checkWireList, ouList)
                        End If
                    End If
                Next
            ElseIf TypeOf (item) Is OutdoorUnit Then
                Dim checkOU As OutdoorUnit = CType(item, OutdoorUnit)
                If ouList.Contains(checkOU) = False Then
                    ouList.Add(checkOU)
                End If
            End If
        Next

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If checkWireList.Contains(checkPowerWire) = False Then
                    GetPowerWireConnetOUList(checkPowerWire, checkWireList, ouList)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkWireList.Contains(checkPowerWire) = False Then
                            GetPowerWireConnetOUList(checkPowerWire, checkWireList, ouList)
                        End If
                    End If
                Next
            ElseIf TypeOf (item) Is OutdoorUnit Then
                Dim checkOU As OutdoorUnit = CType(item, OutdoorUnit)
                If ouList.Contains(checkOU) = False Then
                    ouList.Add(checkOU)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' PowerWireの接続情報を取得する
    ''' </summary>
    Public Sub GetPowerWireConnetCBList(baseWire As PowerWire, checkWireList As List(Of PowerWire), cbList As List(Of CircuitBreakerData))

        '調査済リストにアイテムを保持
        If checkWireList.Contains(baseWire) = False Then
            ' Collects each breaker reachable from the start wire through wires and breaker
            ' bridges, once each.
            checkWireList.Add(baseWire)
        End If

        '移動中の場合移動後のワイヤー関係のみで有効とする
        Dim mvFlag As Boolean = False
        '移動中の場合移動後の関係のみ対象にする
        If PowerBaseData.CheckNotMoveColorType(baseWire.DrawColorType) = True Then
            ' mvFlag is decided per call from the current wire. When CheckNotMoveColorType is true
            ' for it, neighbouring wires and breakers for which it is false are neither followed
            ' nor collected.
            mvFlag = True
        End If

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                ' Unlike the IU walk, already visited wires are skipped silently and no loop is
                ' reported.
                If checkWireList.Contains(checkPowerWire) = False Then
                    If mvFlag = True Then
                        If PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If
                    GetPowerWireConnetCBList(checkPowerWire, checkWireList, cbList)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                If mvFlag = True Then
                    If PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If
                ' The breaker is added before its ConnectItems are explored, and Contains keeps it
                ' unique when another wire reaches it again.
                If cbList.Contains(checkCB) = False Then
                    cbList.Add(checkCB)
                End If
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        ' The current wire appears in ConnectItems too, but it is already in the
                        ' visited list, so this check skips it.
                        If checkWireList.Contains(checkPowerWire) = False Then
                            If mvFlag = True Then
                                If PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If
                            GetPowerWireConnetCBList(checkPowerWire, checkWireList, cbList)
                        End If
                    End If
                Next
            End If
        Next

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If checkWireList.Contains(checkPowerWire) = False Then
                    If mvFlag = True Then
                        If PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If
                    GetPowerWireConnetCBList(checkPowerWire, checkWireList, cbList)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                If mvFlag = True Then
                    If PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If
                ' A breaker reached from both sides of the same wire, or from several wires, is
                ' still listed once.
                If cbList.Contains(checkCB) = False Then
                    cbList.Add(checkCB)
                End If
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkWireList.Contains(checkPowerWire) = False Then
                            If mvFlag = True Then
                                If PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If
                            GetPowerWireConnetCBList(checkPowerWire, checkWireList, cbList)
                        End If
                    End If

                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Powerワイヤーの色情報等を設定する
    ''' </summary>
    Private Sub SetPowerWireConnetInfomation(baseWire As PowerWire, drawColorType As PowerBaseData.ColorType, connectIUKey As Integer, ByVal isLoopWires As Boolean)

        ' The wire is stamped before any neighbour is visited. The recursion below only enters
        ' wires whose DrawColorType is still ColorType.未処理, so marking first keeps cycles from
        ' recursing forever. This relies on drawColorType itself differing from ColorType.未処理.
        baseWire.DrawColorType = drawColorType
        baseWire.ConnectIUKey = connectIUKey
        ' The same key and loop flag are copied unchanged to every wire reached, so a whole
        ' connected group ends up sharing them.
        baseWire.LoopWires = isLoopWires

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            If TypeOf (item) Is PowerWire Then
                Dim nextPowerWire As PowerWire = CType(item, PowerWire)
                ' Wires already carrying any other color are left alone, so a group set earlier is
                ' not overwritten and acts as a boundary.
                If nextPowerWire.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                    SetPowerWireConnetInfomation(nextPowerWire, drawColorType, connectIUKey, isLoopWires)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim nextCB As CircuitBreakerData = CType(item, CircuitBreakerData)

                '接続情報を設定
                If nextCB.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                    nextCB.DrawColorType = drawColorType
                    nextCB.ConnectIUKey = connectIUKey
                    For Each connectItem In nextCB.ConnectItems
                        If TypeOf (connectItem) Is PowerWire Then
                            Dim nextPowerWire As PowerWire = CType(connectItem, PowerWire)
                            If nextPowerWire.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                                SetPowerWireConnetInfomation(nextPowerWire, drawColorType, connectIUKey, isLoopWires)
                            End If
                        End If
                    Next
                End If

            ElseIf TypeOf (item) Is IndoorUnit Then
                ' SetOrderBack is set when an indoor unit lies on either side; this method never
                ' sets it back to False.
                baseWire.SetOrderBack = True
            End If
        Next

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            If TypeOf (item) Is PowerWire Then
                Dim nextPowerWire As PowerWire = CType(item, PowerWire)
                If nextPowerWire.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                    SetPowerWireConnetInfomation(nextPowerWire, drawColorType, connectIUKey, isLoopWires)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim nextCB As CircuitBreakerData = CType(item, CircuitBreakerData)

                '接続情報を設定
                If nextCB.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                    nextCB.DrawColorType = drawColorType
                    nextCB.ConnectIUKey = connectIUKey
                    For Each connectItem In nextCB.ConnectItems
                        If TypeOf (connectItem) Is PowerWire Then
                            Dim nextPowerWire As PowerWire = CType(connectItem, PowerWire)
                            If nextPowerWire.DrawColorType = TubingSystem.PowerBaseData.ColorType.未処理 Then
                                SetPowerWireConnetInfomation(nextPowerWire, drawColorType, connectIUKey, isLoopWires)
                            End If
                        End If
                    Next
                End If

            ElseIf TypeOf (item) Is IndoorUnit Then
                baseWire.SetOrderBack = True
            End If
        Next

    End Sub
    ''' <summary>
    ''' ワイヤーの接続先オブジェクトを取得する
    ''' </summary>
    Public Sub GetPowerWireConnetObjectList(baseWire As PowerWire, checkWireList As List(Of PowerWire), objList As List(Of Object), Optional beforeObject As Object = Nothing, Optional findBreaker As Boolean = False)

        '調査済リストにアイテムを保持
        If checkWireList.Contains(baseWire) = False Then
            ' Collects every IndoorUnit and OutdoorUnit reachable through wires and breakers, plus
            ' a Nothing entry for each qualifying open wire end. The Nothing entries are not
            ' de-duplicated, so objList can hold several of them.
            checkWireList.Add(baseWire)
        End If
        If beforeObject IsNot Nothing Then
            baseWire.InItems.Contains(beforeObject)
            baseWire.OutItems.Contains(beforeObject)
        End If

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If checkWireList.Contains(checkPowerWire) = False Then
                    ' A direct wire neighbour receives the current wire as beforeObject and
                    ' inherits the caller's findBreaker value.
                    GetPowerWireConnetObjectList(checkPowerWire, checkWireList, objList, baseWire, findBreaker)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkWireList.Contains(checkPowerWire) = False Then
                            ' After crossing a breaker, findBreaker is passed as True and the next
                            ' wire itself is passed as beforeObject.
                            GetPowerWireConnetObjectList(checkPowerWire, checkWireList, objList, connectItem, True)
                        End If
                    End If
                Next
            ElseIf TypeOf (item) Is IndoorUnit Then
                Dim checkIU As IndoorUnit = CType(item, IndoorUnit)
                If objList.Contains(checkIU) = False Then
                    objList.Add(checkIU)
                End If
            ElseIf TypeOf (item) Is OutdoorUnit Then
                Dim checkOU As OutdoorUnit = CType(item, OutdoorUnit)
                If objList.Contains(checkOU) = False Then
                    objList.Add(checkOU)
                End If
            End If
        Next

        'ワイヤーの入力くちがない場合
        If baseWire.InItems.Count <= 0 Then
            ' An open input end is classified along the output side (useOutSide = True), using a
            ' fresh visited list so the main walk's list is untouched. Unless that chain first
            ' meets a breaker, Nothing is appended. Example: InItems empty and OutItems = {IU}
            ' yields IndoorUnit, so Nothing is added. Two output items yield PullBox, which also
            ' adds Nothing.
            Dim checkWireList2 As New List(Of PowerWire)
            Dim fItem As PowerBaseData.ConnectUnit = GetPowerWireConnetFirstUnit(baseWire, checkWireList2, True)
            If fItem <> TubingSystem.PowerBaseData.ConnectUnit.CircuitBreaker Then
                '入力先がない場合の対象外
                objList.Add(Nothing) '入力くち無しの場合はnullを設定する
            End If
        End If

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            If TypeOf (item) Is PowerWire Then
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If checkWireList.Contains(checkPowerWire) = False Then
                    GetPowerWireConnetObjectList(checkPowerWire, checkWireList, objList, baseWire, findBreaker)
                End If
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkWireList.Contains(checkPowerWire) = False Then

                            GetPowerWireConnetObjectList(checkPowerWire, checkWireList, objList, connectItem, True)
                        End If
                    End If
                Next
            ElseIf TypeOf (item) Is IndoorUnit Then
                Dim checkIU As IndoorUnit = CType(item, IndoorUnit)
                If objList.Contains(checkIU) = False Then
                    objList.Add(checkIU)
                End If
            ElseIf TypeOf (item) Is OutdoorUnit Then
                Dim checkOU As OutdoorUnit = CType(item, OutdoorUnit)
                If objList.Contains(checkOU) = False Then
                    objList.Add(checkOU)
                End If
            End If
        Next

        If baseWire.OutItems.Count <= 0 Then
            ' Same rule for an open output end, this time classifying along the input side
            ' (useOutSide = False).
            Dim checkWireList2 As New List(Of PowerWire)
            Dim fItem As PowerBaseData.ConnectUnit = GetPowerWireConnetFirstUnit(baseWire, checkWireList2, False)
            If fItem <> TubingSystem.PowerBaseData.ConnectUnit.CircuitBreaker Then
                '出力先がない場合の対象外
                objList.Add(Nothing) '出力くち無しの場合はnullを設定する
            End If
        End If
    End Sub

    ''' <summary>
    ''' 最初に見つかる接続ユニットタイプの関係を返す
    ''' </summary>
    Public Function GetPowerWireConnetFirstUnit(baseWire As PowerWire, checkedPowerWireList As List(Of PowerWire), useOutSide As Boolean, Optional beforeObject As Object = Nothing) As PowerBaseData.ConnectUnit

        ' beforeObject overrides useOutSide so the search keeps moving away from where it came
        ' from. Arriving via InItems means reading OutItems, and arriving via OutItems means
        ' reading InItems. If beforeObject is on both sides, the second test wins and InItems is
        ' used.
        If beforeObject IsNot Nothing Then
            If baseWire.InItems.Contains(beforeObject) Then
                useOutSide = True
            End If
            If baseWire.OutItems.Contains(beforeObject) Then
                useOutSide = False
            End If
        End If

        Dim targetItems As ArrayList = baseWire.InItems
        If useOutSide = True Then
            targetItems = baseWire.OutItems
        End If

        ' Adding the wire before following the chain lets the loop below skip wires already
        ' passed, which stops a cycle.
        If checkedPowerWireList.Contains(baseWire) = False Then
            checkedPowerWireList.Add(baseWire)
        End If

        ' Two or more items on the chosen side count as a branch point and return PullBox at once,
        ' before their types are examined.
        If targetItems.Count >= 2 Then
            Return PowerBaseData.ConnectUnit.PullBox
        End If

        ' With at most one item, the first recognised type decides the result. A visited wire is
        ' skipped, and an unrecognised type falls through to Non.
        For Each item In targetItems
            If TypeOf (item) Is PowerWire Then
                Dim nextWire As PowerWire = CType(item, PowerWire)
                If checkedPowerWireList.Contains(nextWire) = True Then
                    Continue For
                End If
                ' False is passed for useOutSide, but baseWire as beforeObject overrides it
                ' whenever baseWire is on either side of nextWire. Example: A.Out = {B}, B.In =
                ' {A}, B.Out = {CB}. Starting from A with useOutSide True, B is entered with
                ' beforeObject A; A is in B.InItems, so B.OutItems is read and CircuitBreaker is
                ' returned.
                Return GetPowerWireConnetFirstUnit(nextWire, checkedPowerWireList, False, baseWire)
            ElseIf TypeOf (item) Is CircuitBreakerData Then
                '対象がブレーカーの場合
                Return PowerBaseData.ConnectUnit.CircuitBreaker
            ElseIf TypeOf (item) Is IndoorUnit Then
                '対象がＩＵの場合
                Return PowerBaseData.ConnectUnit.IndoorUnit
            ElseIf TypeOf (item) Is OutdoorUnit Then
                '対象はOUの場合
                Return PowerBaseData.ConnectUnit.OutdoorUnit
            End If
        Next

        ' Reached when the chosen side is empty, or its single item is a visited wire or of an
        ' unrecognised type.
        Return PowerBaseData.ConnectUnit.Non

    End Function


    ''' <summary>
    ''' LeakDetectoryCableの接続情報を取得する
    ''' </summary>
    Public Sub GetPowerWireConnetLDIList(baseWire As PowerWire, checkWireList As List(Of PowerWire), ldiList As List(Of LeakDetectorIF), ByRef isLoopWires As Boolean, Optional prevObject As Object = Nothing)

        '調査済リストにアイテムを保持
        If checkWireList.Contains(baseWire) = False Then
            ' Same traversal as GetPowerWireConnetIUList, but collects LeakDetectorIF items
            ' instead of indoor units. The shared visited list, the ByRef loop flag (only ever set
            ' to True) and the prevObject rule behave identically.
            checkWireList.Add(baseWire)
        End If

        'カットされたアイテムは対象外とする
        Dim cutFlag As Boolean = False
        ' Sets the CheckNotMoveColorType boundary used to skip neighbours that differ from this
        ' wire.
        If PowerBaseData.CheckNotMoveColorType(baseWire.DrawColorType) = True Then
            cutFlag = True
        End If

        '入出力にブレーカーが含まれていたら対象外にする
        Dim inCBFlag As Boolean = False
        ' A breaker on the input side suppresses direct wire links on that side only.
        For Each item In baseWire.InItems
            If TypeOf (item) Is CircuitBreakerData Then
                inCBFlag = True
                Exit For
            End If
        Next

        Dim outCBFlag As Boolean = False
        For Each item In baseWire.OutItems
            If TypeOf (item) Is CircuitBreakerData Then
                outCBFlag = True
                Exit For
            End If
        Next

        '入力ワイヤーとの関係をチェック
        For Each item In baseWire.InItems
            ' Skips the whole input side when the caller lies there, so the walk does not turn
            ' back or flag its caller as a loop.
            If prevObject IsNot Nothing AndAlso baseWire.InItems.Contains(prevObject) = True Then
                Exit For
            End If

            If TypeOf (item) Is PowerWire Then

                '対象がプルボックスの場合

                Dim checkPowerWire As PowerWire = CType(item, PowerWire)
                If inCBFlag = True Then
                    Continue For
                End If

                ' Reaching a visited wire sets the caller's loop flag and goes no further along
                ' that link.
                If checkWireList.Contains(checkPowerWire) = True Then
                    '調査済にワイヤーがある場合はループ中と判断する
                    isLoopWires = True
                    Continue For
                End If

                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                    Continue For
                End If

                GetPowerWireConnetLDIList(checkPowerWire, checkWireList, ldiList, isLoopWires, baseWire)

            ElseIf TypeOf (item) Is CircuitBreakerData Then

                '対象がブレーカーの場合
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                    Continue For
                End If

                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        ' The current wire is passed over inside the breaker so it is not taken
                        ' for a loop.
                        If checkPowerWire Is baseWire Then
                            Continue For
                        End If
                        If checkWireList.Contains(checkPowerWire) = True Then
                            '調査済にワイヤーがある場合はループ中と判断する
                            isLoopWires = True
                            Continue For
                        End If

                        'カットされているワイヤーの対象外
                        If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If

                        ' The breaker is passed as prevObject so the next wire ignores the side
                        ' holding it.
                        GetPowerWireConnetLDIList(checkPowerWire, checkWireList, ldiList, isLoopWires, checkCB)
                    End If
                Next
            ElseIf TypeOf (item) Is LeakDetectorIF Then
                Dim checkIU As LeakDetectorIF = CType(item, LeakDetectorIF)
                ' Each adjacent LeakDetectorIF is collected once, whatever cutFlag says.
                If ldiList.Contains(checkIU) = False Then
                    ldiList.Add(checkIU)
                End If
            End If
        Next

        '出力ワイヤーとの関係をチェック
        For Each item In baseWire.OutItems
            ' Ends the call when the caller lies on the output side, since the output loop is the
            ' last step.
            If prevObject IsNot Nothing AndAlso baseWire.OutItems.Contains(prevObject) = True Then
                Exit Sub
            End If

            If TypeOf (item) Is PowerWire Then

                '対象がプルボックスの場合
                Dim checkPowerWire As PowerWire = CType(item, PowerWire)

                ' Direct output wires are not followed when a breaker shares the output side.
                If outCBFlag = True Then
                    Continue For
                End If

                If checkWireList.Contains(checkPowerWire) = True Then
                    '調査済にワイヤーがある場合はループ中と判断する
                    isLoopWires = True
                    Continue For
                End If

                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                    Continue For
                End If

                GetPowerWireConnetLDIList(checkPowerWire, checkWireList, ldiList, isLoopWires, baseWire)

            ElseIf TypeOf (item) Is CircuitBreakerData Then

                '対象がブレーカーの場合
                Dim checkCB As CircuitBreakerData = CType(item, CircuitBreakerData)
                'カットされているワイヤーの対象外
                If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                    Continue For
                End If

                For Each connectItem In checkCB.ConnectItems
                    If TypeOf (connectItem) Is PowerWire Then
                        Dim checkPowerWire As PowerWire = CType(connectItem, PowerWire)
                        If checkPowerWire Is baseWire Then
                            Continue For
                        End If
                        If checkWireList.Contains(checkPowerWire) = True Then
                            '調査済にワイヤーがある場合はループ中と判断する
                            isLoopWires = True
                            Continue For
                        End If

                        'カットされているワイヤーの対象外
                        If cutFlag = True AndAlso PowerBaseData.CheckNotMoveColorType(checkPowerWire.DrawColorType) = False Then
                            Continue For
                        End If

                        ' Wires reached through an output-side breaker recurse with that breaker
                        ' as prevObject, as on the input side.
                        GetPowerWireConnetLDIList(checkPowerWire, checkWireList, ldiList, isLoopWires, checkCB)
                    End If
                Next
            ElseIf TypeOf (item) Is LeakDetectorIF Then
                Dim checkIU As LeakDetectorIF = CType(item, LeakDetectorIF)
                If ldiList.Contains(checkIU) = False Then
                    ldiList.Add(checkIU)
                End If
            End If
        Next

    End Sub

End Class
