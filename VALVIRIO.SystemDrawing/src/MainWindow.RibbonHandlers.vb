' Handles the main window's ribbon button clicks and its system tab events. Most ribbon handlers
' build a modal dialog from the shared root object, show it owned by this window and then dispose
' it. A few handlers then rebuild the active system's drawing, undo buffer and selection. Tab
' switching runs in two steps: a SelectedIndexChanging veto blocks certain pages, and a
' SelectedIndexChanged handler swaps the active tubing system and its drawing page, reorders
' systems after a tab drag, and refreshes the ribbon, grids and information panel. The two fields
' let a central-control or isometric tab force the information panel to auto-hide and restore the
' user's setting afterwards.
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.Win

    Partial Public Class MainWindow
        Inherits MultiLanguageUtility.BaseMainWindow

#Region " Fields "

        ''' <summary>
        ''' The information panel's AutoHiding value saved before a central-control or isometric tab
        ''' forces it to True; it is written back when another kind of tab is selected.
        ''' </summary>
        Private _systemInformationC1DockingTabAutoHiding As Boolean
        ''' <summary>
        ''' True while the information panel's AutoHiding is being forced by the selected tab, so
        ''' the saved value is not overwritten by the forced one.
        ''' </summary>
        Private _AutoHidingChangeFlag As Boolean



#End Region

