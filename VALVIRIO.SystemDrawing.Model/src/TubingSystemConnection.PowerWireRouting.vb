' Handles power wires in the system drawing. Two recursive walks gather the flow selectors or
' shutoff valves reachable from a starting wire. They cross circuit breakers through the breaker's
' ConnectItems and share one visited list and one loop flag across every level of recursion.
' GetPowerWire3LineCrossPoint finds the wire ends where three or more wires meet, and
' drawPullBoxGroup draws a boxed-X marker on the page. RoutingPowerWire writes the
' InItems/OutItems links, matching wires by coincident end points and recursing along the chain;
' the other routines read these same links.
Imports System.Linq
Imports Belnedex.ExBook.EC
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports C1.C1Excel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports VALVIRIO.SystemDrawing.Model.TubingSystem.PowerBaseData
Imports System.IO.Compression
Imports MultiLanguageUtility.MultiLanguageUtility
Imports System.Runtime.Serialization.Formatters.Binary
Imports Belnedex.Win.Drawing
Imports Belnedex.Core.Collections
Imports IJF

Partial Public Class TubingSystemConnection

#Region "電源情報取得関連処理"
    ''' <summary>
    ''' Depth-first walk from baseWire that adds every FlowSelector found in the InItems or OutItems
    ''' of reached wires to fsList, without duplicates. checkWireList is the visited set shared by
    ''' all levels. prevObject is the wire or breaker this call was reached from, and is Nothing on
    ''' the first call.
    ''' </summary>
    Public Sub GetPowerWireConnetFSList(ByVal baseWire As PowerWire, ByVal checkWireList As List(Of PowerWire), ByVal fsList As List(Of FlowSelector), ByRef isLoopWires As Boolean, Optional ByVal prevObject As Object = Nothing)
        ' Marking baseWire visited before exploring means any later path that reaches it again
        ' sets isLoopWires instead of recursing without end.
        If checkWireList.Contains(baseWire) = False Then
            checkWireList.Add(baseWire)
        End If

        Dim bIsCheckFlag As Boolean = False
        ' When the base wire's color type passes CheckNotMoveColorType, every neighbouring wire
        ' and breaker must pass it too to be followed. Otherwise neighbours are followed whatever
        ' their color.
        If CheckNotMoveColorType(baseWire.DrawColorType) = True Then
            bIsCheckFlag = True
        End If

        Dim bIsCheckCB_In As Boolean = False
        ' If any breaker sits on the in side, plain wires on that side are skipped below, so that
        ' side is crossed only through the breaker's ConnectItems.
        For Each obj In baseWire.InItems
            If TypeOf (obj) Is TubingSystem.CircuitBreakerData Then
                bIsCheckCB_In = True
                Exit For
            End If
        Next

        Dim bIsCheckCB_Out As Boolean = False
        For Each obj In baseWire.OutItems
            If TypeOf (obj) Is TubingSystem.CircuitBreakerData Then
                bIsCheckCB_Out = True
                Exit For
            End If
        Next

        For Each inObj In baseWire.InItems
            ' The side containing prevObject is the side this call came from. The loop then leaves
            ' on its first pass, so neither wires nor flow selectors on that side are handled. The
            ' first call has no prevObject and scans both sides.
            If prevObject IsNot Nothing AndAlso baseWire.InItems.Contains(prevObject) Then
                Exit For
            End If

            If TypeOf (inObj) Is PowerWire Then
                Dim checkWire As PowerWire = DirectCast(inObj, PowerWire)

                If bIsCheckCB_In Then
                    Continue For
                End If

                ' isLoopWires is only ever set to True here and never cleared, so the caller must
                ' pass it in as False.
                If checkWireList.Contains(checkWire) Then
                    isLoopWires = True
                Else
                    If bIsCheckFlag = True Then
                        If CheckNotMoveColorType(checkWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If

                    GetPowerWireConnetFSList(checkWire, checkWireList, fsList, isLoopWires, baseWire)
                End If
            ElseIf TypeOf (inObj) Is TubingSystem.CircuitBreakerData Then
                Dim checkCB As TubingSystem.CircuitBreakerData = DirectCast(inObj, TubingSystem.CircuitBreakerData)

                If bIsCheckFlag = True Then
                    If CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If

                ' Every wire attached to the breaker except baseWire is followed. The breaker
                ' itself goes down as prevObject, so the next wire skips its side facing the
                ' breaker.
                For Each cbInObj In checkCB.ConnectItems
                    If TypeOf (cbInObj) Is PowerWire Then
                        Dim chckWire As PowerWire = DirectCast(cbInObj, PowerWire)
                        If chckWire Is baseWire Then
                            Continue For
                        End If

                        If checkWireList.Contains(chckWire) Then
                            isLoopWires = True
                        Else
                            If bIsCheckFlag = True Then
                                If CheckNotMoveColorType(chckWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If

                            GetPowerWireConnetFSList(chckWire, checkWireList, fsList, isLoopWires, checkCB)
                        End If
                    End If
                Next
            ElseIf TypeOf (inObj) Is FlowSelector Then
                Dim fsData As FlowSelector = DirectCast(inObj, FlowSelector)
                ' The Contains check keeps fsList free of duplicates when the same selector is
                ' reached from several wires.
                If fsList.Contains(fsData) = False Then
                    fsList.Add(fsData)
                End If
            End If
        Next

        ' The out side repeats the in-side rules, using bIsCheckCB_Out and the same prevObject
        ' side skip.
        For Each outObj In baseWire.OutItems
            If prevObject IsNot Nothing AndAlso baseWire.OutItems.Contains(prevObject) Then
                Exit For
            End If

            If TypeOf (outObj) Is PowerWire Then
                Dim checkWire As PowerWire = DirectCast(outObj, PowerWire)
                If bIsCheckCB_Out Then
                    Continue For
                End If

                If checkWireList.Contains(checkWire) Then
                    isLoopWires = True
                Else
                    If bIsCheckFlag = True Then
                        If CheckNotMoveColorType(checkWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If

                    GetPowerWireConnetFSList(checkWire, checkWireList, fsList, isLoopWires, baseWire)
                End If
            ElseIf TypeOf (outObj) Is TubingSystem.CircuitBreakerData Then
                Dim checkCB As TubingSystem.CircuitBreakerData = DirectCast(outObj, TubingSystem.CircuitBreakerData)

                If bIsCheckFlag = True Then
                    If CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If

                For Each cbInObj In checkCB.ConnectItems
                    If TypeOf (cbInObj) Is PowerWire Then
                        Dim chckWire As PowerWire = DirectCast(cbInObj, PowerWire)
                        If chckWire Is baseWire Then
                            Continue For
                        End If

                        If checkWireList.Contains(chckWire) Then
                            isLoopWires = True
                        Else
                            If bIsCheckFlag = True Then
                                If CheckNotMoveColorType(chckWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If

                            GetPowerWireConnetFSList(chckWire, checkWireList, fsList, isLoopWires, checkCB)
                        End If
                    End If
                Next
            ElseIf TypeOf (outObj) Is FlowSelector Then
                Dim fsData As FlowSelector = DirectCast(outObj, FlowSelector)
                If fsList.Contains(fsData) = False Then
                    fsList.Add(fsData)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same walk as GetPowerWireConnetFSList, with the same visited list, loop flag, color filter,
    ''' breaker crossing and side skip. It collects ShutoffValve objects into svList instead.
    ''' </summary>
    Public Sub GetPowerWireConnetSVList(ByVal baseWire As PowerWire, ByVal checkWireList As List(Of PowerWire), ByVal svList As List(Of ShutoffValve), ByRef isLoopWires As Boolean, Optional ByVal prevObject As Object = Nothing)
        If checkWireList.Contains(baseWire) = False Then
            checkWireList.Add(baseWire)
        End If

        Dim bIsCheckFlag As Boolean = False
        If CheckNotMoveColorType(baseWire.DrawColorType) = True Then
            bIsCheckFlag = True
        End If

        Dim bIsCheckCB_In As Boolean = False
        For Each obj In baseWire.InItems
            If TypeOf (obj) Is TubingSystem.CircuitBreakerData Then
                bIsCheckCB_In = True
                Exit For
            End If
        Next

        Dim bIsCheckCB_Out As Boolean = False
        For Each obj In baseWire.OutItems
            If TypeOf (obj) Is TubingSystem.CircuitBreakerData Then
                bIsCheckCB_Out = True
                Exit For
            End If
        Next

        For Each inObj In baseWire.InItems
            ' Skips the whole in side when the call arrived from it; a first call with no
            ' prevObject scans it.
            If prevObject IsNot Nothing AndAlso baseWire.InItems.Contains(prevObject) Then
                Exit For
            End If

            If TypeOf (inObj) Is PowerWire Then
                Dim checkWire As PowerWire = DirectCast(inObj, PowerWire)

                If bIsCheckCB_In Then
                    Continue For
                End If

                If checkWireList.Contains(checkWire) Then
                    isLoopWires = True
                Else
                    If bIsCheckFlag = True Then
                        If CheckNotMoveColorType(checkWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If

                    GetPowerWireConnetSVList(checkWire, checkWireList, svList, isLoopWires, baseWire)
                End If
            ElseIf TypeOf (inObj) Is TubingSystem.CircuitBreakerData Then
                Dim checkCB As TubingSystem.CircuitBreakerData = DirectCast(inObj, TubingSystem.CircuitBreakerData)

                If bIsCheckFlag = True Then
                    If CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If

                For Each cbInObj In checkCB.ConnectItems
                    If TypeOf (cbInObj) Is PowerWire Then
                        Dim chckWire As PowerWire = DirectCast(cbInObj, PowerWire)
                        If chckWire Is baseWire Then
                            Continue For
                        End If

                        If checkWireList.Contains(chckWire) Then
                            isLoopWires = True
                        Else
                            If bIsCheckFlag = True Then
                                If CheckNotMoveColorType(chckWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If

                            GetPowerWireConnetSVList(chckWire, checkWireList, svList, isLoopWires, checkCB)
                        End If
                    End If
                Next
            ElseIf TypeOf (inObj) Is ShutoffValve Then
                Dim svData As ShutoffValve = DirectCast(inObj, ShutoffValve)
                ' Each valve is added once, even when reached along several paths.
                If svList.Contains(svData) = False Then
                    svList.Add(svData)
                End If
            End If
        Next

        For Each outObj In baseWire.OutItems
            ' The out side mirrors the in side, keyed on bIsCheckCB_Out.
            If prevObject IsNot Nothing AndAlso baseWire.OutItems.Contains(prevObject) Then
                Exit For
            End If

            If TypeOf (outObj) Is PowerWire Then
                Dim checkWire As PowerWire = DirectCast(outObj, PowerWire)

                If bIsCheckCB_Out Then
                    Continue For
                End If

                If checkWireList.Contains(checkWire) Then
                    isLoopWires = True
                Else
                    If bIsCheckFlag = True Then
                        If CheckNotMoveColorType(checkWire.DrawColorType) = False Then
                            Continue For
                        End If
                    End If

                    GetPowerWireConnetSVList(checkWire, checkWireList, svList, isLoopWires, baseWire)
                End If
            ElseIf TypeOf (outObj) Is TubingSystem.CircuitBreakerData Then
                Dim checkCB As TubingSystem.CircuitBreakerData = DirectCast(outObj, TubingSystem.CircuitBreakerData)

                If bIsCheckFlag = True Then
                    If CheckNotMoveColorType(checkCB.DrawColorType) = False Then
                        Continue For
                    End If
                End If

                For Each cbInObj In checkCB.ConnectItems
                    If TypeOf (cbInObj) Is PowerWire Then
                        Dim chckWire As PowerWire = DirectCast(cbInObj, PowerWire)
                        If chckWire Is baseWire Then
                            Continue For
                        End If

                        If checkWireList.Contains(chckWire) Then
                            isLoopWires = True
                        Else
                            If bIsCheckFlag = True Then
                                If CheckNotMoveColorType(chckWire.DrawColorType) = False Then
                                    Continue For
                                End If
                            End If

                            GetPowerWireConnetSVList(chckWire, checkWireList, svList, isLoopWires, checkCB)
                        End If
                    End If
                Next
            ElseIf TypeOf (outObj) Is ShutoffValve Then
                Dim svData As ShutoffValve = DirectCast(outObj, ShutoffValve)
                If svList.Contains(svData) = False Then
                    svList.Add(svData)
                End If
            End If
        Next
    End Sub
#End Region

#Region "補助図面登録処理"
    ''' <summary>
    ''' Returns one point for each distinct set of three or more wires joined at a wire end. The key
    ''' is the sorted list of the wire keys involved, and the value is the matching end vertex of
    ''' the first wire that produced that set.
    ''' </summary>
    Public Function GetPowerWire3LineCrossPoint(ByVal flWires As IEnumerable(Of PowerWire)) As Dictionary(Of List(Of Integer), SdoPoint)
        Dim crossDic As New Dictionary(Of List(Of Integer), SdoPoint)

        For Each flw In flWires
            ' Wires with no shape have no vertexes to take a point from, so they are ignored.
            If flw.Shape Is Nothing Then
                Continue For
            End If

            ' A junction needs at least two other items on the same end as this wire.
            If flw.InItems.Count >= 2 Then
                Dim isNoTarget As Boolean = False

                Dim keyList As New List(Of Integer)
                keyList.Add(flw.Key)

                For Each wObj In flw.InItems
                    If TypeOf (wObj) Is PowerWire Then
                        Dim checkPw As PowerWire = DirectCast(wObj, PowerWire)
                        keyList.Add(checkPw.Key)
                    ElseIf TypeOf (wObj) Is TubingSystem.CircuitBreakerData Then
                        ' A breaker on this end disqualifies the junction. The key list may be
                        ' left partial here, but isNoTarget stops it from being stored.
                        isNoTarget = True
                        Exit For
                    End If
                Next

                ' Sorting makes the key independent of which wire is scanned. For example, wire 5
                ' with inputs 7 and 3 and wire 3 with inputs 5 and 7 both give [3,5,7].
                keyList.Sort()

                'キーとなるリストの重複チェック
                Dim isFindKey As Boolean = False
                ' A Dictionary compares List(Of Integer) keys by reference, so equal contents must
                ' be found by scanning the existing keys element by element.
                For Each keyPair In crossDic
                    If keyPair.Key.Count = keyList.Count Then
                        Dim isSame As Boolean = True
                        For cnt As Integer = 0 To keyList.Count - 1
                            If keyPair.Key(cnt) <> keyList(cnt) Then
                                isSame = False
                                Exit For
                            End If
                        Next

                        If isSame = True Then
                            isFindKey = True
                            Exit For
                        End If
                    End If
                Next

                If isFindKey = False Then
                    ' Items that are neither wires nor breakers add no key. Two inputs where one
                    ' is a flow selector give only 2 keys, so nothing is stored.
                    If keyList.Count >= 3 = True AndAlso isNoTarget = False Then
                        'キーとなるリストが登録されていない場合のみ追加
                        Dim pnt As SdoPoint = flw.Shape.Vertexes.Item(0)
                        crossDic.Add(keyList, pnt)
                    End If
                End If
            End If

            If flw.OutItems.Count >= 2 Then
                Dim isNoTarget As Boolean = False

                Dim keyList As New List(Of Integer)
                keyList.Add(flw.Key)

                For Each wObj In flw.OutItems
                    If TypeOf (wObj) Is PowerWire Then
                        Dim checkPw As PowerWire = DirectCast(wObj, PowerWire)
                        keyList.Add(checkPw.Key)
                    ElseIf TypeOf (wObj) Is TubingSystem.CircuitBreakerData Then
                        isNoTarget = True
                        Exit For
                    End If
                Next

                keyList.Sort()

                'キーとなるリストの重複チェック
                Dim isFindKey As Boolean = False
                For Each keyPair In crossDic
                    If keyPair.Key.Count = keyList.Count Then
                        Dim isSame As Boolean = True
                        For cnt As Integer = 0 To keyList.Count - 1
                            If keyPair.Key(cnt) <> keyList(cnt) Then
                                isSame = False
                                Exit For
                            End If
                        Next

                        If isSame = True Then
                            isFindKey = True
                            Exit For
                        End If
                    End If
                Next

                If isFindKey = False Then
                    ' Same test for the out side: at least 3 keys and no breaker.
                    If keyList.Count >= 3 = True AndAlso isNoTarget = False Then
                        'キーとなるリストが登録されていない場合のみ追加
                        Dim pnt As SdoPoint = flw.Shape.Vertexes.Item(flw.Shape.Vertexes.Count - 1)
                        crossDic.Add(keyList, pnt)
                    End If
                End If
            End If
        Next
        Return crossDic
    End Function

    ''' <summary>
    ''' Draws a pull-box marker on the given layer: a white-filled square with both diagonals,
    ''' grouped and locked. It is added to _tubingSystem.SdoPage.
    ''' </summary>
    Private Function drawPullBoxGroup(ByVal layer As GlobalModule.ReservedLayerKeys, ByVal targetPos As Point, ByVal lineColor As Color) As SdoGroupShape
        Dim size As Integer = 5
        ' With size 5 the square spans X±5 and Y±5, a 10 by 10 box centred on targetPos.
        Dim pullRect As SdoRectangleShape = _tubingSystem.SdoPage.Shapes.AddRectangle(targetPos.X - size, targetPos.Y + size, targetPos.X + size, targetPos.Y - size, layer)
        pullRect.FillDraw = True
        pullRect.LineColor = lineColor
        pullRect.FillColor = Color.White
        pullRect.LineWidth = 1
        ' Clearing LinePrintWidth items leaves only the on-screen width of 1 set for the outline.
        pullRect.LinePrintWidth.Items.Clear()
        pullRect.Refresh()
        ' Each of the three shapes carries targetPos as text in its Tag, so the parts of one
        ' marker share the same tag.
        pullRect.Tag = targetPos.ToString

        Dim pullLine As SdoPolylineShape = Nothing

        pullLine = _tubingSystem.SdoPage.Shapes.AddPolyline(layer)
        pullLine.Vertexes.Add(targetPos.X - size, targetPos.Y + size)
        pullLine.Vertexes.Add(targetPos.X + size, targetPos.Y - size)
        pullLine.LineColor = lineColor
        pullLine.LineWidth = 1
        pullLine.LinePrintWidth.Items.Clear()
        pullLine.LineStyle = DashStyle.Solid
        pullLine.Refresh()
        pullLine.Tag = targetPos.ToString

        Dim shapeList As New SdoShapeList
        shapeList.Add(pullRect)
        shapeList.Add(pullLine)

        ' pullLine is reused for the second diagonal only after the first has been stored in
        ' shapeList.
        pullLine = _tubingSystem.SdoPage.Shapes.AddPolyline(layer)
        pullLine.Vertexes.Add(targetPos.X + size, targetPos.Y + size)
        pullLine.Vertexes.Add(targetPos.X - size, targetPos.Y - size)
        pullLine.LineColor = lineColor
        pullLine.LineWidth = 1
        pullLine.LinePrintWidth.Items.Clear()
        pullLine.LineStyle = DashStyle.Solid
        pullLine.Refresh()
        pullLine.Tag = targetPos.ToString

        shapeList.Add(pullLine)

        Dim pullBoxGroup As SdoGroupShape = _tubingSystem.SdoPage.Shapes.AddGroup(shapeList, layer)
        ' Locking move, size and aspect keeps the marker fixed to its point and shape once
        ' grouped.
        pullBoxGroup.MoveLocked = True
        pullBoxGroup.SizeLocked = True
        pullBoxGroup.AspectLocked = True

        Return pullBoxGroup
    End Function
    ''' <summary>
    ''' Reports the object types of the first InItems entry and the first OutItems entry of the
    ''' wire. An empty side leaves its slot at the enum's default value.
    ''' </summary>
    Public Function chkPowerWireItem(ByVal wire As PowerWire) As ObjectTypeKeys()
        ' A VB upper bound of 1 gives a two-slot array: index 0 is the in side, index 1 is the out
        ' side.
        Dim retNodeType(1) As ObjectTypeKeys

        If wire.InItems.Count > 0 Then
            retNodeType(0) = GetObjectType(wire.InItems(0))
        End If

        If wire.OutItems.Count > 0 Then
            retNodeType(1) = GetObjectType(wire.OutItems(0))
        End If

        Return retNodeType
    End Function

    ''' <summary>
    ''' Links wire to every other wire whose start or end vertex is Identical to nextP. Each match
    ''' is added to wire.OutItems and, when allowed, wire is added to the match's InItems. The walk
    ''' then recurses into each match from that match's far end.
    ''' </summary>
    Public Sub RoutingPowerWire(ByRef wire As PowerWire, ByVal nextP As SdoPoint, flrires As IEnumerable)
        Dim nextPowerWirePointPairDic As New Dictionary(Of PowerWire, SdoPoint)

        For Each flwObj In flrires
            ' Each item of flrires must be a PowerWire; CType throws on any other item.
            Dim flw As PowerWire = CType(flwObj, PowerWire)
            If flw Is wire Then
                Continue For
            End If

            If flw.Shape Is Nothing Then
                Continue For
            End If

            Dim sPntMain = flw.Shape.Vertexes.Item(0)
            Dim ePntMain = flw.Shape.Vertexes.Item(flw.Shape.Vertexes.Count - 1)

            Dim isTarget As Boolean = False
            Dim conPoint As New SdoPoint

            ' conPoint is the matched wire's opposite end, where the recursion continues. For
            ' example, if flw's start equals nextP, the next search runs from flw's end.
            If sPntMain.Identical(nextP) Then
                isTarget = True
                conPoint = ePntMain
            ElseIf ePntMain.Identical(nextP) Then
                isTarget = True
                conPoint = sPntMain
            End If

            If isTarget = True Then
                '相手側入力に既に一致する線がある場合は処理終了。以降は外部のルーチンを行う
                If wire.OutItems.Contains(flw) Then
                    ' Exit For only ends the scan; pairs already gathered in
                    ' nextPowerWirePointPairDic are still recursed below.
                    Exit For
                Else
                    wire.OutItems.Add(flw)
                    ' The match is queued for recursion before its InItems are checked, so every
                    ' Exit For below still recurses into it.
                    nextPowerWirePointPairDic.Add(flw, conPoint)
                    '相手側入力が未設定なら自身を設定してから補助図面を追加。それ以外は未処理
                    If flw.InItems.Contains(wire) Then
                        Exit For
                    Else
                        ' A match that already has two or more inputs is left unchanged and ends
                        ' the scan.
                        If flw.InItems.Count > 1 Then
                            Exit For
                        ElseIf flw.InItems.Count = 1 Then
                            ' When the match's single input is a 室外機 or a 立ち管, wire is not added
                            ' as a second input and the scan ends.
                            Select Case chkPowerWireItem(flw)(0)
                                Case ObjectTypeKeys.室外機
                                    Exit For
                                Case ObjectTypeKeys.立ち管
                                    Exit For
                            End Select
                            flw.InItems.Add(wire)
                        Else
                            flw.InItems.Add(wire)
                        End If

                        ' Reaching two inputs returns at once and skips the recursion loop
                        ' altogether, even for matches already queued. Only a match that had no
                        ' inputs, and now has just wire, lets the scan go on.
                        If flw.InItems.Count = 2 Then
                            Return
                        End If
                    End If
                End If
            End If
        Next

        '再起処理
        For Each fspSet In nextPowerWirePointPairDic
            ' Continues from the far end of each linked wire, passing the same wire set down.
            RoutingPowerWire(fspSet.Key, fspSet.Value, flrires)
        Next
    End Sub
#End Region
End Class
