Partial Class Application_Option
    Inherits DialogBaseBase

    Friend WithEvents _autoNameAtPreparedByCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _afaCoolDBLabel As System.Windows.Forms.Label
    Friend WithEvents _afaCDBLabel As System.Windows.Forms.Label
    Friend WithEvents _afaCoolDBNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents _afaCRHLabel As System.Windows.Forms.Label
    Friend WithEvents _afaRHLabel As System.Windows.Forms.Label
    Friend WithEvents _afaRHNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents _pipeFactTabPage As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _pipeFactorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _pipeFactorCombo As System.Windows.Forms.ComboBox

    Public ReadOnly Property IsRemoconUpdate As Boolean
        Get
            Return _isRemoconUpdate
        End Get
    End Property

    Public Enum ApplicationActivationProcess
        RibbonButton
    End Enum

    Public Sub New(tabIndex As Integer, appDeclare As ST.Common.AppDeclare, sourceAppConfig As AppConfig, document As Document, licenseManager As ST.Common.LicenseManager)
        _userRegionDataDirectory = ""
        _userDataDirectory = ""
        _cycleType = CycleTypeKey.Only50
        _sourceAppConfig = Nothing
        _activeUnitSetting = Nothing
        _activeDesignConditions = Nothing
        _valueUnitTypeKey = GlobalModule.PhysicalUnit.Celsius
        _decimalLength = 0
        _calcTemp = Nothing
        _dataLoading = False
        _cancelFlag = False
        _kWSupport = GlobalModule.kWSelectSupport()
        _initialize = False
        _lang = ""
        _dataType = MultiLanguageUtility.ResourceUtility.DataType.Production
        _templateFileName = ""
        _imperialProfilesList = Nothing
        _metricProfilesList = Nothing
        _isExistNotNumeric = False
        _calcSub = Nothing
        _isMasterMaintener = False
        _licenseManager = Nothing
        _onlySeparateDraw = False
        _isRemoconUpdate = False

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Do
        Loop While Not FixedDatas.LoadEnd
        _initialize = True
        InitializeComponent()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        CurrentDocument = document
        _licenseManager = licenseManager
        MyBase.StartPosition = FormStartPosition.CenterParent
        _onlySeparateDraw = True

        If Not _kWSupport AndAlso _mainTabControl.TabPages.Contains(_pipeFactTabPage) Then
            _mainTabControl.TabPages.Remove(_pipeFactTabPage)
        End If

        _loadMarginNumeric.Maximum = 15D

        Dim resourceUtil As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        _userRegionDataDirectory = CStr(appDeclare.UserRegionDataDirectory)
        _lang = resourceUtil.ReadLanguageFile(_userRegionDataDirectory)
        _userDataDirectory = CStr(appDeclare.UserDataDirectory)

        Dim containerList As List(Of Control)
        Dim defaultLanguage As MultiLanguageUtility.ResourceUtility.LanguageResources
        If String.IsNullOrEmpty(_lang) Then
            defaultLanguage = MultiLanguageUtility.ResourceUtility.LanguageResources.English
            Me._lang = defaultLanguage.ToString()
        End If

        _save60HzLocation = _60HzRadioBtn.Location
        CheckCycle()

        _calcTemp = New CalcTemperature(sourceAppConfig)
        MyBase.initializeWindow(Me)
        HighDpiInitialize.InitFlexGrid(_unitSettiongControl1.grid)

        _sourceAppConfig = sourceAppConfig
        _activeDesignConditions = New DesignConditions()
        _activeDesignConditions.Import(_sourceAppConfig.DesignConditions)
        _activeUnitSetting = New UnitSetting(sourceAppConfig.FirstRegiron)
        _activeUnitSetting.Initialize(sourceAppConfig)

        SetProduct()
        SetSystem()

        _valueUnitTypeKey = _activeUnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Temperature)
        _decimalLength = 1
        SetUnitSettingDesignConditions()

        AddHandler _intCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolRHNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intHeatDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outHeatWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaCoolWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaHeatDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaRHNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged

        AddHandler _autoSavingNumericUpDown.Leave, AddressOf NumericUD_Leave
        AddHandler _loadMarginNumeric.Leave, AddressOf NumericUD_Leave
        AddHandler _densityR410UpDown.Leave, AddressOf NumericUD_Leave
        AddHandler _densityR32UpDown.Leave, AddressOf NumericUD_Leave

        containerList = New List(Of Control)()
        containerList.Add(_internalBox)
        containerList.Add(_outerBox)
        containerList.Add(_freshAirBox)
        containerList.Add(_densityTabPage)
        For Each container As Control In containerList
            For Each childControl As Object In container.Controls
                If TypeOf childControl Is NumericUpDown Then
                    AddHandler CType(childControl, NumericUpDown).Leave, AddressOf NumericUD_Leave
                End If
            Next
        Next
        AddHandler _intCoolDBNumeric.Leave, AddressOf NumericUD_Leave

        LoadAppConfig()
        LoadDisplayOptions()

        _importButton.Enabled = False
        _exportButton.Enabled = False

        _calcSub = New CalcTemperature(sourceAppConfig)
        _languageSelect.Enabled = True

        If licenseManager.UserConfig.Authority = ST.Common.AppDeclare.OperationModes.MasterMaintenance Then
            _isMasterMaintener = True
        End If

        If _isMasterMaintener AndAlso licenseManager.UserConfig.TestDataFlg = 1 Then
            If New ST.Common.MasterDataTypeClass(appDeclare).ContainsDataType(False) Then
                If Not [Enum].TryParse(Of MultiLanguageUtility.ResourceUtility.DataType)(MultiLanguageUtility.ResourceUtility.GetInstance().ReadDataTypeFile(appDeclare.UserDataDirectory.ToString()), _dataType) Then
                    _dataType = MultiLanguageUtility.ResourceUtility.DataType.Production
                End If
            Else
                _dataType = MultiLanguageUtility.ResourceUtility.DataType.Production
                _testDataRadioButton.Enabled = False
            End If
        Else
            _mainTabControl.TabPages.Remove(_dataTypeSelectTabPage)
        End If

        _autoNameAtPreparedByCheckBox.Visible = True
        _freshAirBox.Text = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0170")
        _templateFileName = System.IO.Path.Combine("ExcelTemplates", "TemperatureProfilesTemplate.xlsx")

        If RootConstants.IsSimpleMode Then
            _mainTabControl.TabPages.Remove(_tempretureTabPage)
            _mainTabControl.TabPages.Remove(_densityTabPage)
            _mainTabControl.TabPages.Remove(_langSelectTabPage)
            _mainTabControl.TabPages.Remove(_dataTypeSelectTabPage)
            _mainTabControl.TabPages.Remove(_autoNamingTabPage)
            Label9.Visible = False
            _remoteComboBox.Visible = False
            _remoconUpdateButton.Visible = False
            _drawingGroup.Visible = False
            _drawingModeLabel.Visible = False
        End If
    End Sub

    Private Sub me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim languageList As New List(Of KeyValuePair(Of Integer, String))()
        For Each languageName As String In [Enum].GetNames(GetType(MultiLanguageUtility.ResourceUtility.LanguageResources))
            Dim displayName As String = languageName
            Dim language As MultiLanguageUtility.ResourceUtility.LanguageResources = MultiLanguageUtility.ResourceUtility.GetInstance().ConvertStringToResourceEnum(languageName)
            If language = MultiLanguageUtility.ResourceUtility.LanguageResources.Indonesia Then
                displayName = "Bahasa Indonesia"
            End If
            Select Case language
                Case MultiLanguageUtility.ResourceUtility.LanguageResources.Japanese,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.English,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.French,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.German,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Italian,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Spanish,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Portuguese,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Russian,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Turkish,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Thai,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Vietnamese,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Indonesia,
                     MultiLanguageUtility.ResourceUtility.LanguageResources.Korean
                Case Else
                    Continue For
            End Select
            languageList.Add(New KeyValuePair(Of Integer, String)(CInt(language), displayName))
        Next

        _languageSelect.DisplayMember = "value"
        _languageSelect.ValueMember = "key"
        _languageSelect.DataSource = languageList
        _languageSelect.Refresh()
        _languageSelect.SelectedValue = CInt(MultiLanguageUtility.ResourceUtility.GetInstance().ConvertStringToResourceEnum(_lang))

        If _isMasterMaintener Then
            If _dataType = MultiLanguageUtility.ResourceUtility.DataType.Test Then
                _testDataRadioButton.Checked = True
            Else
                _productionDataRadioButton.Checked = True
            End If
        End If

        _limitOverrideCheckBox.Visible = True
        _densityUnitLabel.Text = _activeUnitSetting.LimitDensityUnit
        _densityUnitLabel2.Text = _activeUnitSetting.LimitDensityUnit
        _r410ALabel.Text = FixedDatas.Region_ModelEnums(201).SystemModelFull
        _r32Label.Text = FixedDatas.Region_ModelEnums(202).SystemModelFull

        If _activeUnitSetting.IsDensityMetric Then
            _densityR410UpDown.DecimalPlaces = 3
            _densityR32UpDown.DecimalPlaces = 3
        Else
            _densityR410UpDown.DecimalPlaces = 4
            _densityR32UpDown.DecimalPlaces = 4
        End If
    End Sub

    Private Sub CheckCycle()
        _secondRegions = New Dictionary(Of String, GlobalModule.SecondRegionKeys)()
        Dim has50Hz As Boolean, has60Hz As Boolean
        Dim selectRegion As GlobalModule.SecondRegionKeys

        For Each regionKey As GlobalModule.SecondRegionKeys In [Enum].GetValues(GetType(GlobalModule.SecondRegionKeys))
            If regionKey <> GlobalModule.SecondRegionKeys.None AndAlso FixedDatas.Region_ModelEnums.ContainsKey(CInt(regionKey)) Then
                Dim modelName As String = FixedDatas.Region_ModelEnums(CInt(regionKey)).SystemModelFull
                _secondRegions.Add(modelName, regionKey)
            End If
        Next

        has50Hz = False
        has60Hz = False
        For Each regionKey As GlobalModule.SecondRegionKeys In _secondRegions.Values
            Dim regionEnum As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(CInt(regionKey))
            If regionEnum.Cycle.Contains(1) Then
                has50Hz = True
            End If
            If regionEnum.Cycle.Contains(2) Then
                has60Hz = True
            End If
        Next

        Select Case True
            Case has50Hz AndAlso has60Hz
                _cycleType = CycleTypeKey.Both
                _60HzRadioBtn.Location = _save60HzLocation
                _60HzRadioBtn.Visible = True
            Case has50Hz AndAlso Not has60Hz
                _cycleType = CycleTypeKey.Only50
                _60HzRadioBtn.Location = _save60HzLocation
                _60HzRadioBtn.Visible = False
            Case has60Hz AndAlso Not has50Hz
                _cycleType = CycleTypeKey.Only60
                _50HzRadioBtn.Visible = False
                _60HzRadioBtn.Location = _50HzRadioBtn.Location
                _60HzRadioBtn.Visible = True
        End Select

        selectRegion = GetSelectRegion()
        If selectRegion <> GlobalModule.SecondRegionKeys.None Then
            Dim selectedEnum As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(CInt(selectRegion))
            _50HzRadioBtn.Enabled = selectedEnum.Cycle.Contains(1)
            _60HzRadioBtn.Enabled = selectedEnum.Cycle.Contains(2)
            selectedEnum = Nothing
        End If
    End Sub

    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        ChangeDensityValue()
        _cancelFlag = SaveAppConfig()
        SaveDisPlayOptions()
        MyBase.Close()
    End Sub

    Private Sub _cancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        _cancelFlag = False
        MyBase.Close()
    End Sub

    Private Sub LoadAppConfig()
        If _sourceAppConfig.FirstRegiron = GlobalModule.FirstRegionKeys.NorthAmerica Then
            _unitImperialRadioButton.Checked = True
        Else
            _unitMetricRadioButton.Checked = True
        End If

        SetDesignCondition(_sourceAppConfig)

        _designConditionListBox.Items.Clear()
        Dim secondRegionName As String
        Dim limitDensity As Decimal, limitDensityR32 As Decimal
        For Each condition As DesignCondition In GetList()
            _designConditionListBox.Items.Add(condition.Name)
        Next

        _autoSaveingCheckBox.Checked = _sourceAppConfig.AutoSave
        If _sourceAppConfig.AutoSaveMinutes < _autoSavingNumericUpDown.Minimum Then
            TextTools.SetNumValue(_autoSavingNumericUpDown, _autoSavingNumericUpDown.Minimum)
            _autoSavingNumericUpDown.Value = _autoSavingNumericUpDown.Minimum
        ElseIf _autoSavingNumericUpDown.Maximum < _sourceAppConfig.AutoSaveMinutes Then
            TextTools.SetNumValue(_autoSavingNumericUpDown, _autoSavingNumericUpDown.Maximum)
        Else
            TextTools.SetNumValue(_autoSavingNumericUpDown, New Decimal(_sourceAppConfig.AutoSaveMinutes))
        End If

        _limitOverrideCheckBox.Checked = _sourceAppConfig.LimitOverride
        _pasteIUsCheckBox.Checked = _sourceAppConfig.PasteIUIndividual
        _calculationEseerCheckBox.Checked = _sourceAppConfig.UseESSR
        _loadMarginNumeric.Value = New Decimal(_sourceAppConfig.RoomLoadMargin)

        _region1stTextBox.Text = _sourceAppConfig.FirstRegiron.ToString()

        _dataLoading = True
        Select Case _sourceAppConfig.DefaultFrequency
            Case GlobalModule.FrequencyKeys.Hz50
                _50HzRadioBtn.Checked = True
            Case GlobalModule.FrequencyKeys.Hz60
                _60HzRadioBtn.Checked = True
        End Select
        _dataLoading = False
        _50HzRadioBtn_CheckedChanged(Nothing, Nothing)

        secondRegionName = FixedDatas.Region_ModelEnums(CInt(_sourceAppConfig.SecondRegion)).SystemModelFull
        If _region2ndComboBox.Items.Contains(secondRegionName) Then
            _region2ndComboBox.SelectedItem = secondRegionName
        End If

        _productComboBox.SelectedItem = _sourceAppConfig.DefaultProDuct
        Select Case _sourceAppConfig.DefaultProDuct
            Case GlobalModule.ProductEnum.LC, GlobalModule.ProductEnum.SingleSplit
                Select Case _sourceAppConfig.Refrigerant
                    Case RefrigerantTypeKeys.R410A
                        _r410Radio.Checked = True
                    Case RefrigerantTypeKeys.R32
                        _r32Radio.Checked = True
                End Select
                Select Case _sourceAppConfig.AcPowerPhase
                    Case GlobalModule.PhaseKeys.TriplePhase
                        _threePhaseRadio.Checked = True
                    Case GlobalModule.PhaseKeys.SinglePhase
                        _singlePhaseRadio.Checked = True
                End Select
        End Select

        If CInt(_sourceAppConfig.DefaultSystem) <> 0 AndAlso FixedDatas.SystemDivisions.Contains(CInt(_sourceAppConfig.DefaultSystem)) Then
            _systemTypeComboBox.SelectedItem = FixedDatas.SystemDivisions(CInt(_sourceAppConfig.DefaultSystem))
        End If

        _initialize = False
        SetRemotecontroller()
        _remoteComboBox.SelectedIndex = 0
        If _sourceAppConfig.DefaultRemoteController IsNot Nothing AndAlso TypeOf _sourceAppConfig.DefaultRemoteController Is FixedRemoteController Then
            Dim defaultRemote As FixedRemoteController = _sourceAppConfig.DefaultRemoteController
            Dim remoteSource As Object = _remoteComboBox.DataSource
            If remoteSource IsNot Nothing AndAlso TypeOf remoteSource Is ArrayList Then
                For Each item As Object In DirectCast(remoteSource, IEnumerable)
                    If TypeOf item Is DictionaryEntry Then
                        Dim entry As DictionaryEntry = CType(item, DictionaryEntry)
                        If TypeOf entry.Value Is FixedRemoteController Then
                            Dim remote As FixedRemoteController = CType(entry.Value, FixedRemoteController)
                            If defaultRemote.Equals(remote) Then
                                _remoteComboBox.SelectedValue = defaultRemote
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If

        _preparedTextBox.Text = _sourceAppConfig.PreparedByText
        _projectRefernceTextBox.Text = _sourceAppConfig.ReferenceText
        _userLogoTextBox.Text = _sourceAppConfig.UserLogoPath
        If System.IO.File.Exists(_sourceAppConfig.UserLogoPath) Then
            _UserLogoPicture.ImageLocation = _sourceAppConfig.UserLogoPath
        End If
        _defaultPathTextBox.Text = _sourceAppConfig.DefaultSavePath

        _unitSettiongControl1.LoadData(_sourceAppConfig)

        limitDensity = _sourceAppConfig.LimitDensity
        limitDensityR32 = _sourceAppConfig.LimitDensityR32
        If Not _activeUnitSetting.IsDensityMetric Then
            limitDensity = ConvertValue.DensityKgmeter_to_LbFeet(limitDensity)
            limitDensityR32 = ConvertValue.DensityKgmeter_to_LbFeet(limitDensityR32)
        End If
        TextTools.SetNumValue(_densityR410UpDown, limitDensity)
        TextTools.SetNumValue(_densityR32UpDown, limitDensityR32)

        _autoNameIUCreatCheckBox.Checked = _sourceAppConfig.AutoNamingIU
        _defaultIUNameTextBox.Text = _sourceAppConfig.DefaultIUName
        _autoNumberIUPasteCheckBox.Checked = _sourceAppConfig.AutoNumberIU

        If _onlySeparateDraw AndAlso _sourceAppConfig.DefaultProDuct = GlobalModule.ProductEnum.VRF Then
            _drawingModeLabel.Hide()
            _drawingGroup.Hide()
        Else
            _drawingModeLabel.Show()
            _drawingGroup.Show()
            Select Case _sourceAppConfig.DrawingMode
                Case GlobalModule.FloorStructureKey.[Single]
                    _singleDrawMode.Checked = True
                Case GlobalModule.FloorStructureKey.Building
                    _separateDrawMode.Checked = True
            End Select
        End If

        _autoNameAtPreparedByCheckBox.Checked = _sourceAppConfig.AutoNamingPreparedBy

        If _kWSupport AndAlso _mainTabControl.TabPages.Contains(_pipeFactTabPage) Then
            _pipeFactorCombo.Items.Clear()
            _pipeFactorCombo.Items.Add(GlobalModule.PipingFactors.HP)
            _pipeFactorCombo.Items.Add(GlobalModule.PipingFactors.CoolKW)
            _pipeFactorCombo.Items.Add(GlobalModule.PipingFactors.MoreThin)
            _pipeFactorCombo.SelectedItem = _sourceAppConfig.PipingFactor
        End If
    End Sub

    Private Sub LoadDisplayOptions()
    End Sub

    Private Sub _pipeCombFormat(sender As Object, e As ListControlConvertEventArgs) Handles _pipeFactorCombo.Format
        Select Case CType(e.ListItem, GlobalModule.PipingFactors)
            Case GlobalModule.PipingFactors.HP
                e.Value = MyBase.getString("D0005F0019")
            Case GlobalModule.PipingFactors.CoolKW
                e.Value = MyBase.getString("D0081F0060")
            Case GlobalModule.PipingFactors.MoreThin
                e.Value = MyBase.getString("D0081F0061")
        End Select
    End Sub
End Class
