' Handles the ribbon commands that switch the drawing canvas between pipe, control-wire and
' power-wire views, and that run or clear automatic piping and wiring for the active system. Each
' view handler enables or disables ribbon buttons by system kind and editability. It then sets the
' wrapper's input mode, the visibility and enabled state of the active floor's layers, and the
' page's move, copy, paste and delete permissions, which mirror the button states just set. The
' piping and wiring command handlers return early when no system or page is active, ask the user
' to confirm, and change the model. They then clear the page's undo buffers and selection,
' re-evaluate undo and redo, and redraw. The view handlers read _activeSystem and _sdoActivePage
' with no null check, so both must already be set when a view is switched.
Imports Belnedex.DrawingObjects
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility
Imports VALVIRIO.Utility
Imports VALVIRIO.Utility.CommonDataListProvider.CommonList
Imports VALVIRIO.CadEDRW
Imports System.Windows.Forms.DataVisualization.Charting
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Print
Imports VALVIRIO.CatalogReferenceInfo
Imports VALVIRIO.Project
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "define"

#End Region

#Region "Methods"

#Region "Ribbon Event Handlers"

#Region "Pipe View"
    ''' <summary>
    ''' 配管表示ボタン Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PipeViewRibbonButtonClickProc(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only editable systems get their unit list, accessory list and background-image controls
        ' switched back on; for read-only systems these controls keep whatever state the previous
        ' view left them in.
        If _activeSystem.IsEditable Then
            'ユニットリストを使用可能とする
            _unitListView.Enabled = True

            'アクセサリータブを使用可能とする
            _accessoryListView.Enabled = True
            SetAccTabButtonEnabled(True)

            '背景編集可能とする
            _backgroundImageRibbonButton.Enabled = True

            '背景画像のリサイズまたはずらし操作の使用可否変更
            ChangeEnabledOfAdjustBGUI(True)
        End If

        ' Only VRF and FlexAir systems get piping and clipboard commands here. The delete button
        ' is set only in the Else branch, so for these two kinds it keeps its previous state. Undo
        ' and redo are taken from the page history and ANDed again further down.
        If _activeSystem.IsVRF OrElse _activeSystem.isFlexAir Then
            '配管
            _autoTubeRibbonButton.Enabled = True

            '配管解除
            _clearPipeRibbonButton.Enabled = True

            ' 切り取り
            _cutRibbonButton.Enabled = True

            ' コピー
            _copyRibbonButton.Enabled = True

            ' 貼り付け
            _pasteRibbonButton.Enabled = True

            ' やり直し
            _undoRibbonButton.Enabled = _activeSystem.SdoPage.CanUndo()

            ' もう一度実行
            _redoRibbonButton.Enabled = _activeSystem.SdoPage.CanRedo()
        Else
            ' 配管
            _autoTubeRibbonButton.Enabled = False

            ' 配管解除
            _clearPipeRibbonButton.Enabled = False

            ' 削除
            _deleteRibbonButton.Enabled = True

            ' 切り取り
            _cutRibbonButton.Enabled = False

            ' コピー
            _copyRibbonButton.Enabled = False

            ' 貼り付け
            _pasteRibbonButton.Enabled = False

            ' やり直し
            _undoRibbonButton.Enabled = False

            ' もう一度実行
            _redoRibbonButton.Enabled = False
        End If

        ' 自動配線
        _autoWiringRibbonToggleButton.Enabled = False

        ' 配線解除
        _clearWireRibbonButton.Enabled = False

        ' 自動動力配線
        _autoPowerWiringRibbonToggleButton.Enabled = False

        ' 動力配線解除
        _clearPowerWireRibbonButton.Enabled = False

        '読み込みとかデータセットの処理よりも、ビュー切替後処理をシートモデルの描画処理が開始される前にコールする
        '透過処理等
        _sdoWrapper.InputMode = GlobalModule.InputModeTypes.NORMAL
        ' Both mode and sub-mode are reset, so neither keeps a value that the wire view set, such
        ' as the WIRING mode.
        _sdoWrapper.InputSubMode = GlobalModule.InputSubModeTypes.NORMAL

        '配管レイヤーを使用可能とする
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.SdoLayerKey.Pipe)).Enabled = True
        ' Moving shapes is always allowed in pipe view. The copy, paste and delete permissions
        ' that follow copy the button states chosen above, so canvas and ribbon agree. Undo and
        ' redo are then ANDed with the page history, so a button disabled above stays disabled
        ' even when history exists.
        _sdoActivePage.AllowShapeMove = True

        'コピー
        _sdoActivePage.AllowShapeCopy = _copyRibbonButton.Enabled

        '貼り付け
        _sdoActivePage.AllowShapePaste = _pasteRibbonButton.Enabled

        '削除
        _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled

        ' やり直し
        _undoRibbonButton.Enabled = _undoRibbonButton.Enabled AndAlso _activeSystem.SdoPage.CanUndo()

        ' もう一度実行
        _redoRibbonButton.Enabled = _redoRibbonButton.Enabled AndAlso _activeSystem.SdoPage.CanRedo()

        ' 電源線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Wire_Accessory)).Visible = True

        ' ユニット本体
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Unit)).Visible = True

        ' 配線電源
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ElectricTerminal)).Visible = True
        ' 断熱・装飾
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Insulation)).Visible = True

        ' 断熱
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Insulation_Optional)).Visible = True

        ' 断熱の使用可能化は、配管表示が対象
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Insulation_Optional)).Enabled = True

        ' ケーブルモールの配線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ComputerLineWiring)).Visible = False
        ' 信号線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.RemoteSwitchWiring)).Visible = False

        'ワイヤが存在する場合エラーが発生するため先にワイヤのチェックを外す
        ' 配線線表示チェック
        _wireVisCheck.Enabled = False

        '自動配線の動力線が表示だったら非表示にする
        If _activeSystem.Document.PowerWiring Then
            ' 電源線
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.PowerWiring)).Visible = False

            ' 電源線
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.CircuitMCBWiring)).Visible = False
        End If

        '手動配線のシールドを不可視とする。更に使用不可能とする
        SetAllowMoveShapeForHandWiring(_activeSystem, False, 0)

        '描画する
        _sdoActivePage.Draw()
    End Sub
