' Keeps the main window's system tabs, ribbon and menus in step with the active document and the
' application mode. Context menu items get localized text from their Tag keys, applied recursively
' through their drop-downs. RefreshSystemTabAndSdoPages seeds an empty document with a default
' tubing system plus central control, ventilator and ERV systems. It then rebuilds the docking
' tab's pages from the document's systems, hiding some by region, mode and ventilator
' availability, and reselects the active system while the tab-change handler is detached. The
' remaining methods copy document and mode state onto ribbon controls and work out which kind of
' tab is selected.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.C1PrintDocument.Section

Imports VALVIRIO.SystemDrawing.Model.PipeSizeData
Imports VALVIRIO.SystemDrawing.Model.CapabilitiesData
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.SupportEquipmentsData

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Imports Belnedex.DrawingObjects
Imports System.Windows.Forms.DataVisualization.Charting
Imports Belnedex.Win.Drawing.WinControl
Imports Belnedex.CadDrawing

Imports MultiLanguageUtility
Imports ExcelCreator
Imports C1.C1PrintDocument.Layout.Row
Imports C1.C1PrintDocument
Imports ST.Common

Partial Public Class MainWindow
    Inherits BaseMainWindow

    ''' <summary>
    ''' Walks the top-level items of the three context menus and passes each menu item to the
    ''' recursive overload; the TryCast skips separators and any other item that is not a
    ''' ToolStripMenuItem. The accessory-group menu text goes through TextTools.ReplaceAmpersand on
    ''' its own, between the second and third menus.
    ''' </summary>
    Private Sub InitializeContextMenuStrip()
        Dim tabMenu As ToolStripMenuItem
        For Each item As ToolStripItem In _tabContextMenuStrip.Items
            tabMenu = TryCast(item, ToolStripMenuItem)
            If tabMenu IsNot Nothing Then
                InitializeContextMenuStrip(tabMenu)
            End If
        Next
        For Each item As ToolStripItem In _editContextMenuStrip.Items
            tabMenu = TryCast(item, ToolStripMenuItem)
            If tabMenu IsNot Nothing Then
                InitializeContextMenuStrip(tabMenu)
            End If
        Next
        _fssvAccGroupMenu.Text = TextTools.ReplaceAmpersand(_fssvAccGroupMenu.Text)
        For Each item As ToolStripItem In _recentRemoveContextMenuStrip.Items
            tabMenu = TryCast(item, ToolStripMenuItem)
            If tabMenu IsNot Nothing Then
                InitializeContextMenuStrip(tabMenu)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces the item's text with the string looked up by its Tag key, then recurses into
    ''' DropDownItems so nested menus are translated too. A missing or empty Tag, an empty lookup
    ''' result, or the "----" result leaves the existing text unchanged.
    ''' </summary>
    Private Sub InitializeContextMenuStrip(ByVal context As ToolStripMenuItem)
        Dim msgText As String
        If context.Tag IsNot Nothing Then
            If context.Tag.ToString.Length > 0 Then
                msgText = getString(context.Tag.ToString)
                If Not String.IsNullOrEmpty(msgText) AndAlso msgText <> "----" Then
                    context.Text = msgText
                End If
            End If
        End If
        For Each item As ToolStripMenuItem In context.DropDownItems
            InitializeContextMenuStrip(item)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every system tab and drawing page for the active document. When fixedVRF is True, a
    ''' newly seeded default system is VRF whatever the configured default product is.
    ''' </summary>
    Private Sub RefreshSystemTabAndSdoPages(Optional ByVal fixedVRF As Boolean = False)

        ' Raised for the whole clear-and-reinsert of tab pages and lowered before the active tab
        ' is selected again.
        _isRefreshTabPages = True

        ' Seeding happens only when the document has no tubing systems. The order of the Add calls
        ' fixes the tab order: default system, central controls, ventilators, ERV.
        If _activeDocument.TubingSystems.Count = 0 Then
            Dim newSys As TubingSystem
            Dim defOutdoorUnit As FixedOutdoorUnit = Nothing

            newSys = _activeDocument.TubingSystems.Add()

            newSys.Text = _activeDocument.TubingSystems.GetUniqueText(getString("D0001M0195"))

            ' The VRF branch sets single phase and no anti-corrosion and leaves UnitType as
            ' created.
            If fixedVRF OrElse _root.AppConfig.DefaultProDuct = ProductEnum.VRF Then
                newSys.Product = ProductEnum.VRF
                newSys.PhazeType = PhaseKeys.One
                newSys.AntiCorrosion = False
            Else
                newSys.Product = _root.AppConfig.DefaultProDuct

                Dim isAntiCorrosion = newSys.AntiCorrosion
                Dim reduceFixedOutdoorUnit = False
                ' The first entry of the usable-unit dictionary becomes the default outdoor unit.
                ' If that list is empty, the fallback is the global outdoor unit list filtered by
                ' ActiveOUs, with the multi and relay flags taken from the default product.
                Dim outdoorUnitList = GetUsableLCOutdoorUnits(FixedDatas.SystemDivisions(_root.AppConfig.DefaultSystem), _activeDocument.Properties.SecondRegion, _activeDocument.Properties.Cycle,
                                                                  _root.AppConfig.AcPowerPhase,
                                                                  isAntiCorrosion,
                                                                  reduceFixedOutdoorUnit,
                                                                  newSys.UnitType, newSys.LcType,
                                                                  False, False)

                If Not IsNothing(outdoorUnitList) AndAlso outdoorUnitList.Count > 0 Then
                    defOutdoorUnit = outdoorUnitList.Values.First
                Else
                    Dim [global] As New LocalFuncDataBase
                    [global].IsMultiUnit = _root.AppConfig.DefaultProDuct = ProductEnum.MULTI
                    [global].IsRelay = _root.AppConfig.DefaultProDuct = ProductEnum.RELAY
                    Dim list = FixedDatas.OutdoorUnits.Where(AddressOf [global].ActiveOUs)
                    If list IsNot Nothing AndAlso list.Count > 0 Then
                        defOutdoorUnit = list.First
                    End If
                End If

                ' If neither list yields a unit, the system falls back to VRF even though a
                ' different default product was configured.
                If defOutdoorUnit Is Nothing Then
                    newSys.Product = ProductEnum.VRF
                    newSys.PhazeType = PhaseKeys.One
                    newSys.AntiCorrosion = False
                Else
                    newSys.Product = _root.AppConfig.DefaultProDuct

                    ' Phase 0 maps to single phase and 1 to three phase; any other value is
                    ' treated as single phase.
                    Select Case defOutdoorUnit.Phase
                        Case 0
                            newSys.PhazeType = PhaseKeys.One
                        Case 1
                            newSys.PhazeType = PhaseKeys.Three
                        Case Else
                            newSys.PhazeType = PhaseKeys.One
                    End Select
                    newSys.AntiCorrosion = defOutdoorUnit.IsAntiCorrosion

                    ' TypeEnum values 0 to 5 map to unit type keys; any other value leaves
                    ' UnitType as it was when the system was created.
                    Select Case defOutdoorUnit.TypeEnum
                        Case 0
                            newSys.UnitType = UnitTypeKeys.None
                        Case 1
                            newSys.UnitType = UnitTypeKeys.Heat_Pump
                        Case 2
                            newSys.UnitType = UnitTypeKeys.Simultaneous
                        Case 3
                            newSys.UnitType = UnitTypeKeys.Cooling
                        Case 4
                            newSys.UnitType = UnitTypeKeys.Heating
                        Case 5
                            newSys.UnitType = UnitTypeKeys.Special
                    End Select

                    newSys.LcType = LCType.Commercial
                End If
            End If

            ' For VRF systems the default unit is looked up again with progressively looser
            ' criteria. The fourth argument is tried as 0, then 2, then empty, and finally the
            ' default system is also left empty and the product is pinned to VRF. The first
            ' non-null result wins.
            If newSys.IsVRF Then
                defOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(_activeDocument.Properties.SecondRegion, _activeDocument.Properties.Cycle, _root.AppConfig.DefaultSystem, 0, _activeDocument.AgeNumber)
                If defOutdoorUnit Is Nothing Then
                    defOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(_activeDocument.Properties.SecondRegion, _activeDocument.Properties.Cycle, _root.AppConfig.DefaultSystem, 2, _activeDocument.AgeNumber)
                End If
                If defOutdoorUnit Is Nothing Then
                    defOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(_activeDocument.Properties.SecondRegion, _activeDocument.Properties.Cycle, _root.AppConfig.DefaultSystem, String.Empty, _activeDocument.AgeNumber)
                End If
                If defOutdoorUnit Is Nothing Then
                    defOutdoorUnit = FixedDatas.OutdoorUnits.GetFirstFixedOutdootUnit(CStr(_activeDocument.Properties.SecondRegion), CStr(_activeDocument.Properties.Cycle), String.Empty, String.Empty, _activeDocument.AgeNumber, ProductEnum.VRF)
                End If
            End If

            ' The system division comes from the chosen outdoor unit, or from the configured
            ' default system when no unit was found.
            If defOutdoorUnit IsNot Nothing Then
                newSys.SystemDivision = defOutdoorUnit.Division
            Else
                newSys.SystemDivision = FixedDatas.SystemDivisions(_root.AppConfig.DefaultSystem)
            End If

            'double check unit type
            Dim isOU = False
            Dim isFixedOU = False
            ' TypeEnum 0 or 2 sets isFixedOU, and 1 or 3 sets isOU. The two flags are never both
            ' True.
            If defOutdoorUnit IsNot Nothing Then
                Select Case defOutdoorUnit.TypeEnum
                    Case 0, 2
                        isFixedOU = True
                    Case 1, 3
                        isOU = True
                End Select
            End If

            ' Net effect: TypeEnum 1 or 3 forces Heat_Pump, and every other case, including no
            ' unit found, forces None. For example, TypeEnum 2 was mapped to Simultaneous above
            ' but ends up as None here.
            If isOU Then
                If Not isFixedOU Then
                    newSys.UnitType = UnitTypeKeys.Heat_Pump
                End If
            Else
                newSys.UnitType = UnitTypeKeys.None
            End If

            newSys.SdoPage.SetZoom(100, New Point(0, 0))

            'create central control
            Dim newCentralControl As TubingSystem = _activeDocument.TubingSystems.Add()
            ' The central control page gets three vertical canvas blocks and is redrawn and
            ' scrolled to the top before it is passed to CentralControl.GetInstance.
            newCentralControl.Text = _activeDocument.TubingSystems.GetUniqueText(getString("D0001M0350"))
            newCentralControl.CanvasBlockCount_Y = 3
            newCentralControl.RefreshDrawArea()
            newCentralControl.SdoPage.Shapes.RefreshAll()
            newCentralControl.SdoPage.SetWindowVScrollBarScroll(0)

            CentralControl.GetInstance(newCentralControl)

            'create ventilators
            Dim ventilators As TubingSystem = _activeDocument.TubingSystems.Add()
            ventilators.Text = _activeDocument.TubingSystems.GetUniqueText(getString("D0001M0351"))
            ventilators.SdoPage.SetZoom(100, New Point(0, 0))

            'create ERV
            Dim erv As TubingSystem = _activeDocument.TubingSystems.Add()
            erv.Text = _activeDocument.TubingSystems.GetUniqueText(getString("D0001M0264"))
            erv.SdoPage.SetZoom(100, New Point(0, 0))

            ' The default tubing system, not one of the auxiliary pages, becomes the active
            ' system.
            newSys.Activate()
            _activeSystem = newSys
        End If

        ' Runs on every call, not only after seeding. It relies on a system whose Text is exactly
        ' "Central Controls" and sets that page's zoom to 40.
        _activeDocument.TubingSystems.ItemOfText("Central Controls").SdoPage.SetZoom(40, New Point(0, 0))

        ' isProjEmpty decides whether the Ventilators tab is hidden. It becomes True when the
        ' region is marked VentilatorLess or when no usable ventilator is found below.
        Dim isProjEmpty As Boolean = False
        If FixedDatas.Region_ModelEnums.ContainsKey(_activeDocument.Properties.SecondRegion) AndAlso FixedDatas.Region_ModelEnums(_activeDocument.Properties.SecondRegion).VentilatorLess Then
            isProjEmpty = True
        End If
        If Not isProjEmpty Then
            Dim isVentilatorEmpty = True
            If Not isProjEmpty Then
                ' When both ventilator collections are empty the loop is skipped, so
                ' isVentilatorEmpty stays True.
                If FixedDatas.VentilatorDivisions.Count > 0 OrElse FixedDatas.Ventilators.Count > 0 Then
                    For Each ventilator As FixedVentilator In FixedDatas.Ventilators
                        ' A ventilator counts only if neither it nor its division is hidden.
                        If (Not ventilator.HideFlag AndAlso Not ventilator.Division Is Nothing AndAlso Not ventilator.Division.HideFlag) Then
                            ' In an age-one document, age-one ventilators are skipped. So a
                            ' document whose only visible ventilators are age-one still hides the
                            ' tab.
                            If _activeDocument.AgeNumber = GlobalModule.AgeNumber.One AndAlso ventilator.AgeNumber = GlobalModule.AgeNumber.One Then
                                Continue For
                            Else
                                isVentilatorEmpty = False
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            If isVentilatorEmpty Then
                isProjEmpty = True
            End If
        End If

        ' The handler is detached so that clearing, reinserting and reselecting pages does not run
        ' it. It is reattached on both exit paths below.
        RemoveHandler _systemC1DockingTab.SelectedTabChanged, AddressOf _systemC1DockingTab_SelectedTabChanged
        _systemC1DockingTab.TabPages.Clear()
        For Each system As TubingSystem In _activeDocument.TubingSystems
            ' A system without a drawing page gets one from the wrapper, bound to its TabPage.
            ' This happens even for temporary systems, which get no tab.
            If system.SdoPage Is Nothing Then
                system.SdoPage = _sdoWrapper.AddSdoPage(system, system.TabPage)
            End If

            If Not system.IsTempTubingSystem Then
                ' Inserting at Count appends, so tabs follow the document's system order.
                _systemC1DockingTab.TabPages.Insert(_systemC1DockingTab.TabPages.Count, system.TabPage)
                If isProjEmpty AndAlso system.Text = "Ventilators" Then
                    system.TabPage.TabVisible = False
                End If

                ' ERV tab visibility follows the region's ERVLess flag and is set explicitly both
                ' ways. The simple-mode check below can still hide the tab.
                If system.Text = "ERV" Then
                    If FixedDatas.Region_ModelEnums.ContainsKey(_activeDocument.Properties.SecondRegion) AndAlso FixedDatas.Region_ModelEnums(_activeDocument.Properties.SecondRegion).ERVLess Then
                        system.TabPage.TabVisible = False
                    Else
                        system.TabPage.TabVisible = True
                    End If
                End If

                ' The ventilators case matches the localized title, while the hiding check above
                ' matches the literal "Ventilators". Simple mode hides the central control,
                ' ventilator and ERV tabs. Otherwise ventilator and ERV systems always get
                ' automatic control wiring.
                Select Case system.Text
                    Case "3D View"
                    Case "Central Controls"
                        If RootConstants.IsSimpleMode Then
                            system.TabPage.TabVisible = False
                        End If
                    Case getString("D0001M0351"), "ERV"
                        If RootConstants.IsSimpleMode Then
                            system.TabPage.TabVisible = False
                        Else
                            system.AutoControlWiring()
                        End If
                    ' Ordinary tubing systems get automatic control wiring unless manual wiring
                    ' per floor is flagged, and always run AfterOpenProcedure.
                    Case Else
                        If Not system.SeparateFloorManualWiringFlag Then
                            system.AutoControlWiring()
                        End If
                        system.AfterOpenProcedure()
                End Select

                system.RefreshDrawArea()

            End If
        Next

        ' The isometric view tab is appended after all system tabs, and only outside simple mode.
        If Not RootConstants.IsSimpleMode Then
            _systemC1DockingTab.TabPages.Insert(_systemC1DockingTab.TabPages.Count, _isometricViewC1DockingTabPage)
        End If

        _isRefreshTabPages = False

        ' SelectedIndex is reset to -1 before a tab is assigned. The active system's own TabPage
        ' is preferred, and the first page is used otherwise.
        If _activeSystem IsNot Nothing AndAlso _activeSystem.SdoPage IsNot Nothing Then
            _sdoWrapper.ActiveSystem = _activeSystem
            _sdoActivePage = _activeSystem.SdoPage
            _systemC1DockingTab.SelectedIndex = -1
            If Not (_activeSystem.TabPage Is Nothing) Then
                _systemC1DockingTab.SelectedTab = _activeSystem.TabPage
            Else
                _systemC1DockingTab.SelectedTab = _systemC1DockingTab.TabPages(0)
            End If
        Else
            ' With no active system that has a page, the first tab is selected, the handler is
            ' reattached and input mode is reset. The method then returns early, skipping page
            ' activation, the fixed-tab captions and the wiring button update. TabPages(0) assumes
            ' at least one tab was inserted.
            _systemC1DockingTab.SelectedIndex = -1
            _systemC1DockingTab.SelectedTab = _systemC1DockingTab.TabPages(0)
            AddHandler _systemC1DockingTab.SelectedTabChanged, AddressOf _systemC1DockingTab_SelectedTabChanged
            _sdoWrapper.InputMode = InputModeTypes.Normal
            Return
        End If

        AddHandler _systemC1DockingTab.SelectedTabChanged, AddressOf _systemC1DockingTab_SelectedTabChanged

        _sdoWrapper.InputMode = InputModeTypes.Normal
        ' Calls the action-mode handler directly, with no sender or arguments, after input mode is
        ' reset to Normal.
        _sdoWrapper_ActionModeChanged(Nothing, Nothing)

        If Not _sdoActivePage Is Nothing Then
            _sdoWrapper.ActivePage = _sdoActivePage
            _sdoActivePage.SetZoom(100)
            _sdoActivePage.Draw()
        End If
        ' These lines sit outside the null check above. On this path _sdoActivePage was taken from
        ' _activeSystem.SdoPage, which was already checked as non-null.
        _sdoWrapper.WindowHScroll = _sdoActivePage.WindowHScrollBar
        _sdoWrapper.WindowVScroll = _sdoActivePage.WindowVScrollBar

        ' Fixed tabs are matched by their internal Text, which stays as the literal title, while
        ' the visible tab caption is set from DisplayText.
        For Each ts In (From system In _activeDocument.TubingSystems Where system.IsFixedTab)
            Select Case ts.Text
                Case "Central Controls", "3D View", "Ventilators", "ERV"
                    ts.TabPage.Text = ts.DisplayText
            End Select
        Next
        SetActiveSystemAutomaticWiringButton()

    End Sub

    ''' <summary>
    ''' Only sets anti-aliasing on the active page's screen graphics and does not call the base
    ''' Refresh.
    ''' </summary>
    Public Overrides Sub Refresh()
        If _activeSystem IsNot Nothing Then
            _activeSystem.SdoPage.ScreenDevice.Graph.SmoothingMode = SmoothingMode.AntiAlias
        End If
    End Sub

    Private Sub LoadDisplayOption()
        ' Copies the document's display flags onto the ribbon check boxes one to one.
        _showEquivalentLengthRibbonCheckBox.Checked = _activeDocument.Properties.ShowEquivalentLength
        _showCorrectedCapacitiesRibbonCheckBox.Checked = _activeDocument.Properties.ShowCorrectedCapacity
        _showRatedCapacitiesRibbonCheckBox.Checked = _activeDocument.Properties.ShowRatedCapacity
        _showCapabilitiesRibbonCheckBox.Checked = _activeDocument.Properties.ShowCapabillities
        _showRequiredCapacitiesRibbonCheckBox.Checked = _activeDocument.Properties.ShowRquiredCapacity
        _showSensibleCheck.Checked = _activeDocument.Properties.ShowSensible
        _showBranchNameCheck.Checked = _activeDocument.Properties.ShowBranchName
        _showPipeLengthCheck.Checked = _activeDocument.Properties.ShowPipeLength
        _topViewCheck.Checked = _activeDocument.Properties.ShowTopView
        _wireVisCheck.Checked = _activeDocument.PowerWiring
        _showWiringBetweenOUs.Checked = _activeDocument.Properties.ShowBetweenOudWire
        _showGridLinesRibbonCheckBox.Checked = _activeDocument.Properties.ShowGrid
        ' Simple mode overrides the document: corrected capacities are shown off and rated
        ' capacities on.
        If RootConstants.IsSimpleMode Then
            _showCorrectedCapacitiesRibbonCheckBox.Checked = False
            _showRatedCapacitiesRibbonCheckBox.Checked = True
        End If
    End Sub

    Private Sub RefreshAppMenu()

        ' The recent-files menu is always disabled here. New, open, quit and settings are always
        ' enabled.
        _appMenu_Recent.Enabled = False

        _newProjectMenu.Enabled = True
        _appMenu_Open.Enabled = True
        _appMenu_Quit.Enabled = True

        _settingMenu.Enabled = True

        ' Save, save as, close, print/export and the output tab are enabled only while a document
        ' is open.
        Dim enableProjectRibbonMenuItems As Boolean = _activeDocument IsNot Nothing

        _appMenu_Save.Enabled = enableProjectRibbonMenuItems
        _appMenu_SaveAs.Enabled = enableProjectRibbonMenuItems

        _appMenu_Close.Enabled = enableProjectRibbonMenuItems

        _printExportMenu.Enabled = enableProjectRibbonMenuItems

        ' Import also requires that the user is not a quotation-only user.
        If enableProjectRibbonMenuItems AndAlso Not RootConstants.IsQuotationOnlyUser Then
            _importMenu.Enabled = True
        Else
            _importMenu.Enabled = False
        End If

        _ribbonTab_Output.Enabled = enableProjectRibbonMenuItems

        If _activeDocument IsNot Nothing Then
            Me.Text = "[" + _activeDocument.Properties.SubjectName + "] - Solvimex Selection Tool"
            If RootConstants.IsProMode Then
                Me.Text = Me.Text + " (Professional)"
            End If

            ' An empty FilePath means the document has not been saved yet. Otherwise the path is
            ' inserted into a localized format string.
            If _activeDocument.FilePath = String.Empty Then
                _filePathLabel.Text = getString("D0001M0153")
            Else
                _filePathLabel.Text = String.Format(getString("D0001M0154"), _activeDocument.FilePath)
            End If
        Else
            Me.Text = "Solvimex Selection Tool"
            If RootConstants.IsProMode Then
                Me.Text = Me.Text + " (Professional)"
            End If

            _filePathLabel.Text = String.Empty
        End If

        ' The SPC button is visible by default and is hidden only when an active system exists
        ' whose product is not VRF.
        _spcRibbonButton.Visible = True

        If _activeSystem IsNot Nothing Then

            If _activeSystem.Product = ProductEnum.VRF Then
                _spcRibbonButton.Visible = True
            Else
                _spcRibbonButton.Visible = False
            End If
        End If

        _backgroundImageRibbonGroup.Visible = Not RootConstants.IsSimpleMode
        _backgroundImageRibbonButton.Visible = Not RootConstants.IsSimpleMode
        _backGroundImageExportButton.Visible = Not RootConstants.IsSimpleMode

        _essrScopRibbonButton.Visible = RootConstants.IsEseerScop()

        _softingFactorRibbonButton.Visible = False

        ' The debug button appears only for the Debug authority level.
        If Root.LicenseManager.UserConfig.Authority = ST.Common.AppDeclare.OperationModes.Debug Then
            _debugRibbonButton.Visible = True
        Else
            _debugRibbonButton.Visible = False
        End If

        _mailRibbonButton.Visible = True
        _userRegist1RibbonButton.Visible = True
        RibbonSeparator13.Visible = True
        _proxyButton.Visible = True
        _informationRibbonButton.Visible = True

        ' Undo and redo follow the active page. Without an active page they keep whatever state
        ' they had before.
        If Not _activeSystem Is Nothing AndAlso Not _activeSystem.SdoPage Is Nothing Then
            _undoRibbonButton.Enabled = _activeSystem.SdoPage.CanUndo
            _redoRibbonButton.Enabled = _activeSystem.SdoPage.CanRedo
        End If

    End Sub

    ''' <summary>
    ''' The main panel and the start panel are mutually exclusive. Help stays visible in both
    ''' states.
    ''' </summary>
    Private Sub VisibleMainPanel(ByVal visible As Boolean)
        _mainPanel.Visible = visible
        _startPanel.Visible = Not visible

        _ribbonTab_Home.Visible = visible
        _ribbonTab_Output.Visible = visible
        _ribbonTab_Display.Visible = visible
        _ribbonTab_Option.Visible = visible
        _ribbonTab_Help.Visible = True

        ' Simple mode hides the Display and Option tabs even when visible is True.
        If RootConstants.IsSimpleMode Then
            _ribbonTab_Display.Visible = False
            _ribbonTab_Option.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' When sdo page are showing, we should ensure that which tab
    ''' are selected.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSlelectTabType() As MainwindowTabType
        ' The initial value is also the result when no other tab type matches.
        Dim slelect As MainwindowTabType = MainwindowTabType.TubingSystem

        Dim isometric As Boolean = _isometricViewC1DockingTabPage.Visible AndAlso IsSelIsometric()
        Dim ccControl As Boolean = IsSelCentralControl()
        Dim ventilator As Boolean = IsSelHeatExchange() OrElse IsSelERVKit()

        ' Precedence order: isometric first, only outside simple mode and only while that page is
        ' visible; then central controls; then heat exchange or ERV kit, both reported as
        ' Ventilator.
        If Not RootConstants.IsSimpleMode AndAlso isometric Then
            slelect = MainwindowTabType.Isometric
        ElseIf ccControl Then
            slelect = MainwindowTabType.CentralControl
        ElseIf ventilator Then
            slelect = MainwindowTabType.Ventilator
        Else
            slelect = MainwindowTabType.TubingSystem
        End If

        Return slelect
    End Function

End Class
