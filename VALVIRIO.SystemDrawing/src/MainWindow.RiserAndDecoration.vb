' Menu handlers on the main window that edit risers and wire decorations on the active drawing
' page. The riser handlers work on links between risers on neighbouring floors, held in
' LowerFloorRiserKey and UpperFloorRiserKey, and on the riser Type values Middle, Descent and
' Rise. One handler unlinks and removes a selected riser, and another relinks descent risers to
' the next floor. A third moves selected gas horizontal headers in the Z order. The two decoration
' handlers read the selected control or power wire polylines, decide what marks to draw, create
' decoration data objects and record the new shapes in one undo buffer, and four of the five
' handlers finish through AfterEditProcedure, the decoration ones only after a success.
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.ObjectAssist
Imports VALVIRIO.SystemDrawing.Model.AutoWiring
Imports VALVIRIO.SystemDrawing.Model.SystemExpansion
Imports VALVIRIO.SystemDrawing.Model.CalcWeight
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class MainWindow
    Inherits BaseMainWindow


#Region "Method"

    ''' <summary>
    ''' [全般] - Variable - Object
    ''' </summary>
    ''' <remarks>このクラスで使用されるオブジェクトの定義</remarks>

#Region "Object"

#End Region

#End Region

#Region "Declaration"

    ''' <summary>
    '''   [Menu]
    '''   立ち下げ配管を撤去する
    '''   数値を戻し，図形は削除する
    ''' </summary>
    Private Sub _deleteDownRiserMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteDownRiserToolStripMenuItem.Click

        ' Only the first selected shape typed as a riser is handled: the Exit Sub at the end of
        ' the branch leaves the loop, so any other selected risers are ignored.
        For Each shape As SdoShape In _sdoWrapper.ActivePage.Selection
            Dim targetRiser As Riser = TryCast(shape.Tag, Riser)
            Dim objType As ObjectTypeKeys = GetObjectType(shape.Tag)
            If ObjectTypeKeys.立ち管 = objType Then
                '元に戻すためのデータ作成
                Dim buffer As SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create()

                ' The current cursor is saved so it can be put back once the removal and redraw
                ' are done; the wait cursor only appears on this path.
                Dim currentCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                '関連する配管がある場合
                If targetRiser.LowerFloorRiserKey > 0 Then

                    ' If the riser named by LowerFloorRiserKey is a through riser, it is unlinked
                    ' but only drops to a lower riser and keeps its own LowerFloorRiserKey. Any
                    ' other type is unlinked and removed.
                    Dim uppRiser As Riser = _activeSystem.Risers.Item(targetRiser.LowerFloorRiserKey) '関連する階の配管を取得

                    If uppRiser.Type = RISER_TYPE_ENUM.Middle Then

                        uppRiser.Type = RISER_TYPE_ENUM.Descent
                        uppRiser.UpperFloorRiserKey = 0
                        targetRiser.LowerFloorRiserKey = 0
                        ' Only the linked riser's shape is recorded here; the target's own change
                        ' is recorded further down in the same buffer.
                        buffer.AddShape(SdoUndoActionTypes.Edit, uppRiser.Shape.Key, False, False)

                    Else

                        '関連を解除
                        uppRiser.UpperFloorRiserKey = 0
                        ' Both sides of the link are cleared before RemoveRiser, so the riser that
                        ' stays keeps no key pointing at the one removed.
                        targetRiser.LowerFloorRiserKey = 0
                        _activeSystem.Risers.RemoveRiser(uppRiser, buffer)

                    End If

                End If

                '自身の情報を設定
                If targetRiser.Type = RISER_TYPE_ENUM.Middle Then

                    ' A Middle target keeps its shape and its UpperFloorRiserKey link and becomes
                    ' Rise; any other type is removed through RemoveRiser, which also receives the
                    ' buffer.
                    targetRiser.Type = RISER_TYPE_ENUM.Rise
                    buffer.AddShape(SdoUndoActionTypes.Edit, targetRiser.Shape.Key, False, False)

                Else

                    _activeSystem.Risers.RemoveRiser(targetRiser, buffer)

                End If

                ' The buffer is pushed after every edit, so one undo reverts the linked riser and
                ' the target together.
                _sdoActivePage.UndoBuffers.Add(buffer)
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(True)
                _sdoActivePage.Draw()

                System.Windows.Forms.Cursor.Current = currentCursor

                Exit Sub

            End If
        Next
    End Sub


    ''' <summary>
    '''   [Menu]
    '''   貫通配管を復元する
    '''   数値を戻し，図形を作成する
    ''' </summary>
    Private Sub _restoreToThroughRiserMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _restoreToThroughRiserToolStripMenuItem.Click

        Dim query = From row In _activeSystem.Floors
                      Order By row.Elevation
                      Select row

        Dim dataList As New List(Of tempRiserData)

        '各階の親部屋に含まれる配管より、立上配管は下の階の立ち下げ配管から位置と関連を取得

        '現在の階数 = query.count-2(RF階とページ) - 1(実際の配列の数)
        For i As Integer = 0 To query.Count - 2
            ' The loop stops at Count - 2 so that query(i + 1) is always valid: with four floors i
            ' runs 0 to 2, pairing floors 0-1, 1-2 and 2-3, and the last floor is only ever the
            ' target of a pair.
            _activeSystem.Risers.GetFloorRiser(query(i).Key)

            '各階の親部屋管から貫通配管を取得
            For Each orgRiser As Riser In _activeSystem.Risers.GetFloorRiser(query(i).Key)

                '立ち下げの場合，次の階に配管があるか確認
                If orgRiser.Type = RISER_TYPE_ENUM.Descent Then
                    ' The check takes the descent's pin and the next floor's key; 0 means nothing
                    ' to link, 2 means an existing riser may sit at that pin, and any other value
                    ' means a new riser shape is needed.
                    Dim flg As Integer = _activeSystem.Risers.checkExistsShapeInFloorDetail(orgRiser.Shape.Pin, query(i + 1).Key)

                    '値なし
                    If flg = 0 Then
                        Continue For
                    ElseIf flg = 2 Then
                        Dim orgRiser_up As Riser
                        ' The lookup can still return Nothing, and then this descent is left as it
                        ' is.
                        orgRiser_up = _activeSystem.Risers.getExistsShapeToRiserInFloor(orgRiser.Shape.Pin, query(i + 1).Key)
                        If orgRiser_up IsNot Nothing Then
                            '立上配管もしくは横引き配管の座標が一致しているため、それを使う
                            Dim wkRiser As New tempRiserData(query(i + 1).Key, orgRiser.Key, orgRiser_up.Key, orgRiser.Shape.Pin)
                            dataList.Add(wkRiser)
                        End If
                    Else
                        '次の階の図を追加（座標は立ち下げ配管の座標）
                        Dim wkRiser As New tempRiserData(query(i + 1).Key, orgRiser.Key, 0, orgRiser.Shape.Pin)
                        dataList.Add(wkRiser)
                    End If
                End If

            Next
        Next

        ' The edits run only after the scan has finished, so the riser collections read above are
        ' not changed while they are being enumerated.
        For Each wkRiser As tempRiserData In dataList


            Dim orgRiserLow As Riser = _activeSystem.Risers.Item(wkRiser.lowRiserKey)
            Dim orgRiserUp As Riser = Nothing

            If wkRiser.upRiserKey = 0 Then
                ' A new accessory shape is added on the next floor at the saved pin, and the riser
                ' it returns becomes the upper end of the link.
                orgRiserUp = _sdoWrapper.AddShapeAccessory(_activeSystem.SdoPage, AccessoriesEnum.ChangeInternalDiameterWithoutConnection, wkRiser.riserPin, wkRiser.floorKey, Nothing)

            Else
                orgRiserUp = _activeSystem.Risers.Item(wkRiser.upRiserKey)
            End If

            ' The descent becomes Middle and the pair is linked both ways: for descent key 7 and
            ' next-floor riser key 12, riser 7 gets LowerFloorRiserKey 12 and riser 12 gets
            ' UpperFloorRiserKey 7.
            orgRiserLow.Type = RISER_TYPE_ENUM.Middle
            orgRiserLow.LowerFloorRiserKey = orgRiserUp.Key
            orgRiserUp.UpperFloorRiserKey = orgRiserLow.Key

        Next

        ' Clearing the undo buffers means this restore cannot be undone, and neither can any step
        ' before it.
        _sdoActivePage.UndoBuffers.Clear()

        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(True)
        _sdoActivePage.Draw()

    End Sub

    ''' <summary>
    '''   [Menu]
    '''   選択した配管の向きを変える
    ''' </summary>
    Private Sub _changeOrientationMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _changeOrientationMenuItem.Click

        ' One buffer covers the whole selection; each header is recorded with Edit before its Z
        ' order changes.
        Dim buffer As SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create

        For Each proxy As SdoShape In _sdoActivePage.Shapes.Selection
            Dim currentObjectType As ObjectTypeKeys = GetObjectType(proxy.Tag)

            ' Only gas horizontal headers are moved; every other selected shape is skipped.
            If ObjectTypeKeys.GasHorizontalHeader = currentObjectType Then

                buffer.AddShape(SdoUndoActionTypes.Edit, proxy.Key, True, False)

                '最前面の矢印・折れ線の前面へ移動する
                Dim sdo_lArrowShape As SdoShape = _sdoActivePage.Shapes.GetTopMostDrawShape(SdoShapeTypes.線分)
                Dim sdo_lPolyLineShape As SdoShape = _sdoActivePage.Shapes.GetTopMostDrawShape(SdoShapeTypes.ポリライン)

                ' The Z-order positions of the topmost line shape and the topmost polyline are
                ' compared, and the header goes in front of the one with the higher position; on a
                ' tie the line shape is used.
                If _sdoActivePage.Shapes.GetZOrderPosition(sdo_lArrowShape) < _sdoActivePage.Shapes.GetZOrderPosition(sdo_lPolyLineShape) Then
                    _sdoActivePage.Shapes.SetOrderFront(proxy, sdo_lPolyLineShape)
                Else
                    _sdoActivePage.Shapes.SetOrderFront(proxy, sdo_lArrowShape)
                End If
            End If
        Next

        _sdoActivePage.UndoBuffers.Add(buffer)
        _sdoActivePage.Draw()

    End Sub

    ''' <summary>
    ''' Adds decoration marks to each selected control wire polyline; the mark type comes from the
    ''' angle of the wire's first segment, and whether a shape is drawn depends on the system type
    ''' and, for LC systems, on where the wire leads upstream.
    ''' </summary>
    Private Sub _addDecorationMenuItem_Click(sender As Object, e As EventArgs) Handles _addDecorationMenuItem.Click

        '追加成否フラグ
        Dim isSuccess As Boolean = False
        'Undo用
        Dim addShapeList As New List(Of SdoShape)

        For Each proxy As SdoShape In _sdoActivePage.Shapes.Selection

            ' A shape is used only if it is a polyline whose Tag is a ControlWire.
            If proxy.ShapeType <> SdoShapeTypes.ポリライン Then Continue For
            If proxy.Tag Is Nothing Then Continue For
            If Not TypeOf (proxy.Tag) Is ControlWire Then Continue For

            Dim lineMarkList As New List(Of List(Of Point))

            ' The centre is taken from the first segment only and rounded by CInt, which rounds
            ' halves to even: x values 0 and 101 give 50.5, stored as 50.
            Dim lineMarkCenterX As Integer = CInt((proxy.Vertexes.Item(0).X + proxy.Vertexes.Item(1).X) * 0.5)
            Dim lineMarkCenterY As Integer = CInt((proxy.Vertexes.Item(0).Y + proxy.Vertexes.Item(1).Y) * 0.5)
            Dim lineMarkCenter As New SdoPoint(lineMarkCenterX, lineMarkCenterY)

            '角度計算
            Dim lineMarkAngle As Double = Math.Atan2(proxy.Vertexes.Item(1).Y - proxy.Vertexes.Item(0).Y, proxy.Vertexes.Item(1).X - proxy.Vertexes.Item(0).X) * 180 / Math.PI
            '始点終点で見るところ
            Dim markType As LineMarkType = LineMarkType.Slash
            ' Atan2 returns (-180, 180]. Below -160, -45 to 10, and from 135 up give Horizontal.
            ' -160 to -100 and 10 to 90 give Slash. -100 to -45 and 90 to 135 give Vertical.
            ' Lower bounds are inclusive, so exactly 10 gives Slash. For example, (0,0) to
            ' (100,100) is 45, so Slash.
            If lineMarkAngle < -160 Then
                markType = LineMarkType.Horizontal
            ElseIf lineMarkAngle < -100 Then
                '上側の左45度ライン
                markType = LineMarkType.Slash
            ElseIf lineMarkAngle < -45 Then
                '上側の右45度ライン
                markType = LineMarkType.Vertical
            ElseIf lineMarkAngle < 10 Then
                markType = LineMarkType.Horizontal
            ElseIf lineMarkAngle < 90 Then
                '下側の左45度ライン
                markType = LineMarkType.Slash
            ElseIf lineMarkAngle < 135 Then
                '下側の右45度ライン
                markType = LineMarkType.Vertical
            Else
                markType = LineMarkType.Horizontal
            End If

            ' This only becomes True when the LC upstream walk below reaches an outdoor unit.
            Dim isRemoteController As Boolean = False '追加済みか

            If _activeSystem.IsLC = True Then 'LCの場合
                Dim cw As ControlWire = TryCast(proxy.Tag, ControlWire)
                ' クリックした図形がコントロール線の場合
                If cw IsNot Nothing Then
                    ' 分岐の場合、分岐元の制御線のIn/Outアイテムを更新する
                    If _activeSystem.SeparateFloorManualWiringFlag = False Then
                        ' A failure during this refresh is swallowed, so the marks are still added
                        ' using the in/out items as they stood.
                        Try
                            _activeSystem.Connection.RefreshControlWireInOuts()
                        Catch ex As Exception
                        End Try
                    End If

                    ' 制御線の出力にインドアが設定されている場合
                    If cw.OutItems IsNot Nothing AndAlso cw.OutItems.Count >= 1 Then
                        Dim iu As IndoorUnit = TryCast(cw.OutItems(0), IndoorUnit)
                    End If

                    Dim isAddMark As Boolean = False
                    Dim startCW As ControlWire = cw
                    ' Walks upstream through the first input of each wire; the walk stops with no
                    ' mark flag when a wire has no inputs or its first input is neither an outdoor
                    ' unit nor a control wire.
                    Do
                        If startCW.InItems Is Nothing OrElse startCW.InItems.Count <= 0 Then Exit Do
                        If TypeOf startCW.InItems(0) Is OutdoorUnit Then
                            isAddMark = True
                            Exit Do
                        ElseIf TypeOf startCW.InItems(0) Is ControlWire Then

                            Dim nextStartCW As ControlWire = TryCast(startCW.InItems(0), ControlWire)
                            '始点取得
                            Dim pos As SdoPoint
                            '対象のインドアが存在する場合、または分岐している制御線は追跡を終了
                            If startCW.GetConnectionPoint(nextStartCW, pos) AndAlso
                                (_activeSystem.IndoorUnits.Where(
                                    Function(p) p.Shape.Pin.X = pos.X AndAlso
                                        p.Shape.Pin.Y = pos.Y).Any OrElse
                                 nextStartCW.OutItems.Count >= 2) Then
                                ' Tracing also stops when the joint with the upstream wire sits on
                                ' an indoor unit's pin or the upstream wire has two or more
                                ' outputs, leaving isAddMark False.
                                Exit Do
                            End If

                            startCW = nextStartCW

                        Else
                            Exit Do
                        End If
                    Loop

                    If isAddMark Then
                        'OD-->IUの直列線
                        isRemoteController = True
                    End If
                End If
            End If

            ' Outside LC the flag is True only for VRF or large PAC systems; for LC it is the
            ' opposite of isRemoteController, so a chain traced straight back to an outdoor unit
            ' gets False.
            Dim addShapeFlg As Boolean = (_activeSystem.IsVRF OrElse _activeSystem.isLargePAC)
            If _activeSystem.IsLC Then
                '分岐間の線追加時は、追加しない。iUの直上の線には追加
                addShapeFlg = Not isRemoteController
            End If
            ' createLineMark fills lineMarkList, and each inner list becomes one decoration line
            ' in the loop below.
            createLineMark(lineMarkCenter.ToPoint, lineMarkList, addShapeFlg, markType, True)

            If lineMarkList.Count > 0 Then
                '作成する装飾線の数だけ装飾線オブジェクトを生成し、図を作成する
                Dim creDecorationData As TubingSystem.DecorationLineData

                ' Each new data object is kept in DecorationLineDataList, and its shape, when one
                ' was created, also goes into the undo list.
                For cnt As Integer = 0 To lineMarkList.Count - 1
                    '各線を処理
                    creDecorationData = New TubingSystem.DecorationLineData(_sdoActivePage, _activeSystem, lineMarkList(cnt))

                    '作成したデータを一覧に格納
                    _activeSystem.DecorationLineDataList.Add(creDecorationData)

                    '新規追加した場合Undo用配列に追加
                    If creDecorationData IsNot Nothing Then
                        If creDecorationData.Shape IsNot Nothing Then
                            addShapeList.Add(creDecorationData.Shape)
                        End If
                    End If
                Next
                ' isSuccess follows whether any line lists were produced, not whether a shape was
                ' actually drawn.
                isSuccess = True
            End If

        Next

        '追加成功時
        If addShapeList.Any Then
            'アンドゥバッファの作成
            Dim unDoBuf As Belnedex.DrawingObjects.SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create
            '追加するシェイプをアンドゥバッファーに登録
            For Each undoShape As SdoShape In addShapeList
                ' The shapes added for every selected wire share one buffer of Add entries, so a
                ' single undo removes all of them.
                unDoBuf.AddShape(SdoUndoActionTypes.Add, undoShape.Key, False, False)
            Next
            If unDoBuf.Any Then
                _sdoActivePage.UndoBuffers.Add(unDoBuf)
            End If
        End If

        ' The button refresh and AfterEditProcedure run only when at least one wire produced
        ' marks.
        If isSuccess Then

            'メニュー更新
            SetActiveSystemAutomaticWiringButton(True)

            '状態更新
            _sdoWrapper.AfterEditProcedure(False)
        End If
    End Sub

    ''' <summary>
    ''' 選択した電源線に装飾線を追加する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _addPowerDecorationMenuItem_Click(sender As Object, e As EventArgs) Handles _addPowerDecorationMenuItem.Click

        Dim isSuccess As Boolean = False
        Dim addShapeList As New List(Of SdoShape)

        For Each proxy As SdoShape In _sdoActivePage.Shapes.Selection

            If proxy.ShapeType <> SdoShapeTypes.ポリライン Then Continue For
            If proxy.Tag Is Nothing Then Continue For
            ' The same filters as for control wires, but the Tag must be a PowerWire.
            If Not TypeOf (proxy.Tag) Is PowerWire Then Continue For

            Dim lineMarkList As New List(Of List(Of SdoPoint))
            Dim lineMarkCenterX As Integer = CInt((proxy.Vertexes.Item(0).X + proxy.Vertexes.Item(1).X) * 0.5)
            Dim lineMarkCenterY As Integer = CInt((proxy.Vertexes.Item(0).Y + proxy.Vertexes.Item(1).Y) * 0.5)
            Dim lineMarkCenter As New SdoPoint(lineMarkCenterX, lineMarkCenterY)
            '角度計算
            Dim lineMarkAngle As Double = Math.Atan2(proxy.Vertexes.Item(1).Y - proxy.Vertexes.Item(0).Y, proxy.Vertexes.Item(1).X - proxy.Vertexes.Item(0).X) * 180 / Math.PI

            Dim cw As PowerWire = TryCast(proxy.Tag, PowerWire)
            ' lineCnt stays 0 when no unit is found, and then the wire gets no marks.
            Dim lineCnt As Integer = 0
            If cw IsNot Nothing Then

                ' When CheckNotMoveColorType is True the count comes from an outdoor unit: the set
                ' outdoor unit, or else the Master of the first outdoor unit.
                If TubingSystem.PowerBaseData.CheckNotMoveColorType(cw.DrawColorType) = True Then
                    Dim od As FixedOutdoorUnit = Nothing

                    If _activeSystem.SetOutdoorUnit IsNot Nothing Then
                        od = _activeSystem.SetOutdoorUnit
                    Else
                        If _activeSystem.OutdoorUnits.Count >= 1 Then
                            od = _activeSystem.OutdoorUnits.First.Master
                        End If
                    End If

                    If od IsNot Nothing Then
                        ' Phase 1 gives 3 marks and any other phase gives 5, one fewer when
                        ' NonuseNewtralPoint is set, so a non-single-phase unit with that flag
                        ' gets 4.
                        If od.Phase = 1 Then
                            lineCnt = 3
                        Else
                            lineCnt = 5
                        End If
                        If od.NonuseNewtralPoint Then
                            lineCnt = lineCnt - 1
                        End If
                    End If
                Else
                    '室内からの配線の場合
                    If _activeSystem.IndoorUnits.Contains(cw.ConnectIUKey) Then
                        Dim indoor As IndoorUnit = _activeSystem.IndoorUnits.Item(cw.ConnectIUKey)
                        If indoor IsNot Nothing AndAlso indoor.Master(False) IsNot Nothing AndAlso indoor.MasterDivision IsNot Nothing Then
                            If indoor.MasterDivision.TypeEnum = 6 Then
                                lineCnt = 5
                            Else
                                lineCnt = 3
                            End If
                            If indoor.Master(False).NonuseNewtralPoint Then
                                lineCnt = lineCnt - 1
                            End If
                        End If
                    End If
                End If

            End If


            If lineCnt > 0 Then
                Dim lineMarkPointList As New List(Of SdoPoint)
                ' Only the first two vertices are passed, so the marks are placed along the first
                ' segment.
                lineMarkPointList.Add(proxy.Vertexes.Item(0))
                lineMarkPointList.Add(proxy.Vertexes.Item(1))

                'パワーの場合けた数をOU由来に
                lineMarkList = CalcDecorationLines(lineMarkPointList, 45.0, lineCnt)

                If lineMarkList.Count > 0 Then
                    ' 取得したリストを使って、データオブジェクトを作る

                    '作成する装飾線の数だけ装飾線オブジェクトを生成し、図を作成する
                    Dim creDecorationData As TubingSystem.PowerDecorationLineData

                    ' Each point list becomes one power decoration object, stored in
                    ' PowerDecorationLineDataList, with its shape collected for undo.
                    For cnt As Integer = 0 To lineMarkList.Count - 1
                        '各線を処理
                        creDecorationData = New TubingSystem.PowerDecorationLineData(_sdoActivePage, _activeSystem, lineMarkList(cnt))

                        Call _activeSystem.PowerDecorationLineDataList.Add(creDecorationData)
                        If creDecorationData IsNot Nothing Then
                            If creDecorationData.Shape IsNot Nothing Then
                                addShapeList.Add(creDecorationData.Shape)
                            End If
                        End If

                    Next
                    ' Success is set as soon as CalcDecorationLines returns any lines.
                    isSuccess = True
                End If
            End If

        Next

        If addShapeList.Any Then
            'UnDo実装
            'アンドゥバッファの作成
            Dim unDoBuf As Belnedex.DrawingObjects.SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create
            '追加するシェイプをアンドゥバッファーに登録
            For Each undoShape As SdoShape In addShapeList
                ' All new power decoration shapes go into one Add buffer, so a single undo removes
                ' them together.
                unDoBuf.AddShape(SdoUndoActionTypes.Add, undoShape.Key, False, False)
            Next
            If unDoBuf.Any Then
                _sdoActivePage.UndoBuffers.Add(unDoBuf)
            End If
        End If

        If isSuccess Then
            ' The power wiring button and AfterEditProcedure only run after at least one wire
            ' received marks.
            Call SetActiveSystemAutomaticPowerWiringButton(True)
            _sdoWrapper.AfterEditProcedure(False)
        End If
    End Sub

#End Region

End Class
