' Handles the instrument-diagram form's editing controls: resizing and moving the background image
' from GetInstBackGroundObject(-1), switching the background-adjust controls between three display
' states, dragging text templates onto the active page, stepping font heights of selected texts
' and legends, and passing undo, redo, copy and paste to _sdoTool. The handlers share
' _sdoActivePage and _sdoTool, and most changes end with _sdoActivePage.Draw() so the page shows
' them. Before a drag, the tool is given _doc and, if it has none, the active page. The
' textTempDropStart flag links the text button's MouseDown to its MouseMove, and _loadaing keeps
' the template combo from reacting to its own reselection.
Option Strict Off

Imports VALVIRIO.SystemDrawing.ClassExtensionMethods
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.Common.Forms
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility


    Partial Public Class InstDiaglam
        Inherits System.Windows.Forms.Form

#Region "Private Fields"











#End Region

#Region "Controls"


#End Region

#Region "Control Method"

#Region "Public Method"

        ''---------------------------------------------------------------------------------
        ''
        ''   機能: XY座標の情報から背景画像の大きさを変更する
        ''
        ''   備考:
        ''   「スケール調整」チェックボックスがチェックされている時に、
        ''   背景のサイズ変更をします。
        ''
        ''
        ''---------------------------------------------------------------------------------
        Private Sub ChangeScalingOfBackGroundImage(ByVal scaleUpDown As scaleUpDownKeys)

            '' スケールアップダウンの値
            Dim scale As Decimal = 50 * CInt(scaleUpDown)

            '' 背景取得
            Dim bgObj As BackGroundObject = GetInstBackGroundObject(-1)

            ' With no background object, nothing is resized, but the page is still redrawn below.
            ' The step is 50 times the enum value, so a member worth -1 gives -50 and one worth 1
            ' gives +50.
            If bgObj IsNot Nothing Then

                '' 背景図面がスケールの下限にきていたら、スケールダウンはしない
                If bgObj.Shape.Width < bgObj.Shape.Height Then
                    ' Only a shrinking step is checked: it is refused when the longer side would
                    ' fall to zero or below. A growing step is never limited.
                    If scale < 0 AndAlso bgObj.Shape.Height + scale <= 0 Then
                        ' Example: with the height at 40, a step of -50 gives -10, so the call
                        ' returns before anything changes and also skips the redraw at the end.
                        Exit Sub
                    End If

                    '' 大きさを計算
                    Dim w2h As Double = bgObj.Shape.Width / bgObj.Shape.Height
                    ' When the image is taller than it is wide, the height takes the full step and
                    ' the width takes the step times width/height, so the aspect ratio is kept.
                    ' Example: 200x400 with +50 gives w2h 0.5, height 450 and width 225.
                    Dim h As Double = bgObj.Shape.Height + scale
                    Dim w As Double = bgObj.Shape.Width + scale * w2h

                    ' Both factors come out equal (450/400 = 225/200 = 1.125 in the example), so
                    ' ChangeScale grows the shape evenly about its current pin.
                    Dim gamy As Double = h / bgObj.Shape.Height
                    Dim gamx As Double = w / bgObj.Shape.Width

                    '' サイズ変更
                    bgObj.Shape.ChangeScale(bgObj.Shape.Pin, gamx, gamy)

                Else
                    ' Equal sides also land in this branch, where the width is the side that is
                    ' checked against zero and that takes the full step.
                    If scale < 0 AndAlso bgObj.Shape.Width + scale <= 0 Then
                        Exit Sub
                    End If

                    '' 大きさを計算
                    Dim h2w As Double = bgObj.Shape.Height / bgObj.Shape.Width
                    ' Mirror of the tall case: width 400 and height 200 with -50 give h2w 0.5,
                    ' width 350 and height 175, and both factors are 0.875.
                    Dim h As Double = bgObj.Shape.Height + scale * h2w
                    Dim w As Double = bgObj.Shape.Width + scale

                    Dim gamy As Double = h / bgObj.Shape.Height
                    Dim gamx As Double = w / bgObj.Shape.Width

                    '' サイズ変更
                    bgObj.Shape.ChangeScale(bgObj.Shape.Pin, gamx, gamy)

                End If


                ' 最初のサイズと差が出てくるため
                ' 0.0001単位の差が出てくるようで、
                ' となると差は99.9998まで出来るため
                ' 比較をすると差が出てきた場合、10回上下移動で0以下となりエラーになるため
                ' 差を再度ドキュメントに保持の値をセットする。

                bgObj.AfterLoadShapePin = bgObj.Shape.Pin
                ' The new pin and size are written back after every step, so the next step starts
                ' from the shape as it is now.
                bgObj.AfterLoadShapeSize = New SdoSize(bgObj.Shape.Width, bgObj.Shape.Height)

                '座標変更　xy
                bgObj.Shape.Refresh()

            End If

            '' 図面の再描画
            Me._sdoActivePage.Draw()

        End Sub

        ''---------------------------------------------------------------------------------
        ''
        ''   機能: XY座標の情報から背景画像の位置を設定する
        ''
        ''   備考:
        ''   指定された方向の座標に移動します。
        ''
        ''
        ''---------------------------------------------------------------------------------
        Private Sub MoveCurrentBackGroundImage(ByVal direction As moveDirectionKeys)

            '' スケールアップダウンの値
            Dim scale As Decimal = 10

            '' 背景図面取得
            Dim bgObj As BackGroundObject = GetInstBackGroundObject(-1)

            ' Each press moves the background pin 10 page units. Up adds to Y and Down subtracts
            ' from it, so page Y grows upward here.
            If bgObj IsNot Nothing Then

                '' 図面座標取得
                Dim posx As Decimal = CDec(bgObj.Shape.Pin.X)
                ' Decimal is used so that repeated 10-unit steps add exactly. The values are
                ' turned back into Double only when the pin is built.
                Dim posy As Decimal = CDec(bgObj.Shape.Pin.Y)

                '' 移動
                Select Case direction
                    ' A direction that matches no case leaves both coordinates unchanged, and the
                    ' same pin is written again.
                    Case moveDirectionKeys.Up
                        posy += scale
                    Case moveDirectionKeys.Down
                        posy -= scale
                    Case moveDirectionKeys.Left
                        posx -= scale
                    Case moveDirectionKeys.Right
                        posx += scale
                End Select

                '' 図面移動
                Dim dmins As Double = -99999.9999
                ' A move is refused as a whole if either coordinate would leave ±99999.9999.
                ' Example: X at 99995 moved Right gives 100005, so the empty Then branch keeps the
                ' old pin.
                Dim dmaxs As Double = 99999.9999
                If (Convert.ToDouble(posx) < dmins _
                            OrElse dmaxs < Convert.ToDouble(posx) _
                            OrElse (Convert.ToDouble(posy) < dmins _
                            OrElse dmaxs < Convert.ToDouble(posy))) Then
                Else
                    '' 座標変更
                    bgObj.Shape.Pin = New SdoPoint(CDbl(posx), CDbl(posy))
                    ' ShapePosition is stored alongside the pin as a Decimal copy of the same
                    ' coordinates, so the two always match after a move.
                    Dim pos As BackGroundObject.Position = New BackGroundObject.Position()
                    pos.XPosition = posx
                    pos.YPosition = posy
                    bgObj.ShapePosition = pos
                End If

                '  最初のサイズと差が出てくるため
                '   0.0001単位の差が出てくるようで、
                '   となると差は99.9998まで出来るため
                '   比較をすると差が出てきた場合、10回上下移動で0以下となりエラーになるため
                '   差を再度ドキュメントに保持の値をセットする。

                bgObj.AfterLoadShapePin = bgObj.Shape.Pin
                ' This runs even when the move was refused, so the stored pin and size are
                ' refreshed in both cases.
                bgObj.AfterLoadShapeSize = New SdoSize(bgObj.Shape.Width, bgObj.Shape.Height)

                ''座標変更　xy
                bgObj.Shape.Refresh()

            End If

            '' 図面の再描画
            Me._sdoActivePage.Draw()

        End Sub

        ''---------------------------------------------------------------------------------
        ''
        ''   機能: 背景画像の表示コントロールを切り替える
        ''
        ''---------------------------------------------------------------------------------
        Private Sub SetDispBGControlUI()

            ' The state is chosen only when the background layer exists on the page. Without it,
            ' the controls keep whatever state they had.
            If Me._sdoActivePage.Layers.Contains(Me._layerKey) Then
                ' Any shape on the background layer counts as a registered image (state 1). An
                ' empty layer gives state 0.
                If Me._sdoActivePage.Shapes.Where(Function(item) item.LayerKey = Me._layerKey).Any = True Then
                    SetDispBGControlUI(1)
                Else
                    SetDispBGControlUI(0)
                End If
            End If

        End Sub

        ''---------------------------------------------------------------------------------
        ''
        ''   機能: 背景画像の表示コントロールを切り替える
        ''
        ''---------------------------------------------------------------------------------
        Private Sub SetDispBGControlUI(ByVal type As Integer)
            ' Asking for state 1 while the adjust checkbox is shown and checked does nothing.
            ' Otherwise, re-registering would uncheck the box and hide the move and size buttons
            ' during an adjustment.
            If type = 1 Then
                If Me._adjustCheck.Checked = True AndAlso Me._adjustCheck.Visible = True Then
                    Exit Sub
                End If
            End If

            ' Values other than 0, 1 and 2 change nothing. The group box width depends on the
            ' state and on whether the UI language is Japanese: 70 or 140 for state 0, 140 or 150
            ' for state 1, and 270 for state 2 in both languages.
            Select Case type
                Case 0 ' 未登録
                    Me._adjustCheck.Visible = False
                    Me._bgSizeupBtn.Visible = False
                    Me._bgSizedownBtn.Visible = False
                    Me._bgPosUpBtn.Visible = False
                    Me._bgPosLeft.Visible = False
                    Me._bgPosRight.Visible = False
                    Me._bgPosDown.Visible = False
                    If (Me._langUty.GetLanguageResource = ResourceUtility.LanguageResources.Japanese) Then
                        Me.GroupBox_BG.Width = 70
                    Else
                        Me.GroupBox_BG.Width = 140
                    End If

                Case 1 ' 登録済
                    Me._adjustCheck.Visible = True
                    ' Entering the registered state always clears the checkbox, so the adjust
                    ' buttons stay hidden until it is checked again.
                    Me._adjustCheck.Checked = False
                    Me._bgSizeupBtn.Visible = False
                    Me._bgSizedownBtn.Visible = False
                    Me._bgPosUpBtn.Visible = False
                    Me._bgPosLeft.Visible = False
                    Me._bgPosRight.Visible = False
                    Me._bgPosDown.Visible = False
                    If (Me._langUty.GetLanguageResource = ResourceUtility.LanguageResources.Japanese) Then
                        Me.GroupBox_BG.Width = 140
                    Else
                        Me.GroupBox_BG.Width = 150
                    End If

                Case 2 ' 調整後

                    Me._adjustCheck.Visible = True
                    Me._bgSizeupBtn.Visible = True
                    Me._bgSizedownBtn.Visible = True
                    Me._bgPosUpBtn.Visible = True
                    Me._bgPosLeft.Visible = True
                    Me._bgPosRight.Visible = True
                    Me._bgPosDown.Visible = True
                    If (Me._langUty.GetLanguageResource = ResourceUtility.LanguageResources.Japanese) Then
                        Me.GroupBox_BG.Width = 270
                    Else
                        Me.GroupBox_BG.Width = 270
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Turns each wheel notch into exactly one UpButton or DownButton step of the NumericUpDown
        ''' sender. The sender must be a NumericUpDown, or the DirectCast below throws.
        ''' </summary>
        Public Sub NumericUD_Mousewheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)

            ' Only HandledMouseEventArgs can be marked as handled, so any other event args pass
            ' through untouched.
            Dim eh As System.Windows.Forms.HandledMouseEventArgs = TryCast(e, System.Windows.Forms.HandledMouseEventArgs)
            If eh IsNot Nothing Then
                Dim Num1 As System.Windows.Forms.NumericUpDown = DirectCast(sender, System.Windows.Forms.NumericUpDown)
                ' Mouse wheel turned forward.
                If eh.Delta > 0 Then
                    Num1.UpButton()
                    ' Mouse wheel turned back.
                ElseIf eh.Delta < 0 Then
                    Num1.DownButton()
                End If
                ' Marking the event handled stops the control's own wheel handling, which can move
                ' several increments per notch. A zero delta is also marked handled, with no step.
                eh.Handled = True
            End If

        End Sub


