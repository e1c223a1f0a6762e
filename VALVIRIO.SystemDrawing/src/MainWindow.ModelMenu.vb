' Handles the model-related context-menu actions of the main window: inserting circuit-breaker
' symbols into selected power wires, geometry helpers for short decoration strokes, and
' per-selection model-picker combo boxes. The breaker handler splits each eligible wire in two
' around a new symbol, records every edit, add and delete in one undo buffer, and pushes that
' buffer only if it holds entries. The three Add*ModelMenuItem builders each clear and refill
' _contextModelDict, mapping each shown label to a fixed-data key, then attach a handler. That
' handler resolves the chosen label through the same dictionary and asks _sdoWrapper to change the
' model, so a handler only understands labels from the most recently built combo box.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "参照変数"

    ''' <summary>
    ''' For every eligible selected wire, places a breaker at its midpoint and adds a supply-text
    ''' label when one can be derived. The original shape is shortened to run from the breaker's
    ''' first connect pin to the wire start. A copied polyline from the second pin to the wire end
    ''' becomes a new PowerWire, so one wire becomes two joined by the symbol.
    ''' </summary>
    Private Sub _addCircuitBreakerMenuItem_Click(sender As Object, e As EventArgs) Handles _addCircuitBreakerMenuItem.Click

        ' Set once any wire has been split; it alone gates the post-edit refresh at the end.
        Dim lEditFlg As Boolean = False
        'ブレーカー追加した線を記録する
        Dim lPostAddList As New List(Of SdoShape)

        'Undoバッファ(選択状態の線の記録先)
        Dim lUndoBuffer As SdoUndoBuffer = Me._sdoActivePage.UndoBuffers.Create

        For Each shape In Me._sdoActivePage.Shapes.Selection
            '遮断器シンボルを描けない図形に＠と？がある為ここで弾く
            If TubingSystem.CircuitBreakerData.IsAbleDrawShape(shape) = False Then
                ' Shapes rejected by IsAbleDrawShape are left untouched and produce no undo
                ' entries.
                Continue For
            End If

            Dim lPowerWire As PowerWire = TryCast(shape.Tag, PowerWire)
            ' Wires already of the 特殊 color type are skipped; the breaker and its text are
            ' themselves created with 特殊.
            If lPowerWire.DrawColorType = TubingSystem.PowerBaseData.ColorType.特殊 Then
                Continue For
            End If
            '選択された線の真ん中座標をキーに使いたい
            Dim lCenterX As Integer = CInt((shape.Vertexes.Item(0).X + shape.Vertexes.Item(1).X) * 0.5)
            ' CInt rounds halves to even, so vertices (0,0) and (105,0) give a center X of 52, not
            ' 53.
            Dim lCenterY As Integer = CInt((shape.Vertexes.Item(0).Y + shape.Vertexes.Item(1).Y) * 0.5)

            'パワー電線の角度を求める
            Dim lRadianAngle As Double = (System.Math.Atan2(shape.Vertexes.Item(1).Y - shape.Vertexes.Item(0).Y, shape.Vertexes.Item(1).X - shape.Vertexes.Item(0).X) * 180.0 / Math.PI)

            ' Truncating an Integer changes nothing, so the draw point equals the center unless
            ' the grid snap below applies.
            Dim lDrawPointX As Integer = Convert.ToInt32(Math.Truncate(lCenterX))
            Dim lDrawPointY As Integer = Convert.ToInt32(Math.Truncate(lCenterY))

            ' Only near-axis wires snap, where CInt(angle) is a multiple of 90, including -90 and
            ' 180. Coordinates truncate toward zero onto a 10-unit grid: center (57,123) becomes
            ' (50,120), and X -57 becomes -50.
            If CInt(lRadianAngle) Mod 90 = 0 Then
                '現在配管を実点反転拡大縮小していないので、真上真下真左右のシンボルの
                '線から出ているデフォルト線が見えない
                '弊害解決の為になるべく見えやすい位置に調整する
                lDrawPointX = CInt(Math.Truncate(lCenterX / 10) * 10)
                lDrawPointY = CInt(Math.Truncate(lCenterY / 10) * 10)
            End If
            ' The breaker takes the integer-rounded angle, so its orientation follows the wire
            ' only to the nearest degree.
            Dim lBreakerData As New TubingSystem.CircuitBreakerData(Me._activeSystem.SdoPage, lDrawPointX, lDrawPointY, TubingSystem.PowerBaseData.ColorType.特殊, CInt(lRadianAngle), Me._activeSystem.ActiveFloorKey)
            lBreakerData.TakeInShapeParam()
            ' The key is assigned before any supply text is created, because the text stores it in
            ' CircuitBreakerKey to link back to this breaker.
            lBreakerData.UniqueKey = Me._activeSystem.GetCircuitBreakerUniqueKey()
            Me._activeSystem.CircuitBreakerDataList.Add(lBreakerData)

            ' The Contains check keeps each new shape to a single Add entry in the undo buffer
            ' written after the loop.
            If lBreakerData IsNot Nothing AndAlso lBreakerData.Shape IsNot Nothing AndAlso lPostAddList.Contains(lBreakerData.Shape) = False Then
                lPostAddList.Add(lBreakerData.Shape)
            End If

            '遮断器の表示文字列を求める
            Dim lBreakerText As String = ""
            Dim lIndoorUnit As IndoorUnit = Nothing
            ' Text is derived only when the wire's ConnectIUKey names an indoor unit in the active
            ' system; otherwise no label is placed.
            If Me._activeSystem.IndoorUnits.Contains(lPowerWire.ConnectIUKey) Then
                'タッチした線に対応する室内機を取得する
                lIndoorUnit = Me._activeSystem.IndoorUnits(lPowerWire.ConnectIUKey)
                '室内機に対応付けられた電源表記を取得する
                lBreakerText = AutoPowerSupply.GetIndoorUnitSupplyText(_activeSystem, lIndoorUnit, True)
            End If

            If lBreakerText <> "" Then
                ' The label sits 20 units below the breaker's draw point on the same floor.
                Dim lSupplyTextData As New TubingSystem.PowerSupplyTextData(Me._activeSystem.SdoPage, lDrawPointX, lDrawPointY + 20, TubingSystem.PowerBaseData.ColorType.特殊, lBreakerText, Me._activeSystem.ActiveFloorKey)
                lSupplyTextData.TakeInShapeParam()
                lSupplyTextData.CircuitBreakerKey = lBreakerData.UniqueKey
                Me._activeSystem.PowerSupplyTextDataList.Add(lSupplyTextData)

                If lSupplyTextData IsNot Nothing AndAlso lSupplyTextData.Shape IsNot Nothing AndAlso lPostAddList.Contains(lSupplyTextData.Shape) = False Then
                    lPostAddList.Add(lSupplyTextData.Shape)
                End If
            End If

            Dim lBoxPin As New SdoPoint(lDrawPointX, lDrawPointY)
            '選択しているシンボルを消し新しい座標でシンボルを作成する
            '消すシンボルの座標を利用するので先に取得する
            Dim lPolyline As SdoPolylineShape = Me._activeSystem.SdoPage.Shapes.AddPolyline(-1)
            ' The copy imports the selected shape before its vertices are rewritten, so the second
            ' half keeps the original wire's properties.
            lPolyline.Import(shape)
            Dim lStartPin As SdoPoint = shape.Vertexes.Item(0)
            ' Both end pins are captured here because Vertexes.Clear below removes them from the
            ' shape.
            Dim lEndPin As SdoPoint = shape.Vertexes.Item(1)

            'シンボルの左側のピンを取得する
            Dim lConnectPin() As SdoPoint = TubingSystem.CircuitBreakerData.GetBoxConnectPins(lBoxPin, lStartPin, lEndPin)
            ' The Edit entry is recorded before the vertices change.
            lUndoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, False, False)
            shape.Vertexes.Clear()
            shape.Vertexes.Add(lConnectPin(0))
            shape.Vertexes.Add(lStartPin)
            shape.Refresh()

            ' Reloads the wire's parameters from its now shortened shape.
            lPowerWire.TakeInShapeParam()
            lPolyline.Vertexes.Clear()
            lPolyline.Vertexes.Add(lConnectPin(1))
            lPolyline.Vertexes.Add(lEndPin)
            lPolyline.Refresh()

            ' The new wire and its polyline reference each other through Shape and Tag, as the
            ' selection loop expects when it reads shape.Tag.
            Dim lControllerWire As PowerWire = Me._activeSystem.PowerWires.Add
            lControllerWire.Shape = lPolyline
            lPolyline.Tag = lControllerWire
            lControllerWire.TakeInShapeParam()
            lControllerWire.FloorKey = Me._activeSystem.ActiveFloorKey

            lUndoBuffer.AddShape(SdoUndoActionTypes.Add, lPolyline.Key, False, False)

            lEditFlg = True
        Next

        ' Breaker and text shapes are recorded after all wire edits, so their Add entries follow
        ' the wire entries in the buffer.
        If lPostAddList.Any() Then
            For Each addShape As SdoShape In lPostAddList
                lUndoBuffer.AddShape(SdoUndoActionTypes.Add, addShape.Key, False, False)
            Next
        End If

        Dim lDecoDelList As New List(Of SdoShape)
        ' The wrapper fills lDecoDelList with the decoration-line shapes to drop after rewiring;
        ' each is removed from the page and from PowerDecorationLineDataList and recorded as a
        ' Delete.
        Me._sdoWrapper.DecoLineDelete4PowerWireing(lDecoDelList)

        For Each shape In lDecoDelList
            Dim lData As TubingSystem.PowerDecorationLineData = DirectCast(shape.Tag, TubingSystem.PowerDecorationLineData)
            ' DirectCast of a Nothing tag yields Nothing; such shapes are skipped without an undo
            ' entry.
            If lData Is Nothing Then
                '装飾線データが取得できないので何もしない
                Continue For
            End If

            lUndoBuffer.AddShape(SdoUndoActionTypes.Delete, shape.Key, False, False)
            '装飾線をシステムから削除する
            If Me._activeSystem.SdoPage.Shapes.Contains(shape) Then
                Me._activeSystem.SdoPage.Shapes.Remove(shape, True)
            End If

            If Me._activeSystem.PowerDecorationLineDataList.Contains(lData) Then
                Me._activeSystem.PowerDecorationLineDataList.Remove(lData)
            End If

        Next


        ' An empty buffer is discarded, so a selection with no eligible wires leaves the undo
        ' history unchanged.
        If lUndoBuffer.Any Then
            '追加か削除が行われていた場合保存する

            Me._sdoActivePage.UndoBuffers.Add(lUndoBuffer)
        End If

        If lEditFlg Then
            ' Refresh runs only after a split; removing decoration lines alone does not trigger
            ' it.
            SetActiveSystemAutomaticPowerWiringButton(True)
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(False)
        End If


    End Sub

    ''' <summary>
    ''' Builds up to five short segments, each 8 units long, centred on the midpoint of a two-vertex
    ''' line and offset along it. Example: line (0,0)-(20,0) at angle 90 gives direction (0,1), so
    ''' each segment is vertical from y 4 to y -4. The offset unit points toward vertex(0), (-1,0),
    ''' putting segments at x 10, 6, 14, 2 and 18 in that order.
    ''' </summary>
    Private Function CalcDecorationLines(vertex As List(Of SdoPoint), angle As Double, lineCount As Integer) As List(Of List(Of SdoPoint))
        ' Half the segment length: each segment runs 4 units to each side of its base point.
        Dim baseLineScale As Double = 8 / 2

        '角度設定は原則ずれた場合対応
        'なるべく調整機能が少なくて済むようにする
        '線を傾いていない線に改める
        Dim center As New SdoPoint((vertex(0).X + vertex(1).X) * 0.5, (vertex(0).Y + vertex(1).Y) * 0.5)
        ' The segment direction is the chosen endpoint rotated about the center by angle, so 90
        ' turns a horizontal line into strokes across it.
        Dim calcAngle As SdoPoint = Me.CalcRotateLine(vertex, center, angle)
        Dim angleVector As SdoPoint = Me.GetUnitVector(center, calcAngle)
        Dim rightAngleVerter = New SdoPoint(angleVector.X * baseLineScale, angleVector.Y * baseLineScale)
        Dim angleVerterInversion = New SdoPoint(angleVector.X * -1, angleVector.Y * -1)
        Dim leftAngleVectol = New SdoPoint(angleVerterInversion.X * baseLineScale, angleVerterInversion.Y * baseLineScale)

        '線の角度から外れている場合表示が上手く行かないのだが、面倒な為、傾いたシンボルは扱わない方針

        '装飾線の開始地点を現在の線と並行に作る点にする
        Dim decoBasePoint As New SdoPoint(center.X, center.Y)
        ' Offsets run along the line itself, toward vertex(0) for positive multiples.
        Dim centerToBoxApg As SdoPoint = Me.GetUnitVector(center, vertex(0))


        '中央から末線の向く方向の長さ定数
