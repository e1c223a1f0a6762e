' Drives the main window's start-up and mode-change flows and its edit ribbon commands. Quotation,
' design and drag-and-drop starts each run a short chain of modal dialogs over a Document. When a
' chain succeeds, the code points the shared fields _activeDocument, _activeSystem, _sdoActivePage
' and _sdoWrapper at the chosen system and resets the page view, ribbon and panels. When a chain
' fails, the new document is closed and those fields are cleared. QuotationEnd hands confirmed
' quotation systems to ChangeDDMode, which auto-tubes them and switches them to drag-and-drop
' mode. The cut, copy, paste, undo, redo and delete handlers act on _sdoActivePage and then run
' the wrapper's refresh-and-redraw sequence.
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility

Partial Public Class MainWindow
    Inherits BaseMainWindow

    '-#4210 20220603 S
    '2.1.11のアップデートで通常見積データを流用した場合、
    '固定VRFから選択した条件で作成した図面でエラーが起きる#4210
    '-#4210 20220603 E
#Region "EndEdit"
#Region "QuotationMode Methods"
    ''' <summary>
    ''' Runs a two-state loop: the property dialog, then an indoor-unit selection dialog. Abort from
    ''' the selection dialog goes back to the property dialog; the result is True only when the
    ''' selection ends with OK or Ignore. When isNewSystem is set, the property dialog gets a
    ''' different caption and the active system is neither switched to quotation mode nor
    ''' reactivated on Abort.
    ''' </summary>
    Private Function QuotationModeProc(ByVal doc As Document, Optional ByVal isNewSystem As Boolean = False) As Boolean

        ' The loop ends only when a branch sets state to None.
        Dim state As QuotationModeStateKeys = QuotationModeStateKeys.FileProperty
        Dim hasSelected As Boolean = False
        Dim propMode As PropertyMode = PropertyMode.Quotation
        ' Holds the properties checked in the last property dialog pass and is handed back to the
        ' next FileProperty, so the dialog reopens with those checks after an Abort.
        Dim checkeKeyValues As System.Collections.Generic.List(Of KeyValuePair(Of String, Object)) = Nothing
        '#4174 20220506
        Dim fPropertyCustom As Boolean = False
        ' These flags pick the selection dialog. They are tested in the order custom, large PAC,
        ' general LC, so if more than one is true the earlier one wins.
        Dim fPropertyGeneralLC As Boolean = False
        Dim fPropertyLargePAC As Boolean = False

        While state <> QuotationModeStateKeys.None
            Select Case state
                Case QuotationModeStateKeys.FileProperty
                    Dim propertyDialog As New FileProperty(_root, propMode, doc, Nothing, checkeKeyValues)
                    If isNewSystem Then
                        propertyDialog.Text = getString("D0001F0318")
                    End If
                    propertyDialog.StartPosition = FormStartPosition.CenterScreen
                    If propertyDialog.ShowDialog(Me) = DialogResult.OK Then
                        '#4174 20220506
                        fPropertyCustom = propertyDialog.IsSelectCustom() OrElse propertyDialog.IsPacCustomJP()
                        ' Recomputed on every OK pass, so going back through Abort and choosing
                        ' differently changes which selection dialog opens next.
                        fPropertyGeneralLC = propertyDialog.GeneralLCQuotation()
                        fPropertyLargePAC = propertyDialog.IsLargePacQuotation()
                        ' The previous list is emptied before the dialog's new list replaces it.
                        If checkeKeyValues IsNot Nothing Then
                            checkeKeyValues.Clear()
                            checkeKeyValues = Nothing
                        End If
                        checkeKeyValues = propertyDialog.GetCheckedProperties
                        ' For an existing system, its mode is set here, before the selection
                        ' dialog runs.
                        If isNewSystem = False Then
                            doc.ActiveSystem.OperationMode = OperationModeKeys.QuotationMode
                        End If
                        'System Division Check
                        If propertyDialog.SelectedSystemDivision Is Nothing Then
                            ' The division is cleared on _activeDocument's active system, not on
                            ' doc's.
                            _activeDocument.ActiveSystem.SystemDivision = Nothing
                        Else
                            ' ChangedSystemType is called only when the key differs, so confirming
                            ' the same division leaves the system as it was.
                            If Not _activeDocument.ActiveSystem.SystemDivisionKey = propertyDialog.SelectedSystemDivision.Key Then
                                _sdoWrapper.ChangedSystemType(_activeDocument.ActiveSystem, propertyDialog.SelectedSystemDivision, _activeDocument.ActiveSystem.UnitType, 0, False, False)
                            End If
                        End If
                        state = QuotationModeStateKeys.SelectIndoorUnit
                    Else
                        ' Cancelling the property dialog ends the loop; hasSelected is never set
                        ' True on this path, so the function returns False.
                        state = QuotationModeStateKeys.None
                        fPropertyCustom = False
                        fPropertyLargePAC = False
                    End If
                    ' Disposed only after all its results have been read above.
                    propertyDialog.Dispose()
                Case QuotationModeStateKeys.SelectIndoorUnit
                    ' The window state is saved before the dialog opens; it is put back afterwards
                    ' only for quotation-only users.
                    Dim bkWinState As FormWindowState = Me.WindowState
                    Dim dialogSelect As System.Windows.Forms.Form = Nothing
                    If fPropertyCustom Then
                        '#4174 20220506
                        dialogSelect = New LC_QuotationDialog("", _root, _sdoWrapper, doc, LC_QuotationDialog.CustomCalleds.System)
                        '#4319 2022/06/22 S
                    ElseIf fPropertyLargePAC Then
                        dialogSelect = New LargePAC_QuotationDialog(_root, doc)
                    ElseIf fPropertyGeneralLC Then
                        '#4319 2022/06/22 E
                        dialogSelect = New LC_QuotationGeneral(_root, doc, Nothing)
                    Else
                        dialogSelect = New SelectIndoorUnitDialog("", _root, doc, isNewSystem)
                    End If
                    If dialogSelect IsNot Nothing Then
                        dialogSelect.StartPosition = FormStartPosition.CenterScreen
                    End If

                    ' OK and Ignore both count as a selection, Abort returns to the property
                    ' dialog, and Cancel ends with no selection. Any other result leaves state at
                    ' SelectIndoorUnit, so the selection dialog is shown again.
                    Select Case dialogSelect.ShowDialog(Me)
                        Case DialogResult.OK, DialogResult.Ignore
                            state = QuotationModeStateKeys.None
                            hasSelected = True

                        Case DialogResult.Abort
                            state = QuotationModeStateKeys.FileProperty
                            If Not isNewSystem Then
                                ' Re-reads and activates the document's active system, so the
                                ' property dialog reopens against the current system.
                                _activeSystem = _activeDocument.ActiveSystem
                                _activeSystem.Activate()
                            End If

                        Case DialogResult.Cancel
                            state = QuotationModeStateKeys.None
                            hasSelected = False

                    End Select
                    dialogSelect.Dispose()
                    If RootConstants.IsQuotationOnlyUser Then
                        Me.WindowState = bkWinState
                    End If
            End Select
        End While

        Return hasSelected

    End Function

    ''' <summary>
    ''' Shows the indoor-unit selection for _activeDocument. OK refreshes the tabs and pages and
    ''' then converts the quotation systems through ChangeDDMode. Any other result disposes the
    ''' active document and system and sets both fields to Nothing.
    ''' </summary>
    Private Sub QuotationEnd()

        Dim dialogSelect As New SelectIndoorUnitDialog("", _root, _activeDocument, False)

        ' Captured after the dialog is built and restored only in the non-OK branch.
        Dim bkWinState As FormWindowState = Me.WindowState
        Select Case dialogSelect.ShowDialog(Me)
            Case DialogResult.OK
                ' The tabs and pages are refreshed before ChangeDDMode walks the systems and uses
                ' their pages.
                Me.RefreshSystemTabAndSdoPages(False)
                Call ChangeDDMode()

            Case Else 'DialogResult.Ignore, DialogResult.Cancel
                If RootConstants.IsQuotationOnlyUser Then
                    Me.WindowState = bkWinState
                End If
                If _activeDocument IsNot Nothing Then
                    _activeDocument.Dispose()
                    _activeDocument = Nothing
                End If
                If _activeSystem IsNot Nothing Then
                    ' The active page's Tag is cleared before the system is disposed.
                    If _sdoActivePage IsNot Nothing Then
                        _sdoActivePage.Tag = Nothing
                    End If
                    _activeSystem.Dispose()
                    _activeSystem = Nothing
                End If

        End Select
        dialogSelect.Dispose()

    End Sub

    ''' <summary>
    ''' For each editable system still in quotation mode, this activates it, refreshes its
    ''' connection tubes, auto-tubes it and switches it to drag-and-drop mode. It then restores the
    ''' system that was active before and refreshes the tabs, lists, scroll position and ribbon.
    ''' Layout is suspended inside the Try and always resumed in the Finally.
    ''' </summary>
    Private Sub ChangeDDMode()

        Try
            Me._mainPanel.SuspendLayout()
            Me._startPanel.SuspendLayout()
            ' Saved because the loop below reassigns _activeSystem for every converted system.
            Dim selectd As TubingSystem = _activeSystem
            '#5533 20220830
            Dim tsList = _activeDocument.TubingSystems.Where(Function(tsRow)
                                                                 ' Where runs lazily during the For Each and tests
                                                                 ' each row once, before its body. Switching that
                                                                 ' row's mode inside the loop therefore does not drop
                                                                 ' it from the iteration.
                                                                 Return tsRow.OperationMode = OperationModeKeys.QuotationMode AndAlso tsRow.IsEditable
                                                             End Function)
            ' Each system is made the active one in the window, the wrapper and the page before
            ' tubing, because the wrapper calls below act on the active system.
            For Each tsRow As TubingSystem In tsList
                _activeSystem = tsRow
                _activeSystem.Activate()
                _activeSystem.Connection.RefreshOutdoorUnitConnectionTubes()
                _sdoWrapper.ActiveSystem = _activeSystem
                _sdoActivePage = _activeSystem.SdoPage
                ' Each converted page starts at 100% zoom at the origin.
                _sdoActivePage.SetZoom(100, New Point(0, 0))
                ' Custom systems get their combination drawn first. They are auto-tubed only when
                ' they have outdoor units, so a custom system with none skips tubing.
                If _activeSystem.IsCustom Then _sdoWrapper.DrawCombinationCustom()
                If _activeSystem.IsCustom Then
                    If _activeSystem.OutdoorUnits.Any Then
                        _activeSystem.AutoTubing(False)
                    End If
                Else
                    ' Large PAC systems call GetPACUnits(True) before auto-tubing; all other
                    ' non-custom systems are auto-tubed directly.
                    If _activeSystem.isLargePAC Then
                        '3623 Auto set quotation mode setting number original data 22/2/3 START
                        _activeSystem.GetPACUnits(True)
                        '3623 Auto set quotation mode setting number original data 22/2/3 END
                        _activeSystem.AutoTubing(False)
                    Else
                        _activeSystem.AutoTubing(False)
                    End If
                End If
                ' The undo history and selection are cleared, so the generated tubing is not left
                ' as undoable steps.
                _sdoActivePage.UndoBuffers.Clear()
                _sdoActivePage.Selection.Clear()
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(False)
                ' The mode changes only after the post-edit procedure has run on the system.
                _activeSystem.OperationMode = OperationModeKeys.DragAndDropMode
            Next
            ' Puts back the system that was active before the loop, so the user stays on the same
            ' tab.
            selectd.Activate()
            _activeSystem = selectd
            Me.RefreshSystemTabAndSdoPages(False)
            _sdoActivePage = _activeSystem.SdoPage
            _sdoWrapper.ActiveSystem = _activeSystem
            RefreshListViewItem()
            RefreshSystemInformation(False)
            LoadDisplayOption()
            ' Calls the tab-change handler directly to resync the panels to the restored system.
            Me._systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)

            ' Setting each scrollbar to its Minimum scrolls the page to its top-left.
            _sdoActivePage.WindowVScrollBar.Value = _sdoActivePage.WindowVScrollBar.Minimum
            _sdoActivePage.WindowHScrollBar.Value = _sdoActivePage.WindowHScrollBar.Minimum

            'v1.9.0.5 #902(2020.3.10)
            VisibleMainPanel(True)
            ' Expands the ribbon if it is minimized, so the Home tab selected next is visible.
            If _c1Ribbon.Minimized Then
                _ribbonSizeChanger_Click(Nothing, Nothing)
            End If
            _c1Ribbon.SelectedTab = Me._ribbonTab_Home
        Finally
            ' Runs even if a step above throws, so the panels never stay suspended.
            Me._mainPanel.ResumeLayout()
            Me._startPanel.ResumeLayout()
        End Try
    End Sub