#End Region

#Region "Control Event Method"

        ''--------------------------------------------------------------------------------
        ''    閉じるボタン
        ''--------------------------------------------------------------------------------
        Private Sub _closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeBtn.Click
            Me.Close()
        End Sub

        ''--------------------------------------------------------------------------------
        ''   テキストイベント
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub _textBtn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _textBtn.MouseDown

            ' 初期化
            Me.textTempDropStart = False

            ' 左ボタンクリック
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Only a left-button press arms a drag. Any other button leaves the flag False, so
                ' MouseMove does nothing.
                Me.textTempDropStart = True
            End If

        End Sub

        ''--------------------------------------------------------------------------------
        ''   テキストイベント
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub _textBtn_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _textBtn.MouseMove

            ' ドロップスタートかつマウスボタン（左）の場合のみ処理を行う
            If Me.textTempDropStart AndAlso e.Button = Windows.Forms.MouseButtons.Left Then

                ''テキストボックスをドラッグ
                Dim textTemp As TextTempInfo = TryCast(Me._textCombo.SelectedItem, TextTempInfo)

                ' With no template selected, the handler returns here, before the flag is cleared
                ' at the end of the method.
                If textTemp Is Nothing Then
                    Return
                End If

                'ツール
                Me._sdoTool.doc = Me._doc
                ' The tool keeps an existing active page and takes this form's page only when it
                ' has none.
                If Me._sdoTool.ActivePage Is Nothing Then
                    Me._sdoTool.ActivePage = Me._sdoActivePage
                End If
                Me._sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal

                'ドラッグドロップ処理
                Me._sdoTool.StartDragDropMode(textTemp)

                ' The drag goes ahead only if, after StartDragDropMode, the page reports the
                ' "ToolBoxInput" operation mode. Otherwise nothing is dragged and nothing is
                ' cleaned up here.
                If Me._sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then

                    ' DoDragDrop blocks until the drop ends, so the guide shape is cleared and the
                    ' page redrawn only after the drop has finished or been cancelled.
                    Me._textBtn.DoDragDrop(textTemp, DragDropEffects.All)

                    Me._sdoTool.EndDragDropMode()
                    Me._sdoTool.ClearGuideShape()

                    Me._sdoActivePage.Draw()

                End If

            End If

            ' ドロップスタートOFF
            Me.textTempDropStart = False

        End Sub

        ''--------------------------------------------------------------------------------
        ''   テキストイベント
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub _textCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _textCombo.SelectedIndexChanged

            ' The guard stops the reselection made at the end of this handler from running it
            ' again.
            If Me._loadaing Then
                Exit Sub
            End If

            ' Only the _editAdd entry, added last to the list, opens the template dialog. Picking
            ' an ordinary template does nothing here.
            If Me._textCombo.SelectedItem.ToString() = Me._editAdd Then

                Dim tempDialog As New TextTemplateDialog(Me._root, Me._textTempList)

                If tempDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    'リストへ反映
                    For Each ti As TextTempInfo In tempDialog.ReturnInfo

                        ' Each returned template is copied into the list at its own Index, so that
                        ' Index must lie within _textTempList.
                        Me._textTempList(ti.Index).Import(ti)

                    Next

                    Me._textCombo.Items.Clear()
                    ' Templates whose Caption is empty are left out. Under VB string comparison a
                    ' Nothing caption also equals "", so those are left out too.
                    Me._textCombo.Items.AddRange((From ti As TextTempInfo In _textTempList Where ti.Caption <> "").ToArray())
                    Me._textCombo.Items.Add(Me._editAdd)
                End If

                ' Index 0 is selected whether or not the dialog was confirmed. If no template has
                ' a caption, index 0 is _editAdd itself, and only the guard keeps the dialog from
                ' reopening.
                Me._loadaing = True
                Me._textCombo.SelectedIndex = 0
                Me._loadaing = False
            End If
        End Sub

        ''--------------------------------------------------------------------------------
        ''   テキストイベント
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub Text_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            ' The sender must be a Label, or the DirectCast throws. Its Tag carries the template,
            ' and a Tag of any other type ends the handler.
            Dim textLabel As Label = DirectCast(sender, Label)

            Dim TextTempItem As TextTempInfo = TryCast(textLabel.Tag, TextTempInfo)

            ' テキストテンプレートNOがない場合、処理を行わない
            If TextTempItem Is Nothing Then
                Exit Sub
            End If

            ' テキストが入力されていない場合、処理を行わない
            If String.IsNullOrEmpty(TextTempItem.Caption) = True Then
                ' Templates with a Nothing or empty caption are not dragged.
                Exit Sub
            End If

            'ツール
            Me._sdoTool.doc = Me._doc
            ' Uses the same tool setup as the text button drag. The drag source here is
            ' _legendBtn, with the template as the payload.
            If Me._sdoTool.ActivePage Is Nothing Then
                Me._sdoTool.ActivePage = Me._sdoActivePage
            End If
            Me._sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal

            'ドラッグドロップ処理
            Me._sdoTool.StartDragDropMode(TextTempItem)

            ' As with the text button, the drag starts and is cleaned up only in the
            ' "ToolBoxInput" mode.
            If Me._sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then

                Me._legendBtn.DoDragDrop(TextTempItem, DragDropEffects.All)

                Me._sdoTool.EndDragDropMode()
                Me._sdoTool.ClearGuideShape()

                Me._sdoActivePage.Draw()

            End If

        End Sub

        ''--------------------------------------------------------------------------------
        ''
        '''' 機能: テキストのサイズDown
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub _zoominButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fontDownBtn.Click

            ' The target document is the Tag of the selected tab. If that Tag is not an
            ' InstrumentDiagram, nothing changes and the page is not redrawn.
            Dim doc As VALVIRIO.SystemDrawing.Model.InstrumentDiagram = _
            TryCast(Me._sdoTab.SelectedTab.Tag, VALVIRIO.SystemDrawing.Model.InstrumentDiagram)

            If doc IsNot Nothing Then
                For Each sp As Belnedex.DrawingObjects.SdoShape In Me._sdoActivePage.Shapes.Selection
                    ' A selected shape of type 91 that is the group of one of the document's
                    ' legends is passed to zoomLegend and skips the text checks. A type-91 shape
                    ' that matches no legend falls through to them.
                    If sp.ShapeType = 91 Then
                        Dim l As VALVIRIO.SystemDrawing.Model.LegendItem = doc.Legends.Find(Function(item) item.GroupShape Is sp)
                        If l IsNot Nothing Then
                            zoomLegend(l, False)
                            Continue For
                        End If
                    End If

                    ' A plain text is resized only if it is on layer 50, 40 or 90, is of shape
                    ' type 51 (cast to SdoTextShape) and is listed in doc.Texts.
                    If sp.LayerKey = 50 OrElse sp.LayerKey = 40 OrElse sp.LayerKey = 90 Then
                        If sp.ShapeType = 51 Then
                            Dim textsp As Belnedex.DrawingObjects.SdoTextShape = DirectCast(sp, Belnedex.DrawingObjects.SdoTextShape)
                            If doc.Texts.Contains(textsp) Then
                                ' Each press lowers the text by 4, clamped at 2. Example: 5 gives
                                ' 5-4 = 1, which is below 2, so the height becomes 2. A text
                                ' already at 2 is skipped without a refresh.
                                If textsp.TextFontHeight <> 2.0F Then
                                    If textsp.TextFontHeight - 4 < 2.0F Then
                                        textsp.TextFontHeight = 2.0F
                                    Else
                                        textsp.TextFontHeight -= 4
                                    End If
                                    textsp.Refresh()
                                End If
                            End If
                        End If
                    End If
                Next
                Me._sdoActivePage.Draw()

            End If

        End Sub

        ''--------------------------------------------------------------------------------
        ''
        '''' 機能: テキストのサイズUP
        '''' <param name="sender"></param>
        '''' <param name="e"></param>
        ''--------------------------------------------------------------------------------
        Private Sub _zoomoutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fontUpBtn.Click

            ' Mirror of the font-down handler, with the same document lookup and the same legend
            ' and text selection rules, but stepping up by 4 with a ceiling of 300.
            Dim doc As VALVIRIO.SystemDrawing.Model.InstrumentDiagram = _
            TryCast(Me._sdoTab.SelectedTab.Tag, VALVIRIO.SystemDrawing.Model.InstrumentDiagram)

            If doc IsNot Nothing Then
                For Each sp As Belnedex.DrawingObjects.SdoShape In Me._sdoActivePage.Shapes.Selection

                    If sp.ShapeType = 91 Then
                        Dim l As VALVIRIO.SystemDrawing.Model.LegendItem = doc.Legends.Find(Function(item) item.GroupShape Is sp)
                        If l IsNot Nothing Then
                            zoomLegend(l, True)
                            Continue For
                        End If
                    End If

                    If sp.LayerKey = 50 OrElse sp.LayerKey = 40 OrElse sp.LayerKey = 90 Then
                        If sp.ShapeType = 51 Then
                            Dim textsp As Belnedex.DrawingObjects.SdoTextShape = DirectCast(sp, Belnedex.DrawingObjects.SdoTextShape)
                            '20190514 バグ修正 チェック処理を追加
                            If doc.Texts.Contains(textsp) Then
                                ' Example: 298 gives 298+4 = 302, which is above 300, so the
                                ' height becomes 300. A text already at 300 is skipped.
                                If textsp.TextFontHeight <> 300.0F Then
                                    If textsp.TextFontHeight + 4 > 300.0F Then
                                        textsp.TextFontHeight = 300.0F
                                    Else
                                        textsp.TextFontHeight += 4
                                    End If
                                    textsp.Refresh()
                                End If
                            End If
                        End If
                    End If
                Next
                Me._sdoActivePage.Draw()

            End If

        End Sub

        ''' <summary>
        ''' Steps a legend's font by 4 units, rescales and re-places its cell texts, then resizes
        ''' its frame and shifts the frame and group to match. Unlike plain texts, a step that would
        ''' cross 2 or 300 is refused outright, not clamped. Example: a legend at 4 stepped down
        ''' would reach 0, so it stays at 4.
        ''' </summary>
        Private Sub zoomLegend(ByVal legend As LegendItem, ByVal isZoomup As Boolean)

            If legend Is Nothing Then
                Exit Sub
            End If

            Dim newShapeCollection As SdoShapeCollection = New SdoShapeCollection(Nothing) ' すでに計算した新しいフォントサイズの文字コレクション

            Dim oldFontHeight As Single = legend.FontHeight
            If isZoomup Then
                If legend.FontHeight + 4 > 300.0F Then
                    Exit Sub
                End If
                legend.FontHeight += 4
            Else
                If legend.FontHeight - 4 < 2.0F Then
                    Exit Sub
                End If
                legend.FontHeight -= 4
            End If

            ' Cell texts are scaled by the ratio of new to old legend height, so texts of
            ' different sizes keep their proportions. Example: 12 to 16 multiplies each by about
            ' 1.333.
            Dim NewFontRate As Single = legend.FontHeight / oldFontHeight
            Dim NewFrameOffset As Double = GetLegendFrameOffset(legend.FontHeight)
            Dim Frame As SdoRectangleShape = Nothing

            ' Only texts whose Tag is a LegendCell are moved. Each is placed from the group's
            ' top-left corner (RectRegion X1 and Y2) inset by the new frame offset, then shifted
            ' right by its column's left edge and down by its row times the row height for the new
            ' font.
            For Each sp As SdoShape In legend.Shapes
                If sp.ShapeType = 51 Then
                    Dim textsp As SdoTextShape = DirectCast(sp, SdoTextShape)
                    If TypeOf textsp.Tag Is LegendCell Then
                        '' テキスト
                        textsp.TextFontHeight *= NewFontRate
                        Dim cell As LegendCell = DirectCast(textsp.Tag, LegendCell)

                        '' 枠のオフセット
                        Dim targetPageX As Double = legend.GroupShape.RectRegion.X1 + NewFrameOffset

                        '' テキスト桁文字位置
                        targetPageX += GetLegendColLeft(cell.Col, legend.FontHeight)

                        '' 枠下端からの距離（Top）
                        Dim targetPageY As Double = legend.GroupShape.RectRegion.Y2 - NewFrameOffset

                        '' 項目の高さ
                        targetPageY -= cell.Row * GetLegendRowHeight(legend.FontHeight)

                        textsp.Pin = New SdoPoint(targetPageX, targetPageY)
                        textsp.Refresh()
                        newShapeCollection.Add(textsp)
                    End If
                ElseIf sp.ShapeType = 11 Then
                    ' If several shapes of type 11 are present, the last one found is used as the
                    ' frame.
                    Frame = DirectCast(sp, SdoRectangleShape)
                End If
            Next

            ' With no repositioned cell text or no frame, the texts keep their new size and place,
            ' but the frame is not resized.
            If newShapeCollection.Any AndAlso Frame IsNot Nothing Then
                Dim targetFrame As SdoRectangleShape = _sdoTool.addLegendRactAngleShape(newShapeCollection, NewFrameOffset)
                ' The frame size is taken from the rectangle that _sdoTool builds around the
                ' repositioned texts. Half the size change is used as the offset. Example: 100x50
                ' becoming 120x60 gives dw 10 and dh 5, so the frame moves (+10, -5) and the group
                ' moves (-10, +5).
                Dim dw As Double = (targetFrame.Width - Frame.Width) / 2
                Dim dh As Double = (targetFrame.Height - Frame.Height) / 2
                Frame.Height = targetFrame.Height
                Frame.Width = targetFrame.Width
                Frame.MoveOffset(dw, -dh)
                Frame.Refresh()

                legend.GroupShape.MoveOffset(-dw, dh)
                legend.GroupShape.Refresh()
            End If

            Me._sdoActivePage.Draw()

        End Sub

