' Edits on the system diagram set refresh flags, and AfterEditProcedure consumes them in a fixed
' order and then clears them. Model changes, page move, restore and add events, drops and the
' numeric diameter box all end in that procedure. A toolbox drag starts in StartDragDropMode,
' which builds _activeDragShapes and enables dropping on _windowClientForDrop. DragOver asks
' DrawDropGuide whether the pointer spot is allowed, DragDrop pastes the shapes, and
' EndDragDropMode undoes the setup. Position-check helpers test unit overlap and tube vertices,
' and undo, paste, comment and pipe-mark helpers keep the system's collections in step with the
' page shapes.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "Delegate"

    '<summary>コンテキストメニューの表示要求</summary>
    Public Delegate Sub ShowContextMenuEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)

    '<summary>結果の更新</summary>
    Public Delegate Sub RefreshResultEventHandler()

    '<summary>ツールボックスの更新</summary>
    Public Delegate Sub RefreshToolBoxEventHandler()

    '<summary>状態メッセージの更新</summary>
    Public Delegate Sub RefreshStatusMessageEventHandler(ByVal message As String)

#End Region

#Region "Enum"

    ''' <summary>
    ''' SDOWrapper用ActionModeKey
    ''' </summary>
    Public Enum SdoWrapperActionModeKeys
        ''' <summary>
        ''' Later members take the next integers in order, so 配管径入力 is 2 and EEEバルブ入力 is 9.
        ''' </summary>
        Normal = 1
        配管径入力
        配管長入力
        高低差入力
        室内アドレス入力
        テキスト入力
        リンク入力
        ガス管弁キット入力
        EEEバルブ入力
    End Enum

#End Region

#Region "編集後処理"

    ''' <summary>
    ''' 編集後処理：更新フラグの立っている情報を更新し、フラグを戻す
    ''' </summary>
    ''' <param name="allInputMode">True：配管以外（操作配線、電源配線）の表示も更新する</param>
    Public Sub AfterEditProcedure(Optional ByVal allInputMode As Boolean = False)
        ' With no active system, the method returns before SetRefreshFlg_All(False), so every flag
        ' stays set until a later call that has a system.
        If _activeSystem Is Nothing Then
            Exit Sub
        End If

        ' Each flag gates only its own step, and the steps always run in this order: branches,
        ' connections, model numbers (with the quotation lengths), piping accessories, wiring
        ' decoration, calculation, then error check.
        If _refreshBranch Then
            _activeSystem.RefreshBranch()
        End If
        If _refreshConnection Then
            _activeSystem.Connection.RefreshConnections()
        End If
        If _refreshModelName Then
            _activeSystem.RefreshModelNumbers()
            ' Lengths a quotation dialog left on the system (farthest or manual); applied once, then cleared
            _activeSystem.Connection.SetQuotationPipeLength()
        End If
        If _refreshPipingAccessories Then
            _activeSystem.RefreshPipingAccessories()
        End If
        ' Only the move, add and central-controller drop paths in this class pass True. Model
        ' changes, diameter entry and length entry pass False, so they skip the wiring decoration.
        If allInputMode Then
            ' Manual wires are linked to what their ends touch before the error check, as the project's check does (SystemCollection.ErrorCheck): a drawn wire, a duplicated system's wires.
            If _activeSystem.SeparateFloorManualWiringFlag Then _activeSystem.Connection.RefreshControlWireInOuts()
            _activeSystem.Drawing.RefreshControlWiringDecoration()
            _activeSystem.Drawing.RefreshPowerSupplyWiringDecoration()
        End If
        ' Calculation runs before the information layer is redrawn and before the error check, so
        ' both use the fresh results.
        If _refreshResult Then
            _activeSystem.Calculation()
            _activeSystem.Drawing.RefreshInformationLayer()
        End If
        If _refreshErrorList Then
            _activeSystem.ErrorCheck()
        End If
        ' The RefreshResult event is raised only after the error check, so its handlers see both
        ' the new results and the new error list.
        If _refreshResult Then
            RaiseEvent RefreshResult()
        End If

        ' Every flag is cleared even when its step was skipped, so the next edit starts from a
        ' clean state. The undo and redo buttons are updated last to match the page's buffers.
        SetRefreshFlg_All(False)
        SetUndoRedoEnabled()
    End Sub

    ''' <summary>コピー、切り取りボタンの有効／無効を選択状態に合わせる</summary>
    Public Sub SetCanCopy()
        ' AndAlso stops at a missing page, so copy and cut are disabled when no page is active.
        Dim isEnable As Boolean = _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.CanCopy
        _root.MainWindow._copyRibbonButton.Enabled = isEnable
        _root.MainWindow._cutRibbonButton.Enabled = isEnable
    End Sub

    ''' <summary>元に戻す、やり直しボタンの有効／無効をページに合わせる</summary>
    Private Sub SetUndoRedoEnabled()
        ' No null check is made here, so callers need an active page.
        _root.MainWindow._undoRibbonButton.Enabled = _sdoActivePage.CanUndo
        _root.MainWindow._redoRibbonButton.Enabled = _sdoActivePage.CanRedo
    End Sub

    ''' <summary>
    ''' 選択中のユニット情報をユニットプロパティ表と付属品表に表示する
    ''' </summary>
    ''' <param name="shape">省略時は選択中の先頭の図形</param>
    Public Sub printSelectedUnitInfos(ByVal shape As SdoShape)
        If _activeSystem Is Nothing OrElse _sdoActivePage Is Nothing Then
            Exit Sub
        End If
        ' When no shape is given and nothing is selected, shape stays Nothing and is passed on to
        ' both creators as Nothing.
        If shape Is Nothing AndAlso _sdoActivePage.Selection.Count > 0 Then
            shape = _sdoActivePage.Selection.ItemAt(0)
        End If
        With _root.MainWindow
            UnitPropertiesCreator.RefreshSystemInformation(shape, _activeSystem, ._unitPropertiesFlexGrid, _root.AppConfig.FirstRegiron)
            AccessoriesCreator.RefreshSystemInformation(_activeSystem, ._accessoriesFlexGrid, shape)
        End With
    End Sub

    ''' <summary>系統タブ切替前：編集中の入力を閉じる</summary>
    Public Sub BeforTabChange()
        ' The diameter controls are hidden, then the numeric box is disposed, and the tooltip is
        ' hidden and its Tag cleared, so no input stays open over the next tab.
        HidePipeDiameterEditPanel(0)
        EditTubingTextBoxUIDispose()
        If _toolTip IsNot Nothing AndAlso _sdoActivePage IsNot Nothing Then
            _toolTip.Hide(_sdoActivePage.Window)
            _toolTip.Tag = Nothing
        End If
    End Sub

#End Region

#Region "入力モード"

    ''' <summary>
    ''' 配管／配線の入力モードを開始する
    ''' </summary>
    ''' <param name="mode">配管（水平垂直）は直角ポリライン、斜め配管と配線はポリライン</param>
    Public Sub StartEditPipeMode(ByVal mode As InputModeTypes)
        If _sdoActivePage Is Nothing Then
            Exit Sub
        End If
        ' Any drop-guide mark is removed before pipe or wire drawing starts.
        clearGuideShape()
        ' The three piping modes draw right-angle polylines. Every other mode, including wires,
        ' draws a free polyline.
        Select Case mode
            Case InputModeTypes.Pipings, InputModeTypes.Piping, InputModeTypes.InputTubing
                _sdoActivePage.ActionMode = SdoActionModes.直角ポリライン
            Case Else
                _sdoActivePage.ActionMode = SdoActionModes.ポリライン
        End Select
    End Sub

#End Region

#Region "画像名"

    ''' <summary>
    ''' Each overload passes the document's ShowTopView setting, so the image name follows the
    ''' current top or side view.
    ''' </summary>
    Private Function getOutdoorUnitImageName(ByVal master As FixedOutdoorUnit) As String
        Return master.ImageViewName(_root.ActiveDocument.Properties.ShowTopView)
    End Function

    Private Function getOutdoorUnitImageName(ByVal master As FixedSystemDivision) As String
        Return master.ImageViewName(_root.ActiveDocument.Properties.ShowTopView)
    End Function

    Private Function getIndoorUnitImageName(ByVal master As FixedIndoorUnit) As String
        Return master.ImageViewName(_root.ActiveDocument.Properties.ShowTopView)
    End Function

    Private Function getVentilatorImageName(ByVal master As FixedVentilator) As String
        Return master.ImageViewName(_root.ActiveDocument.Properties.ShowTopView)
    End Function

    Private Function getERVKitImageName(ByVal master As FixedERVKit) As String
        Return master.ImageViewName(_root.ActiveDocument.Properties.ShowTopView)
    End Function

    ''' <summary>
    ''' ユニット表示（上面図／側面図）の切替：系統のユニット画像を描き直す
    ''' </summary>
    ''' <param name="ts">省略（Nothing）時はアクティブ系統</param>
    Public Sub ChangedUnitView(ByVal ts As TubingSystem)
        ' A Nothing argument falls back to the active system. If that is also Nothing, there is
        ' nothing to redraw.
        If ts Is Nothing Then
            ts = _activeSystem
        End If
        If ts Is Nothing Then
            Exit Sub
        End If
        ' Units with no shape or no master are skipped. Outdoor units use their own refresh
        ' routine and OutdoorUnitZoom, while indoor units and ventilators use IndoorUnitZoom.
        For Each ou As OutdoorUnit In ts.OutdoorUnits
            If ou.Shape IsNot Nothing AndAlso ou.Master IsNot Nothing Then
                RefreshImageShapeImageOutdoorUnit(ou.Shape, getOutdoorUnitImageName(ou.Master), ts.OutdoorUnitZoom)
            End If
        Next
        For Each iu As IndoorUnit In ts.IndoorUnits
            If iu.Shape IsNot Nothing AndAlso iu.Master(False) IsNot Nothing Then
                RefreshImageShapeImage(iu.Shape, getIndoorUnitImageName(iu.Master(False)), ts.IndoorUnitZoom)
            End If
        Next
        For Each vent As Ventilator In ts.Ventilators
            If vent.Shape IsNot Nothing AndAlso vent.Master IsNot Nothing Then
                RefreshImageShapeImage(vent.Shape, getVentilatorImageName(vent.Master), ts.IndoorUnitZoom)
            End If
        Next
        ' ERV kits are redrawn by RefreshEERVKitView instead of in a loop here.
        RefreshEERVKitView(ts)
    End Sub

    ''' <summary>
    ''' カスタム組み合せ描画：図形の無いユニットを配置する（室外機は上段、室内機はその下段に200間隔）
    ''' </summary>
    Public Sub DrawCombinationCustom()
        If _activeSystem Is Nothing Then
            Exit Sub
        End If
        ' Outdoor units fill the row at Y = 100 and indoor units the row at Y = 300, and each
        ' placed unit moves the pin 200 to the right. The third outdoor unit placed therefore
        ' lands at (500, 100). Units that already have a shape are skipped and do not move the
        ' pin.
        Dim pin As New SdoPoint(100, 100)
        For Each ou As OutdoorUnit In _activeSystem.OutdoorUnits
            If ou.Shape Is Nothing AndAlso ou.Master IsNot Nothing Then
                ' The shape's Tag points back to the unit, and the unit's Shape points to the
                ' shape. Hit tests that read GetObjectType(shape.Tag) depend on this two-way link.
                Dim ouShape As SdoImageShape = _activeSystem.SpgAddSdoImageShape(_activeSystem.SdoPage.Shapes, pin, getOutdoorUnitImageName(ou.Master), ObjectTypeKeys.室外機, ReservedLayerKeys.Unit, False)
                ou.Shape = ouShape
                ouShape.Tag = ou
                pin = New SdoPoint(pin.X + 200, pin.Y)
            End If
        Next
        pin = New SdoPoint(100, 300)
        For Each iu As IndoorUnit In _activeSystem.IndoorUnits
            If iu.Shape Is Nothing AndAlso iu.Master(False) IsNot Nothing Then
                Dim iuShape As SdoImageShape = _activeSystem.SpgAddSdoImageShape(_activeSystem.SdoPage.Shapes, pin, getIndoorUnitImageName(iu.Master(False)), ObjectTypeKeys.室内機, ReservedLayerKeys.Unit, iu.IsFlexAirStand)
                iu.Shape = iuShape
                iuShape.Tag = iu
                pin = New SdoPoint(pin.X + 200, pin.Y)
            End If
        Next
    End Sub

