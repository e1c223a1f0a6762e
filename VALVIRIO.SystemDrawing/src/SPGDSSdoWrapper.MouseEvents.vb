' Handles mouse input on the active drawing page. A move with no button pressed only shows
' tooltips. On the "Central Controls" page, dragging a controller image shows a moving marker,
' checks whether the new spot would move or link it next to neighbouring thumbnails, and outlines
' those neighbours in a colour for that state. On other pages, dragging units shows a drop guide.
' _dragStateBak carries the last drag state between move events so that outlines are redrawn only
' when the state changes, and SystemThumbLineHide clears outlines that no longer apply. A double
' click opens the tubing-length editor or unit properties for a single selection.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model


    Partial Public Class SPGDSSdoWrapper
        Inherits SdoWrapperBase

        ''' <summary>
        ''' Display time handed to CentralControl.MouseMoveToolTip with each hover on the Central
        ''' Controls page.
        ''' </summary>
        Private Const _toolTipShowTime As Integer = 4000

#Region "Mouse関連"
        ''' <summary>
        ''' マウスムーブ
        ''' </summary>
        Private Sub _sdoActivePage_MouseMove(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseMove

            '### 2022/04/10 ADD

            'Mouseが押されていない場合のマウスムーブは、TOOLTIPTEXT表示
            If e.Button = MouseButtons.None Then
                ' A move with no button pressed only updates the tooltip and returns, so the drag
                ' logic below runs only while a button is held.
                Me.setToolTipTextSystem(sender, e)
                Exit Sub
            End If

            If (_dragStateBak Is Nothing) Then
                ' Created on first use so the comparisons against the previous state never read
                ' Nothing.
                _dragStateBak = New ThumbnailImageGroups.DragState
            End If
            '間隔マーカー
            If (_mouseMoveGrubStartFlag = True) Then
                If (Not (_picGuide.Image Is Nothing)) Then
                    ' The old guide bitmap is disposed before drowGuide draws a new one, so its
                    ' resources are released on every move while grabbing.
                    _picGuide.Image.Dispose()
                    _picGuide.Image = Nothing
                End If
                drowGuide()
                _picGuide.Visible = True
            End If
            '###
            'ToolTip表示処理
            If _sdoActivePage.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage) Then
                ' Tooltips on this page are handled by CentralControl even while a drag is in
                ' progress.
                CentralControl.GetInstance(_activeSystem).MouseMoveToolTip(sender, e, _toolTip, _toolTipText, _toolTipShowTime)
                Dim sdoCC As SdoShape
                If (_mouseMoveStartFlag) Then
                    If (_mouseMovePin.X <> e.WorldX) OrElse (_mouseMovePin.Y <> e.WorldY) Then
                        ' Set once the pointer has moved away from _mouseMovePin. It is never
                        ' cleared here, so it stays set for the rest of the drag.
                        _mouseMoveMovingFlag = True
                    End If
                    ' The shape is looked up at the stored _mouseMovePin, not at the current
                    ' pointer, so the controller picked at that point stays the one being dragged.
                    sdoCC = _activeSystem.SearchSdoShapeEx(_sdoActivePage, _mouseMovePin, ReservedLayerKeys.CentralControls, _
                                                              SdoShapeTypes.イメージ, Nothing, 1.0)
                    If (Not (sdoCC Is Nothing)) Then
                        If (sdoCC.MoveLocked OrElse _sdoActivePage.Selection.Count > 1) Then
                            ' A locked controller or a multiple selection blocks the drag preview,
                            ' and the No cursor shows this.
                            System.Windows.Forms.Cursor.Current = Cursors.No
                        Else
                            '画像イメージを表示する
                            If (_mouseMoveMovingFlag) Then
                                'イメージを配置する？  すでに存在してないか？
                                Dim sdoimg As SdoImageShape = Nothing
                                ' Reuses the marker image from an earlier move: the second child
                                ' key is kept if it is an image on the page whose Tag equals
                                ' CC_MOVEIMAGE_KEY. An image child with no Tag is also kept.
                                If (sdoCC.ChildShapeKeys.Count > 1) Then
                                    If (_sdoActivePage.Shapes.Contains(sdoCC.ChildShapeKeys(1))) Then
                                        sdoimg = TryCast(_sdoActivePage.Shapes(sdoCC.ChildShapeKeys(1)), Belnedex.DrawingObjects.SdoImageShape)
                                        If (Not sdoimg Is Nothing) Then
                                            If (Not sdoimg.Tag Is Nothing) Then
                                                If (Not sdoimg.Tag Is Nothing AndAlso sdoimg.Tag.ToString() <> CC_MOVEIMAGE_KEY) Then
                                                    sdoimg = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                If (sdoimg Is Nothing) Then
                                    ' Creates the drag marker: a 520 by 520 image at the
                                    ' controller's pin on the Hatch layer. It is tagged with
                                    ' CC_MOVEIMAGE_KEY so the next move finds it, sent to z-order
                                    ' 0, and parented to the controller.
                                    Dim images As SdoShapeCollection = _sdoActivePage.Shapes
                                    Dim pin As SdoPoint = New SdoPoint(sdoCC.Pin.X, sdoCC.Pin.Y)
                                    Dim size As SdoSize = New SdoSize(520, 520)
                                    Dim objectType As ObjectTypeKeys = ObjectTypeKeys.None
                                    Dim layerKey As ReservedLayerKeys = ReservedLayerKeys.Hatch
                                    Dim baseName As String = ""
                                    Dim img As Image = _root.ImageManager.GetImage("CentralControlsMoving")
                                    sdoimg = _activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SpgAddSdoImageShape(images, pin, size, img, objectType, layerKey, baseName)
                                    sdoimg.Image = img
                                    sdoimg.SizeLocked = True
                                    sdoimg.LineDraw = False
                                    sdoimg.Tag = CC_MOVEIMAGE_KEY
                                    sdoimg.ZOrder(0)
                                    sdoimg.ParentShape = sdoCC
                                End If
                                Dim thmGroups As ThumbnailImageGroups = CentralControl.GetThumbnailGroups()
                                Dim thm As ThumbnailImage = thmGroups.FindThumbnailImage(sdoCC)
                                _ccMoveCancel = False
                                ' afPinP is the controller's pin shifted by how far the pointer
                                ' has travelled. For example, a pin X of 2000 with a pointer moved
                                ' by 300 gives 2300.
                                Dim pinDiffX = e.WorldX - _mouseMovePin.X
                                Dim pinDiffY = e.WorldY - _mouseMovePin.Y
                                Dim afPinP = sdoCC.Pin.ToOffset(pinDiffX, pinDiffY)
                                Dim afPinLim = thm.tagetObject.RectRegion.X1 - 80
                                Dim afPinGap = thm.tagetObject.RectRegion.X2 + 80
                                ' A drop within 80 units of the controller's own thumbnail region
                                ' is a no-op. With X1 = 1000 and X2 = 1520, any X from 920 to 1600
                                ' sets _ccMoveCancel, clears the neighbour outlines and leaves
                                ' early.
                                If (afPinLim <= afPinP.X AndAlso afPinGap >= afPinP.X) Then
                                    _ccMoveCancel = True
                                    If (SystemThumbLineHide(thmGroups)) Then
                                        _sdoActivePage.Draw()
                                    End If
                                    Exit Sub
                                End If

                                Dim stat As ThumbnailImageGroups.DragState
                                ' CheckMoveOrLink decides whether dropping at afPinP would link or
                                ' move the thumbnail. NoState means neither, which the No cursor
                                ' shows.
                                stat = thmGroups.CheckMoveOrLink(thm, afPinP)
                                If (stat.NoState) Then
                                    Cursor.Current = Cursors.No
                                Else
                                    Cursor.Current = Cursors.Default
                                End If
                                ' Clears outlines on every thumbnail except the left and right
                                ' neighbours in stat, and reports whether any outline was hidden.
                                Dim bDraw As Boolean = SystemThumbLineHide(thmGroups, stat)
                                Dim setColor As System.Drawing.Color = System.Drawing.Color.Transparent
                                ' Link is outlined in blue and move in gold. In those two cases
                                ' the redraw flag depends only on whether the previous state was
                                ' already the same kind.
                                If (stat.isLink) Then
                                    setColor = Drawing.Color.Blue
                                    bDraw = Not (_dragStateBak.isLink)
                                ElseIf (stat.isMove) Then
                                    setColor = Drawing.Color.Gold
                                    bDraw = Not (_dragStateBak.isMove)
                                End If
                                Dim lDraw As Boolean = False
                                Dim rDraw As Boolean = False
                                If (stat.LeftThum Is Nothing) Then
                                    ' No left neighbour now, but there was one before: a redraw is
                                    ' needed so its cleared outline disappears.
                                    lDraw = (Not _dragStateBak.LeftThum Is Nothing)
                                Else
                                    ' Only a thumbnail with exactly one child image is outlined.
                                    ' lDraw is set only when the outline is newly turned on.
                                    If (stat.LeftThum.tagetObject.ChildShapeKeys.Count = 1) Then
                                        Dim lchgKey As Integer = stat.LeftThum.tagetObject.ChildShapeKeys(0)
                                        If (_sdoActivePage.Shapes.Contains(lchgKey)) Then
                                            Dim sdoBlk As SdoImageShape = _sdoActivePage.Shapes(lchgKey)
                                            If (sdoBlk.LineDraw = False) Then
                                                sdoBlk.LineDraw = True
                                                lDraw = True
                                            End If
                                            ' Width and colour are set again on each move so the
                                            ' outline follows a switch between link and move
                                            ' without a full redraw.
                                            sdoBlk.LineWidth = 15
                                            sdoBlk.LinePrintWidth.Items.Clear()
                                            sdoBlk.LineColor = setColor
                                            sdoBlk.Refresh()
                                        End If
                                    End If
                                End If
                                If (stat.RightTum Is Nothing) Then
                                    ' Same handling for the right neighbour, using RightTum.
                                    rDraw = (Not _dragStateBak.RightTum Is Nothing)
                                Else
                                    If (stat.RightTum.tagetObject.ChildShapeKeys.Count = 1) Then
                                        Dim rchgKey As Integer = stat.RightTum.tagetObject.ChildShapeKeys(0)
                                        If (_sdoActivePage.Shapes.Contains(rchgKey)) Then
                                            Dim sdoBlk As SdoImageShape = _sdoActivePage.Shapes(rchgKey)
                                            If (sdoBlk.LineDraw = False) Then
                                                sdoBlk.LineDraw = True
                                                rDraw = True
                                            End If
                                            sdoBlk.LineWidth = 15
                                            sdoBlk.LinePrintWidth.Items.Clear()
                                            sdoBlk.LineColor = setColor
                                            sdoBlk.Refresh()
                                        End If
                                    End If
                                End If

                                ' The whole page is redrawn only when an outline appeared or
                                ' vanished or the link/move kind changed, not on every mouse move.
                                If (bDraw OrElse lDraw OrElse rDraw) Then
                                    _activeSystem.SdoPage.Draw()
                                End If

                                ' Kept for the next move event, which compares against it to
                                ' decide on redraws.
                                _dragStateBak = stat
                                Exit Sub
                            End If


                        End If
                    End If
                End If
            Else
                ' On other pages, a left-button drag of units in shape mode draws a drop guide at
                ' the pointer's world position.
                If _sdoActivePage.OperationMode = SdoOperationModes.Shape Then
                    If _unitDraging Then
                        If e.Button = Windows.Forms.MouseButtons.Left Then

                            Dim unitType As Object = Nothing
                            ' The selection is scanned in order. The last shape whose tag is one
                            ' of the listed unit types sets unitType, which is passed to
                            ' DrawDropGuide.
                            For Each oneSdo As SdoShape In _sdoActivePage.Selection
                                Select Case GetObjectType(oneSdo.Tag)
                                    Case ObjectTypeKeys.HotWaterIDU, ObjectTypeKeys.HeatSourceIDU, _
                                         ObjectTypeKeys.HotWaterBax, ObjectTypeKeys.BypassDamper, ObjectTypeKeys.UserConnectionUnit, _
                                         ObjectTypeKeys.SharedTank, ObjectTypeKeys.WaterCirculationUnit, _
                                         ObjectTypeKeys.BCU, ObjectTypeKeys.RemoteController, ObjectTypeKeys.SharedWaterCirculationUnit
                                        unitType = oneSdo.Tag
                                End Select
                            Next

                            If Not unitType Is Nothing Then
                                ' If no selected shape is one of these types, no guide is drawn
                                ' and the page is not redrawn.
                                DrawDropGuide(unitType, e.WorldLocation, False)
                                _sdoActivePage.Draw()
                            End If

                        End If
                    End If
                End If
            End If

        End Sub


        ''' <summary>
        ''' Turns off the outline on each thumbnail's single child image across all groups and
        ''' returns True if any outline was switched off. With no stat, every outline is cleared and
        ''' each image is refreshed. With a stat, the left and right neighbours keep theirs, and the
        ''' cleared images are not refreshed one by one, so the caller must redraw when True is
        ''' returned.
        ''' </summary>
        Private Function SystemThumbLineHide(ByVal thmGroups As ThumbnailImageGroups, Optional ByVal stat As ThumbnailImageGroups.DragState = Nothing) As Boolean
            Dim redraw As Boolean = False
            For Each grp As ThumbnailImageGroup In thmGroups
                For Each thms As ThumbnailImage In grp.Items
                    If (thms.tagetObject.ChildShapeKeys.Count = 1) Then
                        Dim lKey As Integer = thms.tagetObject.ChildShapeKeys(0)
                        ' The child key is looked up in the thumbnail's owning collection. A key
                        ' that is not present is skipped.
                        If (thms.tagetObject.OwnerCollection.Contains(lKey)) Then
                            Dim imgShape As SdoImageShape = thms.tagetObject.OwnerCollection(lKey)
                            If (stat Is Nothing) Then
                                If (imgShape.LineDraw = True) Then
                                    imgShape.LineDraw = False
                                    redraw = True
                                    imgShape.Refresh()
                                End If
                            Else
                                ' Neighbours from the current drag state keep their outline; the
                                ' caller re-colours them afterwards.
                                If Not (thms Is stat.LeftThum OrElse thms Is stat.RightTum) Then
                                    If (imgShape.LineDraw = True) Then
                                        imgShape.LineDraw = False
                                        redraw = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            ' Callers use this flag to decide whether a page Draw is needed.
            Return redraw
        End Function

        ''' <summary>
        ''' マウスダブルクリック
        ''' </summary>
        Private Sub _sdoActivePage_MouseDoubleClick(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseDoubleClick

            '中央管理制御ダブルクリックは何もしない
            If _sdoActivePage.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage) Then
            Else
                'オブジェクトの接続単位のリストを取得する
                '範囲選択では同じアイコンはすべて選択されてしまうため

                If _toolTip IsNot Nothing Then
                    ' The hover tooltip is hidden and its Tag cleared before a dialog or menu can
                    ' appear over it.
                    _toolTip.Hide(_sdoActivePage.Window)
                    _toolTip.Tag = Nothing
                End If

                ' Double-click actions apply only when exactly one shape is selected.
                If _sdoActivePage.Selection.Count = 1 Then
                    ' A tube shape opens the tubing-length editor, but only when the document's
                    ' piping rule check is on.
                    If Tube.IsTubeShape(_sdoActivePage.Selection(0)) Then    '### 2020/11/17 ADD

                        'ダブルクリックが冷媒配管図形の場合は管長編集ダイアログを出す

                        '### 2020/12/02 UPD ------------------------------------------------------------
                        If _activeSystem.Document.IsPipingRuleChecked Then
                            EditTubingLength(_sdoActivePage.Selection(0))
                        End If
                        '---------------------------------------------------------------------------------------
                    ElseIf _sdoActivePage.Selection(0).ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.テキスト AndAlso TypeOf _sdoActivePage.Selection(0).Tag Is Comment AndAlso TypeOf DirectCast(_sdoActivePage.Selection(0).Tag, Comment).OwnerObject Is Tube Then

                        '### 2020/11/17 ADD -------------------------------------------------------
                        'ダブルクリックがコメントの場合は該当管長編集ダイアログを出す

                        '### 2020/12/02 UPD ------------------------------------------------------------
                        If _activeSystem.Document.IsPipingRuleChecked Then
                            ' A text comment owned by a tube opens the editor for the owning
                            ' tube's shape, not for the text itself.
                            EditTubingLength(DirectCast(DirectCast(_sdoActivePage.Selection(0).Tag, Comment).OwnerObject, Tube).Shape)
                        End If
                        '---------------------------------------------------------------------------------------

                    Else
                        ' Gathers the units connected to the selected shape. Nothing means no unit
                        ' group, and the double click does nothing.
                        Dim units As ArrayList = _activeSystem.GetShapeGroupUnitList(_sdoActivePage.Selection(0))
                        If units IsNot Nothing Then
                            If units.Count = 1 Then
                                '２個イチの電源が優先されてエラーチェックされてしまうのを避ける
                                If _activeSystem.ErrorCheckClass.CheckLargePACOu(units(0)) Then
                                    '### 2021/05/19 UPD
                                    Me.ShowProperty(Nothing, Nothing)
                                End If
                            Else
                                Dim cms As New ContextMenuStrip
                                Dim ous As New List(Of OutdoorUnit)
                                Dim ius As New List(Of IndoorUnit)
                                For Each item In units
                                    Dim ou As OutdoorUnit = TryCast(item, OutdoorUnit)
                                    If ou IsNot Nothing Then
                                        ous.Add(ou)
                                        Continue For
                                    End If
                                    Dim iu As IndoorUnit = TryCast(item, IndoorUnit)
                                    If iu IsNot Nothing Then
                                        ius.Add(iu)
                                    End If
                                Next

                                cms.Show(_sdoActivePage.WindowClient, e.Location)
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        '### 2021/04/16 ADD -------------------------------------------
        '----------------------------------------------------------------------

#Region " ThumbnailGroupドラッグ中 "
#End Region

#End Region

    End Class


