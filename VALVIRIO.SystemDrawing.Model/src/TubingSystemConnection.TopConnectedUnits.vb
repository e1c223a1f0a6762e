' Walks the connection graph of a tubing system to answer three questions. It sums the capacity of
' the outdoor units upstream of an element by following InItems. It collects the tubes on the way
' upstream until a given end object is reached. It gathers the indoor units downstream of an
' element by following OutItems. Each walk is a recursive Select Case on GetObjectType, and all
' recursive calls share one checkedList that records visited keys per object type, so no element
' is expanded twice and loops in the graph end. A branch with no Shape that is not IsOuConnect is
' not walked through directly: the walk jumps to the riser that
' _tubingSystem.Risers.SearchRiserFromBranch returns for its key.
Option Explicit On
Option Strict Off

Imports ST.Lib.Primitives
Imports ST.Lib.Extensions

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' Recurses upstream and adds up outdoor-unit capacity. An outdoor unit ends its path and adds
    ''' its value. A branch (when not replaced by its riser) adds the sum over all of its InItems.
    ''' Every other listed type follows only InItems(0). For example, a branch with two inputs, each
    ''' leading through a tube to an outdoor unit whose CapacityCode converts to 8 and 10, gives 18
    ''' under ByHorsePower.
    ''' </summary>
    Public Function GetTopConnectedOutdoorUnitsCapacity(ByVal startObj As Object, Optional ByVal getKind As CapacityKinds = CapacityKinds.ByHorsePower, Optional ByVal clhtKey As GlobalModule.CoolHeatKeys = GlobalModule.CoolHeatKeys.冷房, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double

        Dim cap As Double = 0

        ' With CapacityKinds.None the method returns 0 at once, without walking or touching
        ' checkedList.
        If getKind = CapacityKinds.None Then Return cap


        ' Only the outermost call creates the dictionary. Recursive calls pass the same instance,
        ' so a key visited on one branch path is skipped on every other path in the same walk.
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

        ' Types with no Case below fall through and add nothing, so the walk stops at them with 0.
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)

        Select Case objType

            Case ObjectTypeKeys.室外機
                ' Option Strict Off lets the Object be assigned to OutdoorUnit without an explicit
                ' cast. If the object is not an OutdoorUnit, this throws an InvalidCastException
                ' at run time rather than failing at compile time.
                Dim ou1 As OutdoorUnit = startObj

                ' An outdoor unit without a Master contributes 0. Outdoor units are never put into
                ' checkedList, so this case keeps no visited state.
                If ou1.Master Is Nothing Then

                Else
                    ' Any getKind other than ByHorsePower or BykW adds nothing here.
                    Select Case getKind

                        Case CapacityKinds.ByHorsePower
                            cap += Convert.ToDouble(ou1.Master.CapacityCode)

                        Case CapacityKinds.BykW
                            ' kW capacity depends on the operating mode passed in clhtKey, which
                            ' defaults to 冷房.
                            cap += Convert.ToDouble(ou1.GetCapacity(clhtKey))

                    End Select
                End If

            Case ObjectTypeKeys.配管
                Dim tube1 As Tube = startObj

                ' A tube with no inputs is a dead end. It is not recorded as visited in that case.
                If tube1.InItems.Count > 0 Then

                    ' Creates the per-type key list on first use. Keys are compared only within
                    ' one type, so a tube and a branch that share the same Key number do not block
                    ' each other.
                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    ' The key is recorded before recursing, so a loop that leads back to this tube
                    ' stops here instead of recursing forever.
                    If Not checkedList(objType).Contains(tube1.Key) Then

                        checkedList(objType).Add(tube1.Key)

                        ' Only this case guards against a Nothing first input. The other cases
                        ' pass InItems(0) on as it is.
                        If Not tube1.InItems(0) Is Nothing Then
                            cap += Me.GetTopConnectedOutdoorUnitsCapacity(tube1.InItems(0), getKind, clhtKey, checkedList)
                        End If

                    End If

                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch1 As Branch = startObj

                ' Unlike the tube case, a branch is marked visited before anything about its
                ' inputs is checked.
                If Not checkedList.ContainsKey(objType) Then
                    checkedList.Add(objType, New List(Of Integer))
                End If

                If Not checkedList(objType).Contains(branch1.Key) Then

                    checkedList(objType).Add(branch1.Key)

                    ' A branch with no Shape that is not IsOuConnect is replaced by the riser that
                    ' SearchRiserFromBranch finds for its key. The riser case then continues
                    ' upstream from the riser's first input.
                    If branch1.Shape Is Nothing AndAlso Not branch1.IsOuConnect Then
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(_tubingSystem.Risers.SearchRiserFromBranch(branch1.Key), getKind, clhtKey, checkedList)
                    Else

                        ' Every input of the branch is summed, so lines that merge at a branch add
                        ' their upstream capacities together.
                        For Each inItem In branch1.InItems
                            cap += Me.GetTopConnectedOutdoorUnitsCapacity(inItem, getKind, clhtKey, checkedList)
                        Next

                    End If

                End If

            ' A header follows only its first input upstream.
            Case ObjectTypeKeys.ヘッダー
                Dim header1 As HeaderJoint = startObj

                If header1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(header1.Key) Then

                        checkedList(objType).Add(header1.Key)
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(header1.InItems(0), getKind, clhtKey, checkedList)

                    End If

                End If


            ' The 電磁弁, シャットオフバルブ and PMVキット cases all use the same pattern: skip if there is no
            ' input, mark the key as visited, then follow InItems(0).
            Case ObjectTypeKeys.電磁弁
                Dim flow1 As FlowSelector = startObj

                If flow1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(flow1.Key) Then
                        checkedList(objType).Add(flow1.Key)
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(flow1.InItems(0), getKind, clhtKey, checkedList)
                    End If

                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutOffValve1 As ShutoffValve = startObj

                If shutOffValve1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(shutOffValve1.Key) Then
                        checkedList(objType).Add(shutOffValve1.Key)
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(shutOffValve1.InItems(0), getKind, clhtKey, checkedList)
                    End If

                End If

            Case ObjectTypeKeys.PMVキット

                Dim pmv1 As PmvKit = startObj

                If pmv1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(pmv1.Key) Then
                        checkedList(objType).Add(pmv1.Key)
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(pmv1.InItems(0), getKind, clhtKey, checkedList)
                    End If

                End If

            Case ObjectTypeKeys.立ち管
                Dim riser1 As Riser = startObj

                ' A riser is marked visited even when it has no inputs, so a later path to the
                ' same riser adds nothing.
                If Not checkedList.ContainsKey(objType) Then
                    checkedList.Add(objType, New List(Of Integer))
                End If

                If Not checkedList(objType).Contains(riser1.Key) Then
                    checkedList(objType).Add(riser1.Key)
                    If riser1.InItems.Count > 0 Then cap += Me.GetTopConnectedOutdoorUnitsCapacity(riser1.InItems(0), getKind, clhtKey, checkedList)
                End If

                '*** UPGRADE V2.0.1 室内機に向かう接続を追加 ***'
            Case ObjectTypeKeys.室内機
                ' An indoor unit does not end the upward walk; it continues through its first
                ' input. This lets a walk that starts at an indoor unit reach the outdoor units
                ' above it.
                Dim indoor1 As IndoorUnit = startObj

                If indoor1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(indoor1.Key) Then
                        checkedList(objType).Add(indoor1.Key)
                        cap += Me.GetTopConnectedOutdoorUnitsCapacity(indoor1.InItems(0), getKind, clhtKey, checkedList)
                    End If

                End If
                '***********************************************'

        End Select

        ' Returns 0 when nothing upstream contributed, for example when the start object's type
        ' has no Case.
        Return cap

    End Function

    ''' <summary>
    ''' Collects tubes upstream, nearest first, until startObj is the same reference as endObj. For
    ''' example, with tube A, then a branch, then tube B, then an outdoor unit as endObj, a call
    ''' from A returns A followed by B. If endObj is never reached, the walk goes on until an
    ''' element has no input or has a type with no Case, such as an outdoor unit.
    ''' </summary>
    Public Function GetTopConnectedTubes(ByVal startObj As Object, ByVal endObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As List(Of Tube)

        Dim tbs As List(Of Tube) = New List(Of Tube)

        ' The end test compares references, so endObj itself is never added, even when it is a
        ' tube. Passing the same object as start and end returns an empty list.
        If startObj Is endObj Then
            Return tbs
        End If

        ' As in the capacity walk, one dictionary is shared by all recursive calls of this walk.
        ' It is separate from any other walk unless the caller passes one in.
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

        Dim objType As ObjectTypeKeys = GetObjectType(startObj)

        Select Case objType

            Case ObjectTypeKeys.配管
                Dim tube1 As Tube = startObj
                ' A tube is added to the result before its inputs and its visited state are
                ' checked, so the start tube is always part of the result.
                tbs.Add(tube1)

                If tube1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(tube1.Key) Then
                        checkedList(objType).Add(tube1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(tube1.InItems(0), endObj, checkedList))
                    End If

                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch1 As Branch = startObj

                ' Unlike the capacity walk, a branch here needs at least one input before it is
                ' marked or followed, even on the riser path.
                If branch1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(branch1.Key) Then
                        checkedList(objType).Add(branch1.Key)

                        If branch1.Shape Is Nothing AndAlso Not branch1.IsOuConnect Then
                            ' This uses the same riser substitution as the capacity walk, so the
                            ' tubes above that riser are collected.
                            tbs.AddRange(Me.GetTopConnectedTubes(_tubingSystem.Risers.SearchRiserFromBranch(branch1.Key), endObj, checkedList))
                        Else
                            ' Only the first input of the branch is followed, so this returns a
                            ' single upstream chain rather than every line that merges at the
                            ' branch.
                            tbs.AddRange(Me.GetTopConnectedTubes(branch1.InItems(0), endObj, checkedList))
                        End If

                    End If

                End If

            Case ObjectTypeKeys.ヘッダー
                Dim header1 As HeaderJoint = startObj

                If header1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(header1.Key) Then
                        checkedList(objType).Add(header1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(header1.InItems(0), endObj, checkedList))
                    End If

                End If

            Case ObjectTypeKeys.電磁弁
                Dim flow1 As FlowSelector = startObj

                If flow1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(flow1.Key) Then
                        checkedList(objType).Add(flow1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(flow1.InItems(0), endObj, checkedList))
                    End If

                End If

            Case ObjectTypeKeys.シャットオフバルブ

                Dim shutOffValve1 As ShutoffValve = startObj

                If shutOffValve1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(shutOffValve1.Key) Then
                        checkedList(objType).Add(shutOffValve1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(shutOffValve1.InItems(0), endObj, checkedList))
                    End If

                End If

            Case ObjectTypeKeys.PMVキット

                Dim pmv1 As PmvKit = startObj

                If pmv1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(pmv1.Key) Then
                        checkedList(objType).Add(pmv1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(pmv1.InItems(0), endObj, checkedList))
                    End If

                End If

            Case ObjectTypeKeys.立ち管

                Dim riser1 As Riser = startObj

                ' A riser with no inputs adds nothing and is not marked as visited.
                If riser1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(riser1.Key) Then
                        checkedList(objType).Add(riser1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(riser1.InItems(0), endObj, checkedList))
                    End If

                End If

                '*** UPGRADE V2.0.1 室内機に向かう接続を追加 ***'
            Case ObjectTypeKeys.室内機

                ' An indoor unit passes the walk on through its first input, so a tube chain can
                ' be collected starting from an indoor unit.
                Dim indoor1 As IndoorUnit = startObj

                If indoor1.InItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(indoor1.Key) Then
                        checkedList(objType).Add(indoor1.Key)
                        tbs.AddRange(Me.GetTopConnectedTubes(indoor1.InItems(0), endObj, checkedList))
                    End If

                End If
                '***********************************************'

        End Select

        Return tbs

    End Function

    ''' <summary>
    ''' Walks downstream through OutItems and returns every indoor unit reached, in depth-first
    ''' order of OutItems. Outdoor units and tubes follow only OutItems(0). Branches, headers, 電磁弁,
    ''' シャットオフバルブ, PMVキット and risers fan out over all of their outputs.
    ''' </summary>
    Public Function GetBottomConnectedIndoorUnits(ByVal startObj As Object, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As List(Of IndoorUnit)

        Dim iuList As List(Of IndoorUnit) = New List(Of IndoorUnit)

        ' A fresh dictionary is created only on the top call. Passing one in lets a caller exclude
        ' elements that were already visited.
        If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

        Dim objType As ObjectTypeKeys = GetObjectType(startObj)

        Select Case objType

            Case ObjectTypeKeys.室外機
                Dim outdoor1 As OutdoorUnit = startObj

                ' An outdoor unit with no outputs yields an empty list and stays unmarked.
                If outdoor1.OutItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(outdoor1.Key) Then
                        checkedList(objType).Add(outdoor1.Key)
                        iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outdoor1.OutItems(0), checkedList))
                    End If

                End If

            Case ObjectTypeKeys.配管
                Dim tube1 As Tube = startObj

                If tube1.OutItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(tube1.Key) Then
                        checkedList(objType).Add(tube1.Key)
                        ' A tube hands the walk to its first output only.
                        iuList.AddRange(Me.GetBottomConnectedIndoorUnits(tube1.OutItems(0), checkedList))
                    End If

                End If

            Case ObjectTypeKeys.分岐菅
                Dim branch1 As Branch = startObj

                If Not checkedList.ContainsKey(objType) Then
                    checkedList.Add(objType, New List(Of Integer))
                End If

                If Not checkedList(objType).Contains(branch1.Key) Then
                    checkedList(objType).Add(branch1.Key)

                    ' The same riser substitution as upstream: the walk continues through all
                    ' OutItems of the riser that belongs to this branch's key.
                    If branch1.Shape Is Nothing AndAlso Not branch1.IsOuConnect Then
                        iuList.AddRange(Me.GetBottomConnectedIndoorUnits(_tubingSystem.Risers.SearchRiserFromBranch(branch1.Key), checkedList))
                    Else
                        ' Each output is walked in turn, and later outputs share the visited keys
                        ' recorded by earlier ones.
                        For Each outItem In branch1.OutItems
                            iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                        Next
                    End If

                End If

            Case ObjectTypeKeys.ヘッダー
                Dim header1 As HeaderJoint = startObj

                If Not checkedList.ContainsKey(objType) Then
                    checkedList.Add(objType, New List(Of Integer))
                End If

                ' Headers need no output-count check, because an empty OutItems loop simply adds
                ' nothing after the key is marked.
                If Not checkedList(objType).Contains(header1.Key) Then
                    checkedList(objType).Add(header1.Key)

                    For Each outItem In header1.OutItems
                        iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                    Next

                End If


            Case ObjectTypeKeys.電磁弁
                Dim flow1 As FlowSelector = startObj

                If flow1.OutItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(flow1.Key) Then
                        checkedList(objType).Add(flow1.Key)

                        For Each outItem In flow1.OutItems
                            iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                        Next

                    End If

                End If

            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutOffValve1 As ShutoffValve = startObj

                If shutOffValve1.OutItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(shutOffValve1.Key) Then
                        checkedList(objType).Add(shutOffValve1.Key)

                        For Each outItem In shutOffValve1.OutItems
                            iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                        Next

                    End If

                End If

            Case ObjectTypeKeys.PMVキット

                Dim pmv1 As PmvKit = startObj

                If pmv1.OutItems.Count > 0 Then

                    If Not checkedList.ContainsKey(objType) Then
                        checkedList.Add(objType, New List(Of Integer))
                    End If

                    If Not checkedList(objType).Contains(pmv1.Key) Then
                        checkedList(objType).Add(pmv1.Key)

                        For Each outItem In pmv1.OutItems
                            iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                        Next

                    End If

                End If

            Case ObjectTypeKeys.立ち管

                Dim riser1 As Riser = startObj

                If Not checkedList.ContainsKey(objType) Then
                    checkedList.Add(objType, New List(Of Integer))
                End If

                ' A riser is marked visited before its outputs are walked. A branch that maps to
                ' this riser through SearchRiserFromBranch reaches it only once per walk.
                If Not checkedList(objType).Contains(riser1.Key) Then
                    checkedList(objType).Add(riser1.Key)

                    For Each outItem In riser1.OutItems
                        iuList.AddRange(Me.GetBottomConnectedIndoorUnits(outItem, checkedList))
                    Next

                End If

            ' Indoor units are leaves here: each is added without expanding its outputs, and it is
            ' not recorded in checkedList.
            Case ObjectTypeKeys.室内機
                Dim indoor1 As IndoorUnit = startObj

                iuList.Add(indoor1)

        End Select

        ' The list is empty when the start object leads to no indoor unit or has a type with no
        ' Case.
        Return iuList

    End Function

End Class
