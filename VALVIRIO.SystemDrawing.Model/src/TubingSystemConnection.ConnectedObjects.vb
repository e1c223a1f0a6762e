' Walks the connection graph of a tubing system from one object, either up through each object's
' InItems or down through its OutItems. Every walk gets the kind from GetObjectType, casts to the
' matching class and recurses, passing one checked list through all calls so that each object is
' expanded at most once and loops in the graph end. A branch with no Shape that is not IsOuConnect
' is not followed through its own items; the walk goes instead to the riser that
' _tubingSystem.Risers.SearchRiserFromBranch returns for its Key. In the two collecting walks, a
' riser is expanded only when its FloorKey equals the floorKey argument, which keeps the result on
' one floor.
Imports TD
Imports ST.Common

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' Follows the output side from startObj until it reaches an object that ends the search, and
    ''' returns that object. It returns Nothing when the walk stops at an ambiguous point or meets
    ''' an object it has already seen.
    ''' </summary>
    Public Function GetDownerObjectUnitOrAccessory(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As Object
        ' The caller normally omits this list; each recursive call passes the same instance so
        ' that every object already seen is shared across the whole walk.
        If checkedList Is Nothing Then checkedList = New List(Of Object)

        ' Membership is tested on the objects themselves rather than on keys, so an object met a
        ' second time ends the walk at once.
        If Not checkedList.Contains(startObj) Then
            checkedList.Add(startObj)
        Else
            ' A repeat means the graph looped back on itself; returning Nothing here stops the
            ' recursion.
            Return Nothing
        End If

        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            ' Units, branches, headers, flow selectors, shutoff valves and end caps all end the
            ' search and are returned as they are.
            Case ObjectTypeKeys.室外機
                Return startObj

            Case ObjectTypeKeys.室内機
                Return startObj

            Case ObjectTypeKeys.分岐菅
                Return startObj

            Case ObjectTypeKeys.配管
                Dim pipe As Tube = DirectCast(startObj, Tube)
                ' A pipe is only passed through when it has exactly one output. With zero or
                ' several outputs there is no single next object, so the result is Nothing.
                If pipe.OutItems.Count = 1 Then
                    Return GetDownerObjectUnitOrAccessory(pipe.OutItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.ヘッダー
                Return startObj

            Case ObjectTypeKeys.電磁弁
                Return startObj

            Case ObjectTypeKeys.シャットオフバルブ
                Return startObj

            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = DirectCast(startObj, Riser)
                ' A riser that has a Branch returns that branch at once, before its OutItems are
                ' looked at.
                If riser.Branch IsNot Nothing Then Return riser.Branch
                If riser.OutItems.Count = 1 Then
                    Return GetDownerObjectUnitOrAccessory(riser.OutItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.エンドキャップ
                Return startObj

            ' Any other kind, including the ones listed in the other walks but not here, gives
            ' Nothing.
            Case Else
                Return Nothing

        End Select

    End Function


    ''' <summary>
    ''' Collects startObj and everything reachable on its input side into one list, with each object
    ''' normally placed before its upstream neighbours. checkedList maps an object kind to the Keys
    ''' already expanded. floorKey limits which risers are crossed, and branchAllDir also makes
    ''' branches descend into their outputs.
    ''' </summary>
    Public Function GetUpperConnectedObjects(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing, Optional ByVal floorKey As Integer = 0, Optional ByVal branchAllDir As Boolean = False) As List(Of Object)

        Dim retObjects As New List(Of Object)
        ' The dictionary is created only at the top-level call. Recursive calls share it, so a key
        ' recorded in one branch of the walk blocks re-expansion in every other branch.
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = DirectCast(startObj, OutdoorUnit)
                retObjects.Add(ou)
                ' The key is recorded only when the unit has inputs, so a unit with no InItems is
                ' added to the result but never marked as visited.
                If ou.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(ou.Key) Then
                        checkedList(objType).Add(ou.Key)
                        ' Outdoor units, pipes, indoor units and end caps follow only their first
                        ' input. Flow selectors, shutoff valves, headers, branches and risers loop
                        ' over every input.
                        Dim upObjects As List(Of Object) = GetUpperConnectedObjects(ou.InItems(0), checkedList, floorKey, branchAllDir)
                        For Each upObj In upObjects
                            ' The Contains check keeps the result free of repeats. For example,
                            ' pipe P1 (key 5) whose first input is pipe P2 with no inputs gives
                            ' [P1, P2] and leaves checkedList(配管) = {5}.
                            If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.配管
                Dim pipe As Tube = DirectCast(startObj, Tube)
                retObjects.Add(pipe)
                If pipe.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(pipe.Key) Then
                        checkedList(objType).Add(pipe.Key)
                        Dim upObjects As List(Of Object) = GetUpperConnectedObjects(pipe.InItems(0), checkedList, floorKey, branchAllDir)
                        For Each upObj In upObjects
                            If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch As Branch = DirectCast(startObj, Branch)
                retObjects.Add(branch)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(branch.Key) Then
                    checkedList(objType).Add(branch.Key)
                    ' A branch with no Shape that is not IsOuConnect is not climbed through its
                    ' own InItems; the walk continues from the riser found for its Key.
                    If branch.Shape Is Nothing AndAlso Not branch.IsOuConnect Then
                        ' This result is appended with AddRange, without the per-item Contains
                        ' check used everywhere else in this method.
                        retObjects.AddRange(GetUpperConnectedObjects(_tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList, floorKey, branchAllDir))
                    Else
                        For Each inItem In branch.InItems
                            Dim upObjects As List(Of Object) = GetUpperConnectedObjects(inItem, checkedList, floorKey, branchAllDir)
                            For Each upObj In upObjects
                                If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                            Next
                        Next
                        ' With branchAllDir set, each output is also fed back into this upward
                        ' walk. An output then adds itself and climbs its inputs, which lead back
                        ' to this branch; that branch is already in checkedList, so the climb
                        ' stops there.
                        If branchAllDir Then
                            For Each item In branch.OutItems
                                Dim upObjects As List(Of Object) = GetUpperConnectedObjects(item, checkedList, floorKey, branchAllDir)
                                For Each upObj In upObjects
                                    If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                                Next
                            Next
                        End If
                    End If
                End If

            Case ObjectTypeKeys.ヘッダー
                Dim h As HeaderJoint = DirectCast(startObj, HeaderJoint)
                retObjects.Add(h)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(h.Key) Then
                    checkedList(objType).Add(h.Key)
                    ' A header is marked visited even when it has no inputs, unlike the
                    ' single-input kinds above.
                    For Each inItem In h.InItems
                        Dim upObjects As List(Of Object) = GetUpperConnectedObjects(inItem, checkedList, floorKey, branchAllDir)
                        For Each upObj In upObjects
                            If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                        Next
                    Next
                End If

            ' Control boxes, drains, text and any unlisted kind add nothing, so the caller gets
            ' back an empty list for them.
            Case ObjectTypeKeys.コントロールボックス

            Case ObjectTypeKeys.電磁弁
                Dim fs As FlowSelector = DirectCast(startObj, FlowSelector)
                retObjects.Add(fs)
                If fs.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(fs.Key) Then
                        checkedList(objType).Add(fs.Key)
                        For Each inItem In fs.InItems
                            Dim upObjects As List(Of Object) = GetUpperConnectedObjects(inItem, checkedList, floorKey, branchAllDir)
                            For Each upObj In upObjects
                                If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                            Next
                        Next
                    End If
                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim sv As ShutoffValve = DirectCast(startObj, ShutoffValve)
                retObjects.Add(sv)
                If sv.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(sv.Key) Then
                        checkedList(objType).Add(sv.Key)
                        For Each inItem In sv.InItems
                            Dim upObjects As List(Of Object) = GetUpperConnectedObjects(inItem, checkedList, floorKey, branchAllDir)
                            For Each upObj In upObjects
                                If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                            Next
                        Next
                    End If
                End If

            Case ObjectTypeKeys.立ち管
                ' A riser is never added to the result itself; it only connects its inputs to the
                ' walk.
                Dim riser As Riser = DirectCast(startObj, Riser)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(riser.Key) Then
                    checkedList(objType).Add(riser.Key)
                    ' When the FloorKey differs, the riser is still recorded as visited, so a
                    ' later call with a different floorKey that shares this checkedList will not
                    ' expand it either.
                    If riser.FloorKey = floorKey Then
                        For Each inItem In riser.InItems
                            Dim upObjects As List(Of Object) = GetUpperConnectedObjects(inItem, checkedList, floorKey, branchAllDir)
                            For Each upObj In upObjects
                                If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                            Next
                        Next
                    End If
                End If

            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = DirectCast(startObj, IndoorUnit)
                retObjects.Add(iu)
                If iu.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(iu.Key) Then
                        checkedList(objType).Add(iu.Key)
                        Dim upObjects As List(Of Object) = GetUpperConnectedObjects(iu.InItems(0), checkedList, floorKey, branchAllDir)
                        For Each upObj In upObjects
                            If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.エンドキャップ
                Dim ec As EndCap = DirectCast(startObj, EndCap)
                retObjects.Add(ec)
                If ec.InItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(ec.Key) Then
                        checkedList(objType).Add(ec.Key)
                        Dim upObjects As List(Of Object) = GetUpperConnectedObjects(ec.InItems(0), checkedList, floorKey, branchAllDir)
                        For Each upObj In upObjects
                            If Not retObjects.Contains(upObj) Then retObjects.Add(upObj)
                        Next
                    End If
                End If

            Case ObjectTypeKeys.ドレン

            Case ObjectTypeKeys.テキスト

        End Select

        ' The start object comes first for every kind that adds itself; upstream objects follow in
        ' the order the recursion reached them.
        Return retObjects

    End Function


    ''' <summary>
    ''' Collects everything reachable on the output side of startObj. Each object is appended after
    ''' all of its downstream objects (post-order), and checkedList and floorKey play the same part
    ''' as in GetUpperConnectedObjects.
    ''' </summary>
    Public Function GetBottomConnectedObjects(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing, Optional ByVal floorKey As Integer = 0) As List(Of Object)
        Dim retObjects As New List(Of Object)
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = DirectCast(startObj, OutdoorUnit)
                If ou.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(ou.Key) Then
                        checkedList(objType).Add(ou.Key)
                        ' Only the first output of an outdoor unit or a pipe is followed.
                        retObjects.AddRange(GetBottomConnectedObjects(ou.OutItems(0), checkedList, floorKey))
                    End If
                End If
                ' The object is appended after its descendants. For example, pipe P (key 3) whose
                ' first output is indoor unit U gives [U, P].
                retObjects.Add(ou)

            Case ObjectTypeKeys.配管
                Dim pipe As Tube = DirectCast(startObj, Tube)
                If pipe.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(pipe.Key) Then
                        checkedList(objType).Add(pipe.Key)
                        retObjects.AddRange(GetBottomConnectedObjects(pipe.OutItems(0), checkedList, floorKey))
                    End If
                End If
                retObjects.Add(pipe)

            Case ObjectTypeKeys.分岐菅
                Dim branch As Branch = DirectCast(startObj, Branch)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(branch.Key) Then
                    checkedList(objType).Add(branch.Key)
                    If branch.Shape Is Nothing AndAlso Not branch.IsOuConnect Then
                        ' The same riser redirection as in the upward walk applies to a branch
                        ' with no Shape that is not IsOuConnect.
                        retObjects.AddRange(GetBottomConnectedObjects(_tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList, floorKey))
                    Else
                        For Each item In branch.OutItems
                            retObjects.AddRange(GetBottomConnectedObjects(item, checkedList, floorKey))
                        Next
                    End If
                End If
                ' This append sits outside the visited check, so a branch reached twice is
                ' appended twice, once by each caller. No step in this method removes repeats; the
                ' same holds for headers, flow selectors, shutoff valves, pipes and outdoor units.
                retObjects.Add(branch)

            Case ObjectTypeKeys.ヘッダー
                Dim h As HeaderJoint = DirectCast(startObj, HeaderJoint)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(h.Key) Then
                    checkedList(objType).Add(h.Key)
                    For Each item In h.OutItems
                        retObjects.AddRange(GetBottomConnectedObjects(item, checkedList, floorKey))
                    Next
                End If
                retObjects.Add(h)

            Case ObjectTypeKeys.コントロールボックス

            Case ObjectTypeKeys.電磁弁
                Dim fs As FlowSelector = DirectCast(startObj, FlowSelector)
                If fs.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(fs.Key) Then
                        checkedList(objType).Add(fs.Key)
                        For Each item In fs.OutItems
                            retObjects.AddRange(GetBottomConnectedObjects(item, checkedList, floorKey))
                        Next
                    End If
                End If
                retObjects.Add(fs)

            Case ObjectTypeKeys.シャットオフバルブ
                Dim sv As ShutoffValve = DirectCast(startObj, ShutoffValve)
                If sv.OutItems.Count > 0 Then
                    If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                    If Not checkedList(objType).Contains(sv.Key) Then
                        checkedList(objType).Add(sv.Key)
                        For Each item In sv.OutItems
                            retObjects.AddRange(GetBottomConnectedObjects(item, checkedList, floorKey))
                        Next
                    End If
                End If
                retObjects.Add(sv)

            Case ObjectTypeKeys.立ち管
                Dim riser As Riser = DirectCast(startObj, Riser)
                If Not checkedList.ContainsKey(objType) Then checkedList.Add(objType, New List(Of Integer))
                If Not checkedList(objType).Contains(riser.Key) Then
                    checkedList(objType).Add(riser.Key)

                    ' As in the upward walk, a riser is recorded as visited even when its floor
                    ' does not match, and the riser itself never appears in the result.
                    If riser.FloorKey = floorKey Then
                        For Each item In riser.OutItems
                            retObjects.AddRange(GetBottomConnectedObjects(item, checkedList, floorKey))
                        Next
                    End If
                End If

            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = DirectCast(startObj, IndoorUnit)
                ' Indoor units and end caps are leaves here: they are appended without looking at
                ' any outputs, and they are not recorded in checkedList.
                retObjects.Add(iu)

            Case ObjectTypeKeys.エンドキャップ
                Dim ec As EndCap = DirectCast(startObj, EndCap)
                retObjects.Add(ec)

            ' Drains, control boxes and any unlisted kind give an empty list.
            Case ObjectTypeKeys.ドレン

        End Select

        Return retObjects
    End Function


    ''' <summary>
    ''' ひとつ上の分岐器の電磁弁ユニットを探す
    ''' </summary>
    Public Function FindUpperFSUnit(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As FlowSelector

        ' Walks up along the first input of each object until it meets a flow selector. The object
        ' list stops the walk with Nothing if it loops back to an object it has already visited.
        If checkedList Is Nothing Then checkedList = New List(Of Object)
        If Not checkedList.Contains(startObj) Then
            checkedList.Add(startObj)
        Else
            Return Nothing
        End If
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            ' Reaching an outdoor unit means the path has no flow selector above it, so the result
            ' is Nothing.
            Case ObjectTypeKeys.室外機
                Return Nothing

            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = DirectCast(startObj, IndoorUnit)
                If 0 < iu.InItems.Count Then
                    'return しかない
                    Return FindUpperFSUnit(iu.InItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch As Branch = DirectCast(startObj, Branch)
                ' A branch with no Shape that is not IsOuConnect hands the search to its riser;
                ' any other branch goes on through its first input only.
                If branch.Shape Is Nothing AndAlso Not branch.IsOuConnect Then
                    Return FindUpperFSUnit(_tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList)
                Else
                    'return しかない
                    If 0 < branch.InItems.Count Then
                        Return FindUpperFSUnit(branch.InItems(0), checkedList)
                    Else
                        Return Nothing
                    End If
                End If

            Case ObjectTypeKeys.配管
                Dim pipe As Tube = DirectCast(startObj, Tube)
                If pipe.InItems.Count > 0 Then
                    'return しかない
                    Return FindUpperFSUnit(pipe.InItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.ヘッダー
                Dim h As HeaderJoint = DirectCast(startObj, HeaderJoint)
                If h.InItems.Count > 0 Then
                    'return しかない
                    Return FindUpperFSUnit(h.InItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.PMVキット
                ' A PMV kit is passed through like a pipe, by its first input.
                Dim myPmvKit As PmvKit = DirectCast(startObj, PmvKit)
                If myPmvKit.InItems.Count > 0 Then
                    'return しかない
                    Return FindUpperFSUnit(myPmvKit.InItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim sv As ShutoffValve = DirectCast(startObj, ShutoffValve)
                If sv.InItems.Count > 0 Then
                    'return しかない
                    Return FindUpperFSUnit(sv.InItems(0), checkedList)
                Else
                    Return Nothing
                End If

            Case ObjectTypeKeys.電磁弁
                ' The first flow selector met on the input side is the result.
                Return DirectCast(startObj, FlowSelector)

            Case ObjectTypeKeys.立ち管
                ' Unlike the collecting walks, this one crosses a riser whatever its FloorKey, so
                ' the search can leave the current floor.
                Dim vt As Riser = DirectCast(startObj, Riser)
                If 0 < vt.InItems.Count Then
                    'return しかない
                    Return FindUpperFSUnit(vt.InItems(0), checkedList) '★PmvKit　追加に伴う対応
                Else
                    Return Nothing
                End If

            ' Any kind not listed, such as an end cap, ends the search with Nothing.
            Case Else
                Return Nothing
        End Select


    End Function

End Class
