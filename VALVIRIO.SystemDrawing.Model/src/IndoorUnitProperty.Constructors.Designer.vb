Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    Friend WithEvents _coolMarginNum As NumericUpDown
    Private WithEvents _accGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _blowoffCheck As CheckBox
    Friend WithEvents _blowoffLabel As Label
    Friend WithEvents _tempLabelBlowoff As Label

    Public Event RefreshInfo As RefreshInfoEventHandler

    Public Sub New(root As IDialogArgs, doc As Document, ByRef brankIu As IndoorUnit)
        MyBase.New(root)
        _jpCustomLoading = False
        _setWiredRmc = Nothing
        _setWirelessReciver = Nothing
        _setWirelessSender = Nothing
        _setCeilingPanel = Nothing
        _useWireless = False
        _loadingState = Nothing
        _changingState = Nothing
        _isWirelessWall = False
        _activeSystem = Nothing
        _indoorUnit = Nothing
        _indoorUnitKey = -1
        _thisUnitKey = -1
        _fanSpeed = Nothing
        _tubingSystemCopy = Nothing
        _tubingSystemCopyKey = -1
        _calcTubingSystem = Nothing
        _calcActual = Nothing
        _isEnabled = True
        Item_None = "- none -"
        _isDesign = False
        _root = Nothing
        _tempTube = Nothing
        _dataLoading = False
        _unitSet = Nothing
        _strFormat = "0.00"
        _debugFormat = "0.000000"
        _tempFormat = "0.0"
        _coolErr = False
        _sensErr = False
        _heatErr = False
        _nodeStyle = Nothing
        _isAutoSizing = False
        _groupNameBack = ""
        _followerNameBack = ""
        _groupControlBack = GlobalModule.GroupControlStats.Individual
        _isCoolingOnly = False
        _noCheckSens = False
        _isHeatOnly = False
        _isfreshAir = False
        _noRoom = False
        _fnt = New Font("Arial", 8.0F, FontStyle.Regular)
        _txtChangeCancel = False
        _autoChk = FixedDatas.DefaultValues(1).Value
        _mandatoryPMVBack = False
        isDefaultRemoteFirst = True
        _dxDetailGetModelKey = 0
        _useHeaderRm2nd = False
        _useGroupRm2nd = False
        _disableEventGroupChangeControl = False
        _changeHeadRm2nd = False
        _changeHeadRm2ndGroupName = ""
        _initialized = False
        _changeFirstGroup = False
        _changeGroupUseRm2nd = False
        _changeGroupRm2ndHeader = False
        _changeGroupRm2ndFollowrer = False
        _jpCustom = False
        _templessDDC = False
        _activeSysDiv = Nothing
        _isDuctCalc = False
        _accGroupTOP = 0
        _accGroupHeight = 0
        _accGridheight = 0
        _initialRMCHdr = Nothing
        _initialRMCFlr = Nothing
        _initialScTmr = Nothing
        _initialPnl = Nothing
        _initialWSndr = Nothing
        _followerUnchek = False
        _txtChangeCancel = True
        _root = root
        CurrentDocument = doc
        _dataLoading = True
        InitializeComponent()
        InitializeUnitDecimal()
        SetKeyEvent(Me)
        _dataLoading = False
        _accGroupTOP = GroupBox3.Top
        _accGroupHeight = GroupBox3.Height
        _accGridheight = _accGrid.Height
        _capabilityLabels = New List(Of Label)
        _capabilityLabels.Add(_capabilityCoolLabel)
        _capabilityLabels.Add(_capabillitySensLabel)
        _capabilityLabels.Add(_capabilityHeatLabel)
        _capabilityLabels.Add(_coolingCapabillityLabel)
        _capabilityLabels.Add(_sensibleCapabillityLabel)
        _capabilityLabels.Add(_heatingCapabillityLabel)
        _capabilityLabels.Add(_capacityLabel7)
        _capabilityLabels.Add(_capacityLabel8)
        _capabilityLabels.Add(_capacityLabel9)
        _isDesign = True
        If doc IsNot Nothing Then
            _unitSet = doc.UnitSetting
            Dim systemCount As Integer = doc.TubingSystems.Count
        End If
        _excludeAutoSizeCheckBox.Visible = _isAutoSizing
        InitializeConboLists()
        Item_None = MyBase.getString("D0020F0101")
        _roomComboBox.Items.Clear()
        _roomComboBox.Items.Add(MyBase.getString("D0020F0101"))
        _scheduleComboBox.Items.Clear()
        _scheduleComboBox.Items.Add(MyBase.getString("D0020F0101"))
        _notFreshAirControls = New List(Of Control)
        MakeNotFreshAirControls()
        initializeAccGrid()
        initRmHeaderCombo()
        initRmFollowerCombo()
        If FixedDatas.Region_ModelEnums.ContainsKey(CurrentDocument.Properties.SecondRegion) AndAlso FixedDatas.Region_ModelEnums(CurrentDocument.Properties.SecondRegion).PMVLess Then
            _pmvKitGroupBox.Visible = False
        Else
            _pmvKitGroupBox.Visible = True
        End If
        If CurrentDocument IsNot Nothing AndAlso CurrentDocument.ActiveSystem IsNot Nothing AndAlso CurrentDocument.ActiveSystem.IsJPmini_1fan Then
            _pmvKitGroupBox.Visible = True
        End If
        SetMaxMinValues()
        addNumericUD_TextChanged()
        _indoorUnit = New IndoorUnit()
        _indoorUnit.Import(brankIu, False, False)
        _indoorUnitKey = DirectCast(brankIu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key
        _thisUnitKey = DirectCast(brankIu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key
        If brankIu.GroupControl = GlobalModule.GroupControlStats.Header Then
            _groupNameBack = brankIu.GroupName
        End If
        _changeHeadRm2ndGroupName = _indoorUnit.GroupName
        If brankIu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
            _followerNameBack = brankIu.GroupName
        Else
            _followerNameBack = String.Empty
        End If
        setUtype(brankIu)
        _groupControlBack = brankIu.GroupControl
        If brankIu.GetConnectTube() IsNot Nothing Then
            _tempTube = New Tube(Nothing, -1)
            _tempTube.Import(brankIu.GetConnectTube(), False)
        Else
            _bendCountNormalUpDown.Enabled = False
            _bendCountLongUpDown.Enabled = False
        End If
        If _indoorUnit.MasterDivision IsNot Nothing AndAlso _indoorUnit.MasterDivision.TypeEnum = 4 Then
            _ctlHeaderRadioButton.Visible = False
            _ctlFollowerRadioButton.Visible = False
        End If
        _noRoom = brankIu.Room Is Nothing
        _isfreshAir = brankIu.chkAFA
        _isCoolingOnly = brankIu.IsCoolingOnly
        _isHeatOnly = brankIu.IsHotWaterModule
        If brankIu.MasterDivision IsNot Nothing Then
            Select Case brankIu.MasterDivision.TypeEnum
                Case 1, 3, 4, 8
                    _noCheckSens = True
                Case 11
                    If brankIu.CalcSensibleFactor() Then
                        _noCheckSens = True
                    End If
            End Select
            If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Japanese AndAlso brankIu.Master(False) IsNot Nothing AndAlso brankIu.Master(False).SpecialActionKey = 2 Then
                _noCheckSens = brankIu.CalcSensibleFactor()
            End If
        End If
        _activeSystem = brankIu.TubingSystem
        If _activeSystem IsNot Nothing Then
            _activeSysDiv = _activeSystem.SystemDivision
            _isAutoSizing = _activeSystem.IndoorunitAutoSize
            _excludeAutoSizeCheckBox.Visible = _isAutoSizing
            TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(_activeSystem.SdoPage.Root)
            _tubingSystemCopy = _activeSystem.OwnerCollection.Add()
            TubingSystem.CustomSdoRoot = Nothing
            _tubingSystemCopy.Import(_activeSystem, False, True, True)
            _tubingSystemCopy.Connection.RefreshConnections()
            _tubingSystemCopyKey = _tubingSystemCopy.Key
            _calcActual = New CalculationActualCapacity(_tubingSystemCopy)
            _debugActualCapacityButton.Enabled = True
        Else
            _debugActualCapacityButton.Enabled = False
        End If
        If _activeSystem IsNot Nothing Then
            _calcTubingSystem = _activeSystem
        Else
            _calcTubingSystem = Nothing
        End If
        _fanSpeed = New FanSpeedcoefficient(CurrentDocument)
        CopyFanSpec()
        MyBase.initializeWindow(Me)
        Dim title As String = MyBase.getString("D0020F0000")
        Me.Text = title
        If _isAutoSizing Then
            Me.Text = Me.Text & " " & MyBase.getString("D0020F0110")
        Else
            Me.Text = Me.Text & " " & MyBase.getString("D0020F0111")
        End If
        LoadData()
        SetComboBoxEnabled(_modelComboBox, Not _isAutoSizing)
        initializeUnitLabels(Me, False)
        _aboveOUAutoButton.Visible = True
        If _indoorUnit.IsAutomaticElevation Then
            changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, True)
        Else
            changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, False)
        End If
        If _activeSystem IsNot Nothing Then
            _autoChk = _activeSystem.EquivalentLengthRatio
        End If
        _staticGroupBox.Top = _panelGroupBox.Top
        _txtChangeCancel = False
        _coolMarginLabel.Visible = False
        _coolMarginNum.Visible = False
        _coolpercentLabel.Visible = False
        _sensMarginLabel.Text = "Sensible Margin"
        _sensMarginLabel.Location = New Point(14, 13)
        _sensMarginNum.Location = New Point(148, 11)
        _senspercentLabel.Location = New Point(212, 13)
        _sensMarginGroup.Hide()
    End Sub

    Public Sub New(root As IDialogArgs, iuList As List(Of IndoorUnit), Optional isWiring As Boolean = False)
        MyBase.New(root)
        _jpCustomLoading = False
        _setWiredRmc = Nothing
        _setWirelessReciver = Nothing
        _setWirelessSender = Nothing
        _setCeilingPanel = Nothing
        _useWireless = False
        _loadingState = Nothing
        _changingState = Nothing
        _isWirelessWall = False
        _activeSystem = Nothing
        _indoorUnit = Nothing
        _indoorUnitKey = -1
        _thisUnitKey = -1
        _fanSpeed = Nothing
        _tubingSystemCopy = Nothing
        _tubingSystemCopyKey = -1
        _calcTubingSystem = Nothing
        _calcActual = Nothing
        _isEnabled = True
        Item_None = "- none -"
        _isDesign = False
        _root = Nothing
        _tempTube = Nothing
        _dataLoading = False
        _unitSet = Nothing
        _strFormat = "0.00"
        _debugFormat = "0.000000"
        _tempFormat = "0.0"
        _coolErr = False
        _sensErr = False
        _heatErr = False
        _nodeStyle = Nothing
        _isAutoSizing = False
        _groupNameBack = ""
        _followerNameBack = ""
        _groupControlBack = GlobalModule.GroupControlStats.Individual
        _isCoolingOnly = False
        _noCheckSens = False
        _isHeatOnly = False
        _isfreshAir = False
        _noRoom = False
        _fnt = New Font("Arial", 8.0F, FontStyle.Regular)
        _txtChangeCancel = False
        _autoChk = FixedDatas.DefaultValues(1).Value
        _mandatoryPMVBack = False
        isDefaultRemoteFirst = True
        _dxDetailGetModelKey = 0
        _useHeaderRm2nd = False
        _useGroupRm2nd = False
        _disableEventGroupChangeControl = False
        _changeHeadRm2nd = False
        _changeHeadRm2ndGroupName = ""
        _initialized = False
        _changeFirstGroup = False
        _changeGroupUseRm2nd = False
        _changeGroupRm2ndHeader = False
        _changeGroupRm2ndFollowrer = False
        _jpCustom = False
        _templessDDC = False
        _activeSysDiv = Nothing
        _isDuctCalc = False
        _accGroupTOP = 0
        _accGroupHeight = 0
        _accGridheight = 0
        _initialRMCHdr = Nothing
        _initialRMCFlr = Nothing
        _initialScTmr = Nothing
        _initialPnl = Nothing
        _initialWSndr = Nothing
        _followerUnchek = False
        _txtChangeCancel = True
        _dataLoading = True
        InitializeComponent()
        _capabilityLabels = New List(Of Label)
        _capabilityLabels.Add(_capabilityCoolLabel)
        _capabilityLabels.Add(_capabillitySensLabel)
        _capabilityLabels.Add(_capabilityHeatLabel)
        _capabilityLabels.Add(_coolingCapabillityLabel)
        _capabilityLabels.Add(_sensibleCapabillityLabel)
        _capabilityLabels.Add(_heatingCapabillityLabel)
        _capabilityLabels.Add(_capacityLabel7)
        _capabilityLabels.Add(_capacityLabel8)
        _capabilityLabels.Add(_capacityLabel9)
        InitializeUnitDecimal()
        SetKeyEvent(Me)
        _dataLoading = False
        InitializeConboLists()
        Item_None = MyBase.getString("D0020F0101")
        _roomComboBox.Items.Clear()
        _roomComboBox.Items.Add(Item_None)
        _scheduleComboBox.Items.Clear()
        _scheduleComboBox.Items.Add(Item_None)
        SetMaxMinValues()
        addNumericUD_TextChanged()
        If root.ActiveDocument IsNot Nothing Then
            _unitSet = root.ActiveDocument.UnitSetting
        End If
        _accGroupTOP = GroupBox3.Top
        _accGroupHeight = GroupBox3.Height
        _accGridheight = _accGrid.Height
        _root = root
        ' The units' dialog works on the active document the base constructor took from root.
        CurrentDocument = _adoc
        _notFreshAirControls = New List(Of Control)
        MakeNotFreshAirControls()
        initializeAccGrid()
        initRmHeaderCombo()
        initRmFollowerCombo()
        If FixedDatas.Region_ModelEnums.ContainsKey(CurrentDocument.Properties.SecondRegion) AndAlso FixedDatas.Region_ModelEnums(CurrentDocument.Properties.SecondRegion).PMVLess Then
            _pmvKitGroupBox.Visible = False
        Else
            _pmvKitGroupBox.Visible = True
        End If
        If CurrentDocument IsNot Nothing AndAlso CurrentDocument.ActiveSystem IsNot Nothing Then
            If CurrentDocument.ActiveSystem.IsJPmini_1fan Then
                _pmvKitGroupBox.Visible = True
            End If
            If CurrentDocument.ActiveSystem.IsCustom Then
                _jpCustom = True
            End If
            _templessDDC = CurrentDocument.ActiveSystem.SeamlessTempDDC()
        End If
        If iuList IsNot Nothing AndAlso iuList.Count > 0 Then
            _indoorUnit = New IndoorUnit()
            _indoorUnit.Import(iuList(0), False, False)
            _indoorUnitKey = DirectCast(_indoorUnit, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key
            _activeSystem = iuList(0).TubingSystem
            If _activeSystem IsNot Nothing Then
                _activeSysDiv = _activeSystem.SystemDivision
            End If
            setUtype(iuList(0))
            _thisUnitKey = DirectCast(iuList(0), SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key
            For Each flexUnit As IndoorUnit.FlexAirUnit In _indoorUnit.FlexAirUnits.Values
                flexUnit.OwnerKey = _thisUnitKey
                If _activeSystem IsNot Nothing Then
                    flexUnit.SystemKey = _activeSystem.Key
                End If
            Next
            If iuList(0).GroupControl = GlobalModule.GroupControlStats.Header Then
                _groupNameBack = iuList(0).GroupName
            End If
            _groupControlBack = iuList(0).GroupControl
            If iuList(0).GroupControl = GlobalModule.GroupControlStats.Follwer Then
                _followerNameBack = iuList(0).GroupName
            Else
                _followerNameBack = String.Empty
            End If
            If iuList(0).GetConnectTube() IsNot Nothing Then
                _tempTube = New Tube(Nothing, -1)
                _tempTube.Import(iuList(0).GetConnectTube(), False)
            Else
                _bendCountNormalUpDown.Enabled = False
                _bendCountLongUpDown.Enabled = False
            End If
            If _activeSystem IsNot Nothing Then
                _isAutoSizing = _activeSystem.IndoorunitAutoSize
            End If
            _excludeAutoSizeCheckBox.Visible = _isAutoSizing
            If iuList.Count > 1 Then
                _isEnabled = False
            End If
        End If
        MyBase.initializeWindow(Me)
        Dim title As String = MyBase.getString("D0020F0000")
        Me.Text = title
        If _isAutoSizing Then
            Me.Text = Me.Text & " " & MyBase.getString("D0020F0110")
        Else
            Me.Text = Me.Text & " " & MyBase.getString("D0020F0111")
        End If
        If _indoorUnit Is Nothing Then
            MyBase.DialogResult = DialogResult.Abort
            MyBase.Close()
            Return
        End If
        _changeHeadRm2ndGroupName = _indoorUnit.GroupName
        If _indoorUnit.MasterDivision IsNot Nothing AndAlso _indoorUnit.MasterDivision.TypeEnum = 4 Then
            _ctlHeaderRadioButton.Visible = False
            _ctlFollowerRadioButton.Visible = False
        End If
        If _utype.IMS AndAlso iuList.Item(0).Master(False) IsNot Nothing Then
            _imsIuList = FixedDatas.IMS_Combinations.GetUsableIndoorUnits(_activeSystem.IMSCombination.Key, _activeSystem.Document.Properties.SecondRegion, _activeSystem.Document.Properties.Cycle, iuList.Item(0).Master(False).CapacityRank, CType(DirectCast(iuList(0), SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key, GlobalModule.UnitIndex))
        End If
        _noRoom = iuList(0).Room Is Nothing
        _isfreshAir = iuList(0).chkAFA
        _isCoolingOnly = iuList(0).IsCoolingOnly
        _isHeatOnly = iuList(0).IsHotWaterModule Or iuList(0).isAirCurtain
        If _indoorUnit.MasterDivision IsNot Nothing Then
            Select Case _indoorUnit.MasterDivision.TypeEnum
                Case 1, 3, 4, 8
                    _noCheckSens = True
                Case 11
                    If _indoorUnit.CalcSensibleFactor() Then
                        _noCheckSens = True
                    End If
            End Select
            If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Japanese AndAlso _indoorUnit.Master(False) IsNot Nothing AndAlso _indoorUnit.Master(False).SpecialActionKey = 2 Then
                _noCheckSens = _indoorUnit.CalcSensibleFactor()
            End If
        End If
        If _utype.RAC Then
            _noCheckSens = True
        ElseIf _utype.IMS Then
            _noCheckSens = True
        End If
        If _activeSystem IsNot Nothing Then
            TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(_activeSystem.SdoPage.Root)
            _tubingSystemCopy = iuList(0).TubingSystem.OwnerCollection.Add()
            TubingSystem.CustomSdoRoot = Nothing
            _tubingSystemCopy.Import(iuList(0).TubingSystem, False, True, True)
            _tubingSystemCopy.Connection.RefreshConnections()
            _tubingSystemCopyKey = _tubingSystemCopy.Key
            _calcTubingSystem = iuList(0).TubingSystem
            _calcActual = New CalculationActualCapacity(_tubingSystemCopy)
        End If
        If _calcTubingSystem IsNot Nothing Then
            _autoChk = _calcTubingSystem.EquivalentLengthRatio
        End If
        _fanSpeed = New FanSpeedcoefficient(CurrentDocument)
        CopyFanSpec()
        setEnableControl()
        Select Case _indoorUnit.GroupControl
            Case GlobalModule.GroupControlStats.Individual, GlobalModule.GroupControlStats.Header
                _initialRMCHdr = Nothing
                If _indoorUnit.RemoteControllers.Count > 0 AndAlso _indoorUnit.RemoteControllers(0).HideFlag Then
                    _initialRMCHdr = _indoorUnit.RemoteControllers(0)
                End If
                _initialRMCFlr = Nothing
                If _indoorUnit.RemoteControllers.Count > 1 AndAlso _indoorUnit.RemoteControllers(1).HideFlag Then
                    _initialRMCFlr = _indoorUnit.RemoteControllers(1)
                End If
            Case GlobalModule.GroupControlStats.Follwer
                _initialRMCFlr = Nothing
                If _indoorUnit.RemoteControllers.Count > 0 AndAlso _indoorUnit.RemoteControllers(0).HideFlag Then
                    _initialRMCFlr = _indoorUnit.RemoteControllers(0)
                End If
        End Select
        If _indoorUnit.ScheduleTimer IsNot Nothing AndAlso _indoorUnit.ScheduleTimer.HideFlag Then
            _initialScTmr = _indoorUnit.ScheduleTimer
        End If
        If _indoorUnit.CeilingPanel IsNot Nothing AndAlso _indoorUnit.CeilingPanel.HideFlag Then
            _initialPnl = _indoorUnit.CeilingPanel
        End If
        If _indoorUnit.WirelessSender IsNot Nothing AndAlso _indoorUnit.WirelessSender.HideFlag Then
            _initialWSndr = _indoorUnit.WirelessSender
        End If
        LoadData()
        initializeUnitLabels(Me, False)
        If isWiring Then
            For Each ctl As Control In MyBase.Controls
                If TypeOf ctl Is GroupBox AndAlso ctl IsNot _controlsGroupBox Then
                    ctl.Enabled = False
                End If
            Next
        End If
        _aboveOUAutoButton.Visible = True
        If _indoorUnit.IsAutomaticElevation Then
            changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, True)
        Else
            changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, False)
        End If
        _staticGroupBox.Top = _panelGroupBox.Top
        _txtChangeCancel = False
        _sensMarginGroup.Hide()
        If RootConstants.IsSimpleMode Then
            GroupBox1.Visible = False
            Label4.Visible = False
            _iuNameTextBox.Visible = False
            _fanSpeedButton.Visible = False
            _controlsGroupBox.Visible = False
            _pmvKitGroupBox.Visible = False
            _requireGroupBox.Visible = False
            _designCondiGroupBox.Visible = False
            Label18.Visible = False
            Label19.Visible = False
            _ratioAutoButton.Visible = False
            _equivalentRatioUpDown.Visible = False
            Label20.Visible = False
            Label51.Visible = False
            _bendCountNormalUpDown.Visible = False
            Label33.Visible = False
            _bendCountLongUpDown.Visible = False
            Label21.Visible = False
            _equivalentLengthUpDown.Visible = False
            _lengthLabel2.Visible = False
            _panelGroupBox.Visible = False
            GroupBox3.Visible = False
            _capabilityCoolLabel.Visible = False
            _capabillitySensLabel.Visible = False
            _capabilityHeatLabel.Visible = False
            Label28.Visible = False
            Label29.Visible = False
            Label30.Visible = False
            _coolingCapabillityLabel.Visible = False
            _sensibleCapabillityLabel.Visible = False
            _heatingCapabillityLabel.Visible = False
            _correctedCoolingLabel.Visible = False
            _correctedSensibleLabel.Visible = False
            _correctedHeatingLabel.Visible = False
            _capacityLabel7.Visible = False
            _capacityLabel8.Visible = False
            _capacityLabel9.Visible = False
            _capacityLabel10.Visible = False
            _capacityLabel11.Visible = False
            _capacityLabel12.Visible = False
            Label34.Visible = False
            Label35.Visible = False
            _rotationLabel.Visible = False
            _rotationUpDown.Visible = False
            _angleUnitLabel.Visible = False
            _rotateDefaultButton.Visible = False
        End If
        _coolMarginLabel.Visible = False
        _coolMarginNum.Visible = False
        _coolpercentLabel.Visible = False
        _sensMarginLabel.Text = "Sensible Margin"
        _sensMarginLabel.Location = New Point(14, 13)
        _sensMarginNum.Location = New Point(148, 11)
        _senspercentLabel.Location = New Point(212, 13)
    End Sub

    Private Sub meLoad(sender As Object, e As EventArgs) Handles Me.Shown
        DuctControll()
        InitialDuctControll()
    End Sub

    Private Sub setUtype(iu As IndoorUnit)
        _utype.VRF = False
        _utype.LC = False
        _utype.RAC = False
        _utype.IMS = False
        _utype.FlexAIR = False
        _utype.LargePAC = False
        If iu.Master(False) Is Nothing Then
            _utype.VRF = True
            Return
        End If
        Select Case True
            Case iu.Master(False).isLC
                _utype.LC = True
            Case iu.Master(False).isRAC
                _utype.RAC = True
            Case iu.Master(False).isIMS
                _utype.IMS = True
            Case _activeSystem IsNot Nothing AndAlso _activeSystem.isLargePAC
                _utype.LargePAC = True
            Case Else
                _utype.VRF = True
        End Select
    End Sub
End Class