#End Region
#End Region
    ''' <summary>
    ''' Starts a new design-mode document with _fixedVRF True. If DesignModeProc succeeds, the first
    ''' system becomes active and every ordinary page is reset. Otherwise both the new document and
    ''' _activeDocument are closed and disposed, and the shared fields are cleared. The app menu is
    ''' refreshed either way.
    ''' </summary>
    Private Sub _startDesignModeLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _startDesignModeLinkLabel.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        Call WaitFixedDatas()
        '-#4210 20220603 S
        '2.1.11のアップデートで通常見積データを流用した場合、
        '固定VRFから選択した条件で作成した図面でエラーが起きる#4210
        _fixedVRF = True
        '-#4210 20220603 E
        Dim doc As Document = CreateDocument()
        ' DesignModeProc reads _activeSystem as soon as it starts, so _activeSystem must already
        ' refer to a system before that call.
        SetNewDocument(doc)

        If DesignModeProc(doc, DesignModeStateKeys.FileProperty) Then
            Me._mainPanel.SuspendLayout()
            Me._startPanel.SuspendLayout()
            Me.RefreshSystemTabAndSdoPages(False)
            ' The first system is activated, and _activeSystem is then read back from the
            ' collection's ActiveSystem.
            doc.TubingSystems.ItemAt(0).Activate()

            _activeSystem = doc.TubingSystems.ActiveSystem
            _systemC1DockingTab.SelectedTab = _activeSystem.TabPage
            _sdoActivePage = _activeSystem.SdoPage
            _sdoWrapper.ActiveSystem = _activeSystem
            _activeSystem.SdoPage.Draw()
            Me.RefreshListViewItem()
            RefreshSystemInformation(False)
            Me.ReloadErrorList()
            LoadDisplayOption()

            Me._systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)

            For Each ts As TubingSystem In Me._activeDocument.TubingSystems
                ' Pages titled Central Controls, Ventilators or ERV keep their zoom and scroll;
                ' every other page goes to 100% and scrolls to its top-left.
                If ts.Text <> "Central Controls" AndAlso ts.Text <> "Ventilators" AndAlso ts.Text <> "ERV" Then
                    ts.SdoPage.SetZoom(100, New Point(0, 0))
                    ts.SdoPage.WindowVScrollBar.Value = ts.SdoPage.WindowVScrollBar.Minimum
                    ts.SdoPage.WindowHScrollBar.Value = ts.SdoPage.WindowHScrollBar.Minimum
                End If
            Next

            'v1.9.0.1
            VisibleMainPanel(True)
            '
            If _c1Ribbon.Minimized Then
                _ribbonSizeChanger_Click(Nothing, Nothing)
            End If
            Me._c1Ribbon.SelectedTab = Me._ribbonTab_Home

            Me._mainPanel.ResumeLayout()
            Me._startPanel.ResumeLayout()
        Else
            ' On failure the new document is closed with False and disposed, and so is whatever
            ' _activeDocument holds.
            doc.Close(False, Me)
            doc.Dispose()
            doc = Nothing
            If _activeDocument IsNot Nothing Then
                _activeDocument.Close(False, Me)
                _activeDocument.Dispose()
                _activeDocument = Nothing
            End If
            If _activeSystem IsNot Nothing Then
                _activeSystem = Nothing
            End If
            If _sdoActivePage IsNot Nothing Then
                _sdoActivePage = Nothing
            End If
        End If

        ' Runs on both outcomes, so the menu matches whether a document is now open.
        RefreshAppMenu()
        Me.Cursor = Cursors.Default

    End Sub

