' Handles the main window's ribbon and on-canvas controls for the active tubing system: keyboard
' scaling and moving of the background image, the first drawing of every editable system sheet,
' the P/S input-mode buttons, the automatic/manual switches for control and power wiring, and the
' outdoor/indoor unit auto-size buttons. Most methods read and write the shared fields
' _activeSystem, _activeDocument, _sdoActivePage and _sdoWrapper, so they expect a document to be
' loaded and a system to be active. Button handlers first change state on the active system. They
' then call UpdateInputTypeButton, OuAutoControl or IuAutoControl so that button colours, images
' and enabled states match the new state.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports Microsoft.VisualBasic
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D



Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "MainWindow Private Method"


#Region "ChangeScalingOfBackGroundImage"
    '2015.08.04 ADD START Background Image Resize by Keyboard
    Private Sub ChangeScalingOfBackGroundImage(ByVal scaleUpDown As scaleUpDownKeys)
        '1being Scalefactor
        Dim scaleDifference As Decimal = 50 * Convert.ToInt32(scaleUpDown)
        ' HasBackGroundImage gives the background object or Nothing. With Nothing, no scaling
        ' happens, but the page is still redrawn at the end.
        Dim BackGroundImage = HasBackGroundImage()

        If BackGroundImage IsNot Nothing Then

            If BackGroundImage.Shape.Width < BackGroundImage.Shape.Height Then
                ' Shrinking stops when the longer side would fall to zero or below. Only that
                ' side is checked, because it changes by the full step.
                If scaleDifference < 0 AndAlso (BackGroundImage.Shape.Height + Convert.ToDouble(scaleDifference)) <= 0 Then
                    'Minimum value
                    Return
                End If

                'Calculate the Ratio of Width&Height
                Dim BgImageRatio = BackGroundImage.Shape.Width / BackGroundImage.Shape.Height

                'Calculate the New Scale 
                Dim newHeight = BackGroundImage.Shape.Height + Convert.ToDouble(scaleDifference)
                ' Only the longer side moves by the full step, and the shorter side moves by the
                ' step times the side ratio, so both scale factors come out equal. Example: width
                ' 100, height 200, step +50 gives ratio 0.5, newHeight 250, newWidth 125, and
                ' scaleX = scaleY = 1.25.
                Dim newWidth = BackGroundImage.Shape.Width + (Convert.ToDouble(scaleDifference) * BgImageRatio)

                'Calcaulate the X&Y scalefactor
                Dim scaleY = newHeight / BackGroundImage.Shape.Height
                Dim scaleX = newWidth / BackGroundImage.Shape.Width

                ' Pin is passed as the scaling origin, and the two factors are relative to the
                ' current size rather than absolute sizes.
                BackGroundImage.Shape.ChangeScale(BackGroundImage.Shape.Pin, scaleX, scaleY)

            Else
                ' This branch covers width greater than or equal to height, so a square image is
                ' scaled here with width as the leading side.
                If scaleDifference < 0 AndAlso (BackGroundImage.Shape.Width + Convert.ToDouble(scaleDifference)) <= 0 Then
                    'Minimum value
                    Return
                End If

                'Calculate the Ratio of Width&Height
                Dim BgImageRatio = BackGroundImage.Shape.Height / BackGroundImage.Shape.Width

                'Calculate the New Scale 
                Dim newHeight = BackGroundImage.Shape.Height + (Convert.ToDouble(scaleDifference) * BgImageRatio)
                ' Mirror of the other branch: width takes the full step and height takes step
                ' times height/width, which keeps the aspect ratio.
                Dim newWidth = BackGroundImage.Shape.Width + Convert.ToDouble(scaleDifference)


                'Calcaulate the X&Y scalefactor
                Dim scaleY = newHeight / BackGroundImage.Shape.Height
                Dim scaleX = newWidth / BackGroundImage.Shape.Width
                BackGroundImage.Shape.ChangeScale(BackGroundImage.Shape.Pin, scaleX, scaleY)
            End If
            ' The shape is refreshed only when an image exists, but the active page is redrawn in
            ' every case.
            BackGroundImage.Shape.Refresh()
        End If
        _sdoActivePage.Draw()
    End Sub
    '2015.08.04 ADD END Background Image Resize by Keyboard
#End Region