#End Region

#Region "Auto Tubing"
    ''' <summary>
    ''' 自動配管ボタン Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _autoTubeRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _autoTubeRibbonButton.Click
        ' Unlike the view handlers, the command handlers check for a missing system or page before
        ' using them.
        If _activeSystem Is Nothing OrElse _sdoActivePage Is Nothing Then
            ' 系統またはページが無い場合は終了
            Exit Sub
        End If

        '室内機、室外機が存在しない場合処理を中止 (#650)
        Dim msg As String = ""
        ' Outdoor units are checked first, so when both lists are empty only the outdoor-unit
        ' message is shown and the indoor check is skipped.
        If (_activeSystem.OutdoorUnits.Count = 0) Then
            msg = getString("D0001M0014")
        ElseIf (_activeSystem.IndoorUnits.GetIndoorUnits.Count = 0) Then
            msg = getString("D0001M0015")
        End If
        ' An empty msg means both unit checks passed; any non-empty message aborts before the
        ' pattern dialog is opened, and nothing in the model changes.
        If (msg.Length > 0) Then
            System.Windows.Forms.MessageBox.Show(msg _
                                            , "Solvimex Selection Tool" _
                                            , System.Windows.Forms.MessageBoxButtons.OK _
                                            , MessageBoxIcon.Warning)

            Exit Sub
        End If

        '処理過程的に動作的に変わっても良い。（#1490
        msg = getString("D0001M0017") + vbCrLf + getString("D0001M0020")

        'パターン選択させる
        Dim pipingPatternDialog As New PipingPatternSelectDialog
        ' msg is reused from the unit check: it now holds two localized strings joined by a line
        ' break and is shown inside the pattern dialog.
        pipingPatternDialog.Text = "Solvimex Selection Tool"
        pipingPatternDialog.Message = msg
        ' Piping runs only when the dialog returns OK; cancelling leaves existing pipes, undo
        ' history and selection untouched.
        If pipingPatternDialog.ShowDialog() = DialogResult.OK Then
            ' The selected pattern is stored on the system before AutoTubing is called, and
            ' AutoTubing(False) then replaces the system's tubing.
            _activeSystem.PipingPattern = pipingPatternDialog.SelectPattern

            ' 配管を全て削除し、自動配管する
            _activeSystem.AutoTubing(False)

            ' Undo history is discarded after automatic piping, so the result cannot be stepped
            ' back from the ribbon. All refresh flags are set before AfterEditProcedure so that
            ' every display part is recalculated.
            _sdoActivePage.UndoBuffers.Clear()

            '選択を解除
            _sdoActivePage.Selection.Clear()

            'フラグをリセットして
            _sdoWrapper.SetRefreshFlg_All(True)

            ' 部材数、ランディングオプション情報及び配管情報を基に表示情報を切り替える
            _sdoWrapper.AfterEditProcedure(False)

            ' 描画する
            _sdoActivePage.Draw()
        End If
        ' The dialog is disposed on both the OK and cancel paths, after any model update has
        ' finished.
        pipingPatternDialog.Dispose()
    End Sub

