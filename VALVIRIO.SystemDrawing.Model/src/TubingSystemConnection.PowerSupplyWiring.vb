' Builds and queries the power-supply wiring links between power switches, power wires, outdoor
' units and indoor units, and also sums tube lengths along the tubing links.
' RefreshPowerSupplyWiringConnection clears every PWInItems/PWOutItems list, then starts
' SetPowerSupplyWiringConnection from each PowerSwitch pin, linking wires by shared end vertices
' and units by wire ends inside their rectangles. The query methods walk the PWOutItems links
' downstream, so their results reflect the links as last rebuilt. The recursive walkers share one
' checkedList across every recursive call, keyed by object type and holding visited Keys, so a
' loop in the wiring ends instead of recursing forever.
Imports ST.Common
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class TubingSystemConnection

#Region "一次配線系統の配線関連"
    ''' <summary>
    ''' 電源配線を"下流へトレース"して下流に繋がる物体の物体タイプを取得する
    ''' </summary>
    ''' <param name="startObj">調べる配線オブジェクト</param>
    ''' <param name="checkedList">チェック済オブジェクトリスト</param>
    ''' <remarks></remarks>
    Public Function GetPowerSupplyWiringBottomConnectedObjectType(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As ObjectTypeKeys
        ' GetObjectType picks the branch below; any type not listed falls to Case Else and is
        ' returned as its own type.
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Dim res As ObjectTypeKeys

        ' Created only on the top-level call; every recursive call receives this same dictionary,
        ' so a Key marked anywhere in the walk is seen by all branches.
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, System.Collections.Generic.List(Of Integer))
        End If

        Select Case objType
            Case ObjectTypeKeys.室外機
                Dim outUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                ' Units and switches follow only their first outgoing item; an outdoor unit with
                ' no outgoing item ends the walk and reports 室外機.
                If outUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If checkedList(objType).Contains(outUnit.Key) Then
                        ' Exit Function returns the function's own implicit value, not res, so a
                        ' revisited unit yields the default value of
                        ' ObjectTypeKeys.
                        Exit Function
                    Else
                        checkedList(objType).Add(outUnit.Key)
                        res = GetPowerSupplyWiringBottomConnectedObjectType(outUnit.PWOutItems(0), checkedList)
                    End If
                Else
                    res = objType
                End If
            Case ObjectTypeKeys.室内機
                Dim inUnit As IndoorUnit = CType(startObj, IndoorUnit)
                If inUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If checkedList(objType).Contains(inUnit.Key) Then
                        Exit Function
                    Else
                        checkedList(objType).Add(inUnit.Key)
                        res = GetPowerSupplyWiringBottomConnectedObjectType(inUnit.PWOutItems(0), checkedList)
                    End If
                Else
                    ' An indoor unit at the end of a chain exits with the default value rather
                    ' than 室内機, so callers comparing against 室外機 treat it as no match.
                    Exit Function
                End If
            Case ObjectTypeKeys.電源配線
                Dim wire As PowerWire = CType(startObj, PowerWire)
                Dim bottomObjType As ObjectTypeKeys
                If wire.PWOutItems.Count > 0 Then

                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If checkedList(objType).Contains(wire.Key) Then
                        Exit Function
                    Else
                        checkedList(objType).Add(wire.Key)
                        ' A wire may branch, so each output is tried in order and the loop stops
                        ' at the first branch that reports 室外機; if none does, res keeps its
                        ' default. Example: outputs [indoor chain, outdoor unit] give default then
                        ' 室外機, so res becomes 室外機.
                        For i As Integer = 0 To wire.PWOutItems.Count - 1
                            bottomObjType = GetPowerSupplyWiringBottomConnectedObjectType(wire.PWOutItems(i), checkedList)
                            If bottomObjType = ObjectTypeKeys.室外機 Then
                                res = bottomObjType
                                Exit For
                            End If
                        Next
                    End If
                Else
                    Exit Function
                End If
            Case ObjectTypeKeys.電源開閉器
                Dim powerSw As PowerSwitch = CType(startObj, PowerSwitch)
                If powerSw.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If checkedList(objType).Contains(powerSw.Key) Then
                        Exit Function
                    Else
                        checkedList(objType).Add(powerSw.Key)
                        res = GetPowerSupplyWiringBottomConnectedObjectType(powerSw.PWOutItems(0), checkedList)
                    End If
                Else
                    Exit Function
                End If
            Case Else
                ' Objects of other types end the walk and are returned as themselves, e.g. a 配管
                ' start returns 配管.
                res = objType
        End Select

        Return res
    End Function

    ''' <summary>
    ''' 電源配線を"下流へトレース"して下流で接続する冷媒機器の消費電流の合計を取得する
    ''' </summary>
    ''' <param name="startObj">調べる配線オブジェクト</param>
    ''' <param name="checkedList">チェック済オブジェクトリスト</param>
    ''' <remarks></remarks>
    Public Function GetBottomConnectedTotalElectricCurrent(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double

        ' res collects this object's own current plus whatever each followed branch returns, so
        ' the top-level call yields the sum over the whole downstream tree.
        Dim res As Double = 0.0
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, System.Collections.Generic.List(Of Integer))
        End If

        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            Case ObjectTypeKeys.室外機
                Dim outUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                'マスタ室外機はそのだけの消費電流となる
                res += outUnit.Master.MaxElectricCurrent
                If outUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    ' The visited check only governs the recursion; this unit's own current has
                    ' already been added above it.
                    If Not checkedList(objType).Contains(outUnit.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(outUnit.Key)
                        res += GetBottomConnectedTotalElectricCurrent(outUnit.PWOutItems(0), checkedList)
                    End If
                End If
            Case ObjectTypeKeys.室内機
                Dim inUnit As IndoorUnit = CType(startObj, IndoorUnit)
                '室内機が下流にあるケースは、接続する室内機を起点にした場合であり、この場合は自身の消費電流も足します。
                res += If(Me._tubingSystem.Document.Properties.Cycle = CycleKeys.Hz50, inUnit.Master(False).MaxElectricCurrent50Hz, inUnit.Master(False).MaxElectricCurrent60Hz)

                If inUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(inUnit.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(inUnit.Key)
                        res += GetBottomConnectedTotalElectricCurrent(inUnit.PWOutItems(0), checkedList)
                    End If
                End If
            Case ObjectTypeKeys.電源配線
                Dim wire As PowerWire = CType(startObj, PowerWire)
                If wire.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(wire.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(wire.Key)
                        '終点が複数になることがあるから
                        For i As Integer = 0 To wire.PWOutItems.Count - 1
                            res += GetBottomConnectedTotalElectricCurrent(wire.PWOutItems(i), checkedList)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.電源開閉器
                Dim powerSw As PowerSwitch = CType(startObj, PowerSwitch)
                If powerSw.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(powerSw.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(powerSw.Key)
                        '終点が複数になることがあるから
                        For i As Integer = 0 To powerSw.PWOutItems.Count - 1
                            res += GetBottomConnectedTotalElectricCurrent(powerSw.PWOutItems(i), checkedList)
                        Next
                    End If
                End If
            ' These two types, and any unlisted type, add 0 and stop the walk, because nothing is
            ' added and no recursion is made.
            Case ObjectTypeKeys.全熱交換ユニット

            Case ObjectTypeKeys.氷蓄熱ユニット

        End Select

        Return res
    End Function

    ''' <summary>
    ''' 検索開始電源開閉器が下流で接続する室内機をすべて列挙します(主に"E型"の判定で使う)
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="list"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EnumSwitchConnectedIndoorUnits(ByVal startObj As Object _
                                              , ByVal list As List(Of IndoorUnit) _
                                              , Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As IndoorUnit

        ' Same shared visited-set rule as the other walkers; the caller usually passes Nothing and
        ' lets the top call create it.
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, System.Collections.Generic.List(Of Integer))
        End If

        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            Case ObjectTypeKeys.室外機
                Dim outUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                If outUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(outUnit.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(outUnit.Key)
                        ' Recursive return values are ignored; all results travel through the
                        ' caller's list, and the function itself always returns Nothing.
                        EnumSwitchConnectedIndoorUnits(outUnit.PWOutItems(0), list, checkedList)
                    End If
                End If
            Case ObjectTypeKeys.室内機
                Dim inUnit As IndoorUnit = CType(startObj, IndoorUnit)
                ' The unit is appended before its visited check, so the list receives every indoor
                ' unit the walk reaches, in the order the walk meets them.
                list.Add(inUnit)
                If inUnit.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(inUnit.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(inUnit.Key)
                        EnumSwitchConnectedIndoorUnits(inUnit.PWOutItems(0), list, checkedList)

                    End If
                End If
            Case ObjectTypeKeys.電源配線
                Dim wire As PowerWire = CType(startObj, PowerWire)
                If wire.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(wire.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(wire.Key)
                        '終点が複数になることがあるから
                        For i As Integer = 0 To wire.PWOutItems.Count - 1
                            EnumSwitchConnectedIndoorUnits(wire.PWOutItems(i), list, checkedList)
                        Next

                    End If
                End If
            Case ObjectTypeKeys.電源開閉器
                Dim powerSw As PowerSwitch = CType(startObj, PowerSwitch)
                If powerSw.PWOutItems.Count > 0 Then
                    If checkedList.ContainsKey(objType) = False Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If
                    If Not checkedList(objType).Contains(powerSw.Key) Then
                        '再帰処理で干渉を避けるためにチェック済オブジェクトリストに登録する
                        checkedList(objType).Add(powerSw.Key)
                        '終点が複数になることがあるから
                        For i As Integer = 0 To powerSw.PWOutItems.Count - 1
                            EnumSwitchConnectedIndoorUnits(powerSw.PWOutItems(i), list, checkedList)
                        Next
                    End If
                End If
            ' These types end the walk without adding anything to list.
            Case ObjectTypeKeys.全熱交換ユニット
            Case ObjectTypeKeys.氷蓄熱ユニット

        End Select

        Return Nothing
    End Function


    ''' <summary>
    ''' 配管長を取得する
    ''' </summary>
    ''' <param name="startTb">配管長を取得したい配管</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTubeLength(ByVal startTb As Tube, isBendEquivalentLength As Boolean) As Decimal
        ' Sums startTb with the chain on both sides; the other overload does the per-direction
        ' walk.
        Dim tubeLen As Decimal = startTb.Length

        ' Each direction starts at the neighbour, not at startTb, so startTb.Length is counted
        ' once here. Only the first item on each side is followed.
        If startTb.InItems.Count > 0 Then
            tubeLen += GetTubeLength(startTb.InItems(0), isBendEquivalentLength, True)
        End If
        If startTb.OutItems.Count > 0 Then
            tubeLen += GetTubeLength(startTb.OutItems(0), isBendEquivalentLength, False)
        End If

        ' This sum is returned as is; each side's value has already passed through
        ' ConvertValue.RoundUp with 2 in the overload.
        Return tubeLen
    End Function

    ''' <summary>
    ''' 配管長を取得する
    ''' </summary>
    ''' <param name="startObj">配管長を取得したい配管</param>
    ''' <param name="isInItem">trueのときはInItems、falseのときはOutItems(繋がってるオブジェクト)をたどる</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTubeLength(ByVal startObj As Object, isBendEquivalentLength As Boolean, ByVal isInItem As Boolean) As Decimal

        Dim tubeLen As Decimal = 0D
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        ' Tubes add their Length and continue; reducers add nothing but pass the walk through; the
        ' listed equipment types and any unlisted type end the chain adding 0.
        Select Case objType
            Case ObjectTypeKeys.配管
                Dim tb As Tube = CType(startObj, Tube)

                tubeLen += tb.Length

                ' isInItem is fixed for the whole chain, so one call only ever walks upstream or
                ' only downstream, following the first item each time.
                If isInItem = False Then
                    If tb.OutItems.Count > 0 Then
                        tubeLen += GetTubeLength(tb.OutItems(0), isBendEquivalentLength, isInItem)
                    End If
                Else
                    If tb.InItems.Count > 0 Then
                        tubeLen += GetTubeLength(tb.InItems(0), isBendEquivalentLength, isInItem)
                    End If
                End If
            Case ObjectTypeKeys.レデューサー
                Dim objRed As Reducer = CType(startObj, Reducer)
                If isInItem = False Then
                    If objRed.OutItems.Count > 0 Then
                        tubeLen += GetTubeLength(objRed.OutItems(0), isBendEquivalentLength, isInItem)
                    End If
                Else
                    If objRed.InItems.Count > 0 Then
                        tubeLen += GetTubeLength(objRed.InItems(0), isBendEquivalentLength, isInItem)
                    End If
                End If
            Case ObjectTypeKeys.室外機
            Case ObjectTypeKeys.室内機
            Case ObjectTypeKeys.全熱交換ユニット
            Case ObjectTypeKeys.氷蓄熱ユニット
            Case ObjectTypeKeys.分岐菅
            Case ObjectTypeKeys.トリプル
            Case ObjectTypeKeys.ヘッダー
            Case ObjectTypeKeys.電磁弁
        End Select


        ' Every level of the recursion passes its partial sum through ConvertValue.RoundUp with 2,
        ' so rounding is applied at each step of the chain rather than once on the final total.
        Return ConvertValue.RoundUp(tubeLen, 2)
    End Function


    ''' <summary>
    ''' 電源開閉器により制御されてる室外機を調べる
    ''' </summary>
    ''' <param name="ps">調べる電源開閉器のインスタンス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPowerSupplyWiringBottomConnectedOutdoorUnit(ByVal ps As PowerSwitch) As OutdoorUnit

        Dim finds As Object = Nothing
        ' The search runs only when the switch's first output is a PowerWire; any other first
        ' output returns Nothing.
        If ps.PWOutItems.Count > 0 AndAlso TypeOf ps.PWOutItems(0) Is PowerWire Then
            finds = ps.PWOutItems(0)
            ' Follows the first output of each wire with no visited set, returning at the first
            ' OutdoorUnit met.
            Do
                If TypeOf finds Is PowerWire Then
                    Dim objPw As PowerWire = CType(finds, PowerWire)
                    If objPw.PWOutItems.Count > 0 Then
                        finds = objPw.PWOutItems(0)
                    Else
                        finds = Nothing
                    End If
                End If
                ' A wire with no outputs ends the chain, and the result is Nothing.
                If finds Is Nothing Then
                    Return Nothing
                End If
                If TypeOf finds Is OutdoorUnit Then
                    Return CType(finds, OutdoorUnit)
                End If
            Loop Until TypeOf finds Is IndoorUnit
            Return Nothing
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 分岐管分岐設計：コントロール回路エリア設定で行う
    ''' 電源開閉器により制御されてる室内機で代表となる容量の室内機を一台調べる
    ''' </summary>
    ''' <param name="ps">調べる電源開閉器のインスタンス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSwitchConnectedMainIndoorUnit(ByVal ps As PowerSwitch) As IndoorUnit
        ' maxRank starting at 0 means a unit needs a rank above 0, or a rank of 0 with a UnitSize
        ' above 0, to be chosen; negative ranks never win.
        Dim maxRank As Integer = 0
        Dim maxRankIndoorUnit As IndoorUnit = Nothing
        Dim maxRankIndoorUnitCapa As Integer = 0

        '接続している室内機を列挙
        Dim connectedIndoorUnits As New List(Of IndoorUnit)
        ' Starting from the switch itself sends the walk through the 電源開閉器 branch, which follows
        ' all of the switch's outputs.
        EnumSwitchConnectedIndoorUnits(ps, connectedIndoorUnits, Nothing)

        For Each iu As IndoorUnit In connectedIndoorUnits
            ' Units whose category key has no entry in _ranks are skipped. A higher rank wins,
            ' then the larger UnitSize, and on a full tie the first unit found stays. Example: A
            ' rank 2 size 40, B rank 2 size 56, C rank 1 size 80 picks B.
            If _ranks.ContainsKey(iu.MasterDivision.CategoryKey) Then
                Dim curRank As Integer = _ranks(iu.MasterDivision.CategoryKey)
                If curRank > maxRank Then
                    maxRank = curRank
                    maxRankIndoorUnitCapa = iu.Master(False).UnitSize
                    maxRankIndoorUnit = iu
                ElseIf curRank = maxRank AndAlso iu.Master(False).UnitSize > maxRankIndoorUnitCapa Then
                    maxRankIndoorUnitCapa = iu.Master(False).UnitSize
                    maxRankIndoorUnit = iu
                End If
            End If
        Next

        ' Nothing when no connected unit has a ranked category.
        Return maxRankIndoorUnit

    End Function

    ''' <summary>
    ''' コントロール回路の一番大きな容量の室内機を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEtypeMainIndoorUnit() As IndoorUnit
        Dim maxRank As Integer = 0
        Dim maxRankIndoorUnit As IndoorUnit = Nothing
        Dim maxRankIndoorUnitCapa As Integer = 0

        ' Same rank-then-UnitSize selection as GetSwitchConnectedMainIndoorUnit, but over every
        ' indoor unit of the tubing system, whatever its wiring.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits.GetIndoorUnits
            If _ranks.ContainsKey(iu.MasterDivision.CategoryKey) Then
                Dim curRank As Integer = _ranks(iu.MasterDivision.CategoryKey)
                If curRank > maxRank Then
                    maxRank = curRank
                    maxRankIndoorUnitCapa = iu.Master(False).UnitSize
                    maxRankIndoorUnit = iu
                ElseIf curRank = maxRank AndAlso iu.Master(False).UnitSize > maxRankIndoorUnitCapa Then
                    maxRankIndoorUnitCapa = iu.Master(False).UnitSize
                    maxRankIndoorUnit = iu
                End If
            End If
        Next

        Return maxRankIndoorUnit
    End Function

    ''' <summary>
    ''' 電源配線系統の接続情報をクリアし、電源開閉器を起点に再設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshPowerSupplyWiringConnection()
        ' Links are cleared on all four object kinds first so that rebuilding adds no duplicate
        ' entries to old links.
        Dim searchedObjectList As List(Of Integer)
        For Each pw As PowerWire In Me._tubingSystem.PowerWires
            pw.PWInItems.Clear()
            pw.PWOutItems.Clear()
        Next
        For Each pw As PowerSwitch In Me._tubingSystem.PowerSwitches
            pw.PWInItems.Clear()
            pw.PWOutItems.Clear()
        Next
        For Each ou As OutdoorUnit In Me._tubingSystem.OutdoorUnits
            ou.PWInItems.Clear()
            ou.PWOutItems.Clear()
        Next
        For Each iu As IndoorUnit In Me._tubingSystem.IndoorUnits
            iu.PWInItems.Clear()
            iu.PWOutItems.Clear()
        Next

        ' One searched list is shared by all switches, so an object linked from an earlier switch
        ' is not linked again from a later one; the order of PowerSwitches decides ownership.
        searchedObjectList = New List(Of Integer)

        For Each ps As PowerSwitch In Me._tubingSystem.PowerSwitches
            ' The switch's own Shape.Key is marked first, and the walk starts from its Pin. Keys
            ' of all kinds share this one list, so they are looked up by Shape.Key alone.
            searchedObjectList.Add(ps.Shape.Key)
            SetPowerSupplyWiringConnection(ps, ps.Shape.Pin, searchedObjectList)
        Next
    End Sub

    ''' <summary>
    ''' オブジェクトが電源開閉器を起点とする配線に連なっていればポインタを設定する
    ''' </summary>
    ''' <param name="inObj">チェック対象オブジェクト</param>
    ''' <param name="pt">チェック対象オブジェクトの端点</param>
    ''' <param name="searchedObjectList">検索済オブジェクトIDのリスト</param>
    ''' <remarks></remarks>
    Private Sub SetPowerSupplyWiringConnection(ByVal inObj As Object, ByVal pt As SdoPoint, ByVal searchedObjectList As List(Of Integer))
        ' Set when this object has linked onward to another wire; in the wire branch it suppresses
        ' the search for indoor and outdoor units.
        Dim controlExist As Boolean = False

        Dim objType As ObjectTypeKeys = GetObjectType(inObj)
        Select Case objType
            Case ObjectTypeKeys.電源開閉器
                'オブジェクトが電源開閉器なら
                'まず電源配線とちぇっくする
                Dim ps As PowerSwitch = CType(inObj, PowerSwitch)
                For Each pw As PowerWire In Me._tubingSystem.PowerWires

                    'すでに検索済みのオブジェクトならチェックする必要なし
                    If searchedObjectList.Contains(pw.Shape.Key) Then
                        Continue For
                    End If
                    'ハンドリング、電源配線の始点終点の位置で処理を分けている
                    Dim iC As Integer = -1
                    ' pt is matched exactly against the wire's first or last vertex, and iC
                    ' becomes the opposite end, which is the next point the walk continues from.
                    ' Example: a 4-vertex wire whose vertex 0 equals the pin gives iC = 3.
                    If pt.Identical(pw.Shape.Vertexes.Item(0)) Then
                        'オブジェクト終点と電源配線始点と一致
                        iC = pw.Shape.Vertexes.Count - 1
                    ElseIf pt.Identical(pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)) Then
                        '電源配線終点と一致
                        iC = 0
                    End If

                    'もし一致するなら
                    If iC <> -1 Then
                        '電源開閉器電源配線を連結
                        pw.PWInItems.Add(ps)
                        ' Links are made in both directions: the wire records the switch as input
                        ' and the switch records the wire as output.
                        ps.PWOutItems.Add(pw)

                        searchedObjectList.Add(pw.Shape.Key)
                        SetPowerSupplyWiringConnection(pw, pw.Shape.Vertexes.Item(iC), searchedObjectList)
                        controlExist = True
                        ' A switch links only the first matching unsearched wire; any other wire
                        ' touching the pin stays unlinked from this switch.
                        Exit Sub
                    End If

                Next

            Case ObjectTypeKeys.電源配線
                Dim pw As PowerWire = CType(inObj, PowerWire)
                ' Unlike the switch branch, every unsearched wire touching pt is linked and
                ' followed, which lets a wire branch into several wires.
                For Each otherPw As PowerWire In Me._tubingSystem.PowerWires
                    'すでに検索済みのオブジェクトならチェックする必要なし
                    If searchedObjectList.Contains(otherPw.Shape.Key) Then
                        Continue For
                    End If
                    Dim iC As Integer = -1
                    If pt.Identical(otherPw.Shape.Vertexes.Item(0)) Then
                        'オブジェクト終点と電源配線始点と一致
                        iC = otherPw.Shape.Vertexes.Count - 1
                    ElseIf pt.Identical(otherPw.Shape.Vertexes.Item(otherPw.Shape.Vertexes.Count - 1)) Then
                        '電源配線終点と一致
                        iC = 0
                    End If

                    'もし一致するなら
                    If iC <> -1 Then
                        '電源配線同士を連結
                        otherPw.PWInItems.Add(pw)
                        pw.PWOutItems.Add(otherPw)
                        searchedObjectList.Add(otherPw.Shape.Key)
                        SetPowerSupplyWiringConnection(otherPw, otherPw.Shape.Vertexes.Item(iC), searchedObjectList)
                        controlExist = True
                    End If
                Next
                ' Only a wire with no onward wire is tested against indoor units; either end
                ' vertex of this wire inside the unit's RectRegion counts, and the first such unit
                ' wins.
                If controlExist = False Then
                    For Each iu As IndoorUnit In Me._tubingSystem.IndoorUnits
                        'すでに検索済みのオブジェクトならチェックする必要なし
                        If iu.Shape Is Nothing OrElse searchedObjectList.Contains(iu.Shape.Key) Then
                            Continue For
                        End If
                        Dim cp As Integer = -1

                        If SdoTools.PointInRect(iu.Shape.RectRegion, pw.Shape.Vertexes.Item(0)) Then
                            'オブジェクト終点と電源配線始点と一致
                            cp = pw.Shape.Vertexes.Count - 1
                        ElseIf SdoTools.PointInRect(iu.Shape.RectRegion, pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)) Then
                            '電源配線終点と一致
                            cp = 0
                        End If

                        'もし一致するなら
                        If cp <> -1 Then
                            '電源配線と室内機を連結
                            iu.PWInItems.Add(pw)
                            ' The walk does not recurse into the unit, so linking stops at the
                            ' first unit reached on each path.
                            pw.PWOutItems.Add(iu)
                            searchedObjectList.Add(iu.Shape.Key)
                            Exit For
                        End If
                    Next
                End If


                ' Linking an indoor unit does not set controlExist, so this outdoor-unit search
                ' still runs, and the same wire can end up linked to both kinds of unit.
                If controlExist = False Then
                    For Each ou As OutdoorUnit In Me._tubingSystem.OutdoorUnits
                        'すでに検索済みのオブジェクトならチェックする必要なし
                        If ou.Shape Is Nothing OrElse searchedObjectList.Contains(ou.Shape.Key) Then
                            Continue For
                        End If
                        Dim cp As Integer = -1

                        If SdoTools.PointInRect(ou.Shape.RectRegion, pw.Shape.Vertexes.Item(0)) Then
                            'オブジェクト終点と電源配線始点と一致
                            cp = pw.Shape.Vertexes.Count - 1
                        ElseIf SdoTools.PointInRect(ou.Shape.RectRegion, pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)) Then
                            '電源配線終点と一致
                            cp = 0
                        End If

                        'もし一致するなら
                        If cp <> -1 Then
                            '電源配線と室外機を連結
                            ou.PWInItems.Add(pw)
                            pw.PWOutItems.Add(ou)
                            searchedObjectList.Add(ou.Shape.Key)
                            Exit Sub
                        End If
                    Next
                End If
            ' This method's own recursion passes only wires, so this branch runs only when an
            ' outdoor unit is passed in directly. It links the first unsearched wire with an end
            ' inside the unit's rectangle as the unit's output, without walking further.
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = CType(inObj, OutdoorUnit)
                For Each pw As PowerWire In Me._tubingSystem.PowerWires

                    'すでに検索済みのオブジェクトならチェックする必要なし
                    If searchedObjectList.Contains(pw.Shape.Key) Then
                        Continue For
                    End If

                    Dim ncp As Integer = -1
                    If SdoTools.PointInRect(ou.Shape.RectRegion, pw.Shape.Vertexes.Item(0)) Then
                        'オブジェクト終点と電源配線始点と一致
                        ncp = pw.Shape.Vertexes.Count - 1
                    ElseIf SdoTools.PointInRect(ou.Shape.RectRegion, pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)) Then
                        '電源配線終点と一致
                        ncp = 0
                    End If
                    'もし一致するなら
                    If ncp <> -1 Then
                        ou.PWOutItems.Add(pw)
                        pw.PWInItems.Add(ou)

                        searchedObjectList.Add(pw.Shape.Key)
                        controlExist = True
                        '通常、次を探す必要はないので
                        Exit Sub
                    End If
                Next
            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = CType(inObj, IndoorUnit)
                ' Indoor units without a Shape get no links; otherwise this works like the
                ' outdoor-unit branch.
                If iu.Shape Is Nothing = False Then
                    For Each pw As PowerWire In Me._tubingSystem.PowerWires

                        'すでに検索済みのオブジェクトならチェックする必要なし
                        If searchedObjectList.Contains(pw.Shape.Key) Then
                            Continue For
                        End If

                        Dim ncp As Integer = -1
                        If SdoTools.PointInRect(iu.Shape.RectRegion, pw.Shape.Vertexes.Item(0)) Then
                            'オブジェクト終点と電源配線始点と一致
                            ncp = pw.Shape.Vertexes.Count - 1
                        ElseIf SdoTools.PointInRect(iu.Shape.RectRegion, pw.Shape.Vertexes.Item(pw.Shape.Vertexes.Count - 1)) Then
                            '電源配線終点と一致
                            ncp = 0
                        End If
                        'もし一致するなら
                        If ncp <> -1 Then
                            iu.PWOutItems.Add(pw)
                            pw.PWInItems.Add(iu)

                            searchedObjectList.Add(pw.Shape.Key)
                            controlExist = True
                            '通常、次を探す必要はないので
                            Exit Sub
                        End If
                    Next
                End If
            ' Any other object type is ignored and gets no links.
            Case Else
        End Select
    End Sub

#End Region
End Class