#Region "装飾線を中央から末線側に少しずらす"
        Dim sslSlideYScaleA As Double = 4
        Dim sslSlideYScaleB As Double = 4 * 2
#End Region

        '線の中心から線の反対側に線を追加している
        Dim setLinePointList As SdoPoint() = New SdoPoint() _
        {New SdoPoint(decoBasePoint.X + 0, decoBasePoint.Y + 0) _
         , New SdoPoint(decoBasePoint.X + (centerToBoxApg.X * sslSlideYScaleA), decoBasePoint.Y + (centerToBoxApg.Y * sslSlideYScaleA)) _
         , New SdoPoint(decoBasePoint.X - (centerToBoxApg.X * sslSlideYScaleA), decoBasePoint.Y - (centerToBoxApg.Y * sslSlideYScaleA)) _
         , New SdoPoint(decoBasePoint.X + (centerToBoxApg.X * sslSlideYScaleB), decoBasePoint.Y + (centerToBoxApg.Y * sslSlideYScaleB)) _
         , New SdoPoint(decoBasePoint.X - (centerToBoxApg.X * sslSlideYScaleB), decoBasePoint.Y - (centerToBoxApg.Y * sslSlideYScaleB))}

        ' Only five offsets exist, so larger counts are clamped; zero or a negative count returns
        ' an empty list.
        If lineCount > 5 Then
            lineCount = 5
        End If

        '線を描画予定時に平行線分作る


        Dim results As New List(Of List(Of SdoPoint))
        For i As Integer = 0 To lineCount - 1
            Dim localPoint As SdoPoint = setLinePointList(i)
            results.Add(New List(Of SdoPoint))
            results(i).Add(New SdoPoint(localPoint.X + rightAngleVerter.X, localPoint.Y + rightAngleVerter.Y))
            results(i).Add(New SdoPoint(localPoint.X + leftAngleVectol.X, localPoint.Y + leftAngleVectol.Y))
        Next

        Return results
    End Function

    ''' <summary>
    ''' Chooses the endpoint with the larger X, or the larger Y when X is equal, then rotates it
    ''' about centerPoint by angle degrees with the standard 2x2 rotation matrix and returns the
    ''' absolute result. Example: (20,0) about (10,0) by 90 gives relative (10,0), rotated (0,10),
    ''' returned as (10,10).
    ''' </summary>
    Private Function CalcRotateLine(vertex As List(Of SdoPoint), centerPoint As SdoPoint, angle As Double) As SdoPoint

        '遮断器の配置の都合上渡された頂点の数字が大きい方を戻す方向にする
        '遮断器に傾いた物が来た場合問題が起きる為方針を考えた方が良い
        Dim startPin As SdoPoint
        If vertex(0).X > vertex(1).X Then
            startPin = vertex(0)
        ElseIf vertex(0).X < vertex(1).X Then
            startPin = vertex(1)
        ElseIf vertex(0).Y > vertex(1).Y Then
            startPin = vertex(0)
        Else
            startPin = vertex(1)
        End If


        Dim relativePos As SdoPoint
        relativePos = New SdoPoint(startPin.X - centerPoint.X, startPin.Y - centerPoint.Y)

        Dim calcRotate(1, 1) As Double

        ' Cos and Sin need radians, so the degree angle is converted first.
        Dim radians As Double = SdoMath.Radians(angle)
        calcRotate(0, 0) = System.Math.Cos(radians)
        calcRotate(0, 1) = System.Math.Sin(radians) * -1
        calcRotate(1, 0) = System.Math.Sin(radians)
        calcRotate(1, 1) = System.Math.Cos(radians)

        Dim resultPos As New SdoPoint
        ' Both products use the unrotated relativePos, so X and Y are computed from the same
        ' input.
        resultPos.X = calcRotate(0, 0) * relativePos.X + calcRotate(0, 1) * relativePos.Y
        resultPos.Y = calcRotate(1, 0) * relativePos.X + calcRotate(1, 1) * relativePos.Y

        '元の座標に戻す
        resultPos.X += centerPoint.X
        resultPos.Y += centerPoint.Y
        Return resultPos
    End Function

    ''' <summary>
    ''' 単位ベクトルを求める
    ''' </summary>
    ''' <param name="startPin"></param>点1
    ''' <param name="endPin"></param>点2
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnitVector(startPin As SdoPoint, endPin As SdoPoint) As SdoPoint
        ' Vector from startPin to endPin, divided by its length below.
        Dim vectol As New SdoPoint(endPin.X - startPin.X, endPin.Y - startPin.Y)

        Dim vectolLength As Double = System.Math.Sqrt(vectol.X * vectol.X + vectol.Y * vectol.Y)
        ' Coincident points give length 0; substituting 1 returns (0,0) rather than NaN
        ' components.
        If vectolLength <= 0 Then
            vectolLength = 1
        End If
        Return New SdoPoint(vectol.X / vectolLength, vectol.Y / vectolLength)
    End Function

#End Region

    'リストの描画が内蔵のコンボボックスがデフォルトでは下向きに描画されないので
    ''' <summary>
    ''' モデル選択コンボボックスのドロップダウンを開く
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub menuContext_open(sender As Object, e As EventArgs) Handles _modelMenuItem.DropDownOpened
        'ループでないと動作しない
        For Each item As Object In Me._modelMenuItem.DropDownItems
            ' Only the first combo box found is acted on: if it is already open the loop stops,
            ' otherwise it is opened and the method returns.
            Dim comboBox As ToolStripComboBox = TryCast(item, ToolStripComboBox)
            If comboBox IsNot Nothing Then
                If comboBox.DroppedDown Then
                    Exit For
                Else
                    comboBox.DroppedDown = True
                    Exit Sub
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds _contextModelDict and appends one combo box of outdoor models compatible with the
    ''' active system, preselecting the system's current model. Nothing is added when there is no
    ''' active system or division.
    ''' </summary>
    Private Sub AddOutdoorUnitModelMenuItem()
        Me._contextModelDict.Clear()
        If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.SystemDivision IsNot Nothing Then
            Dim lComboBox As New ToolStripComboBox
            Dim lSystemOudo As FixedOutdoorUnit = Me._activeSystem.GetSystemOuMaster()

            Dim maxStringLength As Integer = 0
            ' A model is listed only if it is not hidden and matches the system's division, the
            ' document's second region and cycle, and the anti-corrosion requirement when that
            ' flag is set. When the document's AgeNumber is 0, models with a nonzero AgeNumber are
            ' also excluded.
            For Each lFixedData As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                '旧年数データだけは収集させない

                If Me._activeDocument.AgeNumber = 0 AndAlso lFixedData.AgeNumber <> 0 Then
                    Continue For
                End If

                If lFixedData.HideFlag Then
                    Continue For
                End If

                '耐塩害型の有無も判定する
                If (If(Me._activeSystem.AntiCorrosion, lFixedData.IsAntiCorrosion, True)) _
                    AndAlso lFixedData.DivisionKey = Me._activeSystem.SystemDivision.Key _
                    AndAlso lFixedData.RegionKeys.Contains(Me._activeDocument.Properties.SecondRegion) _
                    AndAlso lFixedData.Cycle.Contains(Me._activeDocument.Properties.Cycle) Then
                    ' The reference type starts from the system's UnitType, is replaced by
                    ' SetOutdoorUnit's TypeEnum when set, and otherwise by the first outdoor
                    ' unit's master TypeEnum. A Siesta system also accepts SiestaHex models.
                    Dim globalTypeEnum As Integer = CInt(_activeSystem.UnitType)
                    If Me._activeSystem.SetOutdoorUnit IsNot Nothing Then
                        globalTypeEnum = Me._activeSystem.SetOutdoorUnit.TypeEnum
                    ElseIf Me._activeSystem.OutdoorUnits.Any AndAlso Me._activeSystem.OutdoorUnits.First.Master IsNot Nothing Then
                        '室外機は大体一種類のはず
                        globalTypeEnum = Me._activeSystem.OutdoorUnits.First.Master.TypeEnum
                    End If

                    '共晶のHEX室外機は何故か共通システムの初期値である秘密室内機５号になってしまうぞ
                    If lFixedData.TypeEnum = globalTypeEnum OrElse (Me._activeSystem.UnitType = UnitTypeKeys.Siesta AndAlso lFixedData.TypeEnum = UnitTypeKeys.SiestaHex) Then
                        Dim lOutdoorText As String = String.Empty
                        ' The label depends on the anti-corrosion flag and is also the dictionary
                        ' key that modelOutdoorUnitItem_Click resolves back to the fixed-data key.
                        Dim modelname As String = TextTools.ReplaceAmpersand(lFixedData.ModelName(Me._activeSystem.AntiCorrosion))
                        lComboBox.Items.Add(modelname)
                        Me._contextModelDict.Add(modelname, lFixedData.Key)

                        If lSystemOudo IsNot Nothing Then
                            Dim lOutdoorUnitModelName As String = lSystemOudo.ModelName
                            If TextTools.ReplaceAmpersand(lSystemOudo.ModelName(Me._activeSystem.AntiCorrosion)) = modelname Then
                                ' SelectedIndex is set before the handler is attached, so
                                ' preselecting the current model does not trigger a model change.
                                lComboBox.SelectedIndex = lComboBox.Items.Count - 1
                            End If
                        End If

                        If maxStringLength < modelname.Length Then
                            maxStringLength = modelname.Length
                        End If

                    End If
                End If

            Next

            ' Width allows 12 pixels per character of the longest label, so a 20-character name
            ' gives 240.
            Dim lBoxWidth As Integer = 12 * maxStringLength
            lComboBox.Size = New Size(lBoxWidth, 30)
            lComboBox.DropDownWidth = lBoxWidth
            lComboBox.DropDownHeight = 350
            lComboBox.AutoSize = True
            lComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            lComboBox.Tag = Me._activeSystem.SystemDivision

            Me._modelMenuItem.DropDownItems.Add(lComboBox)

            ' Attached only after all items and the selection are in place.
            AddHandler lComboBox.SelectedIndexChanged, AddressOf modelOutdoorUnitItem_Click
        End If
    End Sub

    'コンテキストメニューのモデル選択コンボボックスでモデル選択された時
    Private Sub modelOutdoorUnitItem_Click(sender As Object, e As EventArgs)
        ' Looks up the selected label in _contextModelDict, then the key in
        ' FixedDatas.OutdoorUnits. If both succeed, the model is changed and the context menu
        ' closes; otherwise nothing happens.
        Dim lCombobox As ToolStripComboBox = TryCast(sender, ToolStripComboBox)
        If lCombobox Is Nothing Then
            Return
        End If

        Dim changeData As FixedOutdoorUnit = Nothing
        Dim lTargetString As String = TryCast(lCombobox.SelectedItem, String)

        If Me._contextModelDict.ContainsKey(lTargetString) Then
            Dim lData As Integer = Me._contextModelDict.Item(lTargetString)

            If FixedDatas.OutdoorUnits.Contains(lData) Then
                changeData = FixedDatas.OutdoorUnits.Item(lData)
            End If
        End If

        If changeData IsNot Nothing Then
            Me._sdoWrapper.ChengeOutdoorUnitModel(changeData, Nothing)
            Me._editContextMenuStrip.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the indoor-unit combo box for the first selected shape whose tag is an IndoorUnit,
    ''' and returns without adding anything if there is none.
    ''' </summary>
    Private Sub AddIndoorUnitModelMenuItem()
        Me._contextModelDict.Clear()

        Dim lTargetIndoorUnit As IndoorUnit = Nothing

        For Each shape In Me._sdoWrapper.ActivePage.Selection
            lTargetIndoorUnit = TryCast(shape.Tag, IndoorUnit)
            If lTargetIndoorUnit IsNot Nothing Then
                'タグに収納されている室内機を取得しておく
                Exit For
            End If
        Next

        If lTargetIndoorUnit Is Nothing Then
            Return
        End If

        If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.SystemDivision IsNot Nothing Then

            ' Candidates come from GetUsebleVRFIndoorUnits, filtered by the unit's master
            ' division, region, cycle, system division, DxIfType and AgeNumber; an empty result
            ' adds no combo box.
            Dim lFixedDatas As IOrderedEnumerable(Of FixedIndoorUnit) = VALVIRIO.SystemDrawing.Model.FixedDatas.GetUsebleVRFIndoorUnits(lTargetIndoorUnit.MasterDivision.Key, Me._activeDocument.Properties.SecondRegion, Me._activeDocument.Properties.Cycle, Me._activeSystem.SystemDivisionKey, Me._activeSystem.DxIfType, Me._activeDocument.AgeNumber, False)
            If lFixedDatas.Any = False Then
                Return
            End If

            Dim lComboBox As New ToolStripComboBox

            Dim maxStringLength As Integer = 0


            For Each FixedData In lFixedDatas

                Dim lIndoorText As String = TextTools.ReplaceAmpersand(FixedData.ModelName)

                Dim coolCapacity As Decimal = Me._activeDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, FixedData.CoolCapacity)
                ' Labels append the cooling capacity converted to the document's display unit and
                ' rounded to two places away from zero, so 2.805 shows as 2.81.
                Dim drawString As String = lIndoorText & " (" & Math.Round(coolCapacity, 2, MidpointRounding.AwayFromZero) & Me._activeDocument.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False) & ")"
                ' Collapses doubled ampersands left by ReplaceAmpersand back to single ones, since
                ' combo items display the label as is.
                If drawString.Contains("&&") Then
                    '文字列内部に'&'があるとMenuITemではそこからショートカット扱いになるので文字列を一度置換してから図る
                    drawString = drawString.Replace("&&", "&")
                End If
                ' A repeated label gets a count suffix: the second "X (2.8…)" has one prior match
                ' and becomes "X (2.8…)(1)", the third counts two and becomes "(2)", keeping
                ' dictionary keys distinct.
                If Me._contextModelDict.ContainsKey(drawString) Then
                    Dim addStringCount As Integer = 0
                    For Each itemMenu In lComboBox.Items
                        '頭の市街が一致していれば一致カウンドを加算する
                        If CStr(itemMenu).StartsWith(drawString) Then
                            addStringCount += 1
                        End If
                    Next

                    If addStringCount > 0 Then
                        '重複がある場合同じ文字列が同じメニューに同じ順格納されない様にマークを付ける
                        drawString = drawString & "(" & addStringCount.ToString & ")"
                    End If
                End If
                lComboBox.Items.Add(drawString)
                Me._contextModelDict.Add(drawString, FixedData.Key)

                ' Preselection compares raw model names, not labels, so a suffixed duplicate can
                ' also be selected.
                If lTargetIndoorUnit.Master(False) IsNot Nothing Then
                    If lTargetIndoorUnit.Master(False).ModelName = FixedData.ModelName Then
                        lComboBox.SelectedIndex = lComboBox.Items.Count - 1
                    End If
                End If

                If maxStringLength < FixedData.ModelName.Length Then
                    maxStringLength = FixedData.ModelName.Length
                End If

            Next

            ' Width uses the raw model name length plus 30 pixels for the capacity suffix; a
            ' 15-character name gives 210.
            Dim lBoxWidth As Integer = (12 * maxStringLength) + 30

            lComboBox.Size = New Size(lBoxWidth, 30)
            lComboBox.DropDownWidth = lBoxWidth
            lComboBox.DropDownHeight = 350
            lComboBox.AutoSize = True
            lComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            lComboBox.Tag = lTargetIndoorUnit.MasterDivision

            Me._modelMenuItem.DropDownItems.Add(lComboBox)

            AddHandler lComboBox.SelectedIndexChanged, AddressOf modelIndoorUnitItem_Click
        End If
    End Sub

    'コンテキストメニューのモデル選択コンボボックスでモデル選択された時
    Private Sub modelIndoorUnitItem_Click(sender As Object, e As EventArgs)
        ' Same lookup as the outdoor handler, but through FixedDatas.IndoorUnits and
        ' ChengeIndoorUnitModel.
        Dim lCombobox As ToolStripComboBox = TryCast(sender, ToolStripComboBox)
        If lCombobox Is Nothing Then
            Return
        End If

        Dim changeData As FixedIndoorUnit = Nothing
        Dim lTargetString As String = TryCast(lCombobox.SelectedItem, String)

        If Me._contextModelDict.ContainsKey(lTargetString) Then
            Dim lData As Integer = Me._contextModelDict.Item(lTargetString)

            If FixedDatas.IndoorUnits.Contains(lData) Then
                changeData = FixedDatas.IndoorUnits.Item(lData)
            End If
        End If

        If changeData IsNot Nothing Then
            Me._sdoWrapper.ChengeIndoorUnitModel(changeData)
            Me._editContextMenuStrip.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the ventilator combo box only when exactly one shape is selected and its tag's object
    ''' type is 全熱交換ユニット. A system, document and document properties are also required.
    ''' </summary>
    Private Sub AddVentilatorModelMenuItem()

        Me._contextModelDict.Clear()

        Dim lTargetVentilator As Ventilator = Nothing

        If Me._sdoWrapper.ActivePage.Selection.Count = 1 AndAlso GlobalModule.GetObjectType(Me._sdoWrapper.ActivePage.Selection(0).Tag) = ObjectTypeKeys.全熱交換ユニット Then
            lTargetVentilator = DirectCast(Me._sdoWrapper.ActivePage.Selection(0).Tag, Ventilator)
        Else
            Return
        End If

        ' The empty Then branch makes this a guard: any missing object returns before a combo box
        ' is created.
        If Me._activeSystem IsNot Nothing AndAlso Me._activeDocument IsNot Nothing AndAlso Me._activeDocument.Properties IsNot Nothing Then
        Else
            Return
        End If

        Dim lComboBox As New ToolStripComboBox

        Dim maxStringLength As Integer = 0

        ' Filters on hidden flag, the ventilator's master division, region and cycle; unlike the
        ' outdoor list there is no AgeNumber check.
        For Each lFixedData As FixedVentilator In FixedDatas.Ventilators
            If lFixedData.HideFlag = False _
                AndAlso lFixedData.DivisionKey = lTargetVentilator.MasterDivision.Key _
                AndAlso lFixedData.RegionKeys.Contains(Me._activeDocument.Properties.SecondRegion) _
                AndAlso lFixedData.Cycle.Contains(Me._activeDocument.Properties.Cycle) Then
                Dim lText As String = TextTools.ReplaceAmpersand(lFixedData.ModelName)
                lComboBox.Items.Add(lText)
                Me._contextModelDict.Add(lText, lFixedData.Key)
                If lTargetVentilator.Master IsNot Nothing Then
                    If lTargetVentilator.Master.ModelName = lFixedData.ModelName Then
                        lComboBox.SelectedIndex = lComboBox.Items.Count - 1
                    End If
                End If
                If maxStringLength < lText.Length Then
                    maxStringLength = lText.Length
                End If
            End If
        Next

        ' Same 12-pixels-per-character sizing as the outdoor list; unlike the other builders no
        ' Tag is set.
        Dim lBoxWidth As Integer = 12 * maxStringLength
        lComboBox.Size = New Size(lBoxWidth, 30)
        lComboBox.DropDownWidth = lBoxWidth
        lComboBox.DropDownHeight = 350
        lComboBox.AutoSize = True
        lComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me._modelMenuItem.DropDownItems.Add(lComboBox)

        AddHandler lComboBox.SelectedIndexChanged, AddressOf modelVentilatorItem_Click
    End Sub


    'コンテキストメニューの第一換気選択コンボボックスでモデル選択された時
    Private Sub modelVentilatorItem_Click(sender As Object, e As EventArgs)
        ' Resolves the label through _contextModelDict and FixedDatas.Ventilators, changes the
        ' model and closes the menu only when a match is found.
        Dim lCombobox As ToolStripComboBox = TryCast(sender, ToolStripComboBox)
        If lCombobox Is Nothing Then
            Return
        End If

        Dim changeData As FixedVentilator = Nothing
        Dim lTargetString As String = TryCast(lCombobox.SelectedItem, String)

        If Me._contextModelDict.ContainsKey(lTargetString) Then
            Dim lData As Integer = Me._contextModelDict.Item(lTargetString)

            If FixedDatas.Ventilators.Contains(lData) Then
                changeData = FixedDatas.Ventilators.Item(lData)
            End If
        End If

        If changeData IsNot Nothing Then
            Me._sdoWrapper.ChengeVentilatorModel(changeData)
            Me._editContextMenuStrip.Close()
        End If
    End Sub


End Class
