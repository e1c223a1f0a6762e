' Walks the tubing graph through each element's InItems and OutItems to do four jobs: sum tube
' lengths below a start element, measure the main run from a start element, find the last tube or
' riser passed going upstream, and collect the outdoor units above an element. Each walk picks a
' case with GetObjectType and recurses. It carries a visited record that a caller may share across
' calls. The length and outdoor-unit walks key that record by object type and integer Key, while
' the upstream-tube search holds the objects themselves. A branch with no Shape that is not
' connected to an outdoor unit is crossed by looking up its riser in _tubingSystem.Risers.
Imports ST.Common

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' 最下部の配管長さを取得する
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="equivalent"></param>
    ''' <param name="endObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function GetBottomConnectedTubeLength(ByVal startObj As Object, Optional ByVal equivalent As Boolean = False, Optional ByVal endObj As Object = Nothing, _
                                    Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Decimal

        GetBottomConnectedTubeLength = 0

        ' The end object is checked on every recursive call, so the walk stops where it reaches
        ' endObj and endObj adds nothing. When endObj is left as Nothing, this check is only true
        ' for a Nothing start.
        If endObj Is startObj Then
            Exit Function
        End If

        GetBottomConnectedTubeLength = 0

        Dim length As Decimal = 0

        ' One visited dictionary is created at the top call and passed down, so every branch of
        ' the walk shares it. Keys are kept per object type, so a tube and a branch with the same
        ' integer Key do not block each other.
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        End If

        ' Types with no case here, such as indoor units, fall through and give 0, which ends that
        ' path.
        Dim type As ObjectTypeKeys = GetObjectType(startObj)
        Select Case type
            Case ObjectTypeKeys.室外機
                Dim outdoorUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                If outdoorUnit.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(outdoorUnit.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(outdoorUnit.Key)

                    ' An outdoor unit is followed only through its first output.
                    length += GetBottomConnectedTubeLength(outdoorUnit.OutItems(0), equivalent, endObj, checkedList)
                End If
            Case ObjectTypeKeys.配管
                Dim tube As Tube = CType(startObj, Tube)
                ' A tube's own length is added before its visited check, and a tube with no
                ' outputs is counted without its Key being recorded.
                Dim l As Decimal = If(equivalent, tube.EquivalentLength, tube.Length)
                length += l

                If tube.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(tube.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(tube.Key)

                    ' Tubes are followed through OutItems(0) only; splitting happens at branches,
                    ' headers and accessories.
                    length += GetBottomConnectedTubeLength(tube.OutItems(0), equivalent, endObj, checkedList)
                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch As Branch = CType(startObj, Branch)
                ' A branch with no Shape that is not connected to an outdoor unit is not marked
                ' visited here. The walk jumps to the riser found for the branch Key and continues
                ' from that riser.
                If (branch.Shape Is Nothing AndAlso branch.IsOuConnect = False) Then
                    '出力先の立ち管へ

                    Dim riser As Riser = _tubingSystem.Risers.SearchRiserFromBranch(branch.Key)
                    length += GetBottomConnectedTubeLength(riser, equivalent, endObj, checkedList)
                Else
                    If branch.OutItems.Count > 0 Then
                        If Not checkedList.ContainsKey(type) Then
                            checkedList.Add(type, New List(Of Integer))
                        End If
                        If checkedList.Item(type).Contains(branch.Key) Then
                            Exit Select
                        End If
                        checkedList.Item(type).Add(branch.Key)

                        ' Every output of a branch is summed, so the result is the total tubing
                        ' below the start, not one path. For example, a branch feeding tubes of
                        ' 3.0 and 4.5 with nothing beyond them gives 7.5.
                        For Each item In branch.OutItems
                            length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.ヘッダー
                Dim header As HeaderJoint = CType(startObj, HeaderJoint)
                If header.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(header.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(header.Key)

                    For Each item In header.OutItems
                        length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                    Next
                End If

            Case ObjectTypeKeys.電磁弁
                Dim flowSelector As FlowSelector = CType(startObj, FlowSelector)
                If flowSelector.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(flowSelector.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(flowSelector.Key)

                    For Each item In flowSelector.OutItems
                        length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                    Next
                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve As ShutoffValve = CType(startObj, ShutoffValve)
                If shutoffValve.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(shutoffValve.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(shutoffValve.Key)

                    For Each item In shutoffValve.OutItems
                        length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                    Next
                End If

            Case ObjectTypeKeys.PMVキット
                Dim pmv As PmvKit = CType(startObj, PmvKit)
                If pmv.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    ' Same visited rule as the other cases, written as a positive test instead of
                    ' Exit Select.
                    If Not checkedList.Item(type).Contains(pmv.Key) Then
                        checkedList.Item(type).Add(pmv.Key)
                        For Each item In pmv.OutItems
                            length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = CType(startObj, Riser)
                If riser.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(riser.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(riser.Key)

                    ' Each output below the riser is summed first; the riser's own tube is then
                    ' added below.
                    For Each item In riser.OutItems
                        length += GetBottomConnectedTubeLength(item, equivalent, endObj, checkedList)
                    Next

                    ' The riser's own tube is added once per riser, whatever its output count.
                    ' In equivalent mode it is EquivalentLengthRatio times Length, so a ratio of
                    ' 1.2 on 5.0 gives 6.0.
                    If riser.Tube IsNot Nothing Then
                        If (equivalent) Then
                            length += _tubingSystem.EquivalentLengthRatio * riser.Tube.Length
                        Else
                            length += riser.Tube.Length
                        End If
                    End If
                End If
        End Select

        ' The sum is passed through ConvertValue.RoundUp with 2 at every recursion level, so each
        ' partial sum goes through it, not only the final total.
        Return ConvertValue.RoundUp(length, 2)
    End Function

    ''' <summary>
    ''' 主要配管の配管長さを取得する
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="equivalent"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function GetMainTubeLength(ByVal startObj As Object, Optional ByVal equivalent As Boolean = False, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing _
                                         , Optional ByRef tubeList As List(Of Tube) = Nothing) As Decimal

        ' The function name doubles as the running total; each case adds to it and the recursive
        ' results are added on top.
        GetMainTubeLength = 0
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        End If

        ' tubeList is ByRef, so a caller that passes its own list, or a variable holding Nothing,
        ' receives the tubes collected by the whole walk.
        If tubeList Is Nothing Then
            tubeList = New List(Of Tube)
        End If

        Dim type As ObjectTypeKeys = GetObjectType(startObj)
        Select Case type
            Case ObjectTypeKeys.室外機
                Dim outdoorUnit As OutdoorUnit = CType(startObj, OutdoorUnit)

                If outdoorUnit.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(outdoorUnit.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(outdoorUnit.Key)

                    ' An outdoor unit is followed only through its first output.
                    GetMainTubeLength += GetMainTubeLength(outdoorUnit.OutItems(0), equivalent, checkedList, tubeList)
                End If

            Case ObjectTypeKeys.配管
                Dim tube As Tube = CType(startObj, Tube)
                Dim length As Decimal = If(equivalent, tube.EquivalentLength, tube.Length)
                GetMainTubeLength += length

                If tube.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(tube.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(tube.Key)

                    ' The tube is appended after its downstream call returns, so tubeList fills
                    ' deepest first. A tube with no outputs adds its length but is never put in
                    ' tubeList.
                    GetMainTubeLength += GetMainTubeLength(tube.OutItems(0), equivalent, checkedList, tubeList)
                    tubeList.Add(tube)
                End If

            ' Branches, headers, flow selectors and PMV kits have empty cases, so the main run
            ' ends at the first of them and they add 0. VB Select Case does not fall through to
            ' the next case.
            Case ObjectTypeKeys.分岐菅
            Case ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁
            Case ObjectTypeKeys.シャットオフバルブ
                ' A shutoff valve is passed through to all its outputs without a visited check,
                ' and it adds no length of its own.
                Dim shutoffValve As ShutoffValve = CType(startObj, ShutoffValve)
                For Each item In shutoffValve.OutItems
                    GetMainTubeLength += GetMainTubeLength(item, equivalent, checkedList, tubeList)
                Next
            Case ObjectTypeKeys.PMVキット
            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = CType(startObj, Riser)

                If riser.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If checkedList.Item(type).Contains(riser.Key) Then
                        Exit Select
                    End If
                    checkedList.Item(type).Add(riser.Key)

                    ' A riser marked IsBranch does not continue to its outputs; only its own tube
                    ' is counted. Example: outdoor unit, then tube 2.0, then a non-branch riser
                    ' whose tube is 3.0, then tube 1.5, then a branch. This gives 1.5 + 3.0 + 2.0
                    ' = 6.5, and tubeList is filled as tube 1.5, the riser tube, then tube 2.0.
                    If Not riser.IsBranch Then
                        GetMainTubeLength += GetMainTubeLength(riser.OutItems(0), equivalent, checkedList, tubeList)
                    End If

                    If riser.Tube IsNot Nothing Then

                        If (equivalent) Then
                            ' In equivalent mode the riser tube is scaled by the system ratio
                            ' rather than read from an EquivalentLength property, unlike plain
                            ' tubes.
                            GetMainTubeLength += _tubingSystem.EquivalentLengthRatio * riser.Tube.Length
                        Else
                            GetMainTubeLength += riser.Tube.Length
                        End If
                        tubeList.Add(riser.Tube)
                    End If

                End If
        End Select

        ' As in the bottom-length walk, rounding is applied at every recursion level.
        Return ConvertValue.RoundUp(GetMainTubeLength, 2)

    End Function


    ''' <summary>
    ''' 指定配管の（室外機、分岐、付属品）接続前の配管取得
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function GetPipingBeforeUpstreamUnitOrAccessory(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing, Optional ByVal lastTube As Object = Nothing) As Object

        ' Visited objects are held by reference in a plain list, not by type and Key as in the
        ' other walks.
        If checkedList Is Nothing Then
            checkedList = New List(Of Object)
        End If

        If Not checkedList.Contains(startObj) Then
            checkedList.Add(startObj)
        Else
            ' Reaching an object already passed ends the search with Nothing, so a loop yields no
            ' tube.
            Return Nothing
        End If

        Dim type As ObjectTypeKeys = GetObjectType(startObj)
        Select Case type
            ' Outdoor units, indoor units, branches, headers, flow selectors and shutoff valves
            ' all end the search and return the last tube or riser passed. If the start itself is
            ' one of these, that is the lastTube argument, which defaults to Nothing.
            Case ObjectTypeKeys.室外機
                Return lastTube
            Case ObjectTypeKeys.室内機
                Return lastTube
            Case ObjectTypeKeys.分岐菅
                Return lastTube
            Case ObjectTypeKeys.配管
                Dim tube As Tube = CType(startObj, Tube)
                If tube.InItems.Count > 0 Then
                    ' lastTube is updated before stepping to the first input, so the value
                    ' returned is the most upstream tube before the stopping element. Example:
                    ' tube A fed by tube B fed by a branch returns B.
                    lastTube = tube
                    Return GetPipingBeforeUpstreamUnitOrAccessory(tube.InItems(0), checkedList, lastTube)
                End If
            Case ObjectTypeKeys.ヘッダー
                Return lastTube
            Case ObjectTypeKeys.電磁弁
                Return lastTube
            Case ObjectTypeKeys.シャットオフバルブ
                Return lastTube
            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = CType(startObj, Riser)
                ' A riser tied to a branch stops the walk without itself becoming lastTube. A
                ' riser with no branch becomes lastTube and the walk continues through its first
                ' input.
                If riser.Branch IsNot Nothing Then
                    Return lastTube
                Else
                    If riser.InItems.Count > 0 Then
                        lastTube = riser
                        Return GetPipingBeforeUpstreamUnitOrAccessory(riser.InItems(0), checkedList, lastTube)
                    End If
                End If

        End Select

        ' Reached for PMV kits, other unlisted types, and tubes or branchless risers with no
        ' inputs; in each case the result is Nothing even if a tube was passed before.
        Return Nothing
    End Function

    ''' <summary>
    ''' 上段部に接続されている室外機を取得する
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function GetTopConnectedOutdoorUnits(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As List(Of OutdoorUnit)

        ' Each call builds a fresh list and the caller appends it with AddRange, so the results
        ' gather back up the recursion.
        GetTopConnectedOutdoorUnits = New List(Of OutdoorUnit)

        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        End If

        Dim type As ObjectTypeKeys = GetObjectType(startObj)
        Select Case type
            Case ObjectTypeKeys.室外機
                Dim outdoorUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                ' Outdoor units end the walk and are not recorded in checkedList, so one unit
                ' reached by two separate upstream routes is added once per route.
                GetTopConnectedOutdoorUnits.Add(outdoorUnit)

            Case ObjectTypeKeys.配管
                Dim tube As Tube = CType(startObj, Tube)
                If tube.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(tube.Key) Then
                        checkedList.Item(type).Add(tube.Key)

                        ' Tubes, flow selectors, shutoff valves, PMV kits and indoor units are
                        ' followed only through their first input.
                        GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(tube.InItems(0), checkedList))
                    End If
                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch As Branch = CType(startObj, Branch)
                ' The same branch test as the downward walk: such a branch is crossed through the
                ' riser found for its Key, and the branch itself is not marked visited.
                If (branch.Shape Is Nothing AndAlso branch.IsOuConnect = False) Then
                    '入力元の立ち管へ

                    Dim riser As Riser = _tubingSystem.Risers.SearchRiserFromBranch(branch.Key)
                    GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(riser, checkedList))
                Else
                    If branch.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(type) Then
                            checkedList.Add(type, New List(Of Integer))
                        End If
                        If Not checkedList.Item(type).Contains(branch.Key) Then
                            checkedList.Item(type).Add(branch.Key)
                            ' Branches, headers and risers follow every input, so several outdoor
                            ' units feeding one junction all appear in the result.
                            For Each item In branch.InItems
                                GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(item, checkedList))
                            Next
                        End If
                    End If

                End If

            Case ObjectTypeKeys.ヘッダー
                Dim header As HeaderJoint = CType(startObj, HeaderJoint)
                If header.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(header.Key) Then
                        checkedList.Item(type).Add(header.Key)
                        For Each item In header.InItems
                            GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(item, checkedList))
                        Next
                    End If
                End If

            Case ObjectTypeKeys.電磁弁
                Dim flowSelector As FlowSelector = CType(startObj, FlowSelector)
                If flowSelector.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(flowSelector.Key) Then
                        checkedList.Item(type).Add(flowSelector.Key)

                        GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(flowSelector.InItems(0), checkedList))
                    End If
                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve As ShutoffValve = CType(startObj, ShutoffValve)
                If shutoffValve.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(shutoffValve.Key) Then
                        checkedList.Item(type).Add(shutoffValve.Key)

                        GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(shutoffValve.InItems(0), checkedList))
                    End If
                End If

            Case ObjectTypeKeys.PMVキット
                Dim pmv As PmvKit = CType(startObj, PmvKit)
                If pmv.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(pmv.Key) Then
                        checkedList.Item(type).Add(pmv.Key)
                        GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(pmv.InItems(0), checkedList))
                    End If
                End If

            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = CType(startObj, Riser)
                If riser.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(riser.Key) Then
                        checkedList.Item(type).Add(riser.Key)
                        For Each item In riser.InItems
                            GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(item, checkedList))
                        Next
                    End If
                End If

            ' An indoor unit can be the start of this walk; its first input leads upward, and
            ' types with no case give an empty list.
            Case ObjectTypeKeys.室内機
                Dim indoorUnit As IndoorUnit = CType(startObj, IndoorUnit)
                If indoorUnit.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(type) Then
                        checkedList.Add(type, New List(Of Integer))
                    End If
                    If Not checkedList.Item(type).Contains(indoorUnit.Key) Then
                        checkedList.Item(type).Add(indoorUnit.Key)
                        GetTopConnectedOutdoorUnits.AddRange(GetTopConnectedOutdoorUnits(indoorUnit.InItems(0), checkedList))
                    End If
                End If

        End Select

    End Function


End Class
