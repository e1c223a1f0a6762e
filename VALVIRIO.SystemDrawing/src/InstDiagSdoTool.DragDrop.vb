' Handles keyboard, double-click and toolbox drag-and-drop input on the active drawing page.
' StartDragDropMode turns the dragged object into shapes held in _activeDragShapes, sets the page
' to paste mode with the "ToolBoxInput" marker and enables drop on the page's window client. While
' dragging, DragOver redraws a guide shape through DrawDropGuide. On drop, ActionMouseUpPaste and
' PasteActionSub copy the held shapes onto the page and record undo entries, and EndDragDropMode
' releases temporary images and returns to selection mode. Arrow-key moves also record an undo
' buffer.
Option Strict Off

Imports System.Drawing.Printing
Imports Belnedex.Win.Drawing

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.IO
Imports MultiLanguageUtility.LanguageUtility
Imports C1.Win.C1Report
Imports C1.C1Pdf
Imports C1.C1Zip
Imports System.IO.Compression
Imports ExcelCreator
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class InstDiagSdoTool


    '== Common ===============================================================

    '— Instance —=========================================================
    ' Instance Values

    ' Action Base Shape

    '== Event ================================================================================

    '— Page: PreviewKeyDown — 
    Private Sub SdoPage_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles _sdoActivePage.PreviewKeyDown

        ' moveX and moveY stay zero for every key except the arrows, so Delete, undo, redo, copy
        ' and paste all end at the zero-move check after the Select.
        Dim moveX As Decimal = 0
        Dim moveY As Decimal = 0

        ' キー入力処理
        Select Case e.KeyCode

            '— 削除 —
            Case Keys.Delete
                ' Delete does nothing when the page reports that the current selection cannot be
                ' deleted.
                If Not _sdoActivePage.CanDelete() Then
                    Return
                End If
                _sdoActivePage.Delete()

            ' Z or Y pressed without Ctrl leaves both offsets at zero, so the handler exits
            ' without acting.
            Case Keys.Z
                If e.Control Then
                    Me.UndoRedoManager.DoUndo()
                    Return
                End If
            Case Keys.Y
                ' Control+Y 入力
                If e.Control Then
                    Me.UndoRedoManager.DoRedo()
                    Return
                End If

            Case Keys.C
                '====コピー
                If e.Control Then
                    DoCopyShapes()
                    Return
                End If

            ' Ctrl+V has no Return, but the offsets are still zero, so the handler ends at the
            ' zero-move check.
            Case Keys.V
                '====貼付
                If e.Control Then
                    DoPasteShapes()
                End If

            Case Keys.Up
                ' A plain arrow key moves 10 units and a Ctrl+arrow key moves 1 unit. Up and Right
                ' add to Y and X, while Down and Left subtract.
                moveY = If(e.Control, 1, 10)

            Case Keys.Down
                moveY = If(e.Control, -1, -10)

            Case Keys.Left
                moveX = If(e.Control, -1, -10)

            Case Keys.Right
                moveX = If(e.Control, 1, 10)

        End Select

        If moveX = 0 AndAlso moveY = 0 Then
            Exit Sub
        End If
        '====矢印移動
        '室外機接続系統コメント検索'
        '室外機の取得
        Dim outDoorThree = From msp As SdoShape In _sdoActivePage.Shapes.Selection
                           Where msp.ParentShape Is Nothing AndAlso GetObjectType(msp.Tag) = ObjectTypeKeys.室外機
        ' Comment text shapes attached to each selected top-level outdoor unit are collected so
        ' they can be checked with the same offset before anything moves.
        Dim outDoorList = New List(Of SdoShape)
        For Each msp In outDoorThree
            '室外機接続系統コメント検索'
            For Each cmt In _instDiaglam.ActiveInstrumentDiagram.CtrlComments
                ' A control comment belongs to an outdoor unit when its OwnerShape equals that
                ' selected shape.
                If cmt.OwnerShape.Equals(msp) Then
                    For Each tsp As SdoTextShape In cmt.CommentShapes
                        outDoorList.Add(tsp)
                    Next
                End If
            Next
        Next

        For Each sp In outDoorList
            Dim spSchedule = New SdoRectRegion(sp.RectRegion)
            spSchedule.X1 += moveX
            spSchedule.X2 += moveX
            spSchedule.Y1 += moveY
            spSchedule.Y2 += moveY
            ' If CheckPositionAndAdjustBlockSize returns True for any attached comment, the whole
            ' move is abandoned before any Pin changes or any undo entry is created.
            If CheckPositionAndAdjustBlockSize(sp, moveX, moveY) Then
                '移動不可'
                Return
            End If
        Next
        ' Only top-level selected shapes are checked here and moved below, because shapes with a
        ' ParentShape are filtered out.
        For Each sp In From msp As SdoShape In _sdoActivePage.Shapes.Selection
                         Where msp.ParentShape Is Nothing
            Dim spSchedule = New SdoRectRegion(sp.RectRegion)
            spSchedule.X1 += moveX
            spSchedule.X2 += moveX
            spSchedule.Y1 += moveY
            spSchedule.Y2 += moveY
            If CheckPositionAndAdjustBlockSize(sp, moveX, moveY) Then
                '移動不可'
                Return
            End If
        Next

        If _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.Shapes.Selection.Any Then

            ' Each moved shape is registered as an Edit entry, and the buffer is added to the
            ' page's undo collection before any Pin is changed.
            Dim undoAction = _sdoActivePage.UndoBuffers.Create()

            Dim mvSp As New SdoShapeList

            For Each mv In From msp As SdoShape In _sdoActivePage.Shapes.Selection
                            Where msp.ParentShape Is Nothing
                mvSp.Add(mv)
                undoAction.AddShape(SdoUndoActionTypes.Edit, mv.Key, True, False)
            Next

            ' Undo集合に追加
            _sdoActivePage.UndoBuffers.Add(undoAction)

            ' 図形移動
            For Each item In mvSp
                ' The shape is moved by shifting its Pin. For example, Pin (300,500) with
                ' Ctrl+Left becomes (299,500).
                item.Pin = New SdoPoint(item.Pin.X + moveX, item.Pin.Y + moveY)
                item.Refresh()
            Next
            '— Undo/Redo: Refresh —
            _undoRedoManager.RefreshUndoRedoBtn()
            _sdoActivePage.Draw()

        End If

    End Sub

    '— Page: MouseDoubleClick — 
    Private Sub SdoPage_MouseDoubleClick(sender As Object, e As SdoMouseEventArgs) _
        Handles _sdoActivePage.MouseDoubleClick

        ' When exactly two shapes are selected, a double-click recombines comments instead of
        ' editing text.
        If _sdoActivePage.Selection.Count = 2 Then
            Call AgainCommentCombine(e) '再コメント結合処理'
            Return
        End If

        ' 単一図形選択状態の場合
        If _sdoActivePage.Selection.Count = 1 Then

            ' 選択された図形を取得
            Dim selectedShape = _sdoActivePage.Selection.ItemAt(0)
            ' The edit dialog opens only for a single selected text shape that is not
            ' aspect-locked.
            If _sdoActivePage.Selection.ItemAt(0).ShapeType <> SdoShapeTypes.テキスト Then
                Return
            End If

            ' テキスト図形の場合
            Dim textShape = TryCast(selectedShape, SdoTextShape)
            If textShape Is Nothing OrElse textShape.AspectLocked Then
                Return
            End If

            ' ダイアログを表示
            Using dlg As New InstDiagEditTextDialog(textShape)

                dlg.StartPosition = FormStartPosition.CenterParent

                ' The text and font settings are saved before the dialog opens so they can be put
                ' back when editing ends without an accepted result.
                Dim text = textShape.Text
                Dim fontHeight = textShape.TextFontHeight
                Dim fontName = textShape.TextFontName
                Dim fontStyle = textShape.TextFontStyle
                Dim fontColor = textShape.TextColor

                ' Each OK applies the dialog values and redraws. If the position check then
                ' returns False, the edit is kept and the method returns. If it returns True, the
                ' dialog opens again with the changes still applied.
                Do While dlg.ShowDialog(_instDiaglam) = DialogResult.OK
                    dlg.RefrectionData(textShape)
                    _sdoActivePage.Draw()
                    If Not CheckPositionAndAdjustBlockSize(textShape, 0, 0) Then
                        Return
                    End If
                Loop
                ' Reached only when the dialog closes with something other than OK. All five saved
                ' properties are restored, which also undoes values applied by earlier OK rounds
                ' that failed the position check.
                textShape.Text = text
                textShape.TextFontHeight = fontHeight
                textShape.TextFontName = fontName
                textShape.TextFontStyle = fontStyle
                textShape.TextColor = fontColor
                textShape.Refresh()
                _sdoActivePage.Draw()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Drag Drop終了
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EndDragDropMode()

        ' Only dragged image shapes whose Tag text contains the image manager's temporary
        ' directory have their Image disposed and cleared. Other dragged shapes are simply dropped
        ' with the collection.
        If _activeDragShapes IsNot Nothing Then
            For Each sp In _activeDragShapes
                Dim image = TryCast(sp, SdoImageShape)
                If image IsNot Nothing AndAlso image.Tag.ToString().Contains(_doc.ImageManager.ImageTempDirectory) Then
                    image.Image.Dispose()
                    image.Image = Nothing
                End If
            Next
        End If
        _activeDragShapes = Nothing

        ' DrawModeCustomShapeUniqueNameをClear
        _sdoActivePage.OperationModeCustomShapeUniqueName = ""
        _sdoActivePage.ActionMode = SdoActionModes.選択

        ' Because the handlers are attached through Handles on _windowClientForDrop, assigning
        ' Nothing also detaches the drag event handlers from that control.
        If _windowClientForDrop IsNot Nothing Then
            _windowClientForDrop.AllowDrop = False
            _windowClientForDrop = Nothing
        End If

    End Sub

    ''' <summary>ガイドシェイプの消去</summary>
    Public Sub ClearGuideShape()

        ' Does nothing when no guide exists. Otherwise the guide is removed from the selection
        ' first and then from the page's shapes.
        If _guideShape IsNot Nothing Then
            If _sdoActivePage.Selection.Contains(_guideShape.Key) Then
                _sdoActivePage.Selection.Remove(_guideShape)
            End If
            _sdoActivePage.Shapes.Remove(_guideShape, True)
            _guideShape = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Drag Drop開始
    ''' </summary>
    ''' <param name="baseObject"></param>
    ''' <remarks></remarks>
    Public Sub StartDragDropMode(baseObject As Object)
        Dim shapes As SdoShapeCollection
        ' Each kind of drag source is converted into a shape collection. A non-empty ready-made
        ' collection also switches the active layer key to 20, and any unlisted object goes to
        ' GetUserShapesAndSetInputModeAndLayer.
        If TypeOf baseObject Is SdoShapeCollection Then
            shapes = CType(baseObject, SdoShapeCollection)
            If shapes.Count > 0 Then
                _sdoActivePage.ActiveLayerKey = 20
            End If
        ElseIf TypeOf baseObject Is InstDiaglam.LegendDatas Then
            shapes = GetLegendShapes(CType(baseObject, InstDiaglam.LegendDatas))
        ElseIf TypeOf baseObject Is Image Then
            shapes = GetImageShapes(CType(baseObject, Image))
        ElseIf TypeOf baseObject Is VALVIRIO.SystemDrawing.Model.TextTempInfo Then
            shapes = GetTextTempShapes(CType(baseObject, VALVIRIO.SystemDrawing.Model.TextTempInfo))
        Else
            shapes = GetUserShapesAndSetInputModeAndLayer(baseObject)
        End If

        ' An empty result leaves the page mode and drop target unchanged.
        If shapes.Count > 0 Then
            If _sdoActivePage.Selection.Count > 0 Then
                _sdoActivePage.Selection.Clear()
                _sdoActivePage.Draw()
            End If
            _activeDragShapes = Nothing
            ' The shapes are imported into a new collection for the same page and kept until the
            ' drop or EndDragDropMode.
            _activeDragShapes = New SdoShapeCollection(shapes.Page)
            _activeDragShapes.Import(shapes)

            ' DrawModeCustomShapeUniqueNameをToolBoxInputに設定
            _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput"

            ' マウス入力モードを設定
            _sdoActivePage.ActionMode = SdoActionModes.貼り付け

            ' Drop対象のコントロール
            _windowClientForDrop = _sdoActivePage.WindowClient

            ' ドロップを許可
            _windowClientForDrop.AllowDrop = True

        End If

    End Sub

    ''' <summary>ガイドシェイプ描画</summary>
    ''' <param name="dragObj">ドラッグされているオブジェクト</param>
    ''' <param name="worldPt">カーソル位置</param>
    ''' <returns>True/False(描画可能な場所)</returns>
    ''' <remarks>
    ''' Control キー押下時は10単位で配置
    ''' </remarks>
    Private Function DrawDropGuide(dragObj As Object, worldPt As SdoPoint) As Boolean

        ' rtn stays False when the point is rejected or the dragged object is not a recognised
        ' kind, and DragOver then sets the effect to None.
        Dim rtn = False

        ' The previous guide is removed on every call, so at most one guide shape exists at a
        ' time.
        Call ClearGuideShape()

        '移動不可'
        If worldPt.X < 0 OrElse worldPt.Y > 200 * _instDiaglam.ActiveInstrumentDiagram.BlockCountY Then
            ' Points with negative X, or with Y beyond 200 times the diagram's vertical block
            ' count, are rejected. For example, with BlockCountY 3, any Y over 600 returns False.
            Return rtn
        End If


        '移動禁止'
        If Not _sdoActivePage.AllowShapeMove Then
            Return rtn
        End If

        ' Ctrlキーチェック
        Dim hasCtrl = ((Control.ModifierKeys And Keys.Control) = Keys.Control)

        ' -----------------------------
        ' 各種パーツのTypeを求める
        ' -----------------------------
        Dim isName As Boolean
        Dim isLines As Boolean
        Dim isSymbol As Boolean
        Dim isLegend As Boolean = False
        Dim isImage As Boolean = False
        Dim isTextTemp As Boolean = False

        ' Name
        If GetObjectType(dragObj) = ObjectTypeKeys.マルチコントローラ Then
            ' Input mode values other than RemoteUnit, Line and LightSensor set no flag, so no
            ' guide is drawn and False is returned.
            isName = True
        ElseIf TypeOf dragObj Is InputModeTypes Then
            Dim kind = CType(dragObj, InputModeTypes)
            If kind = InputModeTypes.RemoteUnit OrElse
               kind = InputModeTypes.Line OrElse kind = InputModeTypes.LightSensor Then
                isLines = True
            End If

        ElseIf TypeOf dragObj Is InstDiaglam.LegendDatas Then
            isLegend = True
        ElseIf TypeOf dragObj Is Image Then
            isImage = True
        ElseIf TypeOf dragObj Is VALVIRIO.SystemDrawing.Model.TextTempInfo Then
            isTextTemp = True
        End If

        If isName Or isLines Or isLegend Or isImage Or isTextTemp Then

            Dim pt As New SdoPoint
            ' With Ctrl held, or for legends, images and text templates, the point snaps to the
            ' nearest 10. For example, (123,457) becomes (120,460).
            If hasCtrl OrElse isLegend OrElse isImage OrElse isTextTemp Then
                ' トリッキー
                pt.X = Math.Round(worldPt.X / 10) * 10
                pt.Y = Math.Round(worldPt.Y / 10) * 10
            Else
                ' Otherwise X snaps to the centre of its 200-unit cell: 450 gives 2*200+100 = 500.
                pt.X = (CLng(worldPt.X) \ 200) * 200 + 100

                '外機はガイドシェイプを非表示とするための対応'
                If worldPt.Y < 0 Then
                    ' Negative Y is mirrored so that it also lands on a cell centre. For example,
                    ' -250 gives -(1*200+100) = -300, whereas plain integer division would give
                    ' -100.
                    pt.Y = (-1 * ((CLng(-1 * worldPt.Y) \ 200) * 200 + 100))
                Else
                    pt.Y = (CLng(worldPt.Y) \ 200) * 200 + 100
                End If

            End If

            rtn = True

            '外気のドロップ処理
            If isName Then
                ' A multi-controller guide uses the "addok2" image. Its width is 100 +
                ' 10*_outdoorUnitZoom, and its height keeps the image's aspect ratio: zoom 2 with
                ' a 40x20 image gives 120 by 60.
                Dim img = _doc.ImageManager.GetImage("addok2")
                _guideShape = _sdoActivePage.Shapes.AddImage(pt, img, 30)
                '画像のアスペクト比処理'

                Dim w As Double = 100 + (10 * _outdoorUnitZoom)
                _guideShape.Width = w
                _guideShape.Height = w * img.Height / img.Width
            ElseIf isLines OrElse isLegend OrElse isTextTemp Then

                ' その他のドロップ処理
                Dim sp = _activeDragShapes.Last
                Dim bef = sp.RectRegion
                Dim p1 As SdoPoint
                Dim p2 As SdoPoint
                If sp.FunctionPoints.Any Then
                    p1 = New SdoPoint(pt.X - (sp.FunctionPoints(0).Location.X - bef.X1), pt.Y - (sp.FunctionPoints(0).Location.Y - bef.Y1))
                    p2 = New SdoPoint(pt.X + (bef.X2 - sp.FunctionPoints(0).Location.X), pt.Y + (bef.Y2 - sp.FunctionPoints(0).Location.Y))
                Else
                    p1 = New SdoPoint(pt.X - bef.Width / 2, pt.Y - bef.Height / 2)
                    p2 = New SdoPoint(pt.X + bef.Width / 2, pt.Y + bef.Height / 2)
                End If

                _guideShape = _sdoActivePage.Shapes.AddRectangle(p1, p2, 20)
                _guideShape.LineColor = Color.FromArgb(&HB5, &HE6, &H1D)
                _guideShape.LinePrintWidth.Items.Clear()
                ' Dividing by the page zoom keeps the outline's screen thickness steady: zoom 2
                ' gives 150.
                _guideShape.LineWidth = CSng(300 / _sdoActivePage.Zoom)
            ElseIf isImage Then
                ' An image guide shows the dragged image itself at the snapped point.
                _guideShape = _sdoActivePage.Shapes.AddImage(pt, DirectCast(dragObj, Image), 100)
            End If
            ' The guide is centred on its pin and locked against resizing and moving.
            _guideShape.PinType = SdoShapePinTypes.CenterMiddle
            _guideShape.SizeLocked = True
            _guideShape.MoveLocked = True
            _guideShape.Refresh()

        End If

        Return rtn

    End Function

    Private Sub _windowClient_DragEnter(sender As Object, e As DragEventArgs) Handles _windowClientForDrop.DragEnter
        ' The Move effect is offered only in toolbox input mode and only for the five payload
        ' types that DragOver understands. Otherwise the effect is left as it was.
        If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            If e.Data.GetDataPresent(GetType(ListViewItem)) OrElse e.Data.GetDataPresent(GetType(TreeNode)) _
                OrElse e.Data.GetDataPresent(GetType(InstDiaglam.LegendDatas)) Then
                e.Effect = DragDropEffects.Move
            End If
            If e.Data.GetDataPresent(GetType(Bitmap)) OrElse e.Data.GetDataPresent(GetType(VALVIRIO.SystemDrawing.Model.TextTempInfo)) Then
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub _windowClient_DragOver(sender As Object, e As DragEventArgs) Handles _windowClientForDrop.DragOver

        If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then

            ' The screen cursor position is converted to client coordinates and then to page world
            ' coordinates.
            Dim worldPt = _sdoActivePage.ScreenDevice.GetWorldPoint(_windowClientForDrop.PointToClient(New Point(e.X, e.Y)))
            Dim obj As Object = Nothing
            ' Payloads are tested in this order. For list and tree items, their Tag is what
            ' DrawDropGuide classifies, matching the object that StartDragDropMode converted.
            If e.Data.GetDataPresent(GetType(ListViewItem)) Then
                ' Toolboxからのドロップ
                obj = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem).Tag
            ElseIf e.Data.GetDataPresent(GetType(TreeNode)) Then
                ' Drawing > reserve layerからのドロップ
                obj = CType(e.Data.GetData(GetType(TreeNode)), TreeNode).Tag
            ElseIf e.Data.GetDataPresent(GetType(InstDiaglam.LegendDatas)) Then
                ' ToolBox.Legend
                obj = CType(e.Data.GetData(GetType(InstDiaglam.LegendDatas)), InstDiaglam.LegendDatas)
            ElseIf e.Data.GetDataPresent(GetType(Bitmap)) Then
                ' ToolBoxのイメージ
                obj = CType(e.Data.GetData(GetType(Bitmap)), Image)
            ElseIf e.Data.GetDataPresent(GetType(VALVIRIO.SystemDrawing.Model.TextTempInfo)) Then
                '形式集
                obj = CType(e.Data.GetData(GetType(VALVIRIO.SystemDrawing.Model.TextTempInfo)), VALVIRIO.SystemDrawing.Model.TextTempInfo)
            End If
            ' An unrecognised payload leaves the effect unchanged and skips the redraw. Otherwise
            ' the guide is rebuilt at every DragOver event.
            If obj IsNot Nothing Then
                If DrawDropGuide(obj, worldPt) Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
                _sdoActivePage.Draw()
            End If
        End If

    End Sub

    Private Sub _windowClient_DragDrop(sender As Object, e As DragEventArgs) Handles _windowClientForDrop.DragDrop

        ' ガイドシェイプ消去
        Call ClearGuideShape()

        ' マウス座標を取得
        Dim worldPt = _sdoActivePage.ScreenDevice.GetWorldPoint(_windowClientForDrop.PointToClient(New Point(e.X, e.Y)))

        ' The drop pastes the held shapes at the raw cursor world point. The snapped point used
        ' for the guide is not passed here.
        Call ActionMouseUpPaste(_sdoActivePage, worldPt, _activeDragShapes)

    End Sub

    ' ********************************************************************************
    ' ■ 図形コピー
    ' ********************************************************************************

    ''' <summary>
    ''' 図形Paste処理
    ''' </summary>
    ''' <param name="page">ページ</param>
    ''' <remarks></remarks>
    Private Sub ActionMouseUpPaste(page As SdoPage, pastePoint As SdoPoint,
                                            activeActionShapes As SdoShapeCollection)

        ' 保持された図形をPasteする
        If activeActionShapes.Count > 0 Then

            ' The wait cursor is shown during the paste, and the original cursor is restored after
            ' the redraw.
            Dim cursor = _windowClientForDrop.Cursor
            _windowClientForDrop.Cursor = Cursors.WaitCursor

            ' 貼り付ける図形のレイヤーなのかを求める
            Dim pasteLayerList As New List(Of SdoLayer)

            ' 貼り付けた図形を集める
            Dim pasteShapeList As New SdoShapeList
            ' The held collection is copied into an SdoShapeList because PasteActionSub takes a
            ' list of source shapes.
            Dim undoShapeList As New SdoShapeList
            For Each sp In activeActionShapes
                undoShapeList.Add(sp)
            Next

            ' UNDO/Redo集合生成
            Dim undoAction = page.UndoBuffers.Create()

            ' 貼り付け処理
            'ページ座標 TO ページ座標
            If PasteActionSub(page, undoShapeList, New SdoPoint(pastePoint.X, pastePoint.Y), undoAction, "New", pasteLayerList, pasteShapeList) IsNot Nothing Then
                ' Undo集合に追加
                page.UndoBuffers.Add(undoAction)

                ' 再度パレットのComment結合をトリガする
                page.OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Paste,
                                                              undoAction,
                                                              pasteShapeList, Nothing))
            End If

            ' 再描画
            page.Draw()

            ' カーソル形状を元に戻す
            _windowClientForDrop.Cursor = cursor

        End If

    End Sub

    ''' <summary>
    ''' Copies the source shapes onto the page, offsets the top-level copies, and passes them
    ''' through SdoPage_ShapeAdding. It then either records Add undo entries or removes everything
    ''' it added. It returns the event arguments, or Nothing when the paste was cancelled, and it
    ''' also appends into the caller's pasteLayerList and pasteShapeList.
    ''' </summary>
    Public Function PasteActionSub(page As SdoPage, sourceShapeList As SdoShapeList, baseOffset As SdoPoint,
                                            undoBuffer As SdoUndoBuffer, argument As Object, pasteLayerList As List(Of SdoLayer),
                                            pasteShapeList As SdoShapeList) As Belnedex.DrawingObjects.SdoCancelShapesEventArgs

        Dim copyLayerList As List(Of SdoLayer) = Nothing

        Dim addedShapeList = page.Shapes.AddShapesCopy(sourceShapeList, Nothing, copyLayerList)

        For Each sp In addedShapeList
            ' 一番上の親シェイプだった場合
            If sp.ParentShapeKey = -1 Then
                ' A group with function points is first reset to Pin (0,0) and shifted so that its
                ' first function point sits at the origin. The base offset then puts that point at
                ' the paste position; for example, a function point at (30,40) is moved by
                ' (-30,-40) and then by (500,300).
                If sp.ShapeType = SdoShapeTypes.グループ AndAlso sp.FunctionPoints.Any Then
                    sp.Pin = New SdoPoint(0, 0)
                    sp.MoveOffset(-sp.FunctionPoints.First.Location.X, -sp.FunctionPoints.First.Location.Y)
                End If

                sp.MoveOffset(baseOffset.X, baseOffset.Y)
                sp.Refresh()
            End If
        Next

        pasteLayerList.AddRange(copyLayerList)
        pasteShapeList.AddRange(addedShapeList)
        ' The event arguments share the caller's layer and shape lists, so the caller sees the
        ' same pasted items.
        Dim args As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Paste, undoBuffer, pasteLayerList, pasteShapeList, argument)

        ' The adding handler may set Cancel. The undo entries below are taken from the lists held
        ' by args.
        Call SdoPage_ShapeAdding(page, args)

        If Not args.Cancel Then
            For Each a In args.LayerList
                undoBuffer.AddLayer(SdoUndoActionTypes.Add, a)
            Next
            For Each sp In args.ShapeList
                undoBuffer.AddShape(SdoUndoActionTypes.Add, sp.Key, False, False)
            Next

        Else
            ' On cancel, every layer and shape that was added is removed by key, and Nothing is
            ' returned so that the caller records no undo.
            For Each lay In pasteLayerList
                page.Layers.Remove(lay.Key)
            Next
            For Each sp In pasteShapeList
                page.Shapes.Remove(sp.Key, True)
            Next

            args = Nothing

        End If

        Return args

    End Function

End Class