#Region "MoveCurrentBackGroundImage"
    'Called MoveCurrentBackGroundImage Method.
    Private Sub MoveCurrentBackGroundImage(ByVal direction As moveDirectionKeys)

        ' A fixed step of 10 in page units per key press, kept as Decimal because it is added to
        ' the stored position fields.
        Dim offset As Decimal = 10

        Dim BackGroundImage = HasBackGroundImage()

        If BackGroundImage IsNot Nothing Then

            'Take the current background image position
            Dim xPos = BackGroundImage.ShapePosition.XPosition
            Dim yPos = BackGroundImage.ShapePosition.YPosition
            ' Up adds to Y and Down subtracts from Y. Any other direction value leaves both
            ' coordinates unchanged, and the image is still refreshed.
            Select Case direction

                Case moveDirectionKeys.Up
                    yPos += offset
                    Exit Select
                Case moveDirectionKeys.Down
                    yPos -= offset
                    Exit Select
                Case moveDirectionKeys.Left
                    xPos -= offset
                    Exit Select
                Case moveDirectionKeys.Right
                    xPos += offset
                    Exit Select
            End Select

            'Set UpperLimit and LowerLimit as Double
            Dim LowerLimit As Double = -99999.9999
            ' A move that would push either coordinate outside ±99999.9999 is dropped completely.
            ' The image keeps its old position but is still refreshed and redrawn.
            Dim UpperLimit As Double = 99999.9999

            'Check the xPos and yPos within the limit
            If Convert.ToDouble(xPos) >= LowerLimit AndAlso Convert.ToDouble(xPos) <= UpperLimit AndAlso Convert.ToDouble(yPos) >= LowerLimit AndAlso Convert.ToDouble(yPos) <= UpperLimit Then

                ' Both the shape's Pin and the stored ShapePosition are updated, so the drawn
                ' position and the recorded position stay the same.
                BackGroundImage.Shape.Pin = New SdoPoint(Convert.ToDouble(xPos), Convert.ToDouble(yPos))
                Dim newPos As BackGroundObject.Position
                newPos.XPosition = xPos
                newPos.YPosition = yPos
                BackGroundImage.ShapePosition = newPos
            End If
            BackGroundImage.Shape.Refresh()
        End If

        _sdoActivePage.Draw()
    End Sub