#End Region

#Region "Clear Pipe"
    ''' <summary>
    ''' 配管解除ボタン(ClearPipeButton) Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _clearPipeRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearPipeRibbonButton.Click
        ' The confirmation defaults to the second button (No), so only an explicit Yes removes the
        ' pipes.
        If _activeSystem Is Nothing OrElse _sdoActivePage Is Nothing Then
            ' 系統またはページが無い場合は終了
            Exit Sub
        End If
        'データを削除してよいかユーザに問い合わせる
        If MessageBox.Show(getString("D0001M0022") + vbCrLf + getString("D0001M0024"), "Solvimex Selection Tool", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' 配管オブジェクトを全て削除します。
            _activeSystem.ClearTubingObjects(True)
            ' As with automatic piping, removal clears undo history, so it cannot be undone.
            _sdoActivePage.UndoBuffers.Clear()

            '選択を解除
            _sdoActivePage.Selection.Clear()

            'フラグをリセットして
            _sdoWrapper.SetRefreshFlg_All(True)

            ' 部材数、ランディングオプション情報及び表示情報を基に表示情報を切り替える
            _sdoWrapper.SetRefreshFlg_Branch(False)
            ' All refresh flags are set and the branch flag is then reset to False before
            ' AfterEditProcedure. This is the only step that differs from the automatic-piping
            ' sequence.
            _sdoWrapper.AfterEditProcedure(False)

            ' 描画する
            _sdoActivePage.Draw()
        End If
    End Sub
#End Region

#Region "Wire View"

    ''' <summary>
    ''' 配線表示ボタン(WireViewButton) Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _wireViewRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _wireViewRibbonToggleButton.Click
        '配管表示をOFFにする
        _pipeViewRibbonToggleButton.Pressed = False
        ' The three view toggles are exclusive, so the pipe and power-wiring toggles are released
        ' before the wire view is applied.
        _powerWiringViewRibbonToggleButton.Pressed = False

        '配線表示処理を呼び出す。
        WireViewRibbonButtonClickProc(sender, e)

        '入力モードの切り替え
        UpdateInputTypeButton()

        '選択を解除
        _sdoActivePage.UndoBuffers.Clear()
        ' Undo history is cleared on every switch into wire view. Undo and redo are then
        ' re-evaluated from the page, overriding the states WireViewRibbonButtonClickProc left.
        _sdoActivePage.Selection.Clear()

        ' やり直し
        _undoRibbonButton.Enabled = _activeSystem.SdoPage.CanUndo()

        ' もう一度実行
        _redoRibbonButton.Enabled = _activeSystem.SdoPage.CanRedo()

        '描画する
        _sdoActivePage.Draw()
    End Sub


    ''' <summary>
    ''' 配線ボタン Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WireViewRibbonButtonClickProc(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' For editable systems the unit and accessory lists are locked. Delete depends on system
        ' kind: RAC and IMS disable it, LC enables it only in per-floor manual wiring mode, and
        ' other kinds keep the previous delete state.
        If _activeSystem.IsEditable Then
            'ユニットリストを使用不可とする
            _unitListView.Enabled = False

            'アクセサリーリストを使用不可とする
            _accessoryListView.Enabled = False
            SetAccTabButtonEnabled(True)

            '削除　(#1724)
            Select Case (True)
                ' Select Case True takes the first matching case, so a system flagged both RAC or
                ' IMS and LC follows the RAC/IMS branch.
                Case _activeSystem.IsRAC, _activeSystem.IsIMS
                    '削除については、RACは配線も削除する必要がある。　(#222,91,157)
                    '　⇒元に戻す　(#1724)
                    _deleteRibbonButton.Enabled = False

                ' Example: an LC system with SeparateFloorManualWiringFlag True gets delete
                ' enabled; with False it gets delete disabled.
                Case _activeSystem.IsLC
                    'LARGE PACは配線なしのため、削除可　(#91,222)
                    '⇒処理修正　まとめて配線を削除する機能を作成する案では
                    '　メニューの配置の観点から難しいと判断
                    '　本機能は将来対応とする（AutoWiringの実装タイミングで検討しうる）　(#3493)
                    '　LargePAC時は分割配線モードの場合にのみ　手動削除
                    If _activeSystem.SeparateFloorManualWiringFlag Then
                        _deleteRibbonButton.Enabled = True
                    Else
                        _deleteRibbonButton.Enabled = False
                    End If
                Case Else
            End Select
        End If

        '配管全体
        '配管
        _autoTubeRibbonButton.Enabled = False

        '配管解除
        _clearPipeRibbonButton.Enabled = False

        '自動動力配線
        _autoPowerWiringRibbonToggleButton.Enabled = False

        '動力配線解除
        _clearPowerWireRibbonButton.Enabled = False

        'オープンコーデックスでの使用不可処理
        _backgroundImageRibbonButton.Enabled = False

        '背景画像のリサイズまたはずらし操作の使用不可とする
        ChangeEnabledOfAdjustBGUI(False)

        'ビューにより操作可能な部品の設定
        '基本制御通信線専用の配管、配線（本配線処理の直前で実施する）

        Dim isVRV_MultiOrPFemtoSystem As Boolean
        ' System roles are found by comparing the active system with the tubing systems whose text
        ' is Ventilators, Central Controls or ERV. The two flags then drive the clipboard, move
        ' and insulation rules below.
        Dim isCentralSystem As Boolean

        'Ventilators及びCentral Controlは配管があるので操作できる

        isVRV_MultiOrPFemtoSystem = _activeSystem.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Ventilators"))
        isCentralSystem = _activeSystem.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls"))

        ' ERV reuses the ventilator flag, so an ERV system gets exactly the same clipboard, move
        ' and insulation behaviour as Ventilators.
        If _activeSystem.Equals(_activeSystem.Document.TubingSystems.ItemOfText("ERV")) Then
            'ERV
            isVRV_MultiOrPFemtoSystem = True
        End If

        '切り取り
        If Not (isVRV_MultiOrPFemtoSystem) Then
            ' For every system except Ventilators and ERV, clipboard and undo/redo are disabled
            ' and the auto-wire and clear-wire commands enabled. For Ventilators and ERV all six
            ' buttons keep their states from the previous view.
            _cutRibbonButton.Enabled = False
            ' コピー
            _copyRibbonButton.Enabled = False
            ' 貼り付け
            _pasteRibbonButton.Enabled = False
            ' やり直し
            _undoRibbonButton.Enabled = False
            ' もう一度実行
            _redoRibbonButton.Enabled = False
            '使用可能とする
            _autoWiringRibbonToggleButton.Enabled = True
            ' 配線解除
            _clearWireRibbonButton.Enabled = True
        End If

        '読み込みとかデータセットの処理よりも、ビュー切替後処理をシートモデルの描画処理が開始される前にコールする
        '透過処理等
        _sdoWrapper.InputMode = GlobalModule.InputModeTypes.WIRING
        _sdoWrapper.InputSubMode = GlobalModule.InputSubModeTypes.NORMAL
        ' The mode-changed handler is invoked directly with Nothing arguments, so it reacts to the
        ' new WIRING mode at once, before layers and permissions are set.
        _sdoWrapper_ActionModeChanged(Nothing, Nothing)
        '配管レイヤーを使用可能とする
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Pipe)).Enabled = True

        '移動　（室内機、室外機だったら、禁止する）
        _sdoActivePage.AllowShapeMove = If(isVRV_MultiOrPFemtoSystem, True, isCentralSystem)

        'ユニット本体
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Unit)).Visible = False
        '配線電源
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ElectricTerminal)).Visible = False
        '電源線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Wire_Accessory)).Visible = False

        'コピー
        _sdoActivePage.AllowShapeCopy = _copyRibbonButton.Enabled

        '貼り付け
        _sdoActivePage.AllowShapePaste = _pasteRibbonButton.Enabled

        '削除
        _sdoActivePage.AllowShapeDelete = _deleteRibbonButton.Enabled

        ' やり直し
        _undoRibbonButton.Enabled = _undoRibbonButton.Enabled AndAlso _sdoActivePage.CanUndo()

        ' もう一度実行
        _redoRibbonButton.Enabled = _redoRibbonButton.Enabled AndAlso _sdoActivePage.CanRedo()

        '断熱
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Insulation_Optional)).Visible = If(isCentralSystem, True, isVRV_MultiOrPFemtoSystem)
        ' If(isCentralSystem, True, flag) acts as an OR. Insulation is visible and usable for
        ' Central Controls, Ventilators and ERV; the move permission above follows the same rule.
        ' Example: a Central Controls system gives True, and an indoor/outdoor-unit system gives
        ' False.
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.Insulation_Optional)).Enabled = If(isCentralSystem, True, isVRV_MultiOrPFemtoSystem)
        'ケーブルモールの配線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ComputerLineWiring)).Visible = True
        '信号線
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.RemoteSwitchWiring)).Visible = True
        ' Both wiring layers are shown but locked here. ComputerLineWiring is unlocked again at
        ' the end, only for editable systems.
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ComputerLineWiring)).Enabled = False
        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.RemoteSwitchWiring)).Enabled = False

        '配線線表示チェック
        _wireVisCheck.Enabled = (GetSlelectTabType() = MainWindow.MainwindowTabType.TubingSystem)

        '自動配線の動力線を表示する
        If _activeSystem.Document.PowerWiring Then
            ' When the document uses power wiring, the power supply drawing is rebuilt for the
            ' active floor before its layers are shown.
            AutoWiring.DrawPowerSupply(_activeSystem, False, _activeSystem.ActiveFloorKey, False, Nothing)
            ' 電源線
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.PowerWiring)).Visible = True

            ' 電源線
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.CircuitMCBWiring)).Visible = True

            'レイヤーの使用不可も変更
            '動力線レイヤーを使用不可とする
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.PowerWiring)).Enabled = False
            ' Power layers stay locked in this view, so power wires are visible for reference but
            ' cannot be edited; the pipe view hides them again.
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.CircuitMCBWiring)).Enabled = False
        End If

        '手動配線のシールドのみ、使用可能とする
        If _activeSystem.IsEditable Then
            ' For editable systems this final block overrides earlier choices. Moving is allowed
            ' even where the system-kind rule disallowed it, and SetAllowMoveShapeForHandWiring is
            ' called with True, the reverse of the call made in pipe view.
            _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(SdoLayerKey.ComputerLineWiring)).Enabled = True
            _sdoActivePage.AllowShapeMove = True
            Call SetAllowMoveShapeForHandWiring(_activeSystem, True, 0)
        End If

    End Sub

    ''' <summary>
    ''' 自動配線ボタン(AutoWireButton) Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _autoWireRibbonToggleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _autoWiringRibbonToggleButton.Click
        ' Returning here happens before any change to the toggle, so a click with no active system
        ' or page leaves its pressed state as the click set it.
        If _activeSystem Is Nothing OrElse _sdoActivePage Is Nothing Then
            ' 系統またはページが無い場合は終了
            Exit Sub
        End If

        '配線処理は最後に行った方が都合が良い（配管の外壁クリア検知により、配線が迂回する可能性がある） (#110,141)


        ' 室内機、室外機が存在しない場合処理を中止 (#650)
        Dim msg As String = ""

        ' Large PAC systems skip the unit-presence check, so wiring can proceed even when the
        ' system has no outdoor or indoor unit.
        If Not (_activeSystem.isLargePAC) Then
            '#4021 LC で室外機が存在しない場合の考慮(LCは主配管が複数存在することがあるため)
            If (_activeSystem.OutdoorUnits.Count = 0) Then
                msg = getString("D0001M0014")
            ElseIf (_activeSystem.IndoorUnits.GetIndoorUnits.Count = 0) Then
                msg = getString("D0001M0015")
            End If
            If (msg.Length > 0) Then
                ' This warning uses the same resource keys and order as the auto-piping check, so
                ' messages stay consistent between the two commands.
                System.Windows.Forms.MessageBox.Show(msg _
                                               , "Solvimex Selection Tool" _
                                               , System.Windows.Forms.MessageBoxButtons.OK _
                                               , MessageBoxIcon.Warning)

                'ボタン状態を元に戻す (#1840)
                _autoWiringRibbonToggleButton.Pressed = Not (_autoWiringRibbonToggleButton.Pressed)
                ' Inverting Pressed reverses the change the click made, so the toggle looks as it
                ' did before the aborted command.
                Exit Sub
            End If
        End If

        '処理過程的に動作的に変わっても良い。（#1490に記載）
        msg = getString("D0001M0171") + vbCrLf + getString("D0001M0172") + vbCrLf + getString("D0001M0020")

        'ボタン状態を元に戻す
        _autoWiringRibbonToggleButton.Pressed = Not (_autoWiringRibbonToggleButton.Pressed)

        ' Pressed has already been inverted at this point, so the toggle is restored on every path
        ' past the unit check. AndAlso means the confirmation appears only when per-floor manual
        ' wiring is on; declining leaves the wiring untouched.
        If _activeSystem.SeparateFloorManualWiringFlag AndAlso System.Windows.Forms.MessageBox.Show(msg _
                                           , "Solvimex Selection Tool" _
                                           , System.Windows.Forms.MessageBoxButtons.YesNo _
                                           , MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.Yes Then
            'no.142に対応
            Exit Sub
        End If


        ' SPGDSSdoActiveSpreadLocationに以下の処理を行う。(#97)
        ' 該当の営業地点が自動配線を使用している場合は現在設定されている制御線全てを消去する。(#2604 反転)
        If _activeSystem.SeparateFloorManualWiringFlag Then
            ' Large floor structures that have floors clear only the active floor's control
            ' wiring; every other case passes floor key 0. Example: Large with floors uses
            ' ActiveFloorKey, while Large with no floors or any other structure uses 0.
            If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Large _
                AndAlso _activeSystem.Floors.Any Then
                _activeSystem.ClearControlWiringObjects(_activeSystem.ActiveFloorKey, True)
            Else
                _activeSystem.ClearControlWiringObjects(0, True)
            End If
        End If

        ' 自動配線未使用にする (#98)
        '自動配線使用
        If _activeSystem.SeparateFloorManualWiringFlag Then
            ' The command flips the system between two states. With per-floor manual wiring on,
            ' wiring is cleared and False is passed. With it off, True is passed and control-wire
            ' in/out data is rebuilt.
            SetActiveSystemAutomaticWiringButton(False)
        Else
            SetActiveSystemAutomaticWiringButton(True)
            ' 配線IN/OUT情報を作成する(#151, #168, #1157)
            _activeSystem.Connection.RefreshControlWireInOuts()
        End If

        ' 配線描画をリフレッシュする
        _activeSystem.Drawing.RefreshControlWiringDecoration()

        ' ErrorCheck runs after the wiring decoration refresh, so it checks the wiring as just
        ' changed. Undo is then cleared as for piping.
        _activeSystem.ErrorCheck(False)

        ' 配線処理を行った場合はアンドゥ情報をクリア
        _sdoActivePage.UndoBuffers.Clear()

        '選択を解除
        _sdoActivePage.Selection.Clear()

        ' やり直し
        _undoRibbonButton.Enabled = _sdoActivePage.CanUndo()

        ' もう一度実行
        _redoRibbonButton.Enabled = _sdoActivePage.CanRedo()

        '再描画
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' 配線解除ボタン(ClearWireButton) Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _clearWireRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearWireRibbonButton.Click
        ' Unlike automatic wiring, clearing always asks for confirmation, whatever the per-floor
        ' flag is, and defaults to No.
        If _activeSystem Is Nothing OrElse _sdoActivePage Is Nothing Then
            ' 系統またはページが無い場合は終了
            Exit Sub
        End If
        'データを削除してよいかユーザに問い合わせ
        If MessageBox.Show(getString("D0001M0023") + vbCrLf + getString("D0001M0024"), "Solvimex Selection Tool", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' 現在設定されている制御線を全て消去する。
            If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Large _
                AndAlso _activeSystem.Floors.Any Then
                ' The floor choice matches the automatic-wiring handler: the active floor for a
                ' Large structure with floors, otherwise floor key 0.
                _activeSystem.ClearControlWiringObjects(_activeSystem.ActiveFloorKey, True)
            Else
                _activeSystem.ClearControlWiringObjects(0, True)
            End If

            ' 自動配線未使用にする (#97)
            SetActiveSystemAutomaticWiringButton(True)

            ' SetActiveSystemAutomaticWiringButton(True) above receives the same argument the
            ' auto-wire handler passes when per-floor manual wiring is off. ErrorCheck then runs
            ' against the wiring as left by the clear.
            _activeSystem.ErrorCheck(False)

            ' 配線処理を行った場合はアンドゥ情報をクリア
            _sdoActivePage.UndoBuffers.Clear()
            '選択を解除
            _sdoActivePage.Selection.Clear()

            ' やり直し
            _undoRibbonButton.Enabled = _sdoActivePage.CanUndo()

            ' もう一度実行
            _redoRibbonButton.Enabled = _sdoActivePage.CanRedo()

            '再描画
            _sdoActivePage.Draw()
        End If
    End Sub
#End Region

#Region "Power Wiring View"
    ''' <summary>
    ''' 動力配線表示ボタン Clickイベントの処理です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _powerWiringViewRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _powerWiringViewRibbonToggleButton.Click

        '配管表示をOFFにする
        _pipeViewRibbonToggleButton.Pressed = False
        ' The pipe and wire toggles are released, so only the power-wiring view stays pressed.
        _wireViewRibbonToggleButton.Pressed = False

        '配線表示処理を呼び出す。
        PowerWireViewRibbonButtonClickProc(sender, e)

        '配線接続状況更新
        Try
            ' 配線描画をリフレッシュする
            If _activeSystem.SeparateFloorManualPowerWiringFlag Then
                ' Both branches refresh the power-wire in/out data with -1, Nothing and True. Only
                ' per-floor manual power wiring also refreshes the power wiring objects
                ' afterwards.
                _activeSystem.Connection.RefreshPowerWireInOuts(-1, Nothing, True)
                _activeSystem.RefreshPowerWiringObjects()
            Else
                _activeSystem.Connection.RefreshPowerWireInOuts(-1, Nothing, True)
            End If
        Catch ex As Exception
            'メソッド内でMessageBoxがモーダル表示されると描画がリフレッシュされないため　一応続行とする (#3401)
        End Try

        '入力モードの切り替え
        UpdateInputTypeButton()

        '選択を解除
        _sdoActivePage.UndoBuffers.Clear()
        ' An exception from the refresh above is caught and ignored, so this switch still clears
        ' undo and selection, updates undo/redo and redraws.
        _sdoActivePage.Selection.Clear()

        ' やり直し
        _undoRibbonButton.Enabled = _activeSystem.SdoPage.CanUndo()

        ' もう一度実行
        _redoRibbonButton.Enabled = _activeSystem.SdoPage.CanRedo()

        '描画する
        _sdoActivePage.Draw()
    End Sub

#End Region

#End Region

#End Region
End Class