#Region " Ribbon Control Event Handlers "

        ''' <summary>
        ''' Does nothing at all for the "Central Controls", "Ventilators" and "ERV" systems; other
        ''' systems need at least one outdoor unit, or only a warning is shown.
        ''' </summary>
        Private Sub _spcRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _spcRibbonButton.Click
            If _activeSystem.Text <> "Central Controls" AndAlso _activeSystem.Text <> "Ventilators" AndAlso _activeSystem.Text <> "ERV" Then
                If _activeSystem.OutdoorUnits.Count = 0 Then
                    MessageBox.Show(Me.getString("D0001M0014"), _
                                    "Solvimex Selection Tool", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Dim dlg As New MainSPC_2(_root)
                ' The dialog may refuse to open, in which case it is never shown, but it is still
                ' disposed below.
                If dlg.CanOpen Then
                    dlg.ShowDialog(Me)
                End If
                dlg.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' The system border is removed before the background dialog opens and is rebuilt
        ''' afterwards, so the border is recomputed against whatever background the dialog left
        ''' behind.
        ''' </summary>
        Private Sub BackgroundImageRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _backgroundImageRibbonButton.Click
            '白い枠の表示。MOD CR-742,CR-743
            _activeSystem.Drawing.RemoveSystemBorderReportArea()
            Dim dlg As New BackGroundDialog(_root, _sdoActivePage, _showGridLinesRibbonCheckBox.Checked, GlobalModule.ToolMode.SelectionTool)
            dlg.ShowDialog(Me)
            dlg.Dispose()
            ' The dialog can change the page's background images, so the visibility of the
            ' adjust-background checkbox is recomputed before the border is rebuilt and the page
            ' redrawn.
            ChangeVisibleOfAdjustBGCheckbox()
            _activeSystem.Drawing.UpdateSystemBorder()
            '白い枠の表示。MOD CR-742,CR-743
            _sdoActivePage.Draw()
        End Sub

        Private Sub _essrScopRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _essrScopRibbonButton.Click
            ' The region check picks one of two different dialogs; only the SEER dialog receives
            ' the active system, and it receives Nothing when no document is open.
            If GlobalModule.IsSeerRegion(False) Then
                Using messageScopDlg As New SeerScopDialog(_root)
                    Dim activeSystem As TubingSystem = Nothing
                    If _activeDocument IsNot Nothing Then
                        activeSystem = _activeDocument.ActiveSystem
                    End If
                    messageScopDlg.DoModal(Me, activeSystem)
                End Using
            Else
                ' Input from this dialog is written back only when it closes with OK; cancelling
                ' discards it.
                Dim dlg As New EseerScopDialog(_root)


                If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    dlg.ReflectionInputData()
                End If
                dlg.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' The shared NowShowProperty flag stays True for the whole life of the dialog and is reset
        ''' only after disposal, so code that reads it sees the dialog as open throughout.
        ''' </summary>
        Private Sub _softingFactorRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _softingFactorRibbonButton.Click
            Document.NowShowProperty = True
            Dim dlg As New SofteningFactorList(_root, _activeDocument, False)
            '再描画を行うかを設定
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' After OK the active system is rebuilt in a fixed order: mark the error list for
                ' refresh, run the post-open procedure, drop undo history and selection so no
                ' earlier undo step or selected shape carries over, run the post-edit procedure,
                ' then redraw.
                If _activeSystem IsNot Nothing Then
                    _sdoWrapper.SetRefreshFlg_ErrorList(True)
                    _activeSystem.AfterOpenProcedure()
                    _sdoActivePage.UndoBuffers.Clear()
                    _sdoActivePage.Selection.Clear()
                    _sdoWrapper.AfterEditProcedure(False)
                    _sdoActivePage.Draw()
                End If
            End If
            dlg.Dispose()
            '再描画の設定を戻す
            Document.NowShowProperty = False
        End Sub

        ''' <summary>
        ''' Debug helper showing the actual-capacity dialog for the active system; with no outdoor
        ''' units it shows the same warning as the SPC button instead.
        ''' </summary>
        Private Sub _debugRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _debugRibbonButton.Click
            'デバック用（その２）
            If _activeSystem.OutdoorUnits.Count > 0 Then
                Dim message As New actualCapacity_Dialog(_root, _activeDocument, _activeSystem)
                ' Shown without an owner window, unlike the other dialogs in this file.
                message.ShowDialog()
                message.Dispose()
            Else
                MessageBox.Show(Me.getString("D0001M0014"), _
                 "Solvimex Selection Tool", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Exclamation)
            End If
        End Sub

        Private Sub _mailRibbonButton_Click(sender As System.Object, e As System.EventArgs) Handles _mailRibbonButton.Click
            Dim filePath As String = ""
            ' The document is saved first, so FilePath names the saved file that is handed to the
            ' mail client as its attachment path.
            _activeDocument.SaveAs()
            RefreshAppMenu()
            filePath = _activeDocument.FilePath

            Dim mailClient As New MapiMailClient.MapiClient(_root, "", filePath)

            ' The MAPI client reports failure through HasError rather than exceptions, so it is
            ' checked after construction and again after NewMail.
            If mailClient.HasError Then
                MessageBox.Show(mailClient.ErrorMessage, Application.ProductName)
            Else
                mailClient.NewMail()
                If mailClient.HasError Then
                    MessageBox.Show(mailClient.ErrorMessage, Application.ProductName)
                End If
            End If

            ' Terminate is called on every path, including after errors.
            mailClient.Terminate()
            mailClient = Nothing
        End Sub

        Private Sub _userRegistRibbonButton_Click(sender As System.Object, e As System.EventArgs) Handles _userRegist1RibbonButton.Click
            Root.userRegist(_root)
        End Sub

        Private Sub _proxyRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _proxyButton.Click
            ' The dialog starts from the license manager's current proxy options; only OK writes
            ' the edited options back through the license manager.
            Dim proxyDlg As New ProxyOptionDialog(_root, Root.LicenseManager.ProxyOptionArgs)
            If proxyDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Root.LicenseManager.SetProxyOptArgsFile(proxyDlg.ProxyOption)

            End If
            proxyDlg.Dispose()
        End Sub

        Private Sub _submittalImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _submittalImportButton.Click
            ' True opens the dialog for import; it is shown only when construction produced a
            ' non-blank folder path, and is disposed either way.
            Dim dlg As New SubmittalDialog(_root, True)
            If Not String.IsNullOrWhiteSpace(dlg.FolderPath) Then
                dlg.ShowDialog(Me)
            End If
            dlg.Dispose()
        End Sub

        Private Sub _submittalExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _submittalExportButton.Click
            ' Same as the import handler, but False opens the dialog for export.
            Dim dlg As New SubmittalDialog(_root, False)
            If Not String.IsNullOrWhiteSpace(dlg.FolderPath) Then
                dlg.ShowDialog(Me)
            End If
            dlg.Dispose()
        End Sub

        ''操作説明書表示
        Private Sub _manualRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _manualRibbonButton.Click
            ' The manual is looked up under a Documents folder beside the executable; if the file
            ' is missing the click silently does nothing.
            Dim filePath As String = IO.Path.Combine(IO.Path.Combine(Application.StartupPath, "Documents"), "Selection_Tool_Operation_Manual_3rd.pdf")
            If IO.File.Exists(filePath) Then
                ' Opens the PDF through the shell's default file association rather than a
                ' specific viewer.
                Process.Start(filePath)
            End If
        End Sub

        ''' <summary>
        ''' Acts as a toggle: when minimized it delegates to the restore handler; otherwise it
        ''' resets TabPopupWidth to -1 and then minimizes.
        ''' </summary>
        Private Sub _ribbonSizeChanger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ribbonSizeChanger.Click
            If _c1Ribbon.Minimized Then
                _ribbonSizeChanger_Down_Click(sender, e)
            Else
                _c1Ribbon.TabPopupWidth = -1
                _c1Ribbon.Minimized = True
            End If
        End Sub

        ''' <summary>
        ''' Sets the popup width to 100 before un-minimizing; has no effect when the ribbon is
        ''' already expanded.
        ''' </summary>
        Private Sub _ribbonSizeChanger_Down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ribbonSizeChanger_Down.Click
            If _c1Ribbon.Minimized Then
                _c1Ribbon.TabPopupWidth = 100
                _c1Ribbon.Minimized = False
            End If
        End Sub

        ''' <summary>
        ''' Keeps exactly one of the two size buttons visible: the minimize button while expanded,
        ''' the restore button while minimized.
        ''' </summary>
        Private Sub _c1Ribbon_MinimizedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _c1Ribbon.MinimizedChanged
            If _c1Ribbon.Minimized Then
                Me._ribbonSizeChanger.Visible = False
                Me._ribbonSizeChanger_Down.Visible = True
            Else
                Me._ribbonSizeChanger.Visible = True
                Me._ribbonSizeChanger_Down.Visible = False
            End If
        End Sub

        Private Sub _waetherDataExportButton_Click(sender As System.Object, e As System.EventArgs) Handles _weatherDataExportButton.Click
            ' Weather export and import each use their own modal dialog, disposed right after it
            ' closes.
            Dim weatherExportDialog As New ExportWeatherDataDialog(_root)
            weatherExportDialog.ShowDialog(Me)
            weatherExportDialog.Dispose()
        End Sub

        Private Sub _weatherDataImportButton_Click(sender As System.Object, e As System.EventArgs) Handles _weatherDataImportButton.Click
            Dim weatherImportDialog As New ImportWeatherDataDialog(_root)
            weatherImportDialog.ShowDialog(Me)
            weatherImportDialog.Dispose()
        End Sub

#End Region

#Region " Control Event Handlers "

        ''' <summary>
        ''' Vetoes a tab change only when the target index is valid and the target page is hot but
        ''' not pressed, and its Tag is either not a TubingSystem or one of the four special
        ''' systems. Example: a change toward a hovered, unpressed "3D View" tab is cancelled, while
        ''' the same change with the page pressed goes through.
        ''' </summary>
        Private Sub systemTab_indexChanging(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles _systemC1DockingTab.SelectedIndexChanging
            ' With no tab selected yet, every change is allowed.
            If _systemC1DockingTab.SelectedTab Is Nothing Then Exit Sub

            Dim cancel As Boolean = False
            Dim nowbookmark As C1DockingTab = _systemC1DockingTab
            If e.NewIndex <> -1 AndAlso e.NewIndex < _systemC1DockingTab.TabPages.Count Then
                Dim tabPage As C1DockingTabPage = nowbookmark.TabPages(e.NewIndex)
                If tabPage.IsPressed = False AndAlso tabPage.IsHot = True Then
                    Dim tubingSystem2 As Object = tabPage.Tag
                    If TypeOf tubingSystem2 Is TubingSystem Then
                        Dim tubingSystem1 As TubingSystem = CType(tubingSystem2, TubingSystem)
                        Select Case tubingSystem1.Text
                            Case "Central Controls", "Ventilators", "ERV", "3D View"
                                cancel = True
                        End Select
                    Else
                        '系統がNothingの場合
                        cancel = True
                    End If
                End If
            End If

            e.Cancel = cancel
        End Sub

        Private Sub SystemTab_indexCahanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemC1DockingTab.SelectedIndexChanged
            ' Set elsewhere while tabs are rebuilt programmatically, so none of the switching work
            ' below runs then.
            If _disableTabChangeEvent Then
                Return
            End If

            Me.Cursor = Cursors.WaitCursor
            '2017/03/13タブ切替時の不要なデータ取得処理が動作するためCR-564の対応から流用
            Dim isPanelControlBegin As Boolean = False
            Try
                'スタート画面表示中は何もしない
                If Not _startPanel.Visible Then
                    'X:999 スタート画面の時はコントロール更新中にない
                    GlobalModule.BeginControlUpdate(_mainPanel)
                    isPanelControlBegin = True
                End If
                SelectedToolBoxVisible()
                ribbonIconControl(GlobalModule.OperationModeKeys.None)
                'タブページ作成中は何もしない
                If Not _isRefreshTabPages AndAlso _systemC1DockingTab.SelectedIndex >= 0 Then
                    Dim system As TubingSystem = TryCast(_systemC1DockingTab.SelectedTab.Tag, TubingSystem)
                    If system IsNot Nothing Then

                        ' The drawing wrapper's active system is swapped only when it is missing
                        ' or differs from the tab's system, so reselecting the same system keeps
                        ' its page state.
                        If _sdoWrapper.ActiveSystem Is Nothing OrElse system IsNot _sdoWrapper.ActiveSystem Then
                            ' 仮想的に描かれているガイド形状を消す
                            _sdoWrapper.clearGuideShape()

                            ' アクティブな系統を差し替える
                            ' この処理はシリアライズに影響する。
                            If _sdoActivePage IsNot Nothing Then
                                '2017.04.18 ADD
                                _sdoWrapper.BeforTabChange()

                                _sdoActivePage.Selection.Clear()

                                '2017.04.18 ADD
                                If _activeSystem IsNot Nothing Then
                                    _activeSystem.Drawing.RefreshFreeEffect()
                                End If
                            End If

                            _sdoWrapper.ActiveSystem = system

                            ' The page is taken from the wrapper's new active system and activated
                            ' immediately, so later steps in this handler work on the new page.
                            _sdoActivePage = _sdoWrapper.ActiveSystem.SdoPage
                            _sdoActivePage.Activate()

                            '1/18追記
                            If _wireViewRibbonToggleButton.Pressed AndAlso _wireAddNameCheck.Checked Then
                                _wireAddNameCheck.Checked = False
                            End If

                            'コントロールセンターの場合はフロア平面図レイヤーと背景画像レイヤーの再表示判定をOFF
                            If IsSelCentralControl() OrElse IsSelIsometric() Then
                                ' Each of the two fixed-index layers is null-checked separately,
                                ' because the page may lack either one.
                                If _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.Layers IsNot Nothing Then
                                    Dim layer1 As SdoLayer = _sdoActivePage.Layers(255)
                                    Dim layer2 As SdoLayer = _sdoActivePage.Layers(105)

                                    If layer1 IsNot Nothing Then
                                        layer1.Visible = False
                                    End If
                                    If layer2 IsNot Nothing Then
                                        layer2.Visible = False
                                    End If
                                End If
                            End If

                        End If
                    End If


                    ' Brings the newly selected tab into view even when the system did not change.
                    _systemC1DockingTab.ScrollToSelectedTab()

                    'アイソメ図読込中はスキップ
                    If Not IsSelIsometric() Then
                        If _systemC1DockingTab.SelectedIndex < 0 Then
                            ' フロアタブ上に必ずあるため、ここを通ることはない。
                            RefreshListViewItem()
                        Else
                            Dim bookMark As C1DockingTab = _systemC1DockingTab
                            ' When the selected tab already belongs to the active system, the
                            ' index change came from dragging the tab, and the document's system
                            ' order is updated to match the new tab position. Example: dropped at
                            ' index 0, the system is moved before the system on tab 1; dropped at
                            ' index 3, it is moved after the system on tab 2.
                            If _activeSystem Is system And _sdoWrapper.ActivePage IsNot Nothing Then
                                If bookMark.TabPages.Count > 1 AndAlso _systemC1DockingTab.SelectedIndex <> (system.IndexOf) Then
                                    Cursor.Current = Cursors.WaitCursor
                                    If _systemC1DockingTab.SelectedIndex = 0 Then
                                        Dim moveSystem As TubingSystem = CType(bookMark.TabPages(1).Tag, TubingSystem)
                                        _activeSystem.Document.TubingSystems.MovePositionBefore(system, moveSystem.Key) '一番左端(最前)へ移動
                                    Else
                                        Dim moveSystem As TubingSystem = CType(bookMark.TabPages(_systemC1DockingTab.SelectedIndex - 1).Tag, TubingSystem)
                                        _activeSystem.Document.TubingSystems.MovePositionAfter(system, moveSystem.Key)
                                    End If

                                End If

                            ElseIf _root.ActiveDocument.TubingSystems.Contains(system.Key) Then

                                '通常のタブ選択
                                _root.ActiveDocument.TubingSystems(system.Key).Activate()
                                ' Only a switch from one of the three special systems to an
                                ' ordinary system resets the input mode to InitMode, on both the
                                ' new system and the wrapper.
                                Select Case _activeSystem.Text
                                    Case "Central Controls", "Ventilators", "ERV"
                                        Select Case system.Text
                                            Case "Central Controls", "Ventilators", "ERV"
                                            Case Else
                                                system.InputMode = GlobalModule.InputModeTypes.InitMode
                                                _sdoWrapper.InputMode = GlobalModule.InputModeTypes.InitMode
                                        End Select
                                End Select

                                ' 複数選択状態を解除する
                                SetAllowMoveShapeForHandWiring(_activeSystem, False, 0)
                                ' Hand-wiring move permission is turned off on the old system and
                                ' on for the new one; _activeSystem must still hold the old system
                                ' at this point, since it is reassigned just below.
                                SetAllowMoveShapeForHandWiring(system, True, 0)

                                ' アクティブな系統を差し替える
                                _activeSystem = system

                                ' The new system's page becomes the cached active page and is then
                                ' passed to the wrapper, so both refer to the same page.
                                _sdoActivePage = _activeSystem.SdoPage
                                _sdoWrapper.SetActivePage(_sdoActivePage)

                                ' The floor check list is refilled from the new system's floors;
                                ' it is left alone when it was never created.
                                If _checkFloorList IsNot Nothing Then
                                    _checkFloorList.Clear()
                                    For Each fl As Floor In _activeSystem.Floors
                                        _checkFloorList.Add(fl)
                                    Next
                                End If
                            End If
                            bookMark = Nothing

                            ' Ribbon上の情報を最新状態に更新する。
                            If _activeSystem IsNot Nothing Then
                                ' Runs after both the drag-reorder and the normal selection paths:
                                ' refreshes the control wiring decoration, collects the shape
                                ' order, re-sets the wrapper page, and updates the floor tab and
                                ' list view.
                                _activeSystem.Drawing.RefreshControlWiringDecoration()
                                _activeSystem.CollectShapeOrder(_activeSystem.SdoPage.Shapes)
                                _sdoWrapper.SetActivePage(_activeSystem.SdoPage)
                                SetFloorTab(_activeSystem.TabPage)
                                RefreshListViewItem()
                            End If
                        End If

                        ' The checkbox handlers are called directly with Nothing arguments to
                        ' reapply grid and background visibility to the newly active page.
                        _showGridLinesRibbonCheckBox_CheckedChanged(Nothing, Nothing)
                        _showBackgroundImagesRibbonCheckBox_CheckedChanged(Nothing, Nothing)

                        'システムタブの変更でシステム鏡図情報を表示し直さないとサイズがおかしくなっている
                        RefreshSystemInformation(False)

                        ' Both property grids are reinitialized so they do not keep rows from the
                        ' previous system.
                        initializeFlexGrid(Me._unitPropertiesFlexGrid)
                        initializeFlexGrid(Me._accessoriesFlexGrid)
                    End If
                    'フロア配置結線切り替え
                    If IsSelCentralControl() OrElse IsSelHeatExchange() OrElse IsSelERVKit() Then
                        ' Central-control, heat-exchange and ERV-kit tabs switch the drawing to
                        ' the wiring view on selection.
                        WireViewRibbonButtonClickProc(sender, e)
                    End If

                    ' 空調制御システムタブのタブ画像（サムネイル）を表示
                    If IsSelCentralControl() Then
                        drawTabImage(system)
                    End If

                    'CR-606,CR-607 AUG.2014 ADDED (S) ***************************************************************
                    If IsSelCentralControl() OrElse IsSelHeatExchange() OrElse IsSelERVKit() OrElse IsSelIsometric() Then
                        ' Tab dragging is disabled while one of the fixed tabs is selected and
                        ' re-enabled for all others.
                        _systemC1DockingTab.CanMoveTabs = False
                    Else
                        _systemC1DockingTab.CanMoveTabs = True
                    End If
                    'CR-606,CR-607 AUG.2014 ADDED (E) ***************************************************************
                    If IsSelCentralControl() OrElse IsSelIsometric() Then
                        '[Ctrl]+[2]押下時に復元するため設定値退避。
                        If _AutoHidingChangeFlag = False Then
                            ' The user's value is saved only on the first forced entry. Example:
                            ' user setting False, select central control: save False, force True;
                            ' then select isometric: flag already set, saved False kept; then a
                            ' floor tab: False restored.
                            _systemInformationC1DockingTabAutoHiding = _systemInformationC1DockingTab.AutoHiding
                        End If
                        _systemInformationC1DockingTab.AutoHiding = True
                        _AutoHidingChangeFlag = True
                    Else
                        ' When nothing was forced, the current value is saved again, so a later
                        ' forced entry restores the user's latest choice.
                        If _AutoHidingChangeFlag Then
                            'システムタブ切替後、空調制御システムの場合、ツールバーに着色する現象が出たため、更新順序修正。
                            _systemInformationC1DockingTab.AutoHiding = _systemInformationC1DockingTabAutoHiding
                            _AutoHidingChangeFlag = False
                        Else
                            '[Ctrl]+[2]で隠されている場合の切り替え時のUI時の動作対応。
                            _systemInformationC1DockingTabAutoHiding = _systemInformationC1DockingTab.AutoHiding
                        End If
                    End If
                End If
                '20150911 MOD
                'アイソメ図タブの制御
                ShowIsometricTabPage()
            Finally
                '2017/03/13タブ切替時の不要なデータ取得処理が動作するためCR-564の対応から流用
                If isPanelControlBegin Then
                    ' In Finally so the main panel leaves update mode even when switching throws.
                    GlobalModule.EndControlUpdate(_mainPanel)
                End If
            End Try

            ' 室外機の自動制御
            OuAutoControl()
            ' 室内機の自動制御
            IuAutoControl()

            ' After the outdoor- and indoor-unit auto-control steps, the wrapper is told the unit
            ' view changed, with Nothing as its argument.
            If _sdoWrapper IsNot Nothing Then
                _sdoWrapper.ChangedUnitView(Nothing)
            End If
            Me.Cursor = Cursors.Default

        End Sub
#End Region

    End Class