#End Region


    Private Sub ribon_mouseOver(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _c1Ribbon.MouseMove
        ' Any mouse movement over the ribbon closes the pipe-diameter edit panel and the tubing
        ' edit textbox, so no canvas edit stays open while the ribbon is in use.
        _sdoWrapper.HidePipeDiameterEditPanel(0)
        _sdoWrapper.EditTubingTextBoxUIDispose()
    End Sub


#End Region

#Region "MainWindow Private Function"


#Region "DoNewDocument"
    '新規書類作成
    Private Function DoNewDocument() As Document

        Dim document As Document
        document = CreateDocument()

        ' The new document is registered as the window's document before it is returned to the
        ' caller.
        SetNewDocument(document)

        Return document
    End Function
#End Region

#Region "DoPreparingMainWindow"
    '起動時の各SYSTEMシートの描画
    Private Sub DoPreparingMainWindow()
        ' Only editable systems are prepared. _activeSystem and _sdoActivePage are reassigned on
        ' each pass, so after the loop they point to the last editable system until tab selection
        ' syncs them again.
        For Each system As TubingSystem In _activeDocument.TubingSystems.Where(Function(tsRow As TubingSystem) tsRow.IsEditable)
            _activeSystem = system
            Dim floorCount As Integer

            system.Activate()
            system.OperationMode = OperationModeKeys.LC100
            ' The system is activated and put into LC100 mode before the tabs and pages are
            ' refreshed, so the refresh sees this system's mode.
            RefreshSystemTabAndSdoPages(False)

            _sdoWrapper.ActiveSystem = system

            Me._sdoActivePage = system.SdoPage


            Dim iuCount = system.IndoorUnits.Count

            ' The horizontal block count is the units per row plus two extra blocks.
            system.CanvasBlockCount_X = system.UnitPerLow + 2
            ' Integer division gives the number of rows. Example: 10 indoor units at 4 per row
            ' gives (9 \ 4) + 1 = 3 rows. With no indoor units, (-1) \ 4 truncates to 0, which
            ' still gives 1 row.
            floorCount = (iuCount - 1) \ system.UnitPerLow + 1

            ' A 3-way system uses two block rows per floor plus one, so 3 floors give 7 rows.
            ' Otherwise 3 floors give 4 rows.
            If system.SystemDivision.Is3way = True Then
                system.CanvasBlockCount_Y = floorCount * 2 + 1
            Else
                system.CanvasBlockCount_Y = floorCount + 1
            End If

            ' The vertical shift is measured against 8 rows. Example: 4 rows give -4, and all
            ' shapes are moved by -4 times _tabIndentJapanese.
            Dim moveBlocky = system.CanvasBlockCount_Y - 8

            ' Shapes are shifted and the draw area rebuilt when the row count differs from 8 or
            ' when the columns exceed 8. The vertical scrollbar is then reset to the top.
            If moveBlocky <> 0 OrElse 8 < system.CanvasBlockCount_X Then

                system.SdoPage.Shapes.MoveOffset(0, moveBlocky * _tabIndentJapanese)

                system.RefreshDrawArea(Nothing)
                system.SdoPage.SetWindowVScrollBarScroll(0)

            End If

            ' Connections and tubes are refreshed before the information layer and border are
            ' updated, so those updates are based on the current connections.
            system.Connection.RefreshOutdoorUnitConnectionTubes()
            system.Connection.RefreshConnections()

            ' 情報レイヤを更新
            system.Drawing.RefreshInformationLayer(False, False)
            system.Drawing.UpdateSystemBorder()


            '2015.09.17 ADD START 不定カスタマイズ対応 Widthの自動バランス計算をスルー
            If _activeSystem.IsCustom = True Then
                _sdoWrapper.DrawCombinationCustom()

            End If

            'すでに屋外機が配置されている場合には自動配管を行う
            If _activeSystem.IsCustom = True Then
                If system.OutdoorUnits.Any Then system.AutoTubing(True)
            Else
                system.AutoTubing(True)
            End If
            '2015.09.17 ADD END 不定カスタマイズ対応 Widthの自動バランス計算をスルー

            ' 自動配線を行う
            system.AutoControlWiring()

            ' Undo history and selection are cleared so that the automatic setup edits cannot be
            ' undone as user actions.
            system.SdoPage.UndoBuffers.Clear()
            system.SdoPage.Selection.Clear()
            ' All refresh flags are set before AfterEditProcedure, so that procedure treats
            ' everything as changed.
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(False)

            '表示設定をLC100シートに対して行う

            system.SdoPage.SetZoom(100, New Point(0, 0))
            ' Each sheet starts at 100% zoom, scrolled to the top-left corner.
            system.SdoPage.WindowVScrollBar.Value = system.SdoPage.WindowVScrollBar.Minimum
            system.SdoPage.WindowHScrollBar.Value = system.SdoPage.WindowHScrollBar.Minimum

        Next

        ' The control system is looked up by its tab text and is not in the editable loop above.
        ' This code expects a system with that text to exist.
        Dim policySystem = _activeDocument.TubingSystems.ItemOfText("Central Controls")       '非表示のControlSystemをLC100シートに表示

        policySystem.SdoPage.Draw()
        'Control FIrstTime を　9レイヤーでロード by Coverity
        policySystem.CanvasBlockCount_Y = 9
        ' The control sheet is always laid out with 9 block rows.
        policySystem.RefreshDrawArea(Nothing)
        policySystem.SdoPage.Shapes.RefreshAll()
        '2011.08.24 START ZoomAnArrowButtonコロコロ問題を解決するためにLC200表示する
        Dim resetZoom = policySystem.SdoPage.Zoom
        ' Setting the zoom one step away and then back runs the page through a real zoom change
        ' while leaving the final zoom as it was.
        policySystem.SdoPage.SetZoom(resetZoom + 1, New Point(0, 0))
        policySystem.SdoPage.SetZoom(resetZoom, New Point(0, 0))
        '2011.08.24 END ZoomAnArrowButtonコロコロ問題を解決するためにLC200表示する
        policySystem.SdoPage.Draw()

        '2014.01.10 START BTS-6
        'Oder99のオブジェクトのピンポイント座標を自動調整する(LC200モデル)(LC100モデル)(OU500モデル)(ERVモデル)
        policySystem.SdoPage.AdjustScrollBarPos()

        ' After the scrollbar positions are adjusted, the horizontal scroll is reset to the start.
        policySystem.SdoPage.SetWindowHScrollBarScroll(0)
        '2014.01.10 END BTS-6

        LoadDisplayOption()

        '一番左のシートを表示する
        If Me._systemC1DockingTab.TabPages.Count > 0 Then
            ' The leftmost sheet is selected when any tabs exist.
            Me._systemC1DockingTab.SelectedTab = Me._systemC1DockingTab.TabPages(0)
        End If

        ' The tab-change handler is called directly with no sender, so the window state is synced
        ' with the selected tab even if the selection did not change.
        Me._systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)

        Me.VisibleMainPanel(True)

        If Me._c1Ribbon.Minimized = True Then
            ' The ribbon size toggle is reused to expand a minimized ribbon.
            Me._ribbonSizeChanger_Click(Nothing, Nothing)
        End If

        'メニュー、ホームタブを表示
        '2014.02.12 START BTS-976
        Me._c1Ribbon.SelectedTab = Me._ribbonTab_Home
        '2014.02.12 START BTS-976

    End Sub