#End Region

#Region "機種変更"

    ''' <summary>選択中の先頭の図形で、Tagが指定の型のもの（無ければNothing）</summary>
    Private Function GetSelectedItem(Of T As Class)() As T
        ' The selection is scanned in its own order, and the first shape whose Tag is a T wins.
        ' Shapes with other tags before it are passed over.
        For Each shape As SdoShape In _sdoActivePage.Selection
            If TypeOf shape.Tag Is T Then
                Return CType(shape.Tag, T)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>機種変更後の更新：全情報を更新して描き直す</summary>
    Private Sub AfterChangeModel()
        ' Every flag is set, so the model change triggers a full refresh (without wiring
        ' decoration) followed by a redraw.
        SetRefreshFlg_All(True)
        AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>室外機の機種変更</summary>
    ''' <param name="targetUnit">省略（Nothing）時は選択中の室外機</param>
    Public Sub ChengeOutdoorUnitModel(ByVal changeData As FixedOutdoorUnit, ByVal targetUnit As OutdoorUnit)
        ' When no unit is passed, the first selected outdoor unit is used. If neither exists,
        ' nothing changes.
        If targetUnit Is Nothing Then
            targetUnit = GetSelectedItem(Of OutdoorUnit)()
        End If
        If targetUnit Is Nothing Then
            Exit Sub
        End If
        ' The image name is taken from changeData, the new master, and the shape's image is
        ' refreshed only when the unit has a shape.
        targetUnit.Master = changeData
        targetUnit.MasterDivision = changeData.Division
        If targetUnit.Shape IsNot Nothing Then
            RefreshImageShapeImageOutdoorUnit(targetUnit.Shape, getOutdoorUnitImageName(changeData), _activeSystem.OutdoorUnitZoom)
        End If
        AfterChangeModel()
    End Sub

    ''' <summary>選択中の室内機の機種変更</summary>
    Public Sub ChengeIndoorUnitModel(ByVal changeData As FixedIndoorUnit)
        Dim targetUnit As IndoorUnit = GetSelectedItem(Of IndoorUnit)()
        If targetUnit Is Nothing Then
            Exit Sub
        End If
        ' Indoor units, ventilators and ERV kits set MasterDivision before Master, while the
        ' outdoor unit sets Master first.
        targetUnit.MasterDivision = changeData.Division
        targetUnit.Master(True) = changeData
        If targetUnit.Shape IsNot Nothing Then
            RefreshImageShapeImage(targetUnit.Shape, getIndoorUnitImageName(changeData), _activeSystem.IndoorUnitZoom)
        End If
        AfterChangeModel()
    End Sub

    ''' <summary>選択中の全熱交換ユニットの機種変更</summary>
    Public Sub ChengeVentilatorModel(ByVal changeData As FixedVentilator)
        Dim targetUnit As Ventilator = GetSelectedItem(Of Ventilator)()
        If targetUnit Is Nothing Then
            Exit Sub
        End If
        targetUnit.MasterDivision = changeData.Division
        targetUnit.Master = changeData
        If targetUnit.Shape IsNot Nothing Then
            RefreshImageShapeImage(targetUnit.Shape, getVentilatorImageName(changeData), _activeSystem.IndoorUnitZoom)
        End If
        AfterChangeModel()
    End Sub

    ''' <summary>選択中のERVキットの機種変更</summary>
    Public Sub ChengeERVKitModel(ByVal changeData As FixedERVKit)
        Dim targetKit As ERVKit = GetSelectedItem(Of ERVKit)()
        If targetKit Is Nothing Then
            Exit Sub
        End If
        targetKit.MasterDivision = changeData.Division
        targetKit.Master = changeData
        If targetKit.Shape IsNot Nothing Then
            RefreshImageShapeImage(targetKit.Shape, getERVKitImageName(changeData), _activeSystem.IndoorUnitZoom)
        End If
        AfterChangeModel()
    End Sub

#End Region

#Region "Page events"

    ''' <summary>ページのZoom変更をそのまま通知する</summary>
    Private Sub _sdoActivePage_ZoomChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _sdoActivePage.ZoomChanged
        RaiseEvent ZoomChanged(sender, e)
    End Sub

    ''' <summary>右ボタンを離したらコンテキストメニューの表示を要求する</summary>
    Private Sub _sdoActivePage_MouseUp(ByVal sender As Object, ByVal e As SdoMouseEventArgs) Handles _sdoActivePage.MouseUp
        ' Only a right-button release asks for the context menu.
        If e.Button = MouseButtons.Right Then
            RaiseEvent ShowContextMenu(sender, e)
        End If
    End Sub

    ''' <summary>移動後：ShapeMovingで外したユニットのコメント、配管サイズ等を移動先で描き直す</summary>
    Private Sub _sdoActivePage_ShapeMoved(ByVal sender As Object, ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeMoved
        ' All flags are set and the wiring decoration is included, so labels, connections, results
        ' and errors are rebuilt at the moved position.
        SetRefreshFlg_All(True)
        AfterEditProcedure(True)
        SetUndoRedoEnabled()
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>Undo/Redoで位置の戻ったユニット、分岐、ヘッダー、フローセレクタ、シャットオフバルブ：ShapeMovingと同じくコメントを外し、ボタンのAfterEditProcedureが戻った位置で描き直す</summary>
    Private Sub _sdoActivePage_ShapeRestoring(ByVal sender As Object, ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeRestoring
        ' owners holds the tags of the restored shapes whose type is one of the listed unit,
        ' branch, header, valve, ERV kit or damper types.
        Dim owners = (From s As SdoShape In e.ShapeList Where {ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁, ObjectTypeKeys.ERVKit, ObjectTypeKeys.シャットオフバルブ, ObjectTypeKeys.Damper}.Contains(GetObjectType(s.Tag)) Select s.Tag).ToList()
        ' A comment is removed only when its own shape is not among the restored shapes. ToList
        ' takes a snapshot first because RemoveComment deletes from _activeSystem.Comments, which
        ' would break a live enumeration.
        For Each cmt As Comment In (From c As Comment In _activeSystem.Comments Where owners.Contains(c.OwnerObject) AndAlso Not e.ShapeList.Contains(c.Shape)).ToList()
            RemoveComment(_sdoActivePage, cmt)
            ' A branch, header, flow selector or shutoff valve lets go of its name (or room name) label, as ShapeMoving has it, so the refresh draws a new one.
            Select Case True
                ' Select Case True takes the first matching case. The room-name cases therefore
                ' come before the general FlowSelector and ShutoffValve cases: a comment whose key
                ' equals RoomNameShapeKey clears RoomNameText, and any other comment of that owner
                ' clears NameText.
                Case TypeOf cmt.OwnerObject Is Branch : CType(cmt.OwnerObject, Branch).NameText = Nothing
                Case TypeOf cmt.OwnerObject Is HeaderJoint : CType(cmt.OwnerObject, HeaderJoint).NameText = Nothing
                Case TypeOf cmt.OwnerObject Is FlowSelector AndAlso CType(cmt.OwnerObject, FlowSelector).RoomNameShapeKey = cmt.Key : CType(cmt.OwnerObject, FlowSelector).RoomNameText = Nothing
                Case TypeOf cmt.OwnerObject Is FlowSelector : CType(cmt.OwnerObject, FlowSelector).NameText = Nothing
                Case TypeOf cmt.OwnerObject Is ShutoffValve AndAlso CType(cmt.OwnerObject, ShutoffValve).RoomNameShapeKey = cmt.Key : CType(cmt.OwnerObject, ShutoffValve).RoomNameText = Nothing
                Case TypeOf cmt.OwnerObject Is ShutoffValve : CType(cmt.OwnerObject, ShutoffValve).NameText = Nothing
            End Select
        Next
        ' Pipes too: ShapeMoving flags a moved pipe's size text for reset, and the refresh redraws it beside the pipe where it went back to.
        For Each tubeItem As Tube In (From s As SdoShape In e.ShapeList Where TypeOf s.Tag Is Tube Select s.Tag)
            ' The tube's shape itself is restored by the page, and the flag only makes the next
            ' refresh place its size text again.
            tubeItem.SizeTextResetFlg = True
        Next
    End Sub

    ''' <summary>After a paste by a click on the page or a shape drawn (a pipe or wire): connections, labels, results and error list are refreshed as after a move</summary>
    Private Sub _sdoActivePage_ShapeAdded(ByVal sender As Object, ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
        ' Paste and Input are the only action types that lead to a refresh. Every other action
        ' type returns at once.
        If e.ActionType <> ShapeEventActionTypes.Paste AndAlso e.ActionType <> ShapeEventActionTypes.Input Then Exit Sub
        SetRefreshFlg_All(True)
        AfterEditProcedure(True)
        SetUndoRedoEnabled()
    End Sub

    ''' <summary>座標の補正（自動配管と同じ規則）</summary>
    Private Function GetCorrectedPoint(ByVal pt As SdoPoint, Optional ByVal targetBranch As Object = Nothing) As SdoPoint
        ' A new AutoTubing is built on the active system for every call, so corrections always use
        ' the current system state.
        Return New AutoTubing(_activeSystem).GetCorrectedPoint(pt, targetBranch)
    End Function

    ''' <summary>折線の頂点を補正座標（グリッド）に合わせる</summary>
    Private Sub GridSnapPolyLine(ByVal shape As SdoShape)
        ' Each vertex is replaced in place by its corrected point, and the shape is refreshed once
        ' after all of them.
        For i As Integer = 0 To shape.Vertexes.Count - 1
            shape.Vertexes.Item(i) = GetCorrectedPoint(shape.Vertexes.Item(i))
        Next
        shape.Refresh()
    End Sub

    ''' <summary>
    ''' 新しく描いたテキストの入力：コメントのプロパティ画面（新規モード）で入力し、OKならTrue
    ''' </summary>
    Private Function EditFreeText(ByVal pin As SdoPoint, ByVal textShape As SdoTextShape) As Boolean
        ' The dialog is disposed by Using on every path. On any result other than OK, textShape is
        ' left untouched and False is returned.
        Using dlg As New TextProperty(_root)
            If dlg.ShowDialog(_root.MainWindow) = DialogResult.OK Then
                dlg.RefrectionData(textShape)
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>系統の室外機、室内機の図形が全て一覧にあればTrue</summary>
    Private Function AllUnitSelected(ByVal shapeList As SdoShapeList) As Boolean
        ' Units without a shape are ignored, so a system with no shaped units gives True even for
        ' an empty list.
        For Each ou As OutdoorUnit In _activeSystem.OutdoorUnits
            If ou.Shape IsNot Nothing AndAlso Not shapeList.Contains(ou.Shape) Then
                Return False
            End If
        Next
        For Each iu As IndoorUnit In _activeSystem.IndoorUnits
            If iu.Shape IsNot Nothing AndAlso Not shapeList.Contains(iu.Shape) Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "Drag Drop"

    ''' <summary>
    ''' Drag Drop開始：ツールボックスの項目から配置する図形を作り、ページをドロップ可能にする
    ''' </summary>
    ''' <param name="baseObject">ツールボックス項目のTag</param>
    Public Sub StartDragDropMode(ByVal baseObject As Object)
        If _sdoActivePage Is Nothing OrElse _activeSystem Is Nothing Then
            Exit Sub
        End If

        Dim imageName As String = String.Empty
        ' The object type from GetObjectType is overwritten for the four master types. A header
        ' kit keeps the type GetObjectType gives it, and any other item keeps an empty image name.
        Dim objectType As ObjectTypeKeys = GlobalModule.GetObjectType(baseObject)
        Dim isFlexAirStand As Boolean = False
        If TypeOf baseObject Is FixedOutdoorUnit Then
            imageName = getOutdoorUnitImageName(CType(baseObject, FixedOutdoorUnit))
            objectType = ObjectTypeKeys.室外機
        ElseIf TypeOf baseObject Is FixedIndoorUnit Then
            imageName = getIndoorUnitImageName(CType(baseObject, FixedIndoorUnit))
            objectType = ObjectTypeKeys.室内機
            isFlexAirStand = CType(baseObject, FixedIndoorUnit).IsFlexAirStand
        ElseIf TypeOf baseObject Is FixedVentilator Then
            imageName = getVentilatorImageName(CType(baseObject, FixedVentilator))
            objectType = ObjectTypeKeys.全熱交換ユニット
        ElseIf TypeOf baseObject Is FixedERVKit Then
            imageName = getERVKitImageName(CType(baseObject, FixedERVKit))
            objectType = ObjectTypeKeys.ERVKit
        ElseIf TypeOf baseObject Is FixedHeaderBranch Then
            ' A header kit faces down with its kit's branch count of outlets, as a pasted header's image (tc_header4_d: 50 wide, 4 outlets).
            imageName = "tc_header" & CType(baseObject, FixedHeaderBranch).BranchCount & "_d"
        End If

        Dim shapes As New SdoShapeCollection(_sdoActivePage)
        ' In the central-controller branch the page's active layer is left as it was.
        If TypeOf baseObject Is FixedCentralController Then
            ' A central controller is placed as the central control's own shapes (central control layer).
            shapes = CentralControl.GetInstance(_activeSystem).ControllerImages.getControllerShape(baseObject)
        Else
            ' Flow selectors and shutoff valves go on the accessory layer, risers on the riser layer, where the tube split looks for them;
            ' header kits on the accessory layer too, where the pipes' connection tracing and the end cap drop look for them,
            ' and end caps, where a pipe's open end looks for its cap (on the unit layer the dropped cap closed the end it was for).
            Dim layerKey As ReservedLayerKeys = If(objectType = ObjectTypeKeys.立ち管, ReservedLayerKeys.Riser, If(objectType = ObjectTypeKeys.電磁弁 OrElse objectType = ObjectTypeKeys.シャットオフバルブ OrElse objectType = ObjectTypeKeys.ヘッダー OrElse objectType = ObjectTypeKeys.エンドキャップ, ReservedLayerKeys.Accessories, ReservedLayerKeys.Unit))
            ' The shape is built at (0, 0) in a collection of its own, not on the page. The paste
            ' at drop time positions it at the drop point.
            Dim shape As SdoImageShape = _activeSystem.SpgAddSdoImageShape(shapes, New SdoPoint(0, 0), imageName, objectType, layerKey, isFlexAirStand)
            shape.Tag = baseObject
            ' The drop copies the shape onto the page's active layer, so that is the shape's layer.
            _sdoActivePage.ActiveLayerKey = _activeSystem.ConvertToActiveFloorLayerKey(shape.LayerKey)
        End If

        ' The redraw runs only when a selection was actually cleared.
        If _sdoActivePage.Selection.Count > 0 Then
            _sdoActivePage.Selection.Clear()
            _sdoActivePage.Draw()
        End If
        ' The shapes are imported into a new collection bound to the same page. DragDrop and
        ' EndDragDropMode work only through this field.
        _activeDragShapes = New SdoShapeCollection(shapes.Page)
        _activeDragShapes.Import(shapes)

        ' DrawModeCustomShapeUniqueNameをToolBoxInputに設定
        _sdoActivePage.OperationModeCustomShapeUniqueName = ToolBoxDropMode

        ' マウス入力モードを設定
        _sdoActivePage.ActionMode = SdoActionModes.選択

        ' Drop対象のコントロール
        _windowClientForDrop = _sdoActivePage.WindowClient

        ' ドロップを許可
        _windowClientForDrop.AllowDrop = True
    End Sub

    ''' <summary>Drag Drop終了</summary>
    Public Sub EndDragDropMode()
        ' Once the field is cleared, a late DragDrop exits at its empty check.
        _activeDragShapes = Nothing

        If _sdoActivePage IsNot Nothing Then
            ' DrawModeCustomShapeUniqueNameをClear
            _sdoActivePage.OperationModeCustomShapeUniqueName = ""
            _sdoActivePage.ActionMode = SdoActionModes.選択
        End If

        ' Setting the WithEvents field to Nothing detaches the drop handlers from the control.
        If _windowClientForDrop IsNot Nothing Then
            _windowClientForDrop.AllowDrop = False
            _windowClientForDrop = Nothing
        End If
    End Sub

    ''' <summary>ガイドシェイプの消去</summary>
    Public Sub clearGuideShape()
        ' The guide is taken out of the selection before it is removed from the page. The field is
        ' then cleared, so repeated calls do nothing. The page is used without a null check
        ' whenever a guide exists.
        If _guideShape IsNot Nothing Then
            If _sdoActivePage.Selection.Contains(_guideShape.Key) Then
                _sdoActivePage.Selection.Remove(_guideShape)
            End If
            _sdoActivePage.Shapes.Remove(_guideShape, True)
            _guideShape = Nothing
        End If
    End Sub

    ''' <summary>ドラッグ中のツールボックス項目（ListViewItemのTag）</summary>
    Private Function GetDragObject(ByVal e As DragEventArgs) As Object
        ' Only a dragged ListViewItem counts. For any other data this returns Nothing, so
        ' DragEnter leaves the effect unchanged and DragOver does nothing.
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            Return CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem).Tag
        End If
        Return Nothing
    End Function

    Private Sub _windowClientForDrop_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles _windowClientForDrop.DragEnter
        If _sdoActivePage.OperationModeCustomShapeUniqueName = ToolBoxDropMode AndAlso GetDragObject(e) IsNot Nothing Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub _windowClientForDrop_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles _windowClientForDrop.DragOver
        If _sdoActivePage.OperationModeCustomShapeUniqueName = ToolBoxDropMode Then
            Dim obj As Object = GetDragObject(e)
            If obj IsNot Nothing Then
                ' e.X and e.Y are screen coordinates. They are made client-relative and then
                ' converted to world coordinates, the same space DrawDropGuide checks.
                Dim worldPt As SdoPoint = _sdoActivePage.ScreenDevice.GetWorldPoint(_windowClientForDrop.PointToClient(New Point(e.X, e.Y)))
                ' 集中制御画面では中央制御が配置できるかを判定する
                If TypeOf obj Is FixedCentralController Then
                    CentralControl.GetInstance(_activeSystem).DragOver(CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem), worldPt, e.Effect)
                ' ガイドを描き、配置できるかを判定する
                ElseIf DrawDropGuide(obj, worldPt, True) Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
                ' The page is redrawn on every DragOver, so the guide mark follows the pointer or
                ' disappears.
                _sdoActivePage.Draw()
            End If
        End If
    End Sub

    Private Sub _windowClientForDrop_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles _windowClientForDrop.DragDrop
        ' ガイドシェイプ消去
        clearGuideShape()

        If _activeDragShapes Is Nothing OrElse _activeDragShapes.Count = 0 Then
            Exit Sub
        End If

        ' マウス座標を取得
        Dim worldPt As SdoPoint = _sdoActivePage.ScreenDevice.GetWorldPoint(_windowClientForDrop.PointToClient(New Point(e.X, e.Y)))

        ' 管理コントローラーはサムネイルグループまたは既存のコントローラーに追加する
        If TypeOf _activeDragShapes(0).Tag Is FixedCentralController Then
            Dim central As CentralControl = CentralControl.GetInstance(_activeSystem)
            central.ControllerImages.AddController(CentralControl.GetThumbnailGroups().GetGroup(worldPt), worldPt, _activeDragShapes)
            central.RefreshDraw()
            SetRefreshFlg_ErrorList(True)
            AfterEditProcedure(True)
            CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)
            _sdoActivePage.Draw()
            Exit Sub
        End If

        ' A unit lands where the drop guide (DrawDropGuide) shows it: on the centre of its block, with Ctrl (not LC / RAC) at the drop point.
        Dim dropType As ObjectTypeKeys = GlobalModule.GetObjectType(_activeDragShapes(0).Tag)
        ' The Ctrl key is read when the drop happens, not when the drag started.
        If (dropType = ObjectTypeKeys.室外機 OrElse dropType = ObjectTypeKeys.室内機) AndAlso ((Control.ModifierKeys And Keys.Control) <> Keys.Control OrElse _activeSystem.IsLC OrElse _activeSystem.IsRAC) Then
            worldPt = GlobalModule.GetBlockCenter(worldPt)
        End If

        Dim sourceShapeList As New SdoShapeList
        For Each sp As SdoShape In _activeDragShapes
            sourceShapeList.Add(sp)
        Next
        Dim pasteLayerList As New List(Of SdoLayer)
        Dim pasteShapeList As New SdoShapeList
        ' The undo buffer is created before the paste but added to the page's buffers only when
        ' PasteActionSub returns something. A failed paste leaves no undo entry.
        Dim undoAction As SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create()

        ' ドロップ位置に貼り付ける（ShapeAddingで系統のユニットになる）
        If _sdoActivePage.PasteActionSub(sourceShapeList, worldPt, 1, 1, 0, 0, undoAction, "New", pasteLayerList, pasteShapeList) IsNot Nothing Then
            _sdoActivePage.UndoBuffers.Add(undoAction)
            ' The page's ShapeAdded of a paste refreshes labels, results and the error list, as for a paste by a click.
            _sdoActivePage.OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Paste, undoAction, pasteShapeList, Nothing))
        End If

        _sdoActivePage.Draw()
    End Sub

#End Region

#Region "ToolTip"

    ''' <summary>OwnerDrawのツールチップの大きさ：文字列に余白を加える</summary>
    Private Sub _toolTip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles _toolTip.Popup
        ' Only owner-drawn tooltips are resized. Standard tooltips keep their own size.
        If Not _toolTip.OwnerDraw Then
            Exit Sub
        End If
        Dim textSize As Size = TextRenderer.MeasureText(_toolTipText, SystemFonts.StatusFont)
        ' The width adds the horizontal margin once and the height adds the vertical margin twice.
        ' The Draw handler starts text at half the horizontal margin and at the vertical margin,
        ' so both sides get equal space. With a horizontal margin of 10, the text sits 5 pixels
        ' from each side.
        e.ToolTipSize = New Size(textSize.Width + CInt(_tooltipMarginH), textSize.Height + CInt(_tooltipMarginV) * 2)
    End Sub

    ''' <summary>OwnerDrawのツールチップの描画</summary>
    Private Sub _toolTip_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles _toolTip.Draw
        e.DrawBackground()
        e.DrawBorder()
        Using brush As New SolidBrush(SystemColors.InfoText)
            e.Graphics.DrawString(e.ToolTipText, e.Font, brush, _tooltipMarginH / 2, _tooltipMarginV)
        End Using
    End Sub

    ''' <summary>
    ''' 指定レイヤー以外で、指定位置にある図形を返す（無ければNothing）
    ''' </summary>
    Private Function SearchOtherThanSpecifiedLayer(ByVal page As SdoPage, ByVal searchPt As SdoPoint, ByVal layerKey As ReservedLayerKeys) As SdoShape
        ' The layer key is converted to the active floor's layer before the search. Each search
        ' resumes after the previous hit, so shapes on that layer are skipped until a shape on
        ' another layer or Nothing is found.
        Dim excludedLayerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(CInt(layerKey))
        Dim shape As SdoShape = page.Shapes.Search(searchPt)
        While shape IsNot Nothing AndAlso shape.LayerKey = excludedLayerKey
            shape = page.Shapes.Search(searchPt, shape)
        End While
        Return shape
    End Function

#End Region

#Region "Scroll"

    ''' <summary>スクロール中は配管径の入力とツールチップを閉じる</summary>
    Private Sub _windowHScrollbar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _windowHScrollbar.Scroll
        WindowScrolled(e)
    End Sub

    Private Sub _windowVScrollbar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _windowVScrollbar.Scroll
        WindowScrolled(e)
    End Sub

    Private Sub WindowScrolled(ByVal e As ScrollEventArgs)
        ' A Scroll that does not change the value is ignored.
        If e.OldValue = e.NewValue Then
            Exit Sub
        End If
        ' The panel is hidden and the numeric box disposed, and the tooltip is hidden with its Tag
        ' cleared.
        HidePipeDiameterEditPanel(0)
        EditTubingTextBoxUIDispose()
        If _toolTip IsNot Nothing Then
            _toolTip.Hide(_sdoActivePage.Window)
            _toolTip.Tag = Nothing
        End If
    End Sub

#End Region

#Region "配管径入力"

    ''' <summary>
    ''' 配管径の入力：配管の中間点に数値入力を出す（液管径）
    ''' </summary>
    ''' <param name="shape">配管図形</param>
    Public Sub EditTubingDiameter(ByVal shape As SdoShape)
        ' Only tubes with BasePipes can be edited. Any other shape leaves the current box open.
        Dim tubeItem As Tube = TryCast(shape.Tag, Tube)
        If tubeItem Is Nothing OrElse tubeItem.BasePipes Is Nothing Then
            Exit Sub
        End If
        ' The previous box is disposed first, so at most one diameter box exists.
        EditTubingTextBoxUIDispose()

        Dim halfPoint As SdoPoint = GetSdoPolylineHalfPoint(shape)
        _textBox = New NumericUpDown
        _textBox.DecimalPlaces = 2
        ' Maximum is raised before Value is assigned, because NumericUpDown throws when Value lies
        ' outside its range, and the default Maximum is 100.
        _textBox.Maximum = Decimal.MaxValue
        _textBox.Value = tubeItem.BasePipes.Liquid
        ' The Tag carries the tube to the Validated handler, which writes the new value back to
        ' it.
        _textBox.Tag = tubeItem
        _textBox.Location = _sdoActivePage.ScreenDevice.GetDevicePoint(halfPoint.X, halfPoint.Y)
        _sdoActivePage.WindowClient.Controls.Add(_textBox)
        ' 図面はマウスが入ると（メニューを閉じた時も）フォーカスを取るので、入力中は止める
        _sdoActivePage.WindowEnterFocus = False
        ' Focusing the box raises GotFocus, which selects the whole text so that typing replaces
        ' it.
        _textBox.Focus()
    End Sub

    ''' <summary>配管径入力を閉じる</summary>
    Public Sub EditTubingTextBoxUIDispose()
        If _textBox IsNot Nothing Then
            ' Tagを外しておくと、破棄中のValidatedでは何も変わらない
            _textBox.Tag = Nothing
            _textBox.Dispose()
            _textBox = Nothing
            ' Focus-on-enter is restored only when a box was actually open.
            If _sdoActivePage IsNot Nothing Then _sdoActivePage.WindowEnterFocus = True
        End If
    End Sub

    ''' <summary>配管径入力の表示（数値入力、分岐選択）を隠す</summary>
    Public Sub HidePipeDiameterEditPanel(ByVal mode As Integer)
        ' The controls are only hidden here, not disposed.
        If _textBox IsNot Nothing Then
            _textBox.Visible = False
        End If
        If _selectBranchBox IsNot Nothing Then
            _selectBranchBox.Visible = False
        End If
    End Sub

    Private Sub _textBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _textBox.GotFocus
        _textBox.Select(0, _textBox.Text.Length)
    End Sub

    Private Sub _textBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _textBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enterで確定する（フォーカス移動時と同じ）
                _textBox_Validated(sender, EventArgs.Empty)
            Case Keys.Escape
                EditTubingTextBoxUIDispose()
        End Select
    End Sub

    Private Sub _textBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles _textBox.KeyPress
        ' EnterとEscapeはKeyDownで処理済み（警告音を出さない）
        If e.KeyChar = ChrW(Keys.Enter) OrElse e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
        End If
    End Sub

    Private Sub _textBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles _textBox.Validated
        Dim tubeItem As Tube = TryCast(_textBox.Tag, Tube)
        ' An unchanged value causes no refresh. A new value marks the tube as manually sized and
        ' sets only the model-name, result and error-list flags.
        If tubeItem IsNot Nothing AndAlso tubeItem.BasePipes.Liquid <> _textBox.Value Then
            tubeItem.BasePipes.Liquid = _textBox.Value
            tubeItem.Renewal_ManualSized = True
            _refreshModelName = True
            _refreshResult = True
            _refreshErrorList = True
            AfterEditProcedure(False)
        End If
        ' The box is disposed whether or not the value changed, and the page is redrawn.
        EditTubingTextBoxUIDispose()
        If _sdoActivePage IsNot Nothing Then
            _sdoActivePage.Draw()
        End If
    End Sub

#End Region

#Region "図形位置チェック"

    ''' <summary>検索する図形の種類（ユニット）</summary>
    Private Const ArcType As SdoShapeTypes = SdoShapeTypes.イメージ
    ''' <summary>検索する図形の種類（配管）</summary>
    Private Const LineType As SdoShapeTypes = SdoShapeTypes.None

    ''' <summary>
    ''' ユニット図形の位置チェック：移動・追加先で他のユニット図形と重なる場合はFalse
    ''' </summary>
    Private Function UnitShapePositionCheck(ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' Outdoor units, indoor units, ventilators and ERV kits count as units. Overlap is checked
        ' only between such shapes.
        Dim isUnitTag = Function(tag As Object) TypeOf tag Is OutdoorUnit OrElse TypeOf tag Is IndoorUnit OrElse TypeOf tag Is Ventilator OrElse TypeOf tag Is ERVKit
        ' A move has already offset the shapes when the page asks (SdoPage.MoveShapesMoing); ShapeMoving then shifts them all so that the first unit
        ' in the list (without Ctrl; a ventilator or ERV kit always) stands on its 200-unit block centre. They are checked where they will stand.
        Dim lead As SdoShape = e.ShapeList.Cast(Of SdoShape)().FirstOrDefault(Function(s) s.ShapeType = SdoShapeTypes.イメージ AndAlso Not TypeOf s.Tag Is GlobalModule.ShapeTagItem AndAlso
            ({ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit}.Contains(GetObjectType(s.Tag)) OrElse ((Control.ModifierKeys And Keys.Control) <> Keys.Control AndAlso {ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.ヘッダー}.Contains(GetObjectType(s.Tag)))))
        Dim snap As New SdoPoint(0, 0)
        ' The offset moves the lead shape's pin onto its 200-unit block centre. For example, pin X
        ' = 450 gives (450 \ 200) * 200 + 100 - 450 = 50. This applies only to move (offset)
        ' events.
        If TypeOf e Is SdoOffsetCancelShapesEventArgs AndAlso lead IsNot Nothing Then snap = New SdoPoint((CLng(lead.Pin.X) \ 200) * 200 + 100 - lead.Pin.X, (CLng(lead.Pin.Y) \ 200) * 200 + 100 - lead.Pin.Y)
        ' A paste by a click is shifted after this check (#3346 in ShapeAdding) so that its first unit stands on its 100-unit cell centre.
        Dim pasted As SdoShape = If(e.ActionType <> ShapeEventActionTypes.Paste OrElse TypeOf e Is SdoOffsetCancelShapesEventArgs, Nothing, e.ShapeList.Cast(Of SdoShape)().FirstOrDefault(Function(s) s.ShapeType = SdoShapeTypes.イメージ AndAlso
            ({ObjectTypeKeys.FanVibrationProofBase, ObjectTypeKeys.ERVKit, ObjectTypeKeys.IGBT}.Contains(GetObjectType(s.Tag)) OrElse ((Control.ModifierKeys And Keys.Control) <> Keys.Control AndAlso {ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット}.Contains(GetObjectType(s.Tag))))))
        ' The paste offset uses 100-unit cells. For example, pin X = 430 gives (430 \ 100) * 100 +
        ' 50 - 430 = 20. pasted is Nothing for offset events, so this never combines with the move
        ' offset.
        If pasted IsNot Nothing Then snap = New SdoPoint((CLng(pasted.Pin.X) \ 100) * 100 + 50 - pasted.Pin.X, (CLng(pasted.Pin.Y) \ 100) * 100 + 50 - pasted.Pin.Y)
        ' Each unit's rectangle is shifted by the offset and compared with every page shape on the
        ' same layer that is a unit and is neither the shape itself, a shape with the same tag,
        ' nor part of the moved list. The first RectInRect hit gives False.
        For Each shape As SdoShape In e.ShapeList
            If Not isUnitTag(shape.Tag) Then Continue For
            Dim rect As New SdoRectRegion(shape.RectRegion)
            rect.Offset(snap)
            For Each other As SdoShape In _sdoActivePage.Shapes
                If other IsNot shape AndAlso other.Tag IsNot shape.Tag AndAlso Not e.ShapeList.Contains(other) AndAlso other.LayerKey = shape.LayerKey _
                    AndAlso isUnitTag(other.Tag) AndAlso SdoTools.RectInRect(rect, other.RectRegion) Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' 大容量PAC：まとめて移動しない場合、ユニット図形が他のユニット図形と重ならなければTrue
    ''' </summary>
    Private Function PAC_ShapePositionCheck(ByVal shapeList As SdoShapeList, ByVal isPackageMove As Boolean) As Boolean
        ' Moving the package as a whole skips the check. Otherwise the shapes are compared at
        ' their current positions, with no offset.
        If isPackageMove Then
            Return True
        End If
        Dim isUnitTag = Function(tag As Object) TypeOf tag Is OutdoorUnit OrElse TypeOf tag Is IndoorUnit OrElse TypeOf tag Is Ventilator OrElse TypeOf tag Is ERVKit
        For Each shape As SdoShape In shapeList
            If Not isUnitTag(shape.Tag) Then Continue For
            For Each other As SdoShape In _sdoActivePage.Shapes
                If other IsNot shape AndAlso other.Tag IsNot shape.Tag AndAlso Not shapeList.Contains(other) AndAlso other.LayerKey = shape.LayerKey _
                    AndAlso isUnitTag(other.Tag) AndAlso SdoTools.RectInRect(shape.RectRegion, other.RectRegion) Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' 配管（ポリライン）図形の位置チェック：追加・移動先の頂点で図形との重なりを調べる
    ''' </summary>
    Private Function ShapePositionCheckByShape(ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' offsetEvent being Nothing tells the vertex check that this is not a move. Only tube
        ' polylines with at least two vertices are checked, and the first failure gives False.
        Dim offsetEvent As SdoOffsetCancelShapesEventArgs = TryCast(e, SdoOffsetCancelShapesEventArgs)
        For Each shape As SdoShape In e.ShapeList
            If TypeOf shape Is SdoPolylineShape AndAlso TypeOf shape.Tag Is Tube AndAlso shape.Vertexes.Count >= 2 Then
                Dim points As New SdoPointCollection
                points.Import(shape.Vertexes)
                If Not SdoPointCollectionPositionCheckByShape(points, offsetEvent Is Nothing) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 入力モードのチェック：描いた線を受け付ける入力モードでない場合はTrue（追加をキャンセル）
    ''' </summary>
    Private Function CheckShapeInputMode(ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' True is returned only for drawn input while no input mode is active and an untagged
        ' polyline is present. Every other action or mode gives False.
        If e.ActionType <> ShapeEventActionTypes.Input OrElse _inputMode <> GlobalModule.InputModeTypes.None Then
            Return False
        End If
        Return e.ShapeList.Any(Function(shape As SdoShape) TypeOf shape Is SdoPolylineShape AndAlso shape.Tag Is Nothing)
    End Function

    ''' <summary>
    ''' 貼り付けに室外機の図形が含まれるか
    ''' </summary>
    Private Function OutdoorUnitShapePasteCheckOnly(ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' A paste containing any outdoor unit gives True.
        Return e.ActionType = ShapeEventActionTypes.Paste AndAlso e.ShapeList.Any(Function(shape As SdoShape) TypeOf shape.Tag Is OutdoorUnit)
    End Function

    ''' <summary>
    ''' フローセレクタの配管接続チェック：ピンが配管の線上にあればTrue
    ''' </summary>
    Private Function FSPipingConnectingCheck(ByVal fsShape As SdoShape) As Boolean
        ' Tubes without a shape are skipped. The first segment that holds the selector's pin gives
        ' True.
        For Each tubeItem As Tube In _activeSystem.Tubes
            If tubeItem.Shape Is Nothing Then Continue For
            For Each line As SdoLine In CType(tubeItem.Shape, SdoShape).Vertexes.ToLineList(False)
                If SdoTools.PointOnLine(fsShape.Pin, line.P1, line.P2) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' 重なった線分の処理：端の線分が他の線と重なる場合は端点を重なりの手前に移して線をつなぎ、Falseを返す。
    ''' それ以外の重なりはTrue
    ''' </summary>
    Private Function ProccessOverlapLineVertex(ByVal vertexes As SdoPointCollection, ByVal lineList As List(Of SdoLine), ByVal sourceLine As SdoLine, ByVal nearLine As SdoLine) As Boolean
        ' Only the first or last segment can move a vertex. For vertexes A, B, C, D and segments
        ' AB, BC, CD, a source CD (index 2 = Count - 1) targets D. A middle segment, or a source
        ' not in the list (IndexOf = -1), returns True with nothing changed. A single-segment line
        ' targets the first vertex.
        Dim lineIndex As Integer = lineList.IndexOf(sourceLine)
        Dim endIndex As Integer = -1
        If lineIndex = 0 Then
            endIndex = 0
        ElseIf lineIndex = lineList.Count - 1 Then
            endIndex = vertexes.Count - 1
        End If
        If endIndex < 0 Then
            Return True
        End If
        ' P1 is tried before P2, and the first point lying on the source segment that is not
        ' already the end vertex becomes the new end.
        For Each pt As SdoPoint In New SdoPoint() {nearLine.P1, nearLine.P2}
            If SdoTools.PointOnLine(pt, sourceLine.P1, sourceLine.P2) AndAlso Not pt.Identical(vertexes.Item(endIndex)) Then
                vertexes.Item(endIndex) = pt
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "Undo/Redo・貼り付け"

    ''' <summary>
    ''' Undo/Redoで戻る図形から入力モードを設定する（配管・操作配線・電源配線）。
    ''' 今のモードと同じなら切り替えない：切り替えは全系統のレイヤーを設定し直し、ビューが自分で表示したレイヤーを隠す
    ''' </summary>
    Private Sub SetInputModeForUndoRedoShape(ByVal shapeList As SdoShapeList)
        Dim mode As GlobalModule.InputModeTypes
        ' A shape qualifies by its tag or by its layer key. The first qualifying shape decides the
        ' mode and ends the loop, and with no qualifying shape InputMode is left unchanged.
        For Each shape As SdoShape In shapeList
            If TypeOf shape.Tag Is Tube OrElse shape.LayerKey = 110 Then
                mode = GlobalModule.InputModeTypes.Tube
            ElseIf TypeOf shape.Tag Is ControlWire OrElse shape.LayerKey = 111 Then
                mode = GlobalModule.InputModeTypes.ControlWire
            ElseIf TypeOf shape.Tag Is PowerWire OrElse shape.LayerKey = 112 Then
                mode = GlobalModule.InputModeTypes.PowerSupplyWire
            Else
                Continue For
            End If
            ' The mode is set only when it differs, because switching re-applies every system's
            ' layers.
            If mode <> InputMode Then InputMode = mode
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Y方向に追加したブロック分、Undoバッファの図形データを移動する
    ''' </summary>
    Private Sub moveUndoBuffer(ByVal undoBuff As SdoUndoBuffer, ByVal addYBlock As Integer)
        ' Each buffered shape is deserialised, moved down by addYBlock * 200 and serialised back,
        ' so two added blocks move it by 400. Items without shape data are skipped.
        For Each item As SdoUndoBufferItem In undoBuff
            If item.ShapeSerializeDatas IsNot Nothing Then
                Dim shape As SdoShape = SdoShape.FromSerializeData(item.ShapeSerializeDatas)
                shape.MoveOffset(0, addYBlock * 200)
                item.ShapeSerializeDatas = shape.Serialize(False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 貼り付けた室内機はコピー元のリモコングループ（ヘッダー・フォロワー）に入らない。Undo/Redoで戻る室内機はそのまま
    ''' </summary>
    Private Sub CheckPasteGroupRMC(ByVal copiedIndoorUnit As IndoorUnit, ByVal newIndoorUnit As IndoorUnit)
        ' Nothing changes while AfterEditEventCancel is set. Otherwise a copy of a header or
        ' follower is taken out of the group, and its group name is emptied.
        If Not _activeSystem.AfterEditEventCancel AndAlso (copiedIndoorUnit.GroupControl = GroupControlStats.Header OrElse copiedIndoorUnit.GroupControl = GroupControlStats.Follwer) Then
            newIndoorUnit.GroupControl = GroupControlStats.None
            newIndoorUnit.GroupName = ""
        End If
    End Sub

    ''' <summary>
    ''' 連絡配管と図形を結び付ける
    ''' </summary>
    Private Sub RefreshLinkSystemShape(ByVal link As LinkSystem, ByVal shape As SdoShape, ByVal startPoint As SdoPoint)
        ' CType throws when the shape is not a polyline. Otherwise the shape and the link are
        ' bound both ways.
        link.Shape = CType(shape, SdoPolylineShape)
        shape.Tag = link
        shape.Refresh()
    End Sub

    ''' <summary>
    ''' 削除したユニットが持つ図形（コメント）を削除する
    ''' </summary>
    Private Sub deleteUnitHaveShape(ByVal unitShape As SdoShape)
        ' The snapshot taken by ToList is needed because RemoveComment deletes from Comments.
        ' Owners are matched by reference against the unit shape's Tag.
        For Each commentItem As Comment In _activeSystem.Comments.Where(Function(c As Comment) c.OwnerObject Is unitShape.Tag).ToList
            RemoveComment(_activeSystem.SdoPage, commentItem)
        Next
    End Sub

    ''' <summary>A unit's label off the page and the system: its group, text, image and lead line</summary>
    Private Sub RemoveComment(ByVal page As SdoPage, ByVal cmt As Comment)
        ' The parent group is removed before the text shape and then the image. The lead line is
        ' removed by key, and the comment leaves the system's list even when it had no shape.
        If cmt.Shape IsNot Nothing Then
            If cmt.Shape.ParentShape IsNot Nothing Then page.Shapes.Remove(cmt.Shape.ParentShape, True)
            page.Shapes.Remove(cmt.Shape, True)
            If cmt.ImageShape IsNot Nothing Then page.Shapes.Remove(cmt.ImageShape, True)
        End If
        If cmt.LeadLine IsNot Nothing Then page.Shapes.Remove(CType(cmt.LeadLine, SdoShape).Key, True)
        _activeSystem.Comments.Remove(cmt)
    End Sub

#End Region

#Region "配管長入力・ガイド"

    ''' <summary>
    ''' 配管長の入力
    ''' </summary>
    ''' <param name="shape">配管図形</param>
    Private Sub EditTubingLength(ByVal shape As SdoShape)
        Dim tubeItem As Tube = TryCast(shape.Tag, Tube)
        If tubeItem Is Nothing Then
            Exit Sub
        End If
        Dim length As Decimal
        ' Shown and entered in the project's length unit, kept in the base unit.
        Dim shown As Decimal = Math.Round(_activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, tubeItem.Length), 2)
        ' Cancel returns an empty string, which fails TryParse. Negative values and the unchanged
        ' shown value are also ignored, so only a real edit converts back to the base unit and
        ' refreshes.
        If Decimal.TryParse(InputBox("", Application.ProductName, shown.ToString), length) AndAlso length >= 0 AndAlso length <> shown Then
            tubeItem.Length = _activeSystem.Document.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Length, length)
            _refreshResult = True
            _refreshErrorList = True
            AfterEditProcedure(False)
            _sdoActivePage.Draw()
        End If
    End Sub

    ''' <summary>間隔マーカー（ガイド）の描画</summary>
    Private Sub drowGuide()
        ' Each size is at least 1, because a Bitmap cannot have a zero width or height. The border
        ' is drawn at Width - 1 and Height - 1 so that it fits inside the image.
        Dim bmp As New Bitmap(Math.Max(1, _picGuide.Width), Math.Max(1, _picGuide.Height))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.DrawRectangle(Pens.Gray, 0, 0, bmp.Width - 1, bmp.Height - 1)
        End Using
        _picGuide.Image = bmp
    End Sub

#End Region

#Region "配管入力の印・付属品"

    ''' <summary>大容量PACの配管入力の印</summary>
    Private _largePAC_PipeMarks As New List(Of SdoShape)

    ''' <summary>IMS：配管入力中、室外ユニットの接続点に印を出す</summary>
    Public Sub CreateIMSPipesMark(ByVal page As SdoPage)
        ' Old marks are deleted first, so they never pile up. Only the typical outdoor unit gets
        ' radius-10 red circles on its own layer, and they are kept in the system's
        ' IMSPipeMarkList so DeleteIMSPipesMark can find them.
        DeleteIMSPipesMark()
        Dim ou As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
        If ou Is Nothing OrElse ou.Shape Is Nothing Then Exit Sub
        For Each fp As SdoFunctionPoint In ou.Shape.FunctionPoints
            Dim mark As SdoShape = page.Shapes.AddCircle(fp.Location, 10, ou.Shape.LayerKey)
            mark.LineColor = Color.Red
            _activeSystem.IMSPipeMarkList.Add(mark)
        Next
        page.Draw()
    End Sub

    ''' <summary>IMSの配管入力の印を消す</summary>
    Public Sub DeleteIMSPipesMark()
        ' A mark is removed only if it is still on the system's page, but the list is cleared in
        ' every case.
        For Each mark As SdoShape In _activeSystem.IMSPipeMarkList
            If _activeSystem.SdoPage.Shapes.Contains(mark) Then
                _activeSystem.SdoPage.Shapes.Remove(mark, True)
            End If
        Next
        _activeSystem.IMSPipeMarkList.Clear()
    End Sub

    ''' <summary>大容量PAC：配管入力中、各ユニットの接続点に印を出す</summary>
    Public Sub CreateLargePAC_PipeMarks(ByVal page As SdoPage)
        DeleteLargePAC_PipeMarks()
        ' Large PAC marks are kept in this class's own list, not on the system. Each unit of each
        ' large PAC group with a shape gets a circle at each connection point.
        For Each pacUnit As TubingSystem.LargePACunit In _activeSystem.LargePACUnits.Values
            For Each ou As OutdoorUnit In pacUnit.Units
                If ou.Shape Is Nothing Then Continue For
                For Each fp As SdoFunctionPoint In ou.Shape.FunctionPoints
                    Dim mark As SdoShape = page.Shapes.AddCircle(fp.Location, 10, ou.Shape.LayerKey)
                    mark.LineColor = Color.Red
                    _largePAC_PipeMarks.Add(mark)
                Next
            Next
        Next
        page.Draw()
    End Sub

    ''' <summary>大容量PACの配管入力の印を消す</summary>
    Public Sub DeleteLargePAC_PipeMarks()
        ' Marks are removed from the system's page, while creation used the page argument.
        For Each mark As SdoShape In _largePAC_PipeMarks
            If _activeSystem.SdoPage.Shapes.Contains(mark) Then
                _activeSystem.SdoPage.Shapes.Remove(mark, True)
            End If
        Next
        _largePAC_PipeMarks.Clear()
    End Sub

    ''' <summary>
    ''' 電源配線の線上から外れた装飾線を削除リストに集める
    ''' </summary>
    Public Sub DecoLineDelete4PowerWireing(ByVal deleteList As List(Of SdoShape))
        For Each lineData As TubingSystem.PowerDecorationLineData In _activeSystem.PowerDecorationLineDataList
            If lineData.Shape Is Nothing Then Continue For
            ' A mark crosses its wire at its middle; its ends lie beside the wire.
            Dim middle As New SdoPoint((lineData.Pin1.X + lineData.Pin2.X) / 2, (lineData.Pin1.Y + lineData.Pin2.Y) / 2)
            Dim onWire As Boolean = False
            For Each wire As PowerWire In _activeSystem.PowerWires
                If wire.Shape Is Nothing Then Continue For
                For Each line As SdoLine In CType(wire.Shape, SdoShape).Vertexes.ToLineList(False)
                    If SdoTools.PointOnLine(middle, line.P1, line.P2) Then
                        onWire = True
                        Exit For
                    End If
                Next
                If onWire Then Exit For
            Next
            ' Marks off every wire are only collected into deleteList. The caller removes them.
            If Not onWire Then
                deleteList.Add(lineData.Shape)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 付属品（ライザー）を指定階に追加する
    ''' </summary>
    Public Function AddShapeAccessory(ByVal page As SdoPage, ByVal accessory As GlobalModule.AccessoriesEnum, ByVal pin As SdoPoint, ByVal floorKey As Integer, ByVal undoBuffer As SdoUndoBuffer) As Riser
        ' The accessory's enum name is used as the image name. The shape is created on the riser
        ' layer and then moved to the given floor's layer.
        Dim imageShape As SdoImageShape = _activeSystem.SpgAddSdoImageShape(page.Shapes, pin, accessory.ToString, ObjectTypeKeys.立ち管, ReservedLayerKeys.Riser)
        Dim newRiser As Riser = _activeSystem.Risers.Add()
        imageShape.Tag = newRiser
        imageShape.LayerKey = _activeSystem.ConvertToFloorLayerKey(imageShape.LayerKey, floorKey)
        imageShape.Refresh()
        newRiser.Shape = imageShape
        newRiser.FloorKey = floorKey
        ' Riser_Type_A gives Descent, Riser_Type_B gives Rise and Riser_Type_A_B gives Middle. Any
        ' other accessory leaves Type at its default.
        If accessory = GlobalModule.AccessoriesEnum.Riser_Type_A Then
            newRiser.Type = RISER_TYPE_ENUM.Descent
        ElseIf accessory = GlobalModule.AccessoriesEnum.Riser_Type_B Then
            newRiser.Type = RISER_TYPE_ENUM.Rise
        ElseIf accessory = GlobalModule.AccessoriesEnum.Riser_Type_A_B Then
            newRiser.Type = RISER_TYPE_ENUM.Middle
        End If
        ' The add is recorded for undo only when a buffer is passed.
        If undoBuffer IsNot Nothing Then
            undoBuffer.AddShape(SdoUndoActionTypes.Add, imageShape.Key, False, False)
        End If
        Return newRiser
    End Function

#End Region

End Class
