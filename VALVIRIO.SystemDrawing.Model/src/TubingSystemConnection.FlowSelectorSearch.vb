' Walks the piping graph of a tubing system to find flow selectors and shutoff valves upstream or
' downstream of a given object, and prunes single flow selectors that sit next to multi flow
' selectors. Every search is a depth-first recursion that classifies the current object with
' GlobalModule.GetObjectType, casts it, and recurses into its OutItems (downstream) or InItems
' (upstream). A checkedList of visited objects is created on the first call and handed to every
' recursive call, so each object is handled once and loops in the graph end that path. The
' single-result searches return on the first hit in item order, while the list searches gather
' every hit, and none of them continues past the kind of object it is looking for.
' RemoveMfsUpstreamSingleFS uses FindUpperFSList and FindDownerFSList to pick the flow selectors
' it deletes from both the model and the drawing page.
Imports Belnedex.DrawingObjects
Imports SpiralTransfer.Model
Imports SpiralTransfer.Model.Commands
Imports Tools.Util.ExceptionManager

Imports MultiLanguageUtility

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' 指定オブジェクトより下流のFlowSelectorをチェックする
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function FindDownerFSUnit(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As FlowSelector
        ' A caller may pass its own list to share or pre-seed the visited set; the same list
        ' instance is then used by every recursive call below.
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        ' An already visited object ends this path with Nothing; this is what stops endless
        ' recursion when tubes and branches form a loop, and an object reached again by a second
        ' route is not searched twice.
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return Nothing
        End If


        '下流に繋がるFlowSelectorを検索
        Dim ret As Object = Nothing
        ' Depth-first, first hit wins: for a header whose OutItems are tube A then tube B, where A
        ' leads to FS1 and B leads to FS2, the result is FS1 and tube B is never visited.
        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.OutItems
                    ret = FindDownerFSUnit(item, checkedList) '再帰的にFSをサーチ
                    If (ret IsNot Nothing) Then Exit For
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                For Each item In branch.OutItems
                    ret = FindDownerFSUnit(item, checkedList) '再帰的にFSをサーチ
                    If (ret IsNot Nothing) Then Exit For
                Next
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.OutItems
                    ret = FindDownerFSUnit(item, checkedList) '再帰的にFSをサーチ
                    If (ret IsNot Nothing) Then Exit For
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                For Each item In shutoffValve.OutItems
                    ret = FindDownerFSUnit(item, checkedList) '再帰的にFSをサーチ
                    If (ret IsNot Nothing) Then Exit For
                Next
            Case ObjectTypeKeys.電磁弁
                ' A flow selector ends the search and is returned; its own OutItems are not
                ' followed, so a flow selector lying behind another one is never found.
                Dim fs = DirectCast(startObj, FlowSelector)
                ret = fs
            ' This case and any type not listed, including a riser, leave ret as Nothing for this
            ' path.
            Case ObjectTypeKeys.トリプル
        End Select
        ' Nothing means no flow selector was reached on any unvisited downstream route.
        Return ret

    End Function

    ''' <summary>
    '''  下流にあるすべてのFSを検出し、List(Of FlowSelector)にして返す
    ''' </summary>
    ''' <returns></returns>
    Public Function FindDownerFSList(ByVal startObj As Object, _
                                     Optional ByVal checkedList As List(Of Object) = Nothing) As List(Of FlowSelector)
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        ' Results of each child call are appended, so the list holds every flow selector reached,
        ' in depth-first order.
        Dim ret As New List(Of FlowSelector)
        ' Because the visited list is shared across the whole recursion, each flow selector is
        ' added at most once even when two routes merge into it.
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return ret
        End If

        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.OutItems
                    ret.AddRange(FindDownerFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                ' A branch with no Shape and IsOuConnect false is not followed through its
                ' OutItems; the search jumps to the riser that SearchRiserFromBranch returns for
                ' the branch key and continues from there.
                If (branch.Shape Is Nothing AndAlso Not branch.IsOuConnect) Then
                    ret.AddRange(FindDownerFSList(Me._tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList))
                Else
                    For Each item In branch.OutItems
                        ret.AddRange(FindDownerFSList(item, checkedList)) '再帰的にFSをサーチ
                    Next
                End If
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.OutItems
                    ret.AddRange(FindDownerFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                For Each item In shutoffValve.OutItems
                    ret.AddRange(FindDownerFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.電磁弁
                Dim fs = DirectCast(startObj, FlowSelector)

                ' The flow selector is the result for this path and its OutItems are not followed,
                ' so only the nearest flow selectors on each route are collected.
                If (ret.Contains(fs) = False) Then
                    ret.Add(fs)
                End If
            ' Risers are followed here through their OutItems, unlike in FindDownerFSUnit.
            Case ObjectTypeKeys.立ち管
                Dim riser = DirectCast(startObj, Riser)
                For Each item In riser.OutItems
                    ret.AddRange(FindDownerFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
        End Select
        Return ret
    End Function

    ''' <summary>
    '''  上流にあるすべてのFSを検出し、List(Of FlowSelector)にして返す
    ''' </summary>
    ''' <returns></returns>
    Public Function FindUpperFSList(ByVal startObj As Object, _
                                     Optional ByVal checkedList As List(Of Object) = Nothing) As List(Of FlowSelector)
        ' Mirror of FindDownerFSList that walks InItems instead of OutItems, with the same
        ' visited-list rules and the same riser jump for branches without a Shape.
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        Dim ret As New List(Of FlowSelector)
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return ret
        End If

        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.InItems
                    ret.AddRange(FindUpperFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                If (branch.Shape Is Nothing AndAlso Not branch.IsOuConnect) Then
                    ret.AddRange(FindUpperFSList(Me._tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList))
                Else
                    For Each item In branch.InItems
                        ret.AddRange(FindUpperFSList(item, checkedList)) '再帰的にFSをサーチ
                    Next
                End If
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.InItems
                    ret.AddRange(FindUpperFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                For Each item In shutoffValve.InItems
                    ret.AddRange(FindUpperFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
            Case ObjectTypeKeys.電磁弁
                Dim fs = DirectCast(startObj, FlowSelector)

                ' Stops at the flow selector, so only the nearest upstream flow selectors on each
                ' route are returned.
                If (ret.Contains(fs) = False) Then
                    ret.Add(fs)
                End If
            Case ObjectTypeKeys.立ち管
                Dim riser = DirectCast(startObj, Riser)
                For Each item In riser.InItems
                    ret.AddRange(FindUpperFSList(item, checkedList)) '再帰的にFSをサーチ
                Next
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Deletes each flow selector with a non-multi Master that is a nearest flow selector upstream
    ''' or downstream of a multi flow selector, removing it from FlowSelectors and its shape from
    ''' SdoPage; returns True if at least one deletion was made.
    ''' </summary>
    Public Function RemoveMfsUpstreamSingleFS() As Boolean

        Dim result As Boolean = False
        Dim multiFsList As New List(Of FlowSelector)

        ' Multi flow selectors are gathered first and the deletions done in later loops, so
        ' FlowSelectors is not changed while this loop enumerates it.
        For Each fs As FlowSelector In _tubingSystem.FlowSelectors
            ' Flow selectors without a Master are skipped, and one without InItems is skipped
            ' because the upstream search below starts from InItems(0).
            If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti = True AndAlso fs.InItems.Count > 0 Then
                multiFsList.Add(fs)
            End If
        Next

        For Each mfs As FlowSelector In multiFsList
            ' Only the first inlet is followed, with a fresh visited list. The search starts at
            ' that item rather than at mfs, so mfs itself is not returned, and since the search
            ' stops at any flow selector, a single flow selector lying behind another flow
            ' selector is not deleted.
            For Each upperFs As FlowSelector In FindUpperFSList(mfs.InItems(0), Nothing)
                ' Flow selectors whose Master is multi, or that have no Master, are kept.
                If upperFs.Master IsNot Nothing AndAlso upperFs.Master.IsMulti = False Then
                    Me._tubingSystem.FlowSelectors.Remove(upperFs)
                    Me._tubingSystem.SdoPage.Shapes.Remove(upperFs.Shape, True)
                    result = True
                End If
            Next
        Next

        ' Each outlet of each multi flow selector gets its own downstream search with a fresh
        ' visited list.
        For Each mfs As FlowSelector In multiFsList
            For Each item In mfs.OutItems
                For Each downerFs As FlowSelector In FindDownerFSList(item, Nothing)
                    If downerFs.Master IsNot Nothing AndAlso downerFs.Master.IsMulti = False Then
                        Me._tubingSystem.FlowSelectors.Remove(downerFs)
                        Me._tubingSystem.SdoPage.Shapes.Remove(downerFs.Shape, True)
                        result = True
                    End If
                Next
            Next
        Next

        ' False when no multi flow selector had a single flow selector as a nearest neighbour.
        Return result
    End Function


    ''' <summary>
    ''' 上流にある一番下つながりの止め弁を返す
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function FindUpperShutoffValve(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As ShutoffValve
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return Nothing
        End If


        ' Depth-first over InItems returning the first shutoff valve reached; with two inlets, the
        ' valve on the first inlet's route wins even if the other route has a nearer one.
        Dim ret As ShutoffValve = Nothing
        Select Case GlobalModule.GetObjectType(startObj)
            ' An outdoor unit ends the upward search with no result.
            Case ObjectTypeKeys.室外機
                Return Nothing
            Case ObjectTypeKeys.室内機
                ' Indoor units, branches, tubes, headers, flow selectors and risers are passed
                ' through; branches are followed through InItems only, with no riser jump.
                Dim unit = DirectCast(startObj, IndoorUnit)
                For Each item In unit.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                For Each item In branch.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.電磁弁
                Dim fs = DirectCast(startObj, FlowSelector)
                For Each item In fs.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.立ち管
                Dim riser = DirectCast(startObj, Riser)
                For Each item In riser.InItems
                    ret = FindUpperShutoffValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                ' A shutoff valve ends the search, including when startObj itself is one.
                ret = shutoffValve
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' 下流にある一番最初のシャットオフバルブを返す
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function FindDownerShutoddValve(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As ShutoffValve
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return Nothing
        End If


        ' Same depth-first, first-hit search as FindUpperShutoffValve but over OutItems; flow
        ' selectors and risers are passed through, and any type not listed, such as an indoor
        ' unit, ends that path with Nothing.
        Dim ret As ShutoffValve = Nothing
        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.OutItems
                    ret = FindDownerShutoddValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                For Each item In branch.OutItems
                    ret = FindDownerShutoddValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.OutItems
                    ret = FindDownerShutoddValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.電磁弁
                Dim fs = DirectCast(startObj, FlowSelector)
                For Each item In fs.OutItems
                    ret = FindDownerShutoddValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next
            Case ObjectTypeKeys.立ち管
                Dim riser = DirectCast(startObj, Riser)
                For Each item In riser.OutItems
                    ret = FindDownerShutoddValve(item, checkedList) '再帰的にシャットオフバルブをサーチ
                    If (ret IsNot Nothing) Then
                        Exit For
                    End If
                Next

            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                ' Returned without looking further, so a valve downstream of another valve is not
                ' reached.
                ret = shutoffValve
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' 下流のすべてのシャットオフバルブを返す
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="checkedList"></param>
    ''' <returns></returns>
    Public Function FindDownerShutoffValves(ByVal startObj As Object, Optional ByVal checkedList As List(Of Object) = Nothing) As List(Of ShutoffValve)
        If (checkedList Is Nothing) Then
            checkedList = New List(Of Object)
        End If
        ' Collects every shutoff valve reached downstream; unlike the flow selector lists, flow
        ' selectors are passed through here, and branches without a Shape and with IsOuConnect
        ' false jump to their riser.
        Dim ret As New List(Of ShutoffValve)
        If (checkedList.Contains(startObj) = False) Then
            checkedList.Add(startObj)
        Else
            Return ret
        End If

        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim tube = DirectCast(startObj, Tube)
                For Each item In tube.OutItems
                    ret.AddRange(FindDownerShutoffValves(item, checkedList)) '再帰的にシャットオフバルブをサーチ
                Next
            Case ObjectTypeKeys.分岐菅
                Dim branch = DirectCast(startObj, Branch)
                If (branch.Shape Is Nothing AndAlso Not branch.IsOuConnect) Then
                    ret.AddRange(FindDownerShutoffValves(Me._tubingSystem.Risers.SearchRiserFromBranch(branch.Key), checkedList))
                Else
                    For Each item In branch.OutItems
                        ret.AddRange(FindDownerShutoffValves(item, checkedList)) '再帰的にシャットオフバルブをサーチ
                    Next
                End If
            Case ObjectTypeKeys.ヘッダー
                Dim header = DirectCast(startObj, HeaderJoint)
                For Each item In header.OutItems
                    ret.AddRange(FindDownerShutoffValves(item, checkedList)) '再帰的にシャットオフバルブをサーチ
                Next
            Case ObjectTypeKeys.電磁弁
                Dim fs = DirectCast(startObj, FlowSelector)
                For Each item In fs.OutItems
                    ret.AddRange(FindDownerShutoffValves(item, checkedList)) '再帰的にシャットオフバルブをサーチ
                Next
            Case ObjectTypeKeys.立ち管
                Dim riser = DirectCast(startObj, Riser)
                For Each item In riser.OutItems
                    ret.AddRange(FindDownerShutoffValves(item, checkedList)) '再帰的にシャットオフバルブをサーチ
                Next
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shutoffValve = DirectCast(startObj, ShutoffValve)
                ' The valve's OutItems are not followed, so only the nearest valve on each
                ' downstream route is returned, each at most once because the visited list is
                ' shared.
                If (ret.Contains(shutoffValve) = False) Then
                    ret.Add(shutoffValve)
                End If
        End Select
        Return ret
    End Function

End Class