#End Region

#Region "他者との通信データのインポートエクスポート(未実装)"

    Public Sub _qLinkageExportClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub _qLinkageImportClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

#End Region

    '2015.04.10 ADD START Priority4 
    Private Sub _wireVisCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wireVisCheck.CheckedChanged
        Dim visible = DirectCast(Me._wireVisCheck, C1.Win.C1Ribbon.RibbonCheckBox).Checked
        ' The checkbox state is stored on the document, so it applies to all systems and not only
        ' to the active one.
        Me._activeSystem.Document.PowerWiring = visible

        Dim systemText As String = Me._activeSystem.Text
        ' Sheets that do not hold power wiring are matched by tab text and skipped.
        Select Case systemText
            Case "Central Controls", "Ventilators", "ERV", "3D View"
                Exit Select
            Case Else
                '電源コントロール配線種類が「電源」の時は、再描画が必要
                If Me._activeSystem.InputMode = InputModeTypes.InputWiring AndAlso _activeSystem.Document.PowerWiring Then
                    ' In wiring input mode with power wiring switched on, the power supply lines
                    ' for the active floor are drawn before the layers are shown.
                    AutoWiring.DrawPowerSupply(Me._activeSystem, False, _activeSystem.ActiveFloorKey, False, Nothing)
                End If

                If _sdoActivePage IsNot Nothing Then
                    ' The power and MCB wiring layers are shown or hidden together. Both are set
                    ' to disabled in either case, so their shapes are visible but cannot be edited
                    ' here.
                    _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.PowerWiring)).Visible = visible
                    _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.CircuitMCBWiring)).Visible = visible

                    _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.PowerWiring)).Enabled = False
                    _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.CircuitMCBWiring)).Enabled = False
                    _sdoActivePage.Draw()
                End If

        End Select

    End Sub
    '2015.04.10 ADD END Priority4 

#Region "Input Type button switch1"
    ' 入力モードに合わせて入力モードボタンの表示と色を切り替える
    Private Sub UpdateInputTypeButton()

        ' Which ribbon view toggle is pressed decides the label and tooltip of the P button. If
        ' none is pressed, only the enabled state is updated below.
        If _pipeViewRibbonToggleButton.Pressed Then
            ' A polyline or right-angle polyline action mode means drawing is under way. The P
            ' button is then highlighted and S is grey. In any other mode S is shown orange as the
            ' current mode.
            If _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.直角ポリライン AndAlso _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.ポリライン Then
                _pmodeBtn.BackColor = Color.Gray
                _smodeBtn.BackColor = Color.Orange
            Else
                _pmodeBtn.BackColor = Color.Aqua
                _smodeBtn.BackColor = Color.Gray
            End If
            ' Piping mode always uses black text, because it has no manual-wiring flag to show.
            _pmodeBtn.Text = "P"
            _pmodeBtn.ForeColor = Color.Black

            _toolTip.SetToolTip(_pmodeBtn, "Piping Mode")

        ElseIf _wireViewRibbonToggleButton.Pressed Then

            If _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.直角ポリライン AndAlso _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.ポリライン Then
                _pmodeBtn.BackColor = Color.Gray
                _smodeBtn.BackColor = Color.Orange
                _pmodeBtn.ForeColor = Color.Black
            Else
                _pmodeBtn.BackColor = Color.GreenYellow
                _smodeBtn.BackColor = Color.Gray

                ' Red text on the W button marks that control wiring on this system is set to
                ' manual.
                If (_activeSystem.SeparateFloorManualWiringFlag) Then
                    _pmodeBtn.ForeColor = Color.Red
                Else
                    _pmodeBtn.ForeColor = Color.Black
                End If

            End If
            _pmodeBtn.Text = "W"
            _toolTip.SetToolTip(_pmodeBtn, "Wiring Mode")
        ElseIf _powerWiringViewRibbonToggleButton.Pressed Then
            If _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.直角ポリライン AndAlso _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.ポリライン Then
                _pmodeBtn.BackColor = Color.Gray
                _smodeBtn.BackColor = Color.Orange
                _pmodeBtn.ForeColor = Color.Black
            Else
                _pmodeBtn.BackColor = Color.GreenYellow
                _smodeBtn.BackColor = Color.Gray

                ' Red text here marks that power wiring is set to manual.
                If (_activeSystem.SeparateFloorManualPowerWiringFlag) Then
                    _pmodeBtn.ForeColor = Color.Red
                Else
                    _pmodeBtn.ForeColor = Color.Black
                End If

            End If
            ' Power wiring mode uses the same "P" label as piping, and only the tooltip tells them
            ' apart.
            _pmodeBtn.Text = "P"
            _toolTip.SetToolTip(_pmodeBtn, "Power Wiring Mode")
        End If

        ' The P button can be used only on editable systems that are not large PAC, whichever view
        ' is active.
        If _activeSystem.IsEditable AndAlso Not _activeSystem.isLargePAC Then
            _pmodeBtn.Enabled = True
        Else
            _pmodeBtn.Enabled = False
        End If
    End Sub