#End Region

#Region "Undo/RedoButton Event"

        ''--------------------------------------------------------------------------------
        ''   オプション選択
        ''--------------------------------------------------------------------------------
        Private Sub _optionBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optionBtn.Click
            Dim newScs As New SdoShapeCollection(Nothing)
            Dim regions As SdoShapeList = New SdoShapeList()
            Dim sp11 As SdoCircleShape = Me._sdoActivePage.Shapes.AddCircle(New SdoPoint(100, 500), 25, 50)
            sp11.LineColor = System.Drawing.Color.Red
            regions.Add(sp11)


            Dim sp14 As SdoGroupShape = Me._sdoActivePage.Shapes.AddGroup(regions, 50)
            sp14.Refresh()


            Me._sdoActivePage.Draw()

        End Sub

        ''' <summary>
        ''' Undo, redo, copy and paste do no work of their own here. Each one is handed to _sdoTool.
        ''' </summary>
        Private Sub _undoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _undoButton.Click
            Me._sdoTool.UndoRedoManager.DoUndo()
        End Sub

        Private Sub _redoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _redoButton.Click
            Me._sdoTool.UndoRedoManager.DoRedo()
        End Sub

        ''--------------------------------------------------------------------------------
        ''   クリップボードコピー.
        ''--------------------------------------------------------------------------------
        Private Sub _clipBCopyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clipBCopyBtn.Click
            Me._sdoTool.DoCopyShapes()
        End Sub

        ''--------------------------------------------------------------------------------
        ''   クリップボード貼り付け.
        ''--------------------------------------------------------------------------------
        Private Sub _clipBPasteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clipBPasteBtn.Click
            Me._sdoTool.DoPasteShapes()
        End Sub

#End Region

#End Region

#Region "Sub Class"

        ''---------------------------------------------------------------------------------
        ''
        ''     機能：図面画像の初期化情報設定用クラス             
        ''
        ''---------------------------------------------------------------------------------
        Private Class InitializeImageData

            ''' <summary>
            ''' The parameterless constructor only clears IsUse, leaving Pin at (0,0) and Scale at
            ''' 0. The three-argument constructor sets IsUse True along with the values.
            ''' </summary>
            Public IsUse As Boolean
            Public Pin As System.Drawing.Point
            Public Scale As Integer

            Public Sub New()
                Me.IsUse = False
            End Sub

            Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal scaleValue As Integer)
                IsUse = True
                Pin = New System.Drawing.Point(x, y)
                Scale = scaleValue
            End Sub

        End Class

        ''' <summary>
        ''' Computes the size at which an image fills the page's paper world area while keeping its
        ''' aspect ratio, plus a scale step of one tenth of the longer displayed side.
        ''' </summary>
        Private Class ImageScaleAdjustParam

            Public Property WorkAreaSize As SdoSize = New SdoSize()
            Public Property ImageAspectRatio As Double = 1.0
            Public Property ImageSize As SdoSize = New SdoSize()

            Public Property DispSize As SdoSize = New SdoSize()
            Public Property ImageAspectDivWidth As Double = 1.0
            Public Property ImageAspectDivHeight As Double = 1.0
            Public Property DispScale As Integer = 1

            Public Sub New(ByVal page As SdoPage, ByVal imageWidth As Double, _
                           ByVal imageHeight As Double)

                Me.WorkAreaSize = New SdoSize(page.PaperWorldSize.Width, _
                                              page.PaperWorldSize.Height)
                Me.ImageAspectRatio = imageWidth / imageHeight
                Me.ImageSize = New SdoSize(imageWidth, imageHeight)

                ' A wide image takes the full paper height. Example: paper 2970x2100 and image
                ' 800x400 give ratio 2, DispSize 4200x2100, DispScale 420 and ImageAspectDivHeight
                ' 0.5.
                If (Me.ImageAspectRatio > 1.0) Then
                    Me.DispSize = New SdoSize(Me.WorkAreaSize.Height * Me.ImageAspectRatio, _
                                              Me.WorkAreaSize.Height)
                    ' CInt rounds half to even, so a tenth of 4205 (420.5) becomes 420.
                    Me.DispScale = CInt(Me.DispSize.Width / 10.0)
                    Me.ImageAspectDivWidth = 1.0
                    Me.ImageAspectDivHeight = imageHeight / imageWidth

                Else
                    ' A square or tall image takes the full paper width. Example: paper width 2100
                    ' and image 300x600 give ratio 0.5, DispSize 2100x4200 and DispScale 420.
                    Me.DispSize = New SdoSize(Me.WorkAreaSize.Width, _
                                              Me.WorkAreaSize.Width / Me.ImageAspectRatio)
                    Me.DispScale = CInt(Me.DispSize.Height / 10.0)
                    Me.ImageAspectDivWidth = imageWidth / imageHeight
                    Me.ImageAspectDivHeight = 1.0

                End If

            End Sub

            Public ReadOnly Property IsAspectLongWidth(Optional containSquare As Boolean = False) As Boolean
                Get
                    ' With containSquare, a ratio of exactly 1 also counts as long on this side.
                    ' Without it, a square image is neither long-width nor long-height.
                    If containSquare Then
                        Return (Me.ImageAspectRatio >= 1.0)
                    Else
                        Return (Me.ImageAspectRatio > 1.0)
                    End If
                End Get
            End Property

            Public ReadOnly Property IsAspectLongHeight(Optional containSquare As Boolean = False) As Boolean
                Get
                    If containSquare Then
                        Return (Me.ImageAspectRatio <= 1.0)
                    Else
                        Return (Me.ImageAspectRatio < 1.0)
                    End If
                End Get
            End Property

            Public ReadOnly Property IsAspectSquareh() As Boolean
                Get
                    ' Exact Double equality, so only an image whose width equals its height counts
                    ' as square.
                    Return (Me.ImageAspectRatio = 1.0)
                End Get
            End Property
        End Class

        ''' <summary>列の幅，行の高さ構造体</summary>
        Public Structure LegendDatas
            ''' <summary>
            ''' FontHeight, FrameOffset and RowHeight are not set by the constructor and start at 0.
            ''' A LegendDatas created without the constructor also has all its arrays as Nothing.
            ''' </summary>
            Public FontHeight As Single
            Public FrameOffset As Double
            Public RowHeight As Double

            Public ColLeft() As Double
            Public Title() As LegendTextInfo
            Public Details(,) As LegendTextInfo
            Public Footers() As LegendTextInfo

            ''' <summary>初期化</summary>
            ''' <param name="maxColIndex"></param>
            ''' <param name="maxRowIndex"></param>
            ''' <param name="maxFooterIndex"></param>
            Public Sub New(ByVal maxColIndex As Integer, ByVal maxRowIndex As Integer, _
                              Optional ByVal maxFooterIndex As Integer = -1)

                ' VB array bounds are upper indexes, so maxColIndex 3 gives 4 column entries.
                ' Details is indexed column first, then row.
                Me.ColLeft = New Double(maxColIndex) {}
                Me.Title = New LegendTextInfo(maxColIndex) {}
                Me.Details = New LegendTextInfo(maxColIndex, maxRowIndex) {}
                ' With the default -1, Footers stays Nothing, so code reading it must check for
                ' Nothing first.
                If maxFooterIndex >= 0 Then
                    Me.Footers = New LegendTextInfo(maxFooterIndex) {}
                Else
                    Me.Footers = Nothing
                End If
            End Sub

        End Structure

#End Region

    End Class

