' Draws the AB wiring for indoor-unit groups on a CAD export page. Each group's shapes are sorted
' by descending Pin.Y, then ascending Pin.X. Two consecutive shapes on the same row are joined by
' one connecting line; every other shape gets a short open-ended stub to its left or right. Each
' wire is a polyline appended to the shared lines list, and its owning shape is appended to
' lineParents at the same index. Each wire also gets a mark, an AB label and a group label, all
' registered in _sysShapeDic. The stubs at a group's first and last shape can also show the
' previous or next system name, taken from an ordered list of the systems that share the group
' name.
Imports System.Collections.Generic
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Imports ST.Common

Partial Class CadDataExportDrawingPage

#Region "定数"

#End Region

#Region "Field"

    ''' <summary>
    ''' 高さ方向最長配管にTopToFirstBranchUpPipeに加算されるオフセット
    ''' </summary>


#End Region

#Region "Function"

    ''' <summary>
    ''' グループ設定のグリッド作成
    ''' </summary>
    Private Sub drawGroupSettings(page As SdoPage, ts As TubingSystem,
                                  inUnitShapes As List(Of SdoShape), targetLayer As String,
                                  ByRef lines As List(Of List(Of Point)),
                                  ByRef lineParents As List(Of SdoShape),
                                  groupUnits As Dictionary(Of String, List(Of SdoShape)))

        ' AB配線
        Dim groupSetting = ts.Document.IndoorUnitGroups
        ' Each group is handled on its own, so prevShape starts as Nothing for every group and no
        ' wire ever crosses between groups.
        For Each item In groupUnits
            Dim indoorShapes = item.Value
            ' Sorting puts shapes with equal Y next to each other, in X order. For example, pins
            ' (10,50), (30,50) and (20,80) come out as (20,80), (10,50), (30,50), so only the last
            ' two can be joined.
            Dim sortIndoor = indoorShapes.OrderByDescending(Function(x As SdoShape) x.Pin.Y).ThenBy(Function(x As SdoShape) x.Pin.X)
            Dim prevShape As SdoShape = Nothing
            For Each nextShape In sortIndoor
                ' The first shape of a group gets a left stub with name display on, so the
                ' previous system name can be shown there.
                If prevShape Is Nothing Then
                    ' 始めの1点目
                    drawWarpLine(page, ts, lines, lineParents, groupSetting, nextShape, False, targetLayer, True)
                Else
                    ' The Y values must match exactly. Shapes whose Y differs even slightly are
                    ' treated as separate rows and get separate stubs.
                    If prevShape.Pin.Y = nextShape.Pin.Y Then
                        ' 渡り配線
                        If existOtherIndoors(ts, inUnitShapes, nextShape, prevShape.Pin) Then
                            ' 他にグループ未対象のユニットが存在する場合は、次のユニットと渡り線にならないため個別に描画
                            drawWarpLine(page, ts, lines, lineParents, groupSetting, prevShape, True, targetLayer)
                            ' The pair is split into a right stub on the previous shape and a left
                            ' stub on the next one, both without a system name.
                            drawWarpLine(page, ts, lines, lineParents, groupSetting, nextShape, False, targetLayer)
                        Else
                            ' No stubs are drawn for this pair; the single connecting line carries
                            ' the mark and labels for both shapes.
                            drawConnectedGroupLine(page, ts, prevShape, nextShape, groupSetting, targetLayer, lines, lineParents)
                        End If
                    Else
                        ' On a row change, a right stub closes the previous row and a left stub
                        ' opens the new one.
                        drawWarpLine(page, ts, lines, lineParents, groupSetting, prevShape, True, targetLayer)
                        drawWarpLine(page, ts, lines, lineParents, groupSetting, nextShape, False, targetLayer)
                    End If
                End If
                ' The current shape becomes the reference for the next comparison, so each shape
                ' is compared only with its sorted predecessor.
                prevShape = nextShape
            Next

            ' 最後の1点目
            If prevShape IsNot Nothing Then
                ' The last shape gets a right stub with name display on, so the next system name
                ' can be shown. A group with one shape therefore gets both a left and a right
                ' stub.
                drawWarpLine(page, ts, lines, lineParents, groupSetting, prevShape, True, targetLayer, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 渡し線を繋げる
    ''' </summary>
    Private Sub drawConnectedGroupLine(page As SdoPage,
                                       ts As TubingSystem,
                                       prevShape As SdoShape,
                                       nextShape As SdoShape,
                                       indoorGroups As IndoorUnitGroups,
                                       targetLayer As String,
                                       ByRef lines As List(Of List(Of Point)),
                                       ByRef lineParents As List(Of SdoShape))
        ' The polyline has four points. It starts at prevShape's X plus the offset, at Pin.Y minus
        ' half the height. It then steps by _groupSlashPoint, runs horizontally to one slash width
        ' short of nextShape, and ends at nextShape's Pin.Y minus half its height.
        Dim drawLine As List(Of Point) = New List(Of Point)
        Dim drawPoint As Point = New Point()
        Dim aryStartPoint As SdoPoint = New SdoPoint()
        ' When Me(ts) is true, the slash is added to the pin plus the offset, not to the lowered
        ' start point. The two branches therefore differ only in the Y of the slash end.
        If Me(ts) Then
            ' 落下管は常に始点の元データを使用
            drawPoint = prevShape.Pin.ToPoint() + _groupOffsetPoint(ts)
            drawPoint.Y = CInt((prevShape.Pin.Y - (prevShape.Height / 2)))
            drawLine.Add(drawPoint)
            drawPoint = prevShape.Pin.ToPoint() + _groupOffsetPoint(ts)
            drawPoint += _groupSlashPoint
            drawLine.Add(drawPoint)
        Else
            drawPoint = prevShape.Pin.ToPoint() + _groupOffsetPoint(ts)
            drawPoint.Y = CInt((prevShape.Pin.Y - (prevShape.Height / 2)))
            drawLine.Add(drawPoint)
            drawPoint += _groupSlashPoint
            drawLine.Add(drawPoint)
        End If
        ' The end of the slash is kept as the anchor from which the mark and labels are placed.
        aryStartPoint = New SdoPoint(drawPoint.X, drawPoint.Y)
        ' The horizontal run keeps the slash-end Y. Stopping one slash width before nextShape
        ' makes the last leg mirror the first slash.
        drawPoint.X = CInt(nextShape.Pin.X + _groupOffsetPoint(ts).X - _groupSlashPoint.X)
        drawLine.Add(drawPoint)
        ' In both branches drawPoint.X finishes at nextShape.Pin.X plus the offset X, and that
        ' value is what the midpoint calculation below reads.
        If Me(ts) Then
            ' 落下管は常に始点の元データを使用
            drawPoint = nextShape.Pin.ToPoint() + _groupOffsetPoint(ts)
            drawPoint.Y = CInt((nextShape.Pin.Y - (nextShape.Height / 2)))
            drawLine.Add(drawPoint)
            drawPoint = nextShape.Pin.ToPoint() + _groupOffsetPoint(ts)
        Else
            drawPoint = nextShape.Pin.ToPoint() + _groupOffsetPoint(ts)
            drawPoint.Y = CInt((nextShape.Pin.Y - (nextShape.Height / 2)))
            drawLine.Add(drawPoint)
        End If
        ' 結線を表示する
        Dim lineLayer As String = AbLineLayerName
        ' The anchor moves to the middle of the span. For example, a slash end at X 120 and a next
        ' shape at X 200 put it at X 160.
        aryStartPoint.X += ((drawPoint.X - aryStartPoint.X) / 2)

        ' The mark goes on the AB line layer, while the labels below go on targetLayer.
        Dim markShapes As List(Of SdoShape) = AddMarkForPowerSupplyWiring(page, aryStartPoint, WireTypeKeys.二本, lineLayer, False, 1.0)
        Dim groupSheet As List(Of SdoShape) = drawWiringGroupText(page, ts, CInt(aryStartPoint.X), CInt(aryStartPoint.Y), nextShape,
                targetLayer, indoorGroups)
        ' All marks and labels of a connected line are tagged with prevShape, so the whole line is
        ' attributed to the first unit of the pair. Marks are registered as decoration lines and
        ' text as names.
        For Each s As SdoShape In markShapes
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.装飾線)
            s.Tag = prevShape
            _sysShapeDic.Add(typeData, s)
        Next
        For Each w As SdoShape In groupSheet
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.名称)
            w.Tag = prevShape
            _sysShapeDic.Add(typeData, w)
        Next
        ' lines and lineParents are always appended together, which keeps index i of one matching
        ' index i of the other.
        lines.Add(drawLine)
        lineParents.Add(prevShape)
    End Sub

    ''' <summary>高さ方向が一致の場合 グループ未対象のユニットが間にあるかどうかチェックする</summary>
    Private Function existOtherIndoors(ts As TubingSystem, inUnitShapes As List(Of SdoShape), nextIndoorShape As SdoShape, pin As SdoPoint) As Boolean
        ' グループ外であるか？
        ' 室内機チェック
        If ts.OutdoorUnits.Where(Function(out As OutdoorUnit)
                                     ' しゃくしゃの範囲内化ﾁｪｯｸ
                                     Return pin.Y >= out.Shape.Pin.Y AndAlso
                                            (pin.X <= out.Shape.Pin.X AndAlso out.Shape.Pin.X <= nextIndoorShape.Pin.X)
                                 End Function).Any(Function(out As OutdoorUnit)
                                                       ' 室外機が他の室内機のまたいで存在する
                                                       Return ((out.Shape.Pin.X < nextIndoorShape.Pin.X AndAlso out.Shape.Pin.X > pin.X) OrElse
                                                                                           (out.Shape.Pin.X < pin.X AndAlso out.Shape.Pin.X > nextIndoorShape.Pin.X))
                                                   End Function) Then
            ' This is reached when some outdoor unit has Pin.Y at or below pin.Y and Pin.X
            ' strictly between pin.X and the next shape's X. For example, pin (100,50), next X 300
            ' and outdoor pin (200,40) give True, but an outdoor X of exactly 100 or 300 does not.
            Return True

        End If

        ' 室内機が存在するか？
        If inUnitShapes.Where(Function(su As SdoShape)
                                  ' The same test is applied to all unit shapes. The pair's own
                                  ' shapes sit exactly at the boundary X values, so they fail the
                                  ' strict comparison below and do not count.
                                  Return (pin.Y >= su.Pin.Y AndAlso
                                         (pin.X <= su.Pin.X AndAlso su.Pin.X <= nextIndoorShape.Pin.X))
                              End Function).Any(Function(su As SdoShape)
                                                    Return (su.Pin.X > pin.X AndAlso su.Pin.X < nextIndoorShape.Pin.X)
                                                End Function) Then
            Return True

        End If
        ' False means nothing lies between the two shapes, and the caller joins them with one
        ' line.
        Return False
    End Function

#End Region


#Region "Function"

    ''' <summary>
    ''' 渡り配線計算
    ''' </summary>
    Private Sub drawWarpLine(page As SdoPage, ts As TubingSystem,
                             ByRef lines As List(Of List(Of Point)),
                             ByRef lineParents As List(Of SdoShape),
                             indoorGroups As IndoorUnitGroups,
                             follwer As SdoShape, isLineRight As Boolean, targetLayer As String,
                             Optional ByVal isShowName As Boolean = False,
                             Optional ByVal compulsionShowName As Boolean = False)

        ' The first two stub points are built here: the lowered start point, then a slash step.
        ' The step adds the slash Y and adds or subtracts the slash X depending on isLineRight.
        ' The direction helper then appends the end point and registers the shapes.
        Dim drawLine As List(Of Point) = New List(Of Point)
        Dim drawPoint As Point
        If isLineRight Then
            ' When Me(ts) is true, the slash point is measured from the pin plus the offset rather
            ' than from the lowered start point, just as in the connected line.
            If Me(ts) Then
                ' 落下管は常に始点の元データを使用
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y = CInt((follwer.Pin.Y - (follwer.Height / 2)))
                drawLine.Add(drawPoint)
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y += CInt(_groupSlashPoint.Y)
                drawPoint.X += CInt(_groupSlashPoint.X)
                drawLine.Add(drawPoint)

            Else
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y = CInt((follwer.Pin.Y - (follwer.Height / 2)))
                drawLine.Add(drawPoint)
                drawPoint.Y += CInt(_groupSlashPoint.Y)
                drawPoint.X += CInt(_groupSlashPoint.X)
                drawLine.Add(drawPoint)
            End If

            ' drawPoint is the slash end here; the helper uses it as the mark anchor and as the
            ' start of the horizontal run.
            drawWiringWarpLineRight(page, ts, lines, lineParents, drawLine, indoorGroups, follwer,
                                    drawPoint, targetLayer, isShowName, compulsionShowName)
        Else
            If Me(ts) Then
                ' 落下管は常に始点の元データを使用
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y = CInt((follwer.Pin.Y - (follwer.Height / 2)))
                drawLine.Add(drawPoint)
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y += CInt(_groupSlashPoint.Y)
                drawPoint.X -= CInt(_groupSlashPoint.X)
                drawLine.Add(drawPoint)
            Else
                drawPoint = follwer.Pin.ToPoint() + _groupOffsetPoint(ts)
                drawPoint.Y = CInt((follwer.Pin.Y - (follwer.Height / 2)))
                drawLine.Add(drawPoint)
                drawPoint.Y += CInt(_groupSlashPoint.Y)
                drawPoint.X -= CInt(_groupSlashPoint.X)
                drawLine.Add(drawPoint)
            End If

            ' Mirrors the right-hand call. The helper ends the horizontal run to the left of the
            ' shape's pin.
            drawWiringWarpLineLeft(page, ts, lines, lineParents, drawLine, indoorGroups, follwer,
                                   drawPoint, targetLayer, isShowName, compulsionShowName)
        End If
    End Sub

    ''' <summary>
    ''' 配線Warpライン 左から右への配線
    ''' </summary>
    Private Sub drawWiringWarpLineLeft(page As SdoPage, ts As TubingSystem,
                                       ByRef lines As List(Of List(Of Point)),
                                       ByRef lineParent As List(Of SdoShape),
                                       ByRef listItem As List(Of Point),
                                       groupNameList As IndoorUnitGroups,
                                       ByRef shape As SdoShape,
                                       targetPos As Point,
                                       targetLayer As String,
                                       isShowFromName As Boolean,
                                       compulsionShowName As Boolean)
        ' The slash end is copied before targetPos is moved, so the midpoint below is taken
        ' between the slash end and the stub end.
        Dim aryStartPoint As SdoPoint = New SdoPoint(targetPos.X, targetPos.Y)
        ' The stub ends at a fixed distance left of the pin, independent of the group offset. The
        ' Y stays at the slash end, so this segment is horizontal.
        targetPos.X = CInt(shape.Pin.X - _defaultTopToFirstBranchUpPipeAddOffsetY)
        listItem.Add(targetPos)

        Dim prevSystemName As String = String.Empty
        If isShowFromName Then
            Dim groupName As String = String.Empty
            ' A group name is taken only from an IndoorUnit, Ventilator or ERVKit tag whose
            ' GroupControl is Follwer or Header, unless compulsionShowName is set. In any other
            ' case the name stays empty.
            If TypeOf (shape.Tag) Is IndoorUnit AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, IndoorUnit).GroupControl)) Then
                groupName = CType(shape.Tag, IndoorUnit).GroupName
            ElseIf TypeOf (shape.Tag) Is Ventilator AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, Ventilator).GroupControl)) Then
                groupName = CType(shape.Tag, Ventilator).GroupName
            ElseIf TypeOf (shape.Tag) Is ERVKit AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, ERVKit).GroupControl)) Then
                groupName = CType(shape.Tag, ERVKit).GroupName
            End If
            ' An empty result (no match, or the current system is first) makes the method return
            ' early unless compulsionShowName is set. Then no line, mark or label is added for
            ' this stub, even though the end point was already appended to listItem.
            prevSystemName = getPrevSystemName(groupName, ts.SystemName)
            ' 標示条件に当てはまらない場合は、描画しない
            If String.IsNullOrEmpty(prevSystemName) AndAlso Not compulsionShowName Then Exit Sub
        End If
        ' This is the midpoint of the horizontal run. For example, a slash end at X 90 and an end
        ' at X 40 give X 65.
        aryStartPoint.X += ((targetPos.X - aryStartPoint.X) / 2)
        ' This local list holds the mark shapes; it is separate from the lineParent parameter that
        ' receives the owning shape.
        Dim lineParents As List(Of SdoShape) = AddMarkForPowerSupplyWiring(
                page, aryStartPoint, WireTypeKeys.二本, targetLayer, False, 1.0)

        ' An empty prevSystemName means the label shows only the group part.
        Dim groupSheet As List(Of SdoShape) = drawWiringGroupText(page,
                ts, CInt(aryStartPoint.X), CInt(aryStartPoint.Y), shape,
                targetLayer, groupNameList, prevSystemName)

        For Each su As SdoShape In lineParents
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.装飾線)
            su.Tag = shape
            _sysShapeDic.Add(typeData, su)
        Next
        For Each su As SdoShape In groupSheet
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.名称)
            su.Tag = shape
            _sysShapeDic.Add(typeData, su)
        Next
        ' The polyline and its owner are appended together to keep both lists aligned by index.
        lines.Add(listItem)
        lineParent.Add(shape)
    End Sub

    ''' <summary>
    ''' 配線Warpライン 右から左への配線
    ''' </summary>
    Private Sub drawWiringWarpLineRight(page As SdoPage, ts As TubingSystem,
                                        ByRef lines As List(Of List(Of Point)),
                                        ByRef lineParent As List(Of SdoShape),
                                        ByRef listItem As List(Of Point),
                                        groupNameList As IndoorUnitGroups,
                                        ByRef shape As SdoShape,
                                        targetPos As Point,
                                        targetLayer As String,
                                        isShowToName As Boolean,
                                        compulsionShowName As Boolean)
        ' The slash end is kept as the anchor. Unlike the left helper, the end point is appended
        ' only after the name check, so an early exit leaves listItem unchanged.
        Dim aryStartPoint As SdoPoint = New SdoPoint(targetPos.X, targetPos.Y)

        Dim nextSystemName As String = String.Empty
        If isShowToName Then

            Dim ServerName As String = String.Empty
            If TypeOf (shape.Tag) Is IndoorUnit AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, IndoorUnit).GroupControl)) Then
                ServerName = CType(shape.Tag, IndoorUnit).GroupName
            ElseIf TypeOf (shape.Tag) Is Ventilator AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, Ventilator).GroupControl)) Then
                ServerName = CType(shape.Tag, Ventilator).GroupName
            ElseIf TypeOf (shape.Tag) Is ERVKit AndAlso (compulsionShowName OrElse {GlobalModule.GroupControlStats.Follwer, GlobalModule.GroupControlStats.Header}.Contains(CType(shape.Tag, ERVKit).GroupControl)) Then
                ServerName = CType(shape.Tag, ERVKit).GroupName
            End If

            ' The next name is looked up only when a group name was found. With no group name,
            ' nextSystemName stays empty.
            If Not String.IsNullOrEmpty(ServerName) Then
                nextSystemName = getNextSystemName(ServerName, ts.SystemName)
            End If
            ' 標示条件に当てはまらない場合は、描画しない
            If String.IsNullOrEmpty(nextSystemName) AndAlso Not compulsionShowName Then Exit Sub
        End If
        ' Removing the offset X and slash X that are already in targetPos leaves the end at pin X
        ' plus _defaultTopToFirstBranchUpPipeAddOffsetY. For example, pin X 100 and a value of 30
        ' end at 130, mirroring the left stub's end at 70.
        targetPos.X = CInt(targetPos.X + (_defaultTopToFirstBranchUpPipeAddOffsetY - (_groupOffsetPoint(ts).X + _groupSlashPoint.X)))
        listItem.Add(targetPos)
        ' The anchor is the midpoint between the slash end and the stub end, matching the
        ' left-hand case.
        aryStartPoint.X += ((targetPos.X - aryStartPoint.X) / 2)
        Dim lineParents As List(Of SdoShape) = AddMarkForPowerSupplyWiring(
                page, aryStartPoint, WireTypeKeys.二本, targetLayer, False, 1.0)

        Dim groupSheet As List(Of SdoShape) = drawWiringGroupText(page,
                ts, CInt(aryStartPoint.X), CInt(aryStartPoint.Y), shape,
                targetLayer, groupNameList, nextSystemName)

        For Each su As SdoShape In lineParents
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.装飾線)
            su.Tag = shape
            _sysShapeDic.Add(typeData, su)
        Next
        For Each su As SdoShape In groupSheet
            '装飾線を登録する為のオブジェクト作成
            Dim typeData As New GeneralRegistTypeData(GeneralRegistTypeData.Types.名称)
            su.Tag = shape
            _sysShapeDic.Add(typeData, su)
        Next
        lines.Add(listItem)
        lineParent.Add(shape)
    End Sub

    ''' <summary>
    ''' 配線Waｒｐライン　グループ名表示
    ''' </summary>
    Private Function drawWiringGroupText(page As SdoPage, ts As TubingSystem,
                                         x As Integer, y As Integer, shape As SdoShape,
                                         targetLayer As String,
                                         ByRef groupNameList As IndoorUnitGroups,
                                         Optional ByVal systemName As String = "") As List(Of SdoShape)
        ' The AB text goes 5 units right of x and below y: by _textFontSize when Me(ts) is true,
        ' otherwise by 12. Both texts use a left-middle pin and a scale of 0.7.
        Dim abText As SdoTextShape = Nothing
        If Me(ts) Then
            abText = AddText(page, ABStr, targetLayer, New SdoPoint(CDbl(x + 5), CDbl(y + _textFontSize)),
                                     SdoShapePinTypes.LeftMiddle, 0.7)
        Else
            abText = AddText(page, ABStr, targetLayer, New SdoPoint(CDbl(x + 5), CDbl(y + 12)),
                                     SdoShapePinTypes.LeftMiddle, 0.7)
        End If
        ' The tag is set only when a text shape was actually created.
        If abText IsNot Nothing Then
            abText.Tag = GlobalModule.InstDiagramViewOption.ABwire
        End If
        ' The group name is read regardless of GroupControl. A tag of any other type leaves it
        ' empty.
        Dim groupName As String = String.Empty
        If TypeOf (shape.Tag) Is IndoorUnit Then
            groupName = CType(shape.Tag, IndoorUnit).GroupName
        ElseIf TypeOf (shape.Tag) Is Ventilator Then
            groupName = CType(shape.Tag, Ventilator).GroupName
        ElseIf TypeOf (shape.Tag) Is ERVKit Then
            groupName = CType(shape.Tag, ERVKit).GroupName
        End If

        Dim groupText As String
        ' The label is the groupNameList entry for the group, a colon, then the group name. A
        ' non-empty systemName such as "S2" is put in front as "S2:" plus that label.
        groupText = $"{groupNameList(groupName)}:{groupName}"
        If Not String.IsNullOrEmpty(systemName) Then
            groupText = $"{systemName}:{groupText}"
        End If
        Dim groupTextShap As SdoTextShape = Nothing
        ' The group text sits just above y: 4 units when Me(ts) is true, otherwise 2.
        If Me(ts) Then
            groupTextShap = AddText(page, groupText, targetLayer, New SdoPoint(CDbl(x + 5), CDbl(y - 4)),
                                     SdoShapePinTypes.LeftMiddle, 0.7)
        Else
            groupTextShap = AddText(page, groupText, targetLayer, New SdoPoint(CDbl(x + 5), CDbl(y - 2)),
                                     SdoShapePinTypes.LeftMiddle, 0.7)
        End If
        If groupTextShap IsNot Nothing Then
            groupTextShap.Tag = GlobalModule.InstDiagramViewOption.ABwire
        End If

        ' The list always has two entries, AB text first and group text second, even when AddText
        ' returned Nothing.
        Return New List(Of SdoShape) From {abText, groupTextShap}
    End Function

    ''' <summary>
    ''' 一つ前のシステム名称を返す
    ''' </summary>
    Private Function getPrevSystemName(groupName As String, systemName As String) As String
        ' The result is the entry before the current system. For example, with the list [A, B, C],
        ' system B gives A, while A or a system not in the list gives an empty string. IndexOf
        ' uses the first occurrence.
        Dim result As String = String.Empty
        Dim sysNames As List(Of String) = getSystemNames(groupName)
        If sysNames.Contains(systemName) Then
            ' 自身のシステムが含まれている
            Dim index As Integer = sysNames.IndexOf(systemName)
            If index >= 1 Then
                result = sysNames(index - 1)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 次のシステム名称を返す
    ''' </summary>
    Private Function getNextSystemName(groupName As String, systemName As String) As String
        ' The result is the entry after the current system. For example, with [A, B, C], system B
        ' gives C, while C or a system not in the list gives an empty string.
        Dim result As String = String.Empty
        Dim sysNames As List(Of String) = getSystemNames(groupName)
        If sysNames.Contains(systemName) Then
            ' 自身のシステムが含まれている
            Dim index As Integer = sysNames.IndexOf(systemName)
            If index < sysNames.Count - 1 Then
                result = sysNames(index + 1)
            End If
        End If
        Return result
    End Function