#End Region

#Region "Auto-Manual Wiring"
    '<summary>
    'Auto-Manual Wiring fnc
    '</summary>
    '<param name="manual"></param>
    Public Sub SetActiveSystemAutomaticWiringButton(ByVal manual As Boolean)

        ' The old mode is read before the flag is overwritten below. Only a real change of mode
        ' creates or removes wiring objects.
        Dim beforeAuto As Boolean = Not _activeSystem.SeparateFloorManualWiringFlag

        ' Going from automatic to manual copies control wiring objects from key 0 to the active
        ' floor key. Going from manual to automatic copies them back. Setting the same mode again
        ' leaves the objects as they are.
        If beforeAuto = True AndAlso manual = True Then

            '制御配線を作成する。
            _activeSystem.SetFloorKeyControlWiringObjects(0, _activeSystem.ActiveFloorKey)

            ' The delete button, and shape deletion on the page, follow the wiring mode only while
            ' wiring is being edited on an LC system.
            If _sdoWrapper.InputMode = InputModeTypes.InputWiring AndAlso _activeSystem.IsLC Then
                _deleteRibbonButton.Enabled = True
                _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled
            End If

        ElseIf beforeAuto = False AndAlso manual = False Then

            '制御配線を削除する。
            _activeSystem.SetFloorKeyControlWiringObjects(_activeSystem.ActiveFloorKey, 0)

            If _sdoWrapper.InputMode = InputModeTypes.InputWiring AndAlso _activeSystem.IsLC Then
                _deleteRibbonButton.Enabled = False
                _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled
            End If
        End If

        ' The flag is set before the parameterless overload runs, because that overload reads it
        ' to set the toggle and the button colours.
        _activeSystem.SeparateFloorManualWiringFlag = manual

        ' トグルボタンを操作モードの状態に変更する。
        SetActiveSystemAutomaticWiringButton()
    End Sub
#End Region

#Region "Auto-Manual Wiring"
    '<summary>
    'Auto-Manual Wiring fnc
    '</summary>
    Public Sub SetActiveSystemAutomaticWiringButton()

        ' トグルボタンを操作モードの状態に変更する。
        Me._autoWiringRibbonToggleButton.Pressed = Not Me._activeSystem.SeparateFloorManualWiringFlag

        ' トグルボタンに合わせて入力モードボタンの表示を変更する
        UpdateInputTypeButton()

    End Sub
#End Region

#Region "Input Type button switch2"
    '2015.03.30 ADD START BTS-127
    '表示形式と共通で実装したが、入力項目の選択（特に手動配管入力）がうまくいっていないので以下を修正
    '現状実装した「表示形式、入力項目の選択」は、従来の操作である
    'Belnedex.DrawingObject.dllのSdoPageを変更しないと繋がらない

    Private Sub _systemC1DockingTab_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemC1DockingTab.Move
        ' Moving or resizing the docking tab keeps the input-mode button panel attached to its
        ' top-left corner.
        _pmodeBtn_UpdatePosition()
    End Sub
    Private Sub _systemC1DockingTab_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemC1DockingTab.Resize
        _pmodeBtn_UpdatePosition()
    End Sub
    Private Sub _pmodeBtn_UpdatePosition()
        ' The panel is placed one pixel above and to the left of the docking tab's location.
        Me._tabLayoutPanel.Location = New Point(Me._systemC1DockingTab.Location.X - 1, Me._systemC1DockingTab.Location.Y - 1)
    End Sub

#End Region