#Region "DesignMode Methods"
    ''' <summary>
    ''' Runs a two-state loop: the design-mode property dialog, then the system-add DesignDialog.
    ''' Abort from DesignDialog returns to the property dialog. On success, Calculation runs on
    ''' every tubing system in doc and the result is True. modeKey lets a caller start at either
    ''' state.
    ''' </summary>
    Private Function DesignModeProc(ByVal doc As Document, Optional ByVal modeKey As DesignModeStateKeys = DesignModeStateKeys.FileProperty) As Boolean

        Dim hasAdditioned As Boolean = False
        ' Reads _activeSystem.OperationMode, so _activeSystem must not be Nothing on entry.
        Dim operationMode_ As OperationModeKeys = _activeSystem.OperationMode
        Dim currState As DesignModeStateKeys

        While modeKey <> DesignModeStateKeys.None
            currState = modeKey

            Select Case currState

                Case DesignModeStateKeys.FileProperty '<物件情報入力ダイアログの表示>
                    Dim propertyDialog As Form = New FileProperty(_root, PropertyMode.Design, doc, Nothing, Nothing)
                    propertyDialog.StartPosition = FormStartPosition.CenterScreen
                    ' Any result other than OK ends the loop without adding.
                    Select Case propertyDialog.ShowDialog(Me)
                        Case DialogResult.OK
                            modeKey = DesignModeStateKeys.SelectIndoorUnit
                        Case Else
                            modeKey = DesignModeStateKeys.None
                    End Select
                    propertyDialog.Dispose()

                Case DesignModeStateKeys.SelectIndoorUnit '<システム追加ダイアログの表示>
                    Dim designForm As Form = New DesignDialog(_root, doc, True, False)
                    designForm.StartPosition = FormStartPosition.CenterScreen
                    ' Results other than OK, Abort or Cancel leave modeKey unchanged, so
                    ' DesignDialog is shown again.
                    Select Case designForm.ShowDialog(Me)
                        Case DialogResult.OK
                            modeKey = DesignModeStateKeys.None
                            hasAdditioned = True
                        Case DialogResult.Abort
                            modeKey = DesignModeStateKeys.FileProperty
                        Case DialogResult.Cancel
                            modeKey = DesignModeStateKeys.None
                            hasAdditioned = False
                    End Select
                    designForm.Dispose()
            End Select
        End While

        ' Recalculation runs only when a system was added.
        If hasAdditioned Then
            For Each ts As TubingSystem In doc.TubingSystems
                Call ts.Calculation()
            Next
        End If
        Return hasAdditioned

    End Function