#Region "システム名称"
    ''' <summary>
    ''' The list is built in a fixed order. It starts with a header system, if one is found. It
    ''' continues with follower-only systems in IndexOf order, and ends with "Ventilators" when a
    ''' non-follower ventilator belongs to the group. The previous and next lookups depend on this
    ''' order.
    ''' </summary>
    Private Function getSystemNames(groupName As String) As List(Of String)
        Dim result As New List(Of String)
        Dim groupHeaderSystem As TubingSystem = Nothing
        ' 換気システムから取得
        Dim searchedSystems As IEnumerable(Of TubingSystem) = _systemItem.OwnerCollection.Where(
            Function(ts As TubingSystem) As Boolean
                ' A system whose SystemGroupName equals the group name counts as the group's
                ' header system.
                Return ts.SystemGroupName = groupName
            End Function)
        If searchedSystems.Any() Then
            ' Only the first matching system is added, even when several match.
            groupHeaderSystem = searchedSystems.First()
            result.Add(groupHeaderSystem.SystemName)
        Else
            ' 弊社換気システムから取得
            For Each flexSystem In _systemItem.OwnerCollection.Where(Function(ts As TubingSystem) ts.isFlexAir)
                For Each flexIndoor In flexSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.IsFlexAirStand)
                    For Each fanUnit In flexIndoor.FlexAirUnits.Values
                        If fanUnit.GroupName = groupName _
                          AndAlso fanUnit.GroupState = GlobalModule.GroupControlStats.Header _
                          AndAlso searchedSystems.Contains(flexSystem) = False Then
                            groupHeaderSystem = flexSystem
                            result.Add(groupHeaderSystem.SystemName)
                            ' Together with the two checks below, this leaves all three loops at
                            ' the first flex-air fan unit that is the group's Header.
                            Exit For
                        End If
                    Next
                    If groupHeaderSystem IsNot Nothing Then Exit For
                Next
                If groupHeaderSystem IsNot Nothing Then Exit For
            Next
        End If
        ' システムNoの順序で、配線があるシステムを取得
        For Each system As TubingSystem In _systemItem.OwnerCollection.Where(Function(ts As TubingSystem) ts.IndoorUnits.Where(Function(iu As IndoorUnit) iu.GroupName = groupName).Any()).OrderBy(Function(ts As TubingSystem) ts.IndexOf)
            Dim targetIndoorUnits = system.IndoorUnits.Where(Function(iu As IndoorUnit) iu.GroupName = groupName)
            If Not targetIndoorUnits.Any() Then Continue For

            ' The walk stops at the first system that has a non-follower unit in the group, so
            ' only follower systems ordered before it are listed. For example, S1 (followers), S2
            ' (has a header) and S3 (followers) add S1 only.
            If targetIndoorUnits.Where(Function(item As IndoorUnit) item.GroupControl <> GlobalModule.GroupControlStats.Follwer).Any() Then Exit For

            result.Add(system.SystemName)
        Next

        If _systemItem.OwnerCollection.ItemOfText("Ventilators").Ventilators.Where(Function(item As Ventilator) item.GroupName = groupName AndAlso item.GroupControl <> GlobalModule.GroupControlStats.Follwer).Any() Then
            ' "Ventilators" is always added last, so it can only be found as a next name, never as
            ' a previous one.
            result.Add("Ventilators")
        End If

        Return result
    End Function

#End Region

#End Region


End Class