#Region "P mode button click"
    Private Sub _pmodeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pmodeBtn.Click

        ' P only acts in selection mode, so pressing it while drawing has no effect.
        If _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択 Then

            If Me._pipeViewRibbonToggleButton.Pressed Then
                '手動配管リボンの選択に従い配管モードを選択する
                _sdoWrapper.StartEditPipeMode(InputModeTypes.InputTubing)
                _pipingNormalCheck.Checked = True
            ElseIf Me._wireViewRibbonToggleButton.Pressed Then
                _sdoWrapper.StartEditPipeMode(InputModeTypes.InputWiring)
                ' Entering wiring input also switches control wiring to manual, which creates the
                ' wiring objects for the active floor.
                _wiringEnterCheck.Checked = True

                SetActiveSystemAutomaticWiringButton(True)

            ElseIf Me._powerWiringViewRibbonToggleButton.Pressed Then
                ' Power wiring input is only started for VRF or PAC systems. For others the click
                ' returns without touching the buttons.
                If Not _activeSystem.IsVRF AndAlso Not _activeSystem.isPAC Then
                    Return
                End If

                _sdoWrapper.StartEditPipeMode(InputModeTypes.InputPowerWiring)
                _powerEnterCheck.Checked = True

                ' Entering power wiring input switches power wiring to manual in the same way.
                SetActiveSystemAutomaticPowerWiringButton(True)

            End If

            ' Button colours are refreshed after the action mode has changed, so they show the new
            ' drawing state.
            UpdateInputTypeButton()

        End If

    End Sub
#End Region

#Region "S Mode button click"
    Private Sub _smodeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _smodeBtn.Click

        ' S only acts while a drawing mode is active. It clears the highlight of the matching
        ' input check and returns the page to selection mode.
        If _sdoWrapper.ActivePage.ActionMode <> SdoActionModes.選択 Then

            If Me._pipeViewRibbonToggleButton.Pressed Then

                'チェックを解除
                _pipingNormalCheck.SuspendLayout()
                _pipingNormalCheck.BackColor = Color.White
                _pipngLabel.ForeColor = Color.Black
                _pipingSlantCheck.BackColor = Color.White
                _slantingpipngLabel.ForeColor = Color.Black
                _pipingNormalCheck.ResumeLayout()
                ' The action mode is reset after the check colours are restored, so the following
                ' UpdateInputTypeButton shows S as current.
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択

            ElseIf Me._wireViewRibbonToggleButton.Pressed Then

                'チェックを解除
                _wiringEnterCheck.SuspendLayout()
                _wiringEnterCheck.BackColor = Color.White
                _wiringLabel.ForeColor = Color.Black
                _wireAddNameCheck.BackColor = Color.White
                _wireAddNameLabel.ForeColor = Color.Black
                _wiringEnterCheck.ResumeLayout()
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択

            ElseIf Me._powerWiringViewRibbonToggleButton.Pressed Then

                'チェックを解除
                _powerEnterCheck.SuspendLayout()
                _powerEnterCheck.BackColor = Color.White
                _powerLabel.ForeColor = Color.Black
                _powerEnterCheck.ResumeLayout()
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択

            End If

            ' Button colours are refreshed only when the mode was actually changed.
            UpdateInputTypeButton()

        End If
    End Sub
#End Region

#Region "SetAllowMoveShapeForHandWiring"
    Private Sub SetAllowMoveShapeForHandWiring(ByVal tubingSystem As TubingSystem, ByVal lock As Boolean, Optional ByVal floorKey As Integer = 0)

        ' Non-editable systems are left unchanged.
        If Not tubingSystem.IsEditable Then
            Return
        End If

        ' Outside control or power wiring input, the lock request is overridden to False, so units
        ' are always unlocked in other modes.
        If (tubingSystem.InputMode <> InputModeTypes.InputWiring AndAlso tubingSystem.InputMode <> InputModeTypes.InputPowerWiring) Then
            lock = False
        End If

        ' Only shapes tagged as outdoor or indoor units are locked or unlocked. All other shapes
        ' keep their move lock.
        For Each shape As SdoShape In tubingSystem.SdoPage.Shapes
            If TypeOf shape.Tag Is OutdoorUnit OrElse TypeOf shape.Tag Is IndoorUnit Then
                shape.MoveLocked = lock
            End If
        Next

    End Sub
#End Region

#Region "CancelWireAddNameMode fnc"
    Public Sub CancelWireAddNameMode()
        ' Checked is only written when the box is currently checked, so an unchecked box is left
        ' untouched.
        If _wireAddNameCheck.Checked Then
            _wireAddNameCheck.Checked = False
        End If
    End Sub
#End Region