#End Region
    ''' <summary>
    ''' Starts a new drag-and-drop document with _fixedVRF False, behind a single property dialog.
    ''' On success, the active system is switched to drag-and-drop mode and the window is refreshed.
    ''' For IMS products, the combination is also drawn and auto-tubed. On failure the documents are
    ''' closed and the fields cleared, the same as the design-mode start.
    ''' </summary>
    Private Sub _startDragAndDropModeLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _startDragAndDropModeLinkLabel.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        Call WaitFixedDatas()
        '-#4210 20220603 S
        '2.1.11のアップデートで通常見積データを流用した場合、
        '固定VRFから選択した条件で作成した図面でエラーが起きる#4210
        _fixedVRF = False
        '-#4210 20220603 E

        Dim doc As Document = CreateDocument()
        SetNewDocument(doc)

        If DragAndDropModeProc(doc) Then
            Me._mainPanel.SuspendLayout()
            Me._startPanel.SuspendLayout()
            ' Relies on _activeSystem already referring to the new document's system.
            _activeSystem.OperationMode = OperationModeKeys.DragAndDropMode
            _sdoWrapper.ActiveSystem = _activeSystem

            Me.RefreshSystemTabAndSdoPages(False)
            Me.RefreshListViewItem()
            RefreshSystemInformation(False)
            LoadDisplayOption()

            ' For IMS products, the combination is drawn and tubed automatically. The undo buffer
            ' is then cleared, so that generated layout cannot be undone, before the post-edit
            ' refresh and redraw.
            If _activeSystem.Product = ProductEnum.IMS Then
                _sdoWrapper.DrawCombinationIMS()
                _activeSystem.AutoTubing(False)
                _activeSystem.SdoPage.UndoBuffers.Clear()
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(False)
                _sdoActivePage.Draw()
            End If
            Me._systemC1DockingTab_SelectedTabChanged(Nothing, Nothing)

            ' Unlike the design-mode start, every system's scrollbars are reset here, including
            ' the special pages; only the active page's zoom is set.
            For Each ts As TubingSystem In _activeDocument.TubingSystems
                ts.SdoPage.WindowVScrollBar.Value = ts.SdoPage.WindowVScrollBar.Minimum
                ts.SdoPage.WindowHScrollBar.Value = ts.SdoPage.WindowHScrollBar.Minimum
            Next

            _sdoActivePage.SetZoom(100, New Point(0, 0))

            'v1.9.0.1
            VisibleMainPanel(True)
            '

            If _c1Ribbon.Minimized Then
                _ribbonSizeChanger_Click(Nothing, Nothing)
            End If
            Me._c1Ribbon.SelectedTab = Me._ribbonTab_Home
            Me._mainPanel.ResumeLayout()
            Me._startPanel.ResumeLayout()
        Else
            doc.Close(False, Me)
            doc.Dispose()
            doc = Nothing
            If _activeDocument IsNot Nothing Then
                _activeDocument.Close(False, Me)
                _activeDocument.Dispose()
                _activeDocument = Nothing
            End If
            If _activeSystem IsNot Nothing Then
                _activeSystem = Nothing
            End If
            If _sdoActivePage IsNot Nothing Then
                _sdoActivePage = Nothing
            End If
        End If

        RefreshAppMenu()
        ' Runs on both outcomes. After a failure _activeDocument is Nothing, so the check changes
        ' nothing.
        VentilatorTabVisibleCheckByAgeNumber()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Outside simple mode, sets the visibility of every system tab titled Ventilators. The tab is
    ''' shown only when some fixed ventilator, with both it and its division not hidden, passes the
    ''' age test. If the document's second region is marked VentilatorLess, the method returns
    ''' without touching the tab. In simple mode, or with no document, it does nothing.
    ''' </summary>
    Private Sub VentilatorTabVisibleCheckByAgeNumber()

        If Not RootConstants.IsSimpleMode AndAlso _activeDocument IsNot Nothing _
            AndAlso _activeDocument.Properties IsNot Nothing Then
            Dim region As SecondRegionKeys = _activeDocument.Properties.SecondRegion
            ' The early exit leaves the tab's visibility as it already was; it does not hide it.
            If FixedDatas.Region_ModelEnums.ContainsKey(region) AndAlso FixedDatas.Region_ModelEnums(region).VentilatorLess Then
                Exit Sub
            End If
        End If

        If Not RootConstants.IsSimpleMode AndAlso _activeDocument IsNot Nothing Then
            Dim isVentilatorTabVisible As Boolean = False
            ' With no ventilator divisions and no ventilators the flag stays False, so the tab is
            ' hidden.
            If FixedDatas.VentilatorDivisions.Count > 0 OrElse FixedDatas.Ventilators.Count > 0 Then
                '#3623 2021/06/11 S
                'MSZA-0254で追加されたVAM25NVMLを「条件が満たされたため表示していたが条件に関わらず設置がなければ非表示にしたい」#3623
                For Each fv As FixedVentilator In FixedDatas.Ventilators
                    ' A ventilator counts only if it and its division are not hidden and the
                    ' division exists.
                    If fv.HideFlag = False AndAlso Not fv.Division Is Nothing AndAlso fv.Division.HideFlag = False Then
                        ' The test passes if either side has an age set. For example, a document
                        ' at NonSet and a ventilator at AgeNonSet fails, and that ventilator is
                        ' skipped.
                        If _activeDocument.AgeNumber <> AgeNumber.NonSet OrElse fv.AgeNumber <> AgeNumber.AgeNonSet Then
                            isVentilatorTabVisible = True
                            Exit For
                        End If
                    End If
                Next
            End If
            For Each ts As TubingSystem In _activeDocument.TubingSystems
                If ts.Text = "Ventilators" Then
                    'UIのタブが非表示である場合の対応　#3538
                    '増設する必要がある場合にタブ選択ができないため増設ができない#3538
                    ts.TabPage.TabVisible = isVentilatorTabVisible
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Shows the drag-and-drop property dialog once. The result is True only for OK; Cancel, Ignore
    ''' and any other result give False.
    ''' </summary>
    Private Function DragAndDropModeProc(ByVal doc As Document) As Boolean
        Dim ret As Boolean = False
        Dim propMode = PropertyMode.DragDrop
        Dim propertyDialog As New FileProperty(_root, propMode, doc, Nothing, Nothing)
        propertyDialog.StartPosition = FormStartPosition.CenterScreen
        Select Case propertyDialog.ShowDialog(Me)
            Case DialogResult.OK
                ret = True
            Case DialogResult.Cancel, DialogResult.Ignore
                ret = False
        End Select
        propertyDialog.Dispose()
        Return ret
    End Function

