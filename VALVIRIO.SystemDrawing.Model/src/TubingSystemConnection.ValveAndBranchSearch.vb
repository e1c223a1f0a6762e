' Walks the tubing system's connection graph, where each object lists upstream neighbours in
' InItems and downstream neighbours in OutItems, and GetObjectType picks which cast and rule apply
' to each node. FindUpperShuroffValves gathers the shutoff valves upstream of an object.
' FindLowerFirstBranch follows first outlets downstream to the nearest splitting point, and
' GetTubeInsideConnectedObjectType reports what feeds a tube, looking through reducers.
' GetBottomConnectedTubes collects downstream tubes in an order that depends on unit counts and
' drawing position. Each walk takes an optional visited collection that the recursion passes down
' unchanged, so loops end and a caller can share one collection across several calls.
Imports Belnedex.CadDrawing

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' 対象オブジェクトより上流のシャットオフバルブを検索する
    ''' </summary>
    ''' <param name="startObj">検索対象オブジェクト</param>
    ''' <param name="checkedList">検索済み対象格納List</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindUpperShuroffValves(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As List(Of ShutoffValve)

        ' A new visited list is created only on the outermost call; recursive calls share it, so
        ' an object reachable by two routes is expanded once and the second route contributes
        ' nothing.
        If checkedList Is Nothing Then checkedList = New List(Of Object)
        Dim ret As New List(Of ShutoffValve)


        ' Visited objects are matched with List.Contains on the object itself, not its Key, and a
        ' revisit returns an empty list, which ends cycles in the upstream links.
        If Not checkedList.Contains(startObj) Then
            checkedList.Add(startObj)
        Else
            Return ret
        End If

        ' Connector types recurse into every InItems entry and concatenate the results in
        ' depth-first order. A shutoff valve ends its path, so valves further upstream behind it
        ' are not collected. Types not listed return an empty list. Example: a header fed by two
        ' tubes, each coming from its own valve, yields both valves.
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tb As Tube = startObj
                For Each Item In tb.InItems
                    ret.AddRange(FindUpperShuroffValves(Item, checkedList))
                Next
            Case ObjectTypeKeys.分岐菅
                Dim bc As Branch = startObj
                ' A Branch with no Shape that is not IsOuConnect is searched through the riser
                ' that SearchRiserFromBranch finds for its Key, instead of through its own
                ' InItems.
                If bc.Shape Is Nothing AndAlso Not bc.IsOuConnect Then
                    '台数集計のために演算などの都合で分岐柱が作成せれていないケースがあることに対応
                    ret.AddRange(FindUpperShuroffValves(_tubingSystem.Risers.SearchRiserFromBranch(bc.Key), checkedList))
                Else
                    For Each Item In bc.InItems
                        ret.AddRange(FindUpperShuroffValves(Item, checkedList))
                    Next
                End If
            Case ObjectTypeKeys.ヘッダー
                Dim hd As HeaderJoint = startObj
                For Each Item In hd.InItems
                    ret.AddRange(FindUpperShuroffValves(Item, checkedList))
                Next
            Case ObjectTypeKeys.電磁弁
                Dim vl As FlowSelector = startObj
                For Each Item In vl.InItems
                    ret.AddRange(FindUpperShuroffValves(Item, checkedList))
                Next
            Case ObjectTypeKeys.立ち管
                Dim Riser As Riser = startObj
                For Each Item In Riser.InItems
                    ret.AddRange(FindUpperShuroffValves(Item, checkedList))
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim Valve As ShutoffValve = startObj
                ' ret is created empty on this call, so this check passes; valves met by two
                ' routes are kept out by checkedList, because the valve was marked visited above.
                If Not ret.Contains(Valve) Then
                    ret.Add(Valve)
                End If
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' 対象オブジェクトより最も近い下流分岐を検索する
    ''' </summary>
    ''' <param name="startObj">検索開始オブジェクト</param>
    ''' <param name="checkedList">除外オブジェクト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindLowerFirstBranch(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As Object

        ' Same visited rule as the upstream search: a revisited object yields Nothing.
        If checkedList Is Nothing Then checkedList = New List(Of Object)

        Dim ret As Object = Nothing

        If Not checkedList.Contains(startObj) Then
            checkedList.Add(startObj)
        Else
            Return ret
        End If

        ' Tubes, single flow selectors, single-outlet risers and valves pass the search on through
        ' OutItems(0) only, so other outlets are never explored. Headers and branches are returned
        ' at once, including when startObj itself is one. Example: tube → valve → tube → branch
        ' returns that branch.
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tb As Tube = startObj
                If tb.OutItems.Count > 0 Then
                    Return FindLowerFirstBranch(tb.OutItems(0), checkedList)
                End If
            Case ObjectTypeKeys.ヘッダー, ObjectTypeKeys.分岐菅
                Return startObj
            Case ObjectTypeKeys.電磁弁
                Dim vl As FlowSelector = startObj
                ' A flow selector whose Master.IsMulti is set counts as a split point whatever its
                ' outlet count.
                If vl.Master.IsMulti Then
                    Return startObj
                End If
                If vl.OutItems.Count > 0 Then
                    Return FindLowerFirstBranch(vl.OutItems(0), checkedList)
                End If
            Case ObjectTypeKeys.立ち管
                Dim Riser As Riser = startObj
                ' A riser with two or more outlets is a split point; a riser with no outlets falls
                ' through to Nothing.
                If Riser.OutItems.Count > 1 Then
                    Return startObj
                ElseIf Riser.OutItems.Count = 1 Then
                    Return FindLowerFirstBranch(Riser.OutItems(0), checkedList)
                End If
            Case ObjectTypeKeys.シャットオフバルブ
                Dim Valve As ShutoffValve = startObj
                If Valve.OutItems.Count > 0 Then
                    Return FindLowerFirstBranch(Valve.OutItems(0), checkedList)
                End If
        End Select

        ' Nothing here means a dead end, a revisit, or a type with no rule, such as an indoor
        ' unit.
        Return ret
    End Function

    ''' <summary>
    ''' 配管の入力オブジェクトがレデューサーに接続している場合も対象とする
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTubeInsideConnectedObjectType(ByVal tb As Tube, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As ObjectTypeKeys

        ' Visited tubes are recorded by Key under the 配管 entry; the dictionary shape matches the
        ' one GetBottomConnectedTubes uses.
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

        ' A tube with no inlet reports None.
        If tb.InItems.Count > 0 Then
            If Not checkedList.ContainsKey(ObjectTypeKeys.配管) Then
                checkedList.Add(ObjectTypeKeys.配管, New List(Of Integer))
            End If

            ' When the first inlet is a Reducer whose first inlet is a Tube, the answer comes from
            ' that tube instead. Example: tube A ← reducer ← tube B ← header gives the header's
            ' type for tube A.
            If Not checkedList.Item(ObjectTypeKeys.配管).Contains(tb.Key) Then
                checkedList.Item(ObjectTypeKeys.配管).Add(tb.Key)
                If TypeOf tb.InItems(0) Is Reducer Then
                    Dim redc As Reducer = tb.InItems(0)
                    If redc.InItems.Count > 0 Then
                        If TypeOf redc.InItems(0) Is Tube Then
                            Return GetTubeInsideConnectedObjectType(redc.InItems(0), checkedList)
                        End If
                    End If
                End If
            End If
            ' Reached when the inlet is not a reducer, the reducer has no tube in front, or this
            ' tube was already visited; only InItems(0) is examined, and the result can be the
            ' reducer's own type.
            Return GetObjectType(tb.InItems(0))
        Else
            Return ObjectTypeKeys.None
        End If

    End Function

    ''' <summary>
    ''' 指定オブジェクトの下を通る配管を検索する
    ''' </summary>
    ''' <param name="startObj">対象オブジェクト(配管、立ち菅、分岐菅、ヘッダー、電磁弁)</param>
    ''' <returns>下を通る配管</returns>
    ''' <remarks></remarks>
    Public Function GetBottomConnectedTubes(ByVal startObj As Object, ByVal tubes As List(Of Tube), Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) _
                         As Decimal
        Dim Distance As Decimal = 0
        ' On an IMS system startObj and checkedList are ignored: every tube of the system is
        ' appended, ordered by IMS_Positon, and a tube whose position is already taken is skipped,
        ' so the first one in _tubingSystem.Tubes wins.
        If _tubingSystem.IsIMS Then
            Dim sl As New SortedList(Of GlobalModule.UnitIndex, Tube)
            For Each Item As Tube In _tubingSystem.Tubes
                If Not sl.ContainsKey(Item.IMS_Positon) Then
                    sl.Add(Item.IMS_Positon, Item)
                End If
            Next
            tubes.AddRange(sl.Values)

            ' The Boolean from Any is converted implicitly to the Decimal return type.
            Return tubes.Any()

        Else

            ' On this path results come back only through the caller's tubes list, appended in
            ' depth-first order.
            If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

            Select Case GetObjectType(startObj)
                ' Indoor units, heat exchangers, ice storage units, triples and (below) end caps
                ' end the walk without adding anything.
                Case ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.氷蓄熱ユニット
                Case ObjectTypeKeys.トリプル
                Case ObjectTypeKeys.分岐菅
                    Dim TubeObj As Branch = startObj
                    ' Same substitution as the upstream search: the branch's riser is walked, and
                    ' the branch itself is not marked visited.
                    If TubeObj.Shape Is Nothing AndAlso Not TubeObj.IsOuConnect Then
                        '台数集計のために演算などの都合で分岐柱が作成せれていないケースがあることに対応
                        Call GetBottomConnectedTubes(_tubingSystem.Risers.SearchRiserFromBranch(TubeObj.Key), tubes, checkedList)
                    Else
                        If TubeObj.OutItems.Count <= 0 Then
                            Exit Select
                        End If
                        ' Visited Keys are kept per object type, so equal Key numbers on different
                        ' types do not block each other.
                        If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                            checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                        End If

                        If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                            checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                        Else
                            Exit Select
                        End If

                        '2本の配管のどちらがより右側にあるのか判定し、ソートする

                        Dim sl As New SortedList(Of Decimal, Integer)

                        ' Outlets are ordered by the count from GetBottomConnectedIndoorUnits,
                        ' smallest subtree first; equal counts are nudged by 0.1 until unique.
                        ' Example: counts 3, 1, 3 give keys 3, 1, 3.1, so the visit order is
                        ' outlet 1, 0, 2.
                        For OutIdx As Integer = 0 To TubeObj.OutItems.Count - 1
                            Dim de As Decimal = GetBottomConnectedIndoorUnits(TubeObj.OutItems(OutIdx), Nothing).Count
                            Do While sl.ContainsKey(de) '重複している場合に
                                de = CDec(de) + 0.1
                            Loop
                            sl.Add(de, OutIdx)
                        Next

                        ' When exactly two outlets each feed one unit (keys 1 and 1.1), the count
                        ' gives no order, so drawing position decides; both outlets are cast to
                        ' Tube here.
                        If sl.Count = 2 AndAlso sl.Keys(0) = 1 AndAlso sl.Keys(1) = 1.1 Then
                            Dim Tube1 As Tube = TubeObj.OutItems(0)
                            Dim Tube2 As Tube = TubeObj.OutItems(1)
                            sl.Clear()

                            ' The new keys 0 and 1 are visit positions and the values are outlet
                            ' indexes. With equal X, the outlet with greater or equal Pin.Y goes
                            ' first. Otherwise outlet 0 goes first only if it shares the branch's
                            ' X and outlet 1 does not. Example: branch X=10, outlet 0 X=10, outlet
                            ' 1 X=15 gives outlet 0 first.
                            If Tube1.Shape.Pin.X = Tube2.Shape.Pin.X Then
                                If Tube1.Shape.Pin.Y >= Tube2.Shape.Pin.Y Then
                                    sl.Add(0, 0)
                                    sl.Add(1, 1)
                                Else
                                    sl.Add(0, 1)
                                    sl.Add(1, 0)
                                End If
                            ElseIf Tube1.Shape.Pin.X = TubeObj.Shape.Pin.X AndAlso Tube2.Shape.Pin.X <> TubeObj.Shape.Pin.X Then
                                sl.Add(0, 0)
                                sl.Add(1, 1)
                            Else
                                sl.Add(0, 1)
                                sl.Add(1, 0)
                            End If
                        End If

                        For Each OutIdx As Integer In sl.Values
                            Call GetBottomConnectedTubes(TubeObj.OutItems(OutIdx), tubes, checkedList)
                        Next
                    End If
                ' Headers visit every outlet in stored order, with no sorting.
                Case ObjectTypeKeys.ヘッダー
                    Dim TubeObj As HeaderJoint = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If
                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                    Else
                        Exit Select
                    End If

                    For Each Item In TubeObj.OutItems
                        Call GetBottomConnectedTubes(Item, tubes, checkedList)
                    Next

                ' Flow selectors also visit every outlet in stored order.
                Case ObjectTypeKeys.電磁弁
                    Dim TubeObj As FlowSelector = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If

                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                    Else
                        Exit Select
                    End If

                    For Each Item In TubeObj.OutItems
                        Call GetBottomConnectedTubes(Item, tubes, checkedList)
                    Next
                ' A tube with no outlet exits before it is added, so dead-end tubes are not
                ' collected.
                Case ObjectTypeKeys.配管
                    Dim TubeObj As Tube = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If

                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                        tubes.Add(TubeObj)
                    Else
                        Exit Select
                    End If
                    ' Only the first outlet of a tube is followed.
                    Call GetBottomConnectedTubes(TubeObj.OutItems(0), tubes, checkedList)
                Case ObjectTypeKeys.立ち管
                    Dim TubeObj As Riser = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If

                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                    Else
                        Exit Select
                    End If

                    ' Risers use the same count-then-position ordering as branches.
                    Dim sl As New SortedList(Of Decimal, Integer)
                    For OutIdx As Integer = 0 To TubeObj.OutItems.Count - 1
                        Dim de As Decimal = GetBottomConnectedIndoorUnits(TubeObj.OutItems(OutIdx), Nothing).Count
                        Do While sl.ContainsKey(de) '重複している場合に
                            de = CDec(de) + 0.1
                        Loop
                        sl.Add(de, OutIdx)
                    Next

                    If sl.Count = 2 AndAlso sl.Keys(0) = 1 AndAlso sl.Keys(1) = 1.1 Then
                        ' TryCast is used because a riser outlet need not be a Tube; if one of the
                        ' two is not a Tube, the other is visited first.
                        Dim Tube1 As Tube = TryCast(TubeObj.OutItems(0), Tube)
                        Dim Tube2 As Tube = TryCast(TubeObj.OutItems(1), Tube)
                        sl.Clear()

                        If Tube1 Is Nothing Then
                            sl.Add(0, 1)
                            sl.Add(1, 0)
                        ElseIf Tube2 Is Nothing Then
                            sl.Add(0, 0)
                            sl.Add(1, 1)

                        ElseIf Tube1.Shape.Pin.X = Tube2.Shape.Pin.X Then
                            If Tube1.Shape.Pin.Y >= Tube2.Shape.Pin.Y Then
                                sl.Add(0, 0)
                                sl.Add(1, 1)
                            Else
                                sl.Add(0, 1)
                                sl.Add(1, 0)
                            End If
                        ElseIf Tube1.Shape.Pin.X = TubeObj.Shape.Pin.X AndAlso Tube2.Shape.Pin.X <> TubeObj.Shape.Pin.X Then
                            sl.Add(0, 0)
                            sl.Add(1, 1)
                        Else
                            sl.Add(0, 1)
                            sl.Add(1, 0)
                        End If
                    End If

                    For Each Item In sl.Values
                        Call GetBottomConnectedTubes(TubeObj.OutItems(Item), tubes, checkedList)
                    Next
                Case ObjectTypeKeys.エンドキャップ
                ' Valves visit every outlet in stored order.
                Case ObjectTypeKeys.シャットオフバルブ
                    Dim TubeObj As ShutoffValve = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If
                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                    Else
                        Exit Select
                    End If
                    For Each Item In TubeObj.OutItems
                        Call GetBottomConnectedTubes(Item, tubes, checkedList)
                    Next
                ' PMV kits visit every outlet in stored order, like valves and headers.
                Case ObjectTypeKeys.PMVキット
                    Dim TubeObj As PmvKit = startObj
                    If TubeObj.OutItems.Count <= 0 Then
                        Exit Select
                    End If
                    If Not checkedList.ContainsKey(GetObjectType(startObj)) Then
                        checkedList.Add(GetObjectType(startObj), New List(Of Integer))
                    End If
                    If Not checkedList.Item(GetObjectType(startObj)).Contains(TubeObj.Key) Then
                        checkedList.Item(GetObjectType(startObj)).Add(TubeObj.Key)
                    Else
                        Exit Select
                    End If
                    For Each Item In TubeObj.OutItems
                        Call GetBottomConnectedTubes(Item, tubes, checkedList)
                    Next
            End Select
        End If

        ' The non-IMS result is Distance passed through ConvertValue.RoundUp with 2 places.
        Return ConvertValue.RoundUp(Distance, 2)

    End Function

End Class