#Region "Auto-Manual Power Wiring"
    '<summary>
    'Auto-Manual Power Wiring fnc
    '</summary>
    '<param name="manual"></param>
    Public Sub SetActiveSystemAutomaticPowerWiringButton(ByVal manual As Boolean)

        ' Same pattern as control wiring: the old power wiring mode is read before it is
        ' overwritten, and objects are copied between key 0 and the active floor only when the
        ' mode changes.
        Dim beforeAuto As Boolean = Not _activeSystem.SeparateFloorManualPowerWiringFlag

        If beforeAuto = True AndAlso manual = True Then

            ' 電源配線を作成する。
            _activeSystem.SetFloorKeyPowerWiringObjects(0, _activeSystem.ActiveFloorKey)

            ' The delete button follows the power wiring mode only while power wiring is being
            ' edited on an LC system.
            If _sdoWrapper.InputMode = InputModeTypes.InputPowerWiring AndAlso _activeSystem.IsLC Then
                _deleteRibbonButton.Enabled = True
                _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled
            End If

        ElseIf beforeAuto = False AndAlso manual = False Then

            ' 電源配線を削除する。
            _activeSystem.SetFloorKeyPowerWiringObjects(_activeSystem.ActiveFloorKey, 0)

            If _sdoWrapper.InputMode = InputModeTypes.InputPowerWiring AndAlso _activeSystem.IsLC Then
                _deleteRibbonButton.Enabled = False
                _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled
            End If


        End If

        ' The flag must be set before the overload below reads it.
        _activeSystem.SeparateFloorManualPowerWiringFlag = manual

        ' トグルボタンを操作モードの状態に変更する。
        SetActiveSystemAutomaticPowerWiringButton()
    End Sub
#End Region

#Region "Auto-Manual Power Wiring"

    ''' <summary>
    ''' Shows the automatic power wiring toggle as pressed when power wiring is not manual, then
    ''' syncs the input-mode button colours.
    ''' </summary>
    Public Sub SetActiveSystemAutomaticPowerWiringButton()

        ' トグルボタンを操作モードの状態に変更する。
        Me._autoPowerWiringRibbonToggleButton.Pressed = Not Me._activeSystem.SeparateFloorManualPowerWiringFlag

        ' トグルボタンに合わせて入力モードボタンの表示を変更する
        UpdateInputTypeButton()

    End Sub
#End Region

#Region "OuAutoControl"
    Public Sub OuAutoControl()
        ' The button stays disabled unless all checks pass: the selected tab is not the 3D view,
        ' an active system exists with outdoor units and no free combination, and that system is
        ' VRF or FlexAir.
        Dim OuAutoFlag As Boolean = False
        '3dView の場合処理しない
        If _systemC1DockingTab.SelectedTab Is Nothing = False AndAlso _systemC1DockingTab.SelectedTab.Text = "3D View" Then
        ElseIf _activeSystem IsNot Nothing AndAlso _activeSystem.OutdoorUnits.Any() AndAlso _activeSystem.FreeCombination = False Then
            Dim GysType As Boolean = True

            ' Comparing True with each property works out to IsVRF OrElse isFlexAir.
            If GysType = _activeSystem.IsVRF OrElse GysType = _activeSystem.isFlexAir Then
                OuAutoFlag = True
            End If
        End If

        ' Without a document or image manager the method changes nothing, not even the enabled
        ' state.
        If _activeDocument IsNot Nothing AndAlso _activeDocument.ImageManager IsNot Nothing Then
            If OuAutoFlag Then
                _ouAutoBtn.Enabled = True
                ' When enabled, the image shows whether outdoor auto-size is on or off. When
                ' disabled, the disabled image is used.
                If _activeSystem.OutdoorunitAutoSize = True Then
                    _ouAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("cduauto_on")
                Else
                    _ouAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("cduauto_enable")
                End If
            Else
                _ouAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("cduauto_disable")
                _ouAutoBtn.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region "室外機自動調整"
    Private Sub OuAutoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ouAutoBtn.Click

        If _activeSystem IsNot Nothing Then
            With _activeSystem
                ' Turning auto-size off only clears the flag. Turning it on also marks everything
                ' for refresh and reruns the after-edit procedure, so the unit sizes are
                ' recalculated.
                If .OutdoorunitAutoSize = True Then
                    .OutdoorunitAutoSize = False
                Else
                    .OutdoorunitAutoSize = True
                    '2015.12.08 UPD START 不定確認、自動バランス引き直す
                    Me._sdoWrapper.SetRefreshFlg_All(True)
                    Me._sdoWrapper.AfterEditProcedure(False)
                    '2015.12.08 UPD END 不定確認、自動バランス引き直す
                End If
            End With
        End If
        ' Both the outdoor and indoor buttons are refreshed after an outdoor click, because either
        ' one may depend on the system's new state.
        OuAutoControl()
        IuAutoControl()
    End Sub

#End Region