#Region "Edit Ribbon Button Method"
    ''' <summary>
    ''' Cut runs only when the page allows both copy and delete. It copies, then deletes, then runs
    ''' the wrapper's refresh and redraw.
    ''' </summary>
    Private Sub _cutRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cutRibbonButton.Click
        If (Me._cutRibbonButton.Enabled = True) Then
            Dim prvCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.CanCopy AndAlso _sdoActivePage.CanDelete Then
                _sdoActivePage.Copy()
                _sdoActivePage.Delete()
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(True)
                _sdoActivePage.Draw()
                ' Records whether the clipboard came from the Ventilators page; paste uses this to
                ' limit where it can go.
                _canPasteInHeatExchangers = _activeSystem.Text = "Ventilators"
            End If
            System.Windows.Forms.Cursor.Current = prvCursor
        End If
    End Sub

    Private Sub _copyRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _copyRibbonButton.Click
        If (Me._copyRibbonButton.Enabled = True) Then
            If _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.CanCopy Then
                _sdoActivePage.Copy()
                _canPasteInHeatExchangers = _activeSystem.Text = "Ventilators"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pasting is refused on Central Controls and when the clipboard's origin does not match the
    ''' target. For example, content copied from Ventilators makes the flag True; pasting into an
    ''' ordinary system gives False Xor True = True, and the Not turns it into False, so nothing is
    ''' pasted.
    ''' </summary>
    Private Sub _pasteRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pasteRibbonButton.Click
        If (Me._pasteRibbonButton.Enabled = True) Then
            If _activeSystem IsNot Nothing AndAlso
                _activeSystem.Text <> "Central Controls" AndAlso
                Not ((_activeSystem.Text = "Ventilators") Xor _canPasteInHeatExchangers) AndAlso
                _sdoActivePage.CanPaste Then
                Dim prvCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                _sdoActivePage.Paste()
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(True)
                _sdoActivePage.Draw()
                System.Windows.Forms.Cursor.Current = prvCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undo suppresses after-edit events while it runs and clears that suppression in the Finally.
    ''' If Undo throws, the undo buffers are cleared and the manual wiring is re-optimized. The
    ''' refresh and redraw below run in both cases.
    ''' </summary>
    Private Sub _undoRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _undoRibbonButton.Click
        If (Me._undoRibbonButton.Enabled = True) Then
            If _sdoActivePage Is Nothing OrElse _sdoActivePage.CanUndo = False Then Exit Sub
            Dim prvCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' The flag is set before Undo so the page's own after-edit handling stays out of
                ' it; the wrapper's post-edit procedure is called explicitly afterwards instead.
                _activeSystem.AfterEditEventCancel = True
                _sdoActivePage.Undo()
            Catch ex As Exception
                '#3669 AutoTubing texts in Undo/Redo due to negative indicies in undoBuffers
                _activeSystem.SdoPage.UndoBuffers.Clear()
                ' After a failure the history is gone, so the wiring is rebuilt from the drawing
                ' as it stands.
                _activeSystem.Drawing.OptimizeManualWiring() 'refresh
            Finally
                _activeSystem.AfterEditEventCancel = False
            End Try
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(True)
            _sdoActivePage.Draw()
            System.Windows.Forms.Cursor.Current = prvCursor
        End If
    End Sub

    ''' <summary>
    ''' Mirrors undo: events are suppressed during Redo, and a failure clears the buffers and
    ''' re-optimizes the wiring before the common refresh.
    ''' </summary>
    Private Sub _redoRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _redoRibbonButton.Click
        If (Me._redoRibbonButton.Enabled = True) Then
            If _sdoActivePage Is Nothing OrElse _sdoActivePage.CanRedo = False Then Exit Sub
            Dim prvCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Try
                _activeSystem.AfterEditEventCancel = True
                _sdoActivePage.Redo()
            Catch ex As Exception
                '#3669 AutoTubing texts in Undo/Redo due to negative indicies in undoBuffers
                _activeSystem.SdoPage.UndoBuffers.Clear()
                _activeSystem.Drawing.OptimizeManualWiring() 'refresh
            Finally
                _activeSystem.AfterEditEventCancel = False
            End Try
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(True)
            _sdoActivePage.Draw()
            System.Windows.Forms.Cursor.Current = prvCursor
        End If
    End Sub

    Private Sub TreatUndoBuffer(ByVal obj As Object)

    End Sub

    ''' <summary>
    ''' Delete runs only when the wrapper is in Normal action mode and the page allows it. The
    ''' Central Controls page is refreshed by rebuilding its image; other pages are redrawn.
    ''' </summary>
    Private Sub _deleteRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteRibbonButton.Click
        If _sdoActivePage IsNot Nothing AndAlso _sdoActivePage.CanDelete AndAlso _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal Then
            Dim prvCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                _sdoActivePage.Delete()
                _sdoWrapper.SetRefreshFlg_All(True)
                _sdoWrapper.AfterEditProcedure(True)
                If _activeSystem IsNot Nothing AndAlso _activeSystem.Text = "Central Controls" Then
                    CentralControlImage.RefreshImage(_activeDocument, Nothing)
                Else
                    _sdoActivePage.Draw()
                End If
            Finally
                ' The Finally puts the cursor back even if the delete or refresh throws.
                System.Windows.Forms.Cursor.Current = prvCursor
            End Try
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Returns whether the unit list has any items. When a control is passed, it must also be
    ''' enabled. Only ribbon buttons and menu items are recognised; any other object leaves
    ''' objEnabled False, so the result is False. For example, an enabled menu item with an empty
    ''' list also gives False.
    ''' </summary>
    Public Function GetCanUseMenu(Optional ByVal obj As Object = Nothing) As Boolean
        'SystemTab=>MainPropertyGrid=>Drawing(CurrentFigure) & Ribbon & MenuStrip<=SystemStatus
        'Ctrl+V=>Paste()のためAppMenu(右クリックメニュー)は不要と判断
        Dim canUse As Boolean = False
        ' The list having at least one item is the only condition checked when no control is
        ' passed.
        Dim sysExists As Boolean = _unitListView.Items.Count > 0
        Dim showFlag As Boolean = False
        If sysExists Then
            showFlag = True
        Else
            showFlag = False
        End If
        If obj Is Nothing Then
            canUse = showFlag
        Else
            Dim objEnabled As Boolean = False
            Select Case True
                Case TypeOf obj Is C1.Win.C1Ribbon.RibbonButton
                    objEnabled = CType(obj, C1.Win.C1Ribbon.RibbonButton).Enabled
                Case TypeOf obj Is System.Windows.Forms.ToolStripMenuItem
                    objEnabled = CType(obj, System.Windows.Forms.ToolStripMenuItem).Enabled
            End Select
            If Not objEnabled Then
                canUse = objEnabled
            Else
                canUse = showFlag
            End If
        End If
        Return canUse
    End Function

#Region "Move Panel"

#End Region

End Class
