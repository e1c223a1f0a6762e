' Handles the main window's ribbon and File-menu commands: switching to the power wiring view,
' automatic and manual power wiring, the accessory tab panels, starting a new document, output
' dialogs and settings dialogs. All handlers work on shared window state: the active tubing
' system, its drawing page, the drawing wrapper and the ribbon buttons. Button states are set
' first and page permissions then copy them, so the two always agree. After any bulk wiring change
' the same steps follow in order: error check, clear undo history and selection, recompute
' undo/redo buttons, redraw. The print, Excel and PDF commands first collect the shape order of
' every tubing system and then open the shared dialog.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Menu Event"

    ''' <summary>
    ''' The C1Ribbon View tab procedure for Wiring View.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PowerWireViewRibbonButtonClickProc(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Only an editable system changes the list views, the accessory tab panels and the delete
        ' button; for a read-only system these keep whatever state they had before this view was
        ' entered.
        If Me._activeSystem.IsEditable Then
            '------------------------------------------------------------------------
            ' Active System is Editable
            '------------------------------------------------------------------------

            'Unit List View My Plan＆Accessories Disable
            Me._unitListView.Enabled = False
            ' The unit and accessory lists are locked because this view edits power wiring, not
            ' the unit placement.
            Me._accessoryListView.Enabled = False

            ' Passing True lets each accessory panel follow its own view toggle; see
            ' SetAccTabButtonEnabled for how each flag is derived.
            Me.SetAccTabButtonEnabled(True)

            ' Select Case True runs only the first case whose condition is true. RAC, IMS and
            ' large PAC systems never allow delete here. An LC system allows delete only when
            ' separate-floor manual power wiring is on. Any other system type leaves the delete
            ' button unchanged.
            Select Case True
                Case Me._activeSystem.IsRAC, Me._activeSystem.IsIMS, Me._activeSystem.isLargePAC
                    Me._deleteRibbonButton.Enabled = False
                Case Me._activeSystem.IsLC
                    If Me._activeSystem.SeparateFloorManualPowerWiringFlag Then
                        Me._deleteRibbonButton.Enabled = True
                    Else
                        Me._deleteRibbonButton.Enabled = False
                    End If
            End Select
        End If


        ' Piping, signal wiring and background image actions are turned off for every system in
        ' this view, whether or not it is editable.
        Me._autoTubeRibbonButton.Enabled = False
        Me._clearPipeRibbonButton.Enabled = False

        '自動配線
        Me._autoWiringRibbonToggleButton.Enabled = False
        '配線消去
        Me._clearWireRibbonButton.Enabled = False

        '背景画像
        Me._backgroundImageRibbonButton.Enabled = False
        ' Passing False also disables the background adjustment controls, so the background cannot
        ' be moved while power wiring is edited.
        Me.ChangeEnabledOfAdjustBGUI(False)


        '-----------------------------------------------------------------------------
        ' Shape Select Disable
        '-----------------------------------------------------------------------------

        Dim is_Vent_Ctrl As Boolean = Me._activeSystem.Equals(Me._activeSystem.Document.TubingSystems.ItemOfText("Ventilators"))
        ' isCentralCtrl is kept apart from is_Vent_Ctrl because central controls still get the
        ' clipboard and undo buttons switched off below, yet keep shape moving and layer 108.
        Dim isCentralCtrl As Boolean = Me._activeSystem.Equals(Me._activeSystem.Document.TubingSystems.ItemOfText("Central Controls"))
        ' An ERV system is treated exactly like a ventilator for every decision below.
        If (Me._activeSystem.Equals(Me._activeSystem.Document.TubingSystems.ItemOfText("ERV"))) Then
            is_Vent_Ctrl = True
        End If

        ' For every system other than ventilators and ERV, the clipboard and undo/redo buttons are
        ' forced off. For ventilators and ERV, these buttons keep their current state.
        If Not is_Vent_Ctrl Then
            Me._cutRibbonButton.Enabled = False
            Me._copyRibbonButton.Enabled = False
            Me._pasteRibbonButton.Enabled = False
            '元に戻す
            Me._undoRibbonButton.Enabled = False
            '繰り返す
            Me._redoRibbonButton.Enabled = False

            ' Large PAC systems get neither automatic power wiring nor the clear command. All
            ' other systems in this branch get both.
            If Me._activeSystem.isLargePAC Then
                '自動配管
                Me._autoPowerWiringRibbonToggleButton.Enabled = False
                '配管消去
                Me._clearPowerWireRibbonButton.Enabled = False
            Else
                '自動配管
                Me._autoPowerWiringRibbonToggleButton.Enabled = True
                '配管消去
                Me._clearPowerWireRibbonButton.Enabled = True
            End If
        End If

        ' Forces plain selection mode with no sub-mode. The mode-changed handler is then called
        ' directly with Nothing arguments, so everything that depends on the action mode is
        ' updated as if the wrapper had raised the event.
        Me._sdoWrapper.InputMode = InputModeTypes.Select
        Me._sdoWrapper.InputSubMode = InputSubModeTypes.None
        Me._sdoWrapper_ActionModeChanged(Nothing, Nothing)

        ' Each reserved layer key is turned into the key for the active floor, so every floor has
        ' its own copy of each reserved layer. Only the active floor's layers change here.
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer10)).Enabled = True

        ' Shapes may be moved only in ventilator, ERV or central control systems. For editable
        ' systems this is overridden to True further down.
        Me._sdoActivePage.AllowShapeMove = is_Vent_Ctrl Or isCentralCtrl

        '背景図面
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer01)).Visible = False
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer102)).Visible = False
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer270)).Visible = False

        '配管の消去はできない
        Me._sdoActivePage.AllowShapeCopy = Me._copyRibbonButton.Enabled '配管のコピーを許可
        ' These page permissions copy the button states worked out above. If the button logic
        ' changes, the mouse and keyboard permissions follow it, but only because this comes after
        ' it.
        Me._sdoActivePage.AllowShapePaste = Me._pasteRibbonButton.Enabled '配管の貼付けを許可
        ' Delete on the page follows the delete button, which is set only for editable RAC, IMS,
        ' large PAC or LC systems. For other types it keeps its earlier value.
        Me._sdoActivePage.AllowShapeDelete = Me._deleteRibbonButton.Enabled '配管の削除を許可

        ' Undo and redo stay on only if they were on already and the page has history. For
        ' non-ventilator systems they were forced off above, so they stay off whatever the history
        ' holds.
        Me._undoRibbonButton.Enabled = Me._undoRibbonButton.Enabled AndAlso Me._sdoActivePage.CanUndo()
        Me._redoRibbonButton.Enabled = Me._redoRibbonButton.Enabled AndAlso Me._sdoActivePage.CanRedo()

        ' If(isCentralCtrl, True, is_Vent_Ctrl) works out to isCentralCtrl Or is_Vent_Ctrl. Layer
        ' 108 is both shown and editable only for central control, ventilator or ERV systems.
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer108)).Visible = If(isCentralCtrl, True, is_Vent_Ctrl)
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer108)).Enabled = If(isCentralCtrl, True, is_Vent_Ctrl)

        ' Layers 02 and 03 are hidden and also locked, so their shapes can't be picked while they
        ' are out of sight.
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer02)).Visible = False
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer03)).Visible = False

        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer02)).Enabled = False
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer03)).Enabled = False

        ' 配線の表示、非表示（レイヤー制御）
        Me._wireVisCheck.Enabled = False

        ' The power supply is drawn for the active floor before layers 04 and 05 are shown. Both
        ' Boolean arguments are passed as False.
        AutoWiring.DrawPowerSupply(Me._activeSystem, False, Me._activeSystem.ActiveFloorKey, False)

        'オブジェクトをROにしないで、レイヤ入力可能とする
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer04)).Visible = True
        ' Layers 04 and 05 are shown for every system, but only an editable system also gets layer
        ' 04 enabled for input.
        Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer05)).Visible = True
        If Me._activeSystem.IsEditable Then
            Me._sdoActivePage.Layers.Item(Me._activeSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ReservedLayer04)).Enabled = True
            Me._sdoActivePage.AllowShapeMove = True

            SetAllowMoveShapeForHandWiring(Me._activeSystem, True)
        End If

        '床荷重入力 手配配線の位置決定
        If Me._activeSystem.SeparateFloorManualPowerWiringFlag Then
            ' With separate-floor manual power wiring, the riser wiring is refreshed against layer
            ' 04, the layer made editable just above.
            Me._activeSystem.RefreshRiserWiringHandMode(ReservedLayerKeys.ReservedLayer04)
        End If

    End Sub

    ''' <summary>
    ''' Toggles automatic power wiring for the active system. It needs an active system and page,
    ''' and otherwise does nothing.
    ''' </summary>
    Private Sub _autoPowerWireRibbonToggleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _autoPowerWiringRibbonToggleButton.Click
        If Me._activeSystem Is Nothing Then Return
        If Me._sdoActivePage Is Nothing Then Return

        Dim message As String
        ' A system that is neither VRF nor PAC only gets the toggle forced to pressed, and nothing
        ' else happens.
        If Not Me._activeSystem.IsVRF AndAlso Not Me._activeSystem.isPAC Then
            Me._autoPowerWiringRibbonToggleButton.Pressed = True
            Return
        Else
            message = ""
            ' Missing outdoor units are checked first, then missing indoor units, so at most one
            ' warning is shown. After the warning the toggle is flipped back and nothing changes.
            If Me._activeSystem.OutdoorUnits.Count = 0 Then
                message = Me.getString("D0001M0014")
            ElseIf 0 = Me._activeSystem.IndoorUnits.GetIndoorUnits.Count Then
                message = Me.getString("D0001M0015") '室内機が接続されていません。
            End If
            If 0 < message.Length Then
                MessageBox.Show(message, "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me._autoPowerWiringRibbonToggleButton.Pressed = Not Me._autoPowerWiringRibbonToggleButton.Pressed
                Return
            End If
        End If

        ' The confirmation text is built from three localized strings joined by line breaks.
        message = Me.getString("D0001M0019") & vbNewLine & Me.getString("D0001M0179") & vbNewLine & Me.getString("D0001M0020")
        Me._autoPowerWiringRibbonToggleButton.Pressed = Not Me._autoPowerWiringRibbonToggleButton.Pressed

        ' Confirmation is asked only when separate-floor manual power wiring is on, and No is the
        ' default button. With the flag off, the switch goes ahead without asking.
        If Me._activeSystem.SeparateFloorManualPowerWiringFlag AndAlso _
            MessageBox.Show(message, "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        If Me._activeSystem.SeparateFloorManualPowerWiringFlag Then
            ' A floor-structured system with at least one floor clears only the active floor's
            ' power wiring. Otherwise floor key 0 is passed.
            If Me._activeSystem.FloorStructure = FloorStructureKey.Selected AndAlso Me._activeSystem.Floors.Any Then
                Me._activeSystem.ClearPowerWiringObjects(True, Me._activeSystem.ActiveFloorKey, True)
            Else
                Me._activeSystem.ClearPowerWiringObjects(True, 0, True)
            End If
        End If
        ' With the manual flag on, the button is set to False and the power supply is redrawn for
        ' the active floor. With the flag off, the button is set to True.
        If Me._activeSystem.SeparateFloorManualPowerWiringFlag Then
            Me.SetActiveSystemAutomaticPowerWiringButton(False)
            '自動配管の押し出しflagによって、電配線は自動又は手動になります。
            AutoWiring.DrawPowerSupply(Me._activeSystem, False, Me._activeSystem.ActiveFloorKey, False)
        Else
            '自動配線処理
            Me.SetActiveSystemAutomaticPowerWiringButton(True)
        End If

        ' Power wire in/out connections are refreshed before the error check, so the check sees
        ' the new wiring.
        Me._activeSystem.Connection.RefreshPowerWireInOuts()
        Me._activeSystem.ErrorCheck()

        ' Undo history is dropped after the bulk change, and the undo/redo buttons are then worked
        ' out again from the page.
        Me._sdoActivePage.UndoBuffers.Clear()

        Me._sdoActivePage.Selection.Clear()

        Me._undoRibbonButton.Enabled = Me._sdoActivePage.CanUndo()
        Me._redoRibbonButton.Enabled = Me._sdoActivePage.CanRedo()

        Me._sdoActivePage.Draw()

    End Sub

    ''' <summary>
    ''' Clears power wiring after a Yes/No confirmation whose default is No, so pressing Enter keeps
    ''' the wiring.
    ''' </summary>
    Private Sub _clearPowerWireRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearPowerWireRibbonButton.Click
        If Me._activeSystem Is Nothing Then Return
        If Me._sdoActivePage Is Nothing Then Return

        Dim message As String
        message = Me.getString("D0001M0180") & vbNewLine & Me.getString("D0001M0024")

        If MessageBox.Show(message, "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' The same floor rule as automatic wiring applies: only the active floor when floors
            ' are defined, otherwise floor key 0. The first argument here is False, whereas the
            ' automatic path passes True.
            If Me._activeSystem.FloorStructure = FloorStructureKey.Selected AndAlso Me._activeSystem.Floors.Any Then
                Me._activeSystem.ClearPowerWiringObjects(False, Me._activeSystem.ActiveFloorKey, True)
            Else
                Me._activeSystem.ClearPowerWiringObjects(False, 0, True)
            End If
            ' After clearing, the automatic power wiring button is set to True.
            Me.SetActiveSystemAutomaticPowerWiringButton(True)

            Me._activeSystem.ErrorCheck()

            ' Undo history is cleared after the bulk clear, so the buttons recomputed below
            ' reflect the cleared buffers.
            Me._sdoActivePage.UndoBuffers.Clear()

            Me._sdoActivePage.Selection.Clear()

            Me._undoRibbonButton.Enabled = Me._sdoActivePage.CanUndo()
            Me._redoRibbonButton.Enabled = Me._sdoActivePage.CanRedo()

            Me._sdoActivePage.Draw()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the pipe, wire, power and custom panels of the accessory tab. A status of False
    ''' turns every panel off. Otherwise each panel follows its own view toggle plus system-type
    ''' rules. It reads the active system, so one must be set.
    ''' </summary>
    Private Sub SetAccTabButtonEnabled(ByVal status As Boolean)

        '-----------------------------------------------------------------------------
        ' Acc Tab Pipe Button Enable
        '-----------------------------------------------------------------------------
        Dim pipeButtonFlag As Boolean = Me._pipeViewRibbonToggleButton.Pressed
        Dim wireButtonFlag As Boolean = Me._wireViewRibbonToggleButton.Pressed
        Dim powerWireButtonFlag As Boolean = Me._powerWiringViewRibbonToggleButton.Pressed

        Dim isIMS As Boolean = Me._activeSystem.IsIMS
        ' Large PAC is treated as custom for the custom panel flag.
        Dim isCustom As Boolean = Me._activeSystem.IsCustom OrElse Me._activeSystem.isLargePAC

        'Not Edit TabButtons
        Dim pipeEnableFlag As Boolean = If(status = False, False, pipeButtonFlag)
        Dim customEnableFlag As Boolean = If(status = False, False, isCustom)
        Dim wireEnableFlag As Boolean = If(status = False, False, wireButtonFlag)


        ' Disabled pipe controls swap to the stored images, get the control background and are
        ' unchecked, so no pipe tool stays armed while the panel is off.
        Me._pipngPanel.Enabled = pipeEnableFlag
        Dim pipeBdColor As Color = Color.White
        If (pipeEnableFlag) Then
            Me._pipingNormalCheck.BackgroundImage = Belsara.Properties.Resources.pipe_normals
            Me._pipingSlantCheck.BackgroundImage = Belsara.Properties.Resources.pipe_slants
        Else
            Me._pipingNormalCheck.BackgroundImage = Me._pipeNImg
            Me._pipingSlantCheck.BackgroundImage = Me._pipeSImg
            pipeBdColor = SystemColors.Control
            Me._pipingSlantCheck.Checked = False
            Me._pipingNormalCheck.Checked = False
        End If
        Me._pipingSlantCheck.BackColor = pipeBdColor
        Me._pipingNormalCheck.BackColor = pipeBdColor

        ' Visibility follows the same flag as Enabled, so a disabled pipe panel is also hidden.
        SetCtrlVisible(Me._pipngPanel, pipeEnableFlag)

        'IMS
        Me._callIMSButton.Enabled = pipeEnableFlag
        Me._callIMSButton.BackColor = pipeBdColor


        If wireEnableFlag Then
            Me._wiringPanel.Enabled = True
        Else
            Me._wiringPanel.Enabled = False
        End If
        Dim wireBdColor As Color = Color.White

        If (wireEnableFlag) Then
            Me._wiringEnterCheck.BackgroundImage = Belsara.Properties.Resources.wire_edit
            Me._wireAddNameCheck.BackgroundImage = Belsara.Properties.Resources.wire_name_u1u2
        Else
            Me._wiringEnterCheck.BackgroundImage = Me._wireNImg
            Me._wireAddNameCheck.BackgroundImage = Me._wireSImg
            wireBdColor = SystemColors.Control
            Me._wiringEnterCheck.Checked = False
            Me._wireAddNameCheck.Checked = False
        End If
        Me._wiringEnterCheck.BackColor = wireBdColor
        Me._wireAddNameCheck.BackColor = wireBdColor

        ' For LC, RAC and IMS systems, the wire name check is always disabled with its disabled
        ' image, overriding the block above. Any other system gets it enabled with a white
        ' background.
        If Me._activeSystem.IsLC OrElse Me._activeSystem.IsRAC OrElse Me._activeSystem.IsIMS Then
            'MDBLC
            'RAC
            'IMS
            Me._wireAddNameCheck.Enabled = False
            Me._wireAddNameCheck.BackColor = SystemColors.Control
            Me._wireAddNameCheck.BackgroundImage = Belsara.Properties.Resources.wire_name_u1u2_disable
        Else
            Me._wireAddNameCheck.Enabled = True
            Me._wireAddNameCheck.BackColor = Color.White
            Me._wireAddNameCheck.BackgroundImage = Belsara.Properties.Resources.wire_name_u1u2
        End If
        SetCtrlVisible(Me._wiringPanel, wireEnableFlag)


        ' pWireButtonEnableFlag drives the power panel's Enabled state and visibility.
        ' pWireEnableFlag also needs a VRF or PAC system that is not large PAC, and it drives the
        ' image and SetCtrlEnabled. For example, a large PAC system with the power view pressed
        ' and status True gets a visible panel, but its controls are disabled with the control
        ' color.
        Dim pWireButtonEnableFlag As Boolean = If(status = False, False, powerWireButtonFlag)
        Dim pWireEnableFlag As Boolean = pWireButtonEnableFlag
        If (Me._activeSystem.IsVRF OrElse Me._activeSystem.isPAC) = False Then
            pWireEnableFlag = False
        End If

        'PAC(Large)の場合は選択不可とする
        If Me._activeSystem.isLargePAC Then
            pWireEnableFlag = False
        End If

        If pWireButtonEnableFlag Then
            Me._powerPanel.Enabled = True
        Else
            Me._powerPanel.Enabled = False
        End If
        Dim pWireBdColor As Color = Color.White

        ' The power entry check is cleared whenever the panel is off, so the tool doesn't stay
        ' active.
        If Not pWireButtonEnableFlag Then
            Me._powerEnterCheck.Checked = False
        End If
        SetCtrlVisible(Me._powerPanel, pWireButtonEnableFlag)

        If pWireEnableFlag Then
            Me._powerEnterCheck.BackgroundImage = Belsara.Properties.Resources.power_edit
        Else
            pWireBdColor = SystemColors.Control
            Me._powerEnterCheck.BackgroundImage = Belsara.Properties.Resources.power_edit_disable
        End If

        SetCtrlEnabled(Me._powerPanel, pWireEnableFlag, pWireBdColor)


        ' When status is True, enableCustomFlag is replaced with IsLC or IsRAC, so the custom flag
        ' computed earlier only matters when status is False. It then needs the pipe toggle
        ' pressed. For example, an LC system with the pipe view pressed is enabled in white, and a
        ' VRF system is disabled in the control color.
        Dim visibleCustomFlag As Boolean = If(status = False, False, customEnableFlag)
        Dim enableCustomFlag As Boolean = visibleCustomFlag OrElse False
        If status AndAlso Me._activeSystem IsNot Nothing Then
            enableCustomFlag = Me._activeSystem.IsLC OrElse Me._activeSystem.IsRAC
        End If
        If Not pipeButtonFlag Then
            enableCustomFlag = False
        End If
        Dim customBdColor As Color = Color.White
        If enableCustomFlag Then
            customBdColor = Color.White
        Else
            customBdColor = SystemColors.Control
        End If
        SetCtrlEnabled(Me._customPanel, enableCustomFlag, customBdColor)


    End Sub

    ''' <summary>
    ''' The C1Ribbon Action tab procedure for electrical information.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _currentRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _currentRibbonButton.Click

        ' The electrical information form is shown modally and disposed explicitly, because a form
        ' shown with ShowDialog is not disposed when it closes.
        Dim f As Form = New ElectricalInformation(Me._root)
        f.StartPosition = FormStartPosition.CenterScreen
        f.ShowDialog(Me)
        f.Dispose()

    End Sub

    ''' <summary>
    ''' One handler serves all three new-document buttons. It tears down the current document and
    ''' then opens the chosen start mode.
    ''' </summary>
    Private Sub _newModeStart(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newQuotation.Click, _newDesign.Click, _newDragDrop.Click

        Me.MenuClickPreRoutine()

        ' If close validation fails, the current document stays open and nothing is reset.
        If Me.DocumentCloseValidation() = False Then
            Exit Sub
        End If

        ' Layout of both panels is suspended while the document, page and wrapper are torn down,
        ' then resumed once the start screen is ready.
        Me._mainPanel.SuspendLayout()
        Me._startPanel.SuspendLayout()

        If Me._activeDocument IsNot Nothing Then
            ' The document is closed first and then every reference into it is released: active
            ' system, active page, wrapper pages and the wrapper's active system.
            Me._activeDocument.Close(False, Me)
            Me._activeDocument = Nothing
        End If
        If Me._activeSystem IsNot Nothing Then
            Me._activeSystem = Nothing
        End If
        If Me._sdoActivePage IsNot Nothing Then
            Me._sdoActivePage = Nothing
        End If
        If Me._sdoWrapper IsNot Nothing Then
            If Me._sdoWrapper.Pages IsNot Nothing Then
                Me._sdoWrapper.Pages.Clear()
            End If
            If Me._sdoWrapper.ActiveSystem IsNot Nothing Then
                Me._sdoWrapper.ActiveSystem = Nothing
            End If
        End If
        Me.VisibleMainPanel(False)
        ' The main panel is hidden and the ribbon minimized, so the start screen is shown before a
        ' mode is chosen.
        Me._c1Ribbon.TabPopupWidth = -1
        Me._c1Ribbon.Minimized = True

        Me._mainPanel.ResumeLayout()
        Me._startPanel.ResumeLayout()
        Me._startPanel.Refresh()

        ' The sender must be a ribbon button, because its Name picks the start-mode handler. Those
        ' handlers are called with Nothing arguments.
        Select Case CType(sender, C1.Win.C1Ribbon.RibbonButton).Name
            Case Me._newQuotation.Name
                Me._startQuotationModeLinkLabel_LinkClicked(Nothing, Nothing)
            Case Me._newDesign.Name
                Me._startDesignModeLinkLabel_LinkClicked(Nothing, Nothing)
            Case Me._newDragDrop.Name
                Me._startDragAndDropModeLinkLabel_LinkClicked(Nothing, Nothing)
        End Select
    End Sub

#End Region

#Region "File Menu Event"

    ''' <summary>
    ''' The C1Ribbon File tab procedure for Print.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _printRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _printRibbonButton.Click, _printButton.Click

        ' Returns when the active system has no document. An active system must still exist,
        ' because it is used before this check.
        If Me._activeSystem.Document Is Nothing Then
            Return
        End If

        Dim system As TubingSystem
        ' Each tubing system collects the shape order of its own page before the print dialog
        ' opens. The Excel and PDF handlers below do the same.
        For Each system In Me._activeSystem.Document.TubingSystems
            system.CollectShapeOrder(system.SdoPage.Shapes)
        Next

        Me._root.Dialogs.ShowPrintDialog()
    End Sub

    ''' <summary>
    ''' The C1Ribbon File tab procedure for Excel output.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _excelOutExecute(ByVal sender As Object, ByVal e As System.EventArgs) Handles _excelOutputRibbonButton.Click, _excelOutButton.Click

        ' Same steps as printing: check the document, collect the shape order of every system,
        ' then open the Excel output dialog.
        If Me._activeSystem.Document Is Nothing Then
            Return
        End If

        Dim system As TubingSystem
        For Each system In Me._activeSystem.Document.TubingSystems
            system.CollectShapeOrder(system.SdoPage.Shapes)
        Next

        ' Start return root dialogs
        Me._root.Dialogs.ShowOutputExcelDialog()

    End Sub

    ''' <summary>
    ''' The C1Ribbon File tab procedure for PDF output.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _pdfOutExecute(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pdfOutputRibbonButton.Click, _pdfOutButton.Click
        ' Same steps as printing, ending in the PDF output dialog.
        If Me._activeSystem.Document Is Nothing Then
            Return
        End If

        Dim system As TubingSystem
        For Each system In Me._activeSystem.Document.TubingSystems
            system.CollectShapeOrder(system.SdoPage.Shapes)
        Next

        ' Start return root dialogs
        Me._root.Dialogs.ShowOutputPDFDialog()

    End Sub

    ''' <summary>
    ''' The C1Ribbon File tab procedure for AutoCad Export.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _autoCADExportRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _autoCADExportRibbonButton.Click, _cadOutButton.Click
        ' IMMのイメージを再取得する
        CentralControlImage.RefreshImage(Me._activeDocument)

        ' Create command object
        Dim dialog As AutoCADExport = New AutoCADExport(Me._root)

        ' Start command
        dialog.ShowDialog(Me)
        ' The export dialog was shown modally after the central control image was refreshed, so it
        ' must be disposed here.
        dialog.Dispose()
    End Sub

#End Region

#Region "Global Dialog Handle"
    ''' <summary>
    ''' Backgroundb Image Export function handler.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _backGroundImageExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _backGroundImageExportButton.Click

        ' Export runs only when a document and its background collection both exist. Otherwise the
        ' click does nothing.
        If Me._activeDocument IsNot Nothing AndAlso Me._activeDocument.BackGroundCollection IsNot Nothing Then
            Me._activeDocument.BackGroundCollection.ExportBackGroundImage()
        End If

    End Sub

    ''' <summary>
    ''' The C1Ribbon tool tab procedure for application settings.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _applicationSettingsRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appSettingButton.Click

        ' Both the result and the remote controller update flag are read inside the Using block,
        ' before the dialog is disposed.
        Dim result As DialogResult = DialogResult.None
        Dim isRemoconUpdate As Boolean = False
        Using dlg As Application_Option = New Application_Option(Application_Option.ApplicationActivationProcess.RibbonButton, Root.AppDeclare, Me._root.AppConfig, Me._root.ActiveDocument, Root.LicenseManager)
            result = dlg.ShowDialog(Me)
            isRemoconUpdate = dlg.IsRemoconUpdate
        End Using

        If result = Windows.Forms.DialogResult.OK Then
            '-----------------------------------------------------------------
            ' OK Click
            '-----------------------------------------------------------------

            If Me._activeDocument IsNot Nothing Then
                ' ユニットタブサイズ UIなのでドキュメントカウントなし
                Dim system As TubingSystem
                ' On OK, every tubing system is recalculated and then error-checked, so changed
                ' settings take effect in all systems, not just the active one.
                For Each system In Me._activeDocument.TubingSystems
                    system.Calculation()
                    system.ErrorCheck()
                Next
            End If

            If Me._root.AppConfig.AutoSave = True Then
                ' The setting is in minutes and the timer needs milliseconds. For example, 5
                ' minutes gives 5 * 60 * 1000 = 300000.
                Me._autoSaveTimer.Interval = Me._root.AppConfig.AutoSaveMinutes * 60 * 1000
                Me._autoSaveTimer.Enabled = True
            Else
                Me._autoSaveTimer.Enabled = False
            End If

            If Me._activeSystem IsNot Nothing Then
                ' All refresh flags are set before the after-open procedure runs, and undo and
                ' selection are cleared before redrawing.
                Me._sdoWrapper.SetRefreshFlg_All(True)
                Me._activeSystem.AfterOpenProcedure()
                Me._sdoActivePage.UndoBuffers.Clear()
                Me._sdoActivePage.Selection.Clear()

                Me._sdoWrapper.AfterEditProcedure(False) ' データが壊れる可能性がある
                Me._sdoActivePage.Draw()
            End If

        Else
            ' Remocon更新の反映
            If isRemoconUpdate Then
                ' On Cancel, a remote controller update still refreshes and redraws the active
                ' system, but unlike OK it skips the recalculation and the auto-save timer.
                If Me._activeSystem IsNot Nothing Then
                    Me._sdoWrapper.SetRefreshFlg_All(True)
                    Me._activeSystem.AfterOpenProcedure()
                    Me._sdoActivePage.UndoBuffers.Clear()
                    Me._sdoActivePage.Selection.Clear()

                    Me._sdoWrapper.AfterEditProcedure(False) ' データが壊れる可能性がある

                    Me._sdoActivePage.Draw()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The C1Ribbon tool tab procedure for client data.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _clientDataRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _clientButton.Click
        ' The client data dialog is modal and disposed once it closes.
        Dim userClientData As UserClientData = New UserClientData(Me._root)
        userClientData.ShowDialog(Me)
        userClientData.Dispose()
    End Sub

    Private Sub _unitPricingRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pricingButton.Click

        ' Try/Finally disposes the pricing dialog even if building or showing it throws.
        ' ModeLessOpen is set to False before the dialog is shown.
        Dim _setting As UnitPricing = Nothing
        Try
            _setting = New UnitPricing(Me._root)
            _setting.StartPosition = FormStartPosition.CenterScreen
            Me._root.ModeLessOpen = False
            _setting.ShowDialog(Me)
        Finally
            If _setting IsNot Nothing Then
                _setting.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The C1Ribbon tool tab procedure for project quotation.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _projectQuotationRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _projectQuotationRibbonButton.Click

        ' The project quotation dialog is shown modally and disposed after it closes.
        Dim projectQuotation As ProjectQuotationDialog = New ProjectQuotationDialog(Me._root)
        projectQuotation.ShowDialog(Me)
        projectQuotation.Dispose()

    End Sub
#End Region

End Class
