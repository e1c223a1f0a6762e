' Runs the main window's document lifecycle: opening a project from the command line, a file drop
' or the Open menu, and saving, timed backups, closing, importing tubing systems from a second
' document and printing. It also handles switching between system tabs. Shared fields tie these
' handlers together. _activeDocument, _activeSystem and _sdoActivePage say what is loaded and
' shown, and the pipe, wire and power wiring toggle buttons record which view to show. When a
' system tab is selected, the handler reads these toggles to decide which view procedure to run
' again. Every menu handler here starts with MenuClickPreRoutine, and Open and Close reset the
' toggles so the pipe view is pressed.
Option Explicit On

Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Text

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    ''' <summary>Handles the system tab control SelectedIndexChanged event.</summary>
    Private Sub _systemC1DockingTab_SelectedTabChanged(sender As Object, e As EventArgs) Handles _systemC1DockingTab.SelectedTabChanged
        ' _disableTabChangeEvent lets code that changes tabs itself skip all of this handler's
        ' work. Even then, the kit-order button text and the cursor reset at the bottom still run,
        ' because they sit outside this If.
        If (Not _disableTabChangeEvent) Then
            ' The wait cursor is set back to Default on both ways out: before the early Exit Sub
            ' for the isometric tab, and at the end.
            Cursor = Cursors.WaitCursor
            If (Not _activeSystem Is Nothing) Then
                ribbonIconControl(_activeSystem.OperationMode)
                ' Selecting the central control tab stores the error list's current AutoHiding and
                ' sets keepFlag. Moving to any other tab afterwards restores that value once and
                ' then clears keepFlag, so a later switch does not restore it again.
                ' changeErrorListTabAutoHidingWithCode is True only while that assignment runs,
                ' which marks the change as made by code.
                If IsSelCentralControl() = True Then
                    keepErrorListAutoHiding = _errorListC1DockingTab.AutoHiding
                    keepFlag = True
                Else
                    If keepFlag = True Then
                        keepFlag = False
                        changeErrorListTabAutoHidingWithCode = True
                        _errorListC1DockingTab.AutoHiding = keepErrorListAutoHiding
                        changeErrorListTabAutoHidingWithCode = False
                    End If
                End If
                ' The error list is reloaded for every selection except the isometric tab, and
                ' also when no tab is selected at all.
                If Me.__systemC1DockingTab.SelectedTab IsNot Nothing Then
                    If Not IsSelIsometric() Then
                        ReloadErrorList()   '見積の場合表示ファイルが更新されない
                    End If
                Else
                    ReloadErrorList()
                End If
            End If
            ' For the isometric tab nothing below applies: the view toggles, layer setup, rewiring
            ' and the kit-order text refresh are all skipped.
            If Me.__systemC1DockingTab.SelectedTab IsNot Nothing Then
                If IsSelIsometric() Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            If (Not _activeDocument Is Nothing) Then
                ' Calling the two check-box handlers with Nothing arguments applies the current
                ' grid and background-image settings again, now for the newly active page.
                _showGridLinesRibbonCheckBox_CheckedChanged(Nothing, Nothing)

                _showBackgroundImagesRibbonCheckBox_CheckedChanged(Nothing, Nothing)
                If (Not _sdoActivePage Is Nothing) Then

                    ' Systems titled "Central Controls", "Ventilators" or "ERV" only get the
                    ' wiring view: wire is forced on and the pipe and power wiring buttons are
                    ' disabled. For any other system on a non-isometric tab, the pipe button is
                    ' enabled again, and it is pressed when the input mode is
                    ' ObjectPipeConnection.
                    If _activeSystem.Text = "Central Controls" OrElse _activeSystem.Text = "Ventilators" OrElse _activeSystem.Text = "ERV" Then
                        WireViewRibbonButtonClickProc(sender, e)
                        _wireViewRibbonToggleButton.Pressed = True
                        _pipeViewRibbonToggleButton.Pressed = False
                        _pipeViewRibbonToggleButton.Enabled = False    '配管表示ボタンの無効化
                        _powerWiringViewRibbonToggleButton.Pressed = False
                        _powerWiringViewRibbonToggleButton.Enabled = False    '電源結線表示ボタンの無効化
                    ElseIf Not _systemC1DockingTab.SelectedTab Is Nothing _
                      AndAlso Not IsSelIsometric() Then
                        _pipeViewRibbonToggleButton.Enabled = True    '配管表示ボタン有効
                        If _activeSystem.InputMode = GlobalModule.InputModeTypes.ObjectPipeConnection Then
                            _pipeViewRibbonToggleButton.Pressed = True
                            _wireViewRibbonToggleButton.Pressed = False
                            _powerWiringViewRibbonToggleButton.Pressed = False
                        End If
                    End If
                    ' The first button that is both pressed and enabled picks the view procedure,
                    ' checking pipe before power wiring. Otherwise the wire view runs whether or
                    ' not its button is enabled, so the three wiring-only systems always end up in
                    ' the wire view.
                    If _pipeViewRibbonToggleButton.Pressed AndAlso _pipeViewRibbonToggleButton.Enabled Then
                        PipeViewRibbonButtonClickProc(sender, e)
                    ElseIf _powerWiringViewRibbonToggleButton.Pressed AndAlso _powerWiringViewRibbonToggleButton.Enabled Then
                        PowerWireViewRibbonButtonClickProc(sender, e)
                    ElseIf _wireViewRibbonToggleButton.Enabled Then
                        WireViewRibbonButtonClickProc(sender, e)
                    Else
                        WireViewRibbonButtonClickProc(sender, e)
                    End If
                    SetActiveSystemAutomaticWiringButton()
                    SetActiveSystemAutomaticPowerWiringButton()
                End If
                If (Not _activeSystem Is Nothing) Then
                    ' The information layer and the unit view are refreshed after the view switch,
                    ' so they reflect the view that was just applied.
                    _activeSystem.Drawing.RefreshInformationLayer(False, False)
                    _sdoWrapper.ChangedUnitView(Nothing)
                    If _activeSystem.InputMode <> GlobalModule.InputModeTypes.Magic Then '面積検索モードではない
                        ' Outside Magic input mode (the power wiring view's), both 10" wiring
                        ' layers start hidden and unselectable here. The power wiring branch below
                        ' then shows them again but keeps them unselectable, as the wiring view
                        ' shows them when its Power Wiring box is checked.
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_LowerLeftLine_Layer)).Visible = False     '10"右下側配線を非表示にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_UpperRightLine_Layer)).Visible = False    '10"右上側配線を非表示にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_LowerLeftLine_Layer)).Enabled = False   '10"右下側配線を選択不可にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_UpperRightLine_Layer)).Enabled = False  '10"右上側配線を選択不可にする
                    End If
                    '電源結線
                    If _activeSystem.Text <> "Central Controls" AndAlso _activeSystem.Text <> "Ventilators" AndAlso _activeSystem.Text <> "ERV" _
                       AndAlso _activeSystem.InputMode = GlobalModule.InputModeTypes.WiringType AndAlso _activeSystem.Document.PowerWiring Then
                        ' This branch needs every one of these: a system that is not one of the
                        ' three wiring-only ones, the WiringType input mode, and power wiring
                        ' switched on in the document. The power supply is drawn on the active
                        ' floor before its layers are made visible.
                        AutoWiring.DrawPowerSupply(_activeSystem, False, _activeSystem.ActiveFloorKey, False, Nothing)
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_LowerLeftLine_Layer)).Visible = True                                '10"右下側配線を表示にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_UpperRightLine_Layer)).Visible = True                               '10"右上側配線を表示にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_LowerLeftLine_Layer)).Enabled = False                                 '10"右下側配線の選択を不可にする
                        _sdoActivePage.Layers(_activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.BaseStringsID4.St_Ten_UpperRightLine_Layer)).Enabled = False                                '10"右上側配線の選択を不可にする
                    End If
                    ' Calling FloorGrid_GotFocus on the active floor's grid, when there is one,
                    ' runs the same setup the grid gets when it gains focus, now for the new
                    ' system.
                    Dim AGrid As C1.Win.C1FlexGrid.C1FlexGrid = GetActiveFloorGrid()
                    If Not AGrid Is Nothing Then
                        FloorGrid_GotFocus(AGrid, Nothing)
                    End If

                    If Not _activeSystem Is Nothing Then
                        ' Clearing the page's undo buffers means Undo after a tab change cannot
                        ' step back past the switch, or past the rewiring done below.
                        _activeSystem.SdoPage.UndoBuffers.Clear()
                    End If

                    '2016/09/26 個別階で登録した手動配線の優先をなしにした場合の追加処理
                    '上記で書かれている処理とは異なり、システムを変更した際も配線を作り直す
                    '個別階の新規追加直後の配線同時作成で追加した手動配線が
                    '消えてしまう問題があるが致し方無し
                    'SdoWrapper.AfterEditProcedureで全部の処理をしてしまうとダメだった
                    '理由はわからない、休みで時間がないため致し方なし
                    If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Separate AndAlso _activeSystem.Floors.Any = True Then
                        ' This only applies to a Separate floor structure that has at least one
                        ' floor. It covers the control wiring of the active floor only; the block
                        ' below does the same for power wiring under its own flag.
                        If _activeSystem.SeparateFloorManualWiringFlag = True Then
                            'SeparateFloorManualWiringFlagがFalseではない限り手動配線を優先する必要がある
                            _activeSystem.RemakeShapeControlWiringObjects(_activeSystem.ActiveFloorKey)
                        End If
                    End If


                    '2016/11/07 個別階で登録した手動電源配線の優先をなしにした場合の追加処理
                    If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Separate AndAlso _activeSystem.Floors.Any = True Then
                        If _activeSystem.SeparateFloorManualPowerWiringFlag = True Then
                            'SeparateFloorManualPowerWiringFlagがFalse出ない限り手動電源配線を優先にする必要がある
                            _activeSystem.RemakeShapePowerWiringObjects(_activeSystem.ActiveFloorKey)
                        End If
                    End If

                    ' AfterEditProcedure runs after both rebuilds, so it works on the wiring
                    ' objects that were just remade.
                    _sdoWrapper.AfterEditProcedure(False)
                End If
            End If
        End If
        ' KitListCreator is given an empty string here, and this line runs on every call except
        ' the isometric early exit, even while tab change events are disabled.
        _ListKitTypeOrder.Text = KitListCreator.GetNodeSortButtonText(String.Empty)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>Sets the floor grid objects to be floor tab page.</summary>
    Private Sub SetFloorTab(ByVal tabPage As C1.Win.C1Command.C1DockingTabPage)
        ' Checking Contains keeps the dock from being added twice. Adding it to another page's
        ' Controls takes it away from its previous parent, so the one floor dock moves from tab
        ' page to tab page.
        If Not tabPage.Controls.Contains(_floorC1CommandDock) Then
            tabPage.Controls.Add(_floorC1CommandDock)
        End If
    End Sub

    ''' <summary>Handles the Activated event.</summary>
    Private Sub MainWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' _initializeActivated is cleared straight away, so this block runs only on the window's
        ' first activation.
        If (_initializeActivated) Then
            _initializeActivated = False
            Me.Refresh()    'ビジー状態にしない
            _root.InitializeImageManager()
            ' A file passed on the command line is opened only if no document is loaded yet and
            ' the first argument is not empty.
            If (_activeDocument Is Nothing AndAlso _commandLineArgs.Length <> 0 AndAlso _commandLineArgs(0).Length <> 0) Then
                ' The second argument is compared in lower case, so "/tempfile", "/TempFile" and
                ' "/TEMPFILE" all mark the file as temporary.
                Dim IsTempFile As Boolean = (_commandLineArgs.Length >= 2 AndAlso _commandLineArgs(1).ToLower() = "/TempFile".ToLower())
                ' _bootLoadStatus is 1 while OpenDocument runs. It becomes 3 when OpenDocument
                ' returns True and 0 when it returns False.
                _bootLoadStatus = 1
                If (OpenDocument(_commandLineArgs(0), False, False, IsTempFile, Nothing)) Then
                    _bootLoadStatus = 3
                Else
                    _bootLoadStatus = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>Handles the DragDrop event.</summary>
    Private Sub MainWindow_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' When several files are dropped, only the first one is opened and the rest are ignored.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            Dim FileDrop() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If (FileDrop.Length >= 1) Then
                ' Activate brings this window to the front before the open, since the drop may
                ' come from another application's window.
                Me.Activate()
                MenuClickPreRoutine()
                ' The follow-up steps need both a successful open and a document on the active
                ' system. If either is missing, the UI is left as it was.
                If OpenDocument(FileDrop(0), False, False, False, Nothing) _
                AndAlso Not _activeSystem.Document Is Nothing Then
                    If (_activeSystem.OperationMode = GlobalModule.OperationModeKeys.Quotation) Then
                        '見積の場合
                        QuotationEnd()
                    Else
                        ' A drop on the start page shows the project, as File > Open does.
                        VisibleMainPanel(True)
                        _ribbonSizeChanger_Down_Click(Nothing, Nothing)
                        _c1Ribbon.SelectedTab = _ribbonTab_Home
                        RefreshSystemTabAndSdoPages(False)
                        _sdoActivePage.Activate()
                        _sdoActivePage.Draw()
                    End If
                    ' SaveLoadedFile and the menu refresh run for both the quotation path and the
                    ' drawing path.
                    _activeDocument.SaveLoadedFile()
                    RefreshAppMenu()
                End If
            End If
        End If
    End Sub

    ''' <summary>Handles the DragEnter event.</summary>
    Private Sub MainWindow_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops get the Copy effect. Any other data keeps the default effect of None, so
        ' the window refuses it and DragDrop is not raised.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>Handles the FormClosed event.</summary>
    Private Sub MainWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The window bounds are stored in AppConfig once the form has closed, so closing with an
        ' open document only gets here after FormClosing allowed it.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    ''' <summary>Handles the FormClosing event.</summary>
    Private Sub MainWindow_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' If DocumentCloseValidation returns False, the close is cancelled. Otherwise the
        ' clipboard is cleared, and any exception is ignored because another process may be
        ' holding the clipboard.
        If (DocumentCloseValidation()) Then
            Try
                Clipboard.Clear()
            Catch ex As Exception
                '何もしない
            End Try
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>Creates a new document.</summary>
    Private Function CreateDocument() As Document
        Dim Result As New Document(0, _root.TemporaryFiles, _root.ImageManager, _root.AppConfig, _sdoWrapper.Sdo)
        If _root.AppConfig.AutoSave Then
            ' The setting is in minutes and the timer counts milliseconds: 5 minutes gives 5 * 60
            ' * 1000 = 300000. When AutoSave is off, the timer is left as it is.
            _autoSaveTimer.Interval = _root.AppConfig.AutoSaveMinutes * 60 * 1000
            _autoSaveTimer.Enabled = True
        End If
        Return Result
    End Function

    ''' <summary>Prepares for a click of the menu bar button.</summary>
    Protected Sub MenuClickPreRoutine()
        ' WaitFixedDatas runs before the refresh, so every menu action that calls this waits for
        ' it first.
        WaitFixedDatas()
        Me.Refresh()    'ビジー状態にしない
    End Sub

    ''' <summary>Handles the Click event of the SaveMenuItem.</summary>
    Private Sub fileSaveMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appMenu_Save.Click
        MenuClickPreRoutine()
        _activeDocument.Save()
        RefreshAppMenu()
    End Sub

    ''' <summary>Handles the Click event of the file save as-menu item.</summary>
    Private Sub fileSaveAsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appMenu_SaveAs.Click
        MenuClickPreRoutine()
        _activeDocument.SaveAs()
        RefreshAppMenu()
    End Sub

    ''' <summary>Handles the auto save timer tick event.</summary>
    ''' <remarks>誤作動を防ぐため、Timerの有効/無効の切り換えを行なっていない</remarks>
    Private Sub _autoSaveTimer_Elapsed() Handles _autoSaveTimer.Tick
        ' No backup is written while there is no document or while Document.NowShowProperty is
        ' set.
        If (Not _activeDocument Is Nothing AndAlso Not Document.NowShowProperty) Then
            _activeDocument.SaveBackup()
        End If
        ' Enabled is set to True on every tick, so the timer keeps running whether or not a backup
        ' was taken.
        _autoSaveTimer.Enabled = True
    End Sub

    ''' <summary>Handles the Click event of the OpenMenuItem.</summary>
    Private Sub fileOpenMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appMenu_Open.Click
        MenuClickPreRoutine()
        If (OpenDocument("", False, False, False, Nothing)) Then
            If (Not _activeSystem Is Nothing AndAlso Not _activeSystem.Document Is Nothing) Then
                If (_activeSystem.OperationMode = GlobalModule.OperationModeKeys.Quotation) Then
                    '見積の場合
                    QuotationEnd()
                Else
                    ' BeginControlUpdate is paired with EndControlUpdate in the Finally block, so
                    ' the window leaves its update state even if a step in between throws.
                    GlobalModule.BeginControlUpdate(Me)
                    Try
                        ' A newly opened file starts in the pipe view. The wire visibility check
                        ' is enabled only while the wire view is pressed, which makes it disabled
                        ' here.
                        _pipeViewRibbonToggleButton.Pressed = True '初期は配管表示
                        _wireViewRibbonToggleButton.Pressed = False
                        _wireVisCheck.Enabled = _wireViewRibbonToggleButton.Pressed
                        _powerWiringViewRibbonToggleButton.Pressed = False '初期は配管表示
                        '表示オプションの設定(設定をアクティブ空間のシステムに関連付けない)
                        _loadDispOpt = True
                        LoadDisplayOption()
                        _loadDispOpt = False

                        _activeSystem.RemakeShapeControlWiringObjects(_activeSystem.ActiveFloorKey)    'BUG-3622対応によりこの処理を追加
                        RefreshSystemTabAndSdoPages(False)
                        _sdoActivePage.Activate()
                        Dim ribbonTab As C1.Win.C1Ribbon.RibbonTab
                        ' Every ribbon tab is made visible once a document is open.
                        For Each ribbonTab In _c1Ribbon.Tabs
                            ribbonTab.Visible = True
                        Next
                        RefreshListViewItem()   '参照空間がボックス内にある場合に追従してオープンする問題の対応
                        RefreshSystemInformation(False)
                        ' Each system other than the three wiring-only ones starts at 100% zoom.
                        ' Setting both scroll bars to their Minimum scrolls the page to its
                        ' top-left corner.
                        For Each tubingSys As TubingSystem In _activeDocument.TubingSystems
                            If Not tubingSys.Text = "Central Controls" AndAlso Not tubingSys.Text = "Ventilators" AndAlso Not tubingSys.Text = "ERV" Then
                                tubingSys.SdoPage.SetZoom(100, New Point(0, 0))
                                tubingSys.SdoPage.WindowVScrollBar.Value = tubingSys.SdoPage.WindowVScrollBar.Minimum
                                tubingSys.SdoPage.WindowHScrollBar.Value = tubingSys.SdoPage.WindowHScrollBar.Minimum
                            End If
                        Next
                        VentilatorTabVisibleCheckByAgeNumber()
                        VisibleMainPanel(True)
                        If (_c1Ribbon.Minimized) Then
                            _ribbonSizeChanger_Click(Nothing, Nothing)
                        End If
                        _c1Ribbon.SelectedTab = _ribbonTab_Home
                        If (_root.AppConfig.AutoSave) Then
                            ' The same minutes-to-milliseconds conversion as in CreateDocument, so
                            ' the backup timer is armed again for the opened file.
                            _autoSaveTimer.Interval = _root.AppConfig.AutoSaveMinutes * 60 * 1000
                            _autoSaveTimer.Enabled = True
                        End If

                        _mainPanel.ResumeLayout()
                        _startPanel.ResumeLayout()
                        ribbonIconControl(_activeSystem.OperationMode) '呼び出し時も必要
                        ' The view procedure is chosen from the toggles as they stand after the
                        ' calls above, with the pipe view checked first.
                        If _pipeViewRibbonToggleButton.Pressed Then
                            PipeViewRibbonButtonClickProc(sender, e)
                        ElseIf _powerWiringViewRibbonToggleButton.Pressed Then
                            PowerWireViewRibbonButtonClickProc(sender, e)
                        Else
                            WireViewRibbonButtonClickProc(sender, e)
                        End If
                        ' SaveLoadedFile runs inside the Try, only on the drawing path. The
                        ' quotation path above does not call it here.
                        _activeDocument.SaveLoadedFile()
                    Finally
                        GlobalModule.EndControlUpdate(Me)
                        ' The main panel is refreshed after EndControlUpdate, in the Finally
                        ' block, so it is repainted even when an earlier step failed.
                        _mainPanel.Refresh() 'PaintのOnはEndControlUpdateで行なっているがダメだった
                    End Try
                End If
            End If
        End If
        RefreshAppMenu()
    End Sub

    ''' <summary>ファイルオープン時の表示オプション設定</summary>
    Private Sub LoadDisplayOptionJP(ByVal doc As Document)
        ' The CheckedChanged handlers are detached while the boxes are set from the document
        ' properties, so loading a file does not run the view-change handlers. They are attached
        ' again in the same order afterwards.
        If Not doc Is Nothing Then
            RemoveHandler _showBranchNameCheck.CheckedChanged, AddressOf viewBranchNameChanged
            RemoveHandler _showPipeLengthCheck.CheckedChanged, AddressOf viewPipeLengthChanged
            RemoveHandler _topViewCheck.CheckedChanged, AddressOf topViewChanged
            RemoveHandler _showWiringBetweenOUs.CheckedChanged, AddressOf _showWiringBetweenOUs_CheckedChanged
            RemoveHandler _showGridLinesRibbonCheckBox.CheckedChanged, AddressOf _showGridLinesRibbonCheckBox_CheckedChanged

            _showBranchNameCheck.Checked = doc.Properties.ShowBranchName
            _showPipeLengthCheck.Checked = doc.Properties.ShowPipeLength
            _topViewCheck.Checked = doc.Properties.ShowTopView
            ' _wireVisCheck takes its value from the active system's document rather than from
            ' doc, and its handlers stay attached while it changes.
            _wireVisCheck.Checked = _activeSystem.Document.PowerWiring
            _showWiringBetweenOUs.Checked = doc.Properties.ShowBetweenOudWire
            _showGridLinesRibbonCheckBox.Checked = doc.Properties.ShowGrid

            AddHandler _showBranchNameCheck.CheckedChanged, AddressOf viewBranchNameChanged
            AddHandler _showPipeLengthCheck.CheckedChanged, AddressOf viewPipeLengthChanged
            AddHandler _topViewCheck.CheckedChanged, AddressOf topViewChanged
            AddHandler _showWiringBetweenOUs.CheckedChanged, AddressOf _showWiringBetweenOUs_CheckedChanged
            AddHandler _showGridLinesRibbonCheckBox.CheckedChanged, AddressOf _showGridLinesRibbonCheckBox_CheckedChanged
        End If
    End Sub

    ''' <summary>Handles the Click event of the CloseMenuItem.</summary>
    Private Sub fileCloseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appMenu_Close.Click
        MenuClickPreRoutine()
        ' Nothing is reset if DocumentCloseValidation returns False, but RefreshAppMenu at the end
        ' runs either way.
        If (DocumentCloseValidation()) Then
            If (Not _activeDocument Is Nothing) Then
                _activeDocument.Close(False, Me)
                _activeDocument = Nothing
            End If
            If Not _activeSystem Is Nothing Then _activeSystem = Nothing '_activeDocumentのCloseで設定されるため不要だが、nothing不可なシステムがあるためボケ防止としてnothingをセット
            If Not _sdoActivePage Is Nothing Then _sdoActivePage = Nothing

            ' Clearing the wrapper's pages and its ActiveSystem keeps it from holding on to pages
            ' of the closed document.
            If Not _sdoWrapper Is Nothing Then
                If Not _sdoWrapper.Pages Is Nothing _
                    Then _sdoWrapper.Pages.Clear()
                If _sdoWrapper.ActiveSystem IsNot Nothing Then
                    _sdoWrapper.ActiveSystem = Nothing
                End If
            End If
            _pipeViewRibbonToggleButton.Pressed = True
            _wireViewRibbonToggleButton.Pressed = False
            _powerWiringViewRibbonToggleButton.Pressed = False
            ' The tool box, error list and system information tabs are put back into their own
            ' docks if they are not there, so the next opened document finds them in place.
            If Not _toolBoxC1CommandDock.Controls.Contains(_toolBoxC1DockingTab) Then
                _toolBoxC1CommandDock.Controls.Add(_toolBoxC1DockingTab)
            End If
            If Not _errorListC1CommandDock.Controls.Contains(_errorListC1DockingTab) Then
                _errorListC1CommandDock.Controls.Add(_errorListC1DockingTab)
            End If
            If Not _systemInformationC1CommandDock.Controls.Contains(_systemInformationC1DockingTab) Then
                _systemInformationC1CommandDock.Controls.Add(_systemInformationC1DockingTab)
            End If
            ClearFloorPanel()
            VisibleMainPanel(False)
            _c1Ribbon.TabPopupWidth = -1
            _c1Ribbon.Minimized = True

            'ダウングレード対応
            CloseIsometricPage()
        End If
        RefreshAppMenu()
    End Sub

    ''' <summary>Handles the import button click event.</summary>
    Private Sub importButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _importMenu_importButton.Click
        MenuClickPreRoutine()

        'インポートとアップグレードを同時にやると不整合発生するため排他制御をかける
        If _activeDocument.Softing2Level = GlobalModule.SoftingLevel2.Import OrElse _activeDocument.Softing2Level = GlobalModule.SoftingLevel2.Upgrade Then
            MessageBox.Show(GetString("D0001M0158"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim tempDoc As Document = OpenDocumentDialogAndOpen("", True, True)
        If Not tempDoc Is Nothing Then
            Dim ErrFlg As Boolean = False

            '2015/07/03 地域情報とサイクルが同じでないとインポートできない
            If tempDoc.Properties.SecondRegion <> _activeDocument.Properties.SecondRegion Then
                ErrFlg = True
            End If
            If tempDoc.Properties.Cycle <> _activeDocument.Properties.Cycle Then
                ErrFlg = True
            End If
            If ErrFlg Then
                MessageBox.Show(String.Format(GetString("D0001M0132"), tempDoc.FilePath), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If Not _sdoActivePage Is Nothing Then
                    ' Making the page's container one pixel bigger and then setting the old size
                    ' back forces a resize, which redraws the page after the message box closes.
                    ' The same two steps follow the other rejection and a cancelled dialog.
                    With _sdoActivePage.OwnerContainer
                        Dim oldSize As Size = .Size
                        .Size = New Size(oldSize.Width + 1, oldSize.Height + 1)
                        .Size = oldSize
                    End With
                End If

            ElseIf _activeDocument.AgeNumber = GlobalModule.AgeNumberKey.Ver1 AndAlso Not tempDoc.AgeNumber = GlobalModule.AgeNumberKey.Ver1 Then
                'エイジナンバーが旧形式(Ver.1)のドキュメントには
                '新形式以降のエイジナンバーのドキュメントから空間をインポートすることができない
                MessageBox.Show(GetString("D0001M0169"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If Not _sdoActivePage Is Nothing Then
                    With _sdoActivePage.OwnerContainer
                        Dim oldSize As Size = .Size
                        .Size = New Size(oldSize.Width + 1, oldSize.Height + 1)
                        .Size = oldSize
                    End With
                End If

            Else
                Dim dialog As New CopyWithTubingSystemsDialog(_activeDocument, tempDoc)
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    RefreshSystemTabAndSdoPages(False)
                    ' The refresh leaves the page in piping mode; the view the ribbon shows is taken again, as after New System.
                    If _wireViewRibbonToggleButton.Pressed Then
                        WireViewRibbonButtonClickProc(sender, e)
                    ElseIf _powerWiringViewRibbonToggleButton.Pressed Then
                        PowerWireViewRibbonButtonClickProc(sender, e)
                    End If
                    ' After the import, the active system's errors are checked again before the
                    ' system information and the error list are reloaded.
                    _activeSystem.ErrorCheck(False)
                    RefreshSystemInformation(False)     'BUG-3632 修正漏れ対応
                    ReloadErrorList()
                ElseIf Not _sdoActivePage Is Nothing Then
                    With _sdoActivePage.OwnerContainer
                        Dim oldSize As Size = .Size
                        .Size = New Size(oldSize.Width + 1, oldSize.Height + 1)
                        .Size = oldSize
                    End With
                End If
                ' The dialog is disposed whether it was confirmed or cancelled.
                dialog.Dispose()
            End If
        End If
    End Sub

    ''' <summary>印刷メニュー用クリックイベント</summary>
    Private Sub filePrintMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MenuClickPreRoutine()
        If Not _activeSystem.document Is Nothing Then
            '常時全空間のシェープスオーダーを作成しているわけではない
            'その為印刷時に全空間のシェープスオーダーを作成する
            For Each tubingSys As TubingSystem In _activeSystem.Document.TubingSystems
                ' Shape orders are collected for every system's page before the error check and
                ' the print dialog.
                tubingSys.CollectShapeOrder(tubingSys.SdoPage.Shapes)
            Next

            Dim ocount As Integer = -1
            Dim WarnResult As Boolean = False
            'エラー警告
            Dim sb As StringBuilder = New StringBuilder
            Dim num As Integer = 0
            For Each tubingSys As TubingSystem In _activeSystem.Document.TubingSystems
                If tubingSys.ErrorLists.Count > 0 Then
                    If sb.Length = 0 Then
                        sb.Append(String.Format("'{0}'", tubingSys.Text))
                    ElseIf num Mod 3 = 0 Then
                        sb.Append("、" & System.Environment.NewLine & String.Format("'{0}'", tubingSys.Text))
                    Else
                        sb.Append("、" & String.Format("'{0}'", tubingSys.Text))
                    End If
                    If tubingSys IsNot _activeSystem AndAlso ocount = -1 Then ocount = tubingSys.Key
                    num += 1
                End If
            Next
            If sb.Length > 0 Then
                ' WarnResult is True only when the user answers No, which is the default button.
                ' The print dialog then opens only on Yes, or when no system has errors.
                WarnResult = MessageBox.Show(String.Format(GetString("D0001M0008"), sb.ToString()), "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No
            End If

            If Not WarnResult Then
                For Each tubingSys As TubingSystem In _activeSystem.Document.TubingSystems
                    Dim totallength As Decimal = 0
                    For Each tubeItem As Tube In tubingSys.Tubes
                        totallength += tubeItem.Length
                    Next
                    If totallength = 0 Then
                        If tubingSys Is _activeSystem Then
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next
                If Not WarnResult Then
                    _root.Dialogs.ShowPrintDialog()
                End If
            End If
        End If
    End Sub

End Class