#Region "IuAutoControl"
    Public Sub IuAutoControl()
        ' Same rules as the outdoor button, but it needs indoor units and does not check free
        ' combination.
        Dim IuAutoFlag As Boolean = False
        '3dView の場合処理しない
        If _systemC1DockingTab.SelectedTab Is Nothing = False AndAlso _systemC1DockingTab.SelectedTab.Text = "3D View" Then
        ElseIf _activeSystem IsNot Nothing AndAlso _activeSystem.IndoorUnits.Any() Then
            Dim GysType As Boolean = True

            If GysType = _activeSystem.IsVRF OrElse GysType = _activeSystem.isFlexAir Then
                IuAutoFlag = True
            End If
        End If

        ' Without a document or image manager the indoor button is left unchanged.
        If _activeDocument IsNot Nothing AndAlso _activeDocument.ImageManager IsNot Nothing Then
            If IuAutoFlag Then
                _iuAutoBtn.Enabled = True
                If _activeSystem.IndoorunitAutoSize = True Then
                    _iuAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("iduauto_on")
                Else
                    _iuAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("iduauto_enable")
                End If
            Else
                _iuAutoBtn.BackgroundImage = _activeDocument.ImageManager.GetImage("iduauto_disable")
                _iuAutoBtn.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region "室内機自動調整"
    Private Sub IuAutoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _iuAutoBtn.Click
        If _activeSystem IsNot Nothing Then
            With _activeSystem
                ' As with outdoor units, only switching indoor auto-size on triggers a full
                ' refresh and after-edit pass.
                If .IndoorunitAutoSize = True Then
                    .IndoorunitAutoSize = False
                Else
                    .IndoorunitAutoSize = True
                    '2015.12.08 UPD START 不定確認、自動バランス引き直す
                    Me._sdoWrapper.SetRefreshFlg_All(True)
                    Me._sdoWrapper.AfterEditProcedure(False)
                    '2015.12.08 UPD END 不定確認、自動バランス引き直す

                End If
            End With
        End If
        ' Only the indoor button is refreshed after an indoor click.
        IuAutoControl()
    End Sub
#End Region

#End Region

#Region "MainWindow Event"

#Region "Installation Diagram event"
    ' セットアップダイアグラムを表示する
    Private Sub _instDiagRbnBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _instDiagRbnBtn.Click
        ' The diagram dialog is shown modally, centred on the screen, and owned by this window.
        Dim id As New InstDiaglam(_root)
        id.StartPosition = FormStartPosition.CenterScreen
        id.ShowDialog(Me)
        ' The dialog is disposed after ShowDialog returns, because a form shown with ShowDialog is
        ' not disposed when it closes.
        id.Dispose()
    End Sub

#End Region

#Region "System Name information Popup table"
    Private Sub _systemInformationC1FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _systemInformationC1FlexGrid.DoubleClick
    End Sub

    Private Sub _unitPropertiesFlexGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _unitPropertiesFlexGrid.Click

    End Sub

#End Region

#Region "isAllVRF"

    Private Function isAllVRF() As Boolean
        ' With no document loaded the result is False.
        If _activeDocument IsNot Nothing Then

            ' True only when every editable system is VRF. If there are no editable systems, it
            ' also returns True.
            If _activeDocument.TubingSystems.Where(Function(ts As TubingSystem) ts.IsEditable AndAlso Not ts.IsVRF).Any Then
                Return False
            End If
            Return True
        End If
        Return False

    End Function
#End Region

#Region "Fsbutton click"
    ''' <summary>
    ''' One handler serves both battery menu items.
    ''' </summary>
    Private Sub _fsbatterymenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fsbatterymenu.Click, _fssvBTMenu.Click

        ' Acts only when exactly one shape is selected. Zero or several selected shapes do
        ' nothing.
        If _sdoActivePage.Selection.Count = 1 Then

            ' The dialog opens only when the fixed indoor unit options contain at least one
            ' battery kit.
            If FixedDatas.IndoorUnit_Options.Where(Function(op) op.IsBatteryKit).Any Then

                ' The selected shape's Tag is passed straight to the dialog, so the dialog decides
                ' what it accepts as a unit.
                Dim f = New BatteryKitDialog(_sdoActivePage.Selection(0).Tag, _root)

                ' Only OK marks the error list for refresh and runs the after-edit procedure.
                ' Cancel leaves the state unchanged, and the dialog is disposed either way.
                If f.ShowDialog(Me) = DialogResult.OK Then
                    _sdoWrapper.SetRefreshFlg_ErrorList(True)
                    _sdoWrapper.AfterEditProcedure(False)
                End If
                f.Dispose()

            End If

        End If

    End Sub
#End Region

#End Region

End Class

