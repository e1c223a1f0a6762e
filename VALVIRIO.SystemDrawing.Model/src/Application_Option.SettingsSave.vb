' Backs the application options dialog: it fills the product and remote controller combos from the
' fixed outdoor unit and controller data for the chosen region and frequency, and it moves design
' temperatures between stored base units and the unit shown on screen. SetProduct rebuilds the
' product list, SetSystem picks the system type filler for that product, and SetRemotecontroller
' filters controllers for the same region, product and cycle. The remote update button pushes the
' chosen controller into indoor units of the open document. SaveAppConfig writes every control
' back into _sourceAppConfig, converting temperatures and densities to base units; the
' SetDesignCondition overloads do the reverse when loading.
Imports System.IO
Imports VALVIRIO.CommonClass
Imports VALVIRIO.Drawing
Imports MultiLanguageUtility

Partial Public Class Application_Option
    Inherits DialogBaseBase

#Region "Method : Set Product"
    ''' <summary>
    ''' Rebuilds the product combo so that it offers only products that at least one enabled outdoor
    ''' unit supports for the selected region and frequency, then restores the earlier selection
    ''' when it is still offered.
    ''' </summary>
    Private Sub SetProduct()

        'この中でプロダクトを作り直すとSetSystemが複数回呼ばれるので注意
        Dim currentProduct As GlobalModule.ProductEnum = GetSelectProdct()

        '地域に"None"が選択された時の再設定処理
        Dim secondRegion As GlobalModule.SecondRegionKeys = GetSelectRegion()
        ' Unlike GetSelectCycle, a pair of unchecked radios here falls back to 50 Hz instead of
        ' none.
        Dim cycle As CycleKeys = CycleKeys.Hz50
        If _60HzRadioBtn.Checked = True Then
            cycle = CycleKeys.Hz60
        End If

        ' Clearing the items drops the current selection, which is why the product was read into
        ' currentProduct first.
        _productComboBox.Items.Clear()
        ' VRF is added without any check, so the combo is never empty and index 0 below is always
        ' valid.
        _productComboBox.Items.Add(GlobalModule.ProductEnum.VRF)
        Dim fixedOUList As IEnumerable(Of FixedOutdoorUnit) =
                FixedDatas.OutdoorUnits.Where(Function(ou) ou.EnableOu(CStr(secondRegion), CStr(cycle), "", ""))
        ' For example, if the enabled units for the region include any unit with IsLC set but none
        ' with IsRAC set, the list becomes VRF and LC only.
        If fixedOUList.Where(Function(ou) ou.IsLC).Count > 0 Then
            _productComboBox.Items.Add(GlobalModule.ProductEnum.LC)
        End If
        If fixedOUList.Where(Function(ou) ou.IsRAC).Count > 0 Then
            _productComboBox.Items.Add(GlobalModule.ProductEnum.SingleSplit)
        End If
        '選択されていたプロダクトが設定可能な項目に有れば、それを選択する（登録しなおすと置き換わるため）
        If _productComboBox.Items.Contains(currentProduct) = True Then
            _productComboBox.SelectedItem = currentProduct
        Else
            '無ければ、先頭を選択（コンボイベントを走らす）
            _productComboBox.SelectedIndex = 0
        End If

    End Sub
#End Region

#Region "Method : Set System"
    ''' <summary>
    ''' Products other than VRF, LC and SingleSplit match no case and leave the system type combo
    ''' unchanged.
    ''' </summary>
    Private Sub SetSystem()
        Select Case GetSelectProdct()
            Case GlobalModule.ProductEnum.VRF
                SetSystemTypeCombo()
            Case GlobalModule.ProductEnum.LC, GlobalModule.ProductEnum.SingleSplit
                SetSystemTypeComboLC()
        End Select
    End Sub
#End Region

#Region "Method : Set Remoconのコンボボックスを入れ替える"
    ''' <summary>
    ''' Fills the remote controller combo with a leading entry whose value is Nothing, followed by
    ''' each controller that passes CheckCombined for the current product, region and cycle.
    ''' </summary>
    Private Sub SetRemotecontroller()

        ' During initialization the method returns before clearing, so the combo keeps whatever it
        ' already holds.
        If _initialize = True Then
            Exit Sub
        End If

        ' データをクリア
        _remoteComboBox.DataSource = Nothing

        ' The combo has already been emptied above, so missing controller data leaves it with no
        ' entries at all.
        If FixedDatas.RemoteControllers Is Nothing = True Then
            Exit Sub
        End If

        Dim currentRegion As GlobalModule.SecondRegionKeys = GetSelectRegion()
        Dim currentProduct As GlobalModule.ProductEnum = GetSelectProdct()
        Dim cycle As CycleKeys = GetSelectCycle()

        ' データソースセット
        Dim dsAry As ArrayList = New ArrayList()

        ' The first entry carries a Nothing value; selecting it makes SelectedValue Nothing, which
        ' the update button treats as no choice and SaveAppConfig stores as key -1.
        dsAry.Add(New DictionaryEntry(getString("D0020F0101"), Nothing))
        For Each grille As FixedRemoteController In FixedDatas.RemoteControllers
            ' Controllers marked IduOnly or RegionORDataNothing are never offered, whatever
            ' CheckCombined would return.
            Select Case grille.ExceptKey
                Case GlobalModule.ExceptKeys.IduOnly, GlobalModule.ExceptKeys.RegionORDataNothing
                    Continue For
            End Select
            If grille.CheckCombined(currentProduct, currentRegion, cycle, False) = True Then
                ' The display text is the model number and name joined by a spaced dash, such as a
                ' model followed by "   -   " and the name.
                Dim str As String = grille.ModelNumber + "   -   " + grille.Name
                dsAry.Add(New DictionaryEntry(str, grille))
            End If
        Next

        ' Each DictionaryEntry exposes Key and Value, so the text becomes the display member and
        ' the controller object becomes SelectedValue.
        _remoteComboBox.DataSource = dsAry
        _remoteComboBox.DisplayMember = "Key"
        _remoteComboBox.ValueMember = "Value"

    End Sub
#End Region

#Region "Control Event Handler : Remocon連動"
    ''' <summary>
    ''' Replaces the main remote controller of indoor units in the open document with a usable
    ''' variant of the selected controller, after the user confirms.
    ''' </summary>
    Private Sub _remoconUpdateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _remoconUpdateButton.Click

        If CurrentDocument Is Nothing Then
            Exit Sub
        End If

        '引数に指定 形式で指定Remocon変更可能なIUを探す
        Dim mRemocon As FixedRemoteController = Nothing
        ' SelectedValue is Nothing for the leading entry, and TryCast also gives Nothing for any
        ' other type, so both cases end the handler.
        If _remoteComboBox.SelectedValue IsNot Nothing Then
            mRemocon = TryCast(_remoteComboBox.SelectedValue, FixedRemoteController)
        End If
        If mRemocon Is Nothing = True Then
            Exit Sub
        End If
        ''中央コントローラ以外に１部屋以上ルームがあるか

        Dim isExistOwnHousesTs As Boolean = False
        ' Tubing systems titled "Central Controls", "Ventilators", "ERV" or "3D View" are skipped;
        ' only other systems count, and one of them must hold an indoor unit before the
        ' confirmation is shown.
        For Each ts As TubingSystem In CurrentDocument.TubingSystems
            Select Case ts.Text
                Case "Central Controls"
                Case "Ventilators"
                Case "ERV"
                Case "3D View"
                Case Else
                    If ts.IndoorUnits.Count > 0 Then
                        isExistOwnHousesTs = True
                        Exit For
                    End If
            End Select
        Next
        ' When no counted system holds an indoor unit, the handler returns without showing any
        ' message.
        If isExistOwnHousesTs = False Then
            Exit Sub
        End If
        ''データ上書き確認メッセージ
        Dim caption As String = getString("D0006M0004")
        ' Any answer other than OK, including closing the box, cancels without changing any unit.
        If System.Windows.Forms.DialogResult.OK <> MessageBox.Show(getString("D0006M0005"), caption, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) Then
            Return
        End If

        '中央コントローラ以外に配置されたすべてのルームをチェック
        For Each ts As TubingSystem In CurrentDocument.TubingSystems
            ' The same four titles are excluded here as in the first pass, so the confirmation and
            ' the edits cover the same systems.
            Select Case ts.Text
                Case "Central Controls"
                Case "Ventilators"
                Case "ERV"
                Case "3D View"
                Case Else
                    ' A unit changes only when it already has a controller, Master(False) and
                    ' MasterDivision are both set, and GetUsableRMC returns a controller for it.
                    For Each iu As IndoorUnit In ts.IndoorUnits
                        '室内機にリモコンが接続されていて、代表的な
                        If iu.RemoteControllers.Count > 0 AndAlso iu.Master(False) IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing Then
                            '代表系統がMRCより新しい使用可能バージョンの操作パネルに対応する場合、置き換える
                            Dim newRmcon As FixedRemoteController = iu.GetUsableRMC(mRemocon)

                            ' Because the unit already has at least one controller, the three
                            ' branches below cover every case: a wireless sender or a single
                            ' controller makes newRmcon the only controller, and with two or more
                            ' only the first is replaced and the rest keep their order.
                            If newRmcon IsNot Nothing Then
                                ' The schedule timer is dropped for every replaced unit, whichever
                                ' branch runs next.
                                If iu.ScheduleTimer IsNot Nothing Then
                                    iu.ScheduleTimer = Nothing
                                End If
                                ' A unit with a wireless sender loses it and ends up with newRmcon
                                ' as its only controller, even when it held several before.
                                If iu.WirelessSender IsNot Nothing Then
                                    iu.WirelessSender = Nothing
                                    iu.RemoteControllers.Clear()
                                    iu.RemoteControllers.Add(newRmcon)
                                ElseIf iu.RemoteControllers.Count = 1 Then
                                    iu.RemoteControllers.Clear()
                                    iu.RemoteControllers.Add(newRmcon)
                                ElseIf iu.RemoteControllers.Count > 1 Then
                                    ' Removing index 0 and inserting at 0 keeps the new controller
                                    ' in the first position while the later ones stay in place.
                                    iu.RemoteControllers.RemoveAt(0)
                                    iu.RemoteControllers.Insert(0, newRmcon)
                                End If
                            End If

                        End If
                    Next
            End Select
        Next

        'データの更新通知
        _isRemoconUpdate = True

    End Sub
#End Region

#Region "ユーティリティ"
    ''' <summary>
    ''' Maps the text of the second region combo to its key through _secondRegions; a missing
    ''' selection or text that is not a key gives None.
    ''' </summary>
    Private Function GetSelectRegion() As GlobalModule.SecondRegionKeys

        Dim ret As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None

        If _region2ndComboBox.SelectedItem IsNot Nothing AndAlso _secondRegions.ContainsKey(CStr(_region2ndComboBox.SelectedItem)) = True Then
            ret = _secondRegions(CStr(_region2ndComboBox.SelectedItem))
        End If
        Return ret

    End Function
    ''' <summary>
    ''' Returns none when neither frequency radio is checked, so callers can tell an unset cycle
    ''' apart from 50 Hz.
    ''' </summary>
    Private Function GetSelectCycle() As CycleKeys
        Dim ret As CycleKeys
        If _50HzRadioBtn.Checked Then
            ret = CycleKeys.Hz50
        ElseIf _60HzRadioBtn.Checked Then
            ret = CycleKeys.Hz60
        Else
            ret = CycleKeys.none
        End If

        Return ret
    End Function
#End Region

#Region "単位指定によって単位名、小数点設定の変更"
    ''' <summary>
    ''' Sets decimal places and the unit label for the design condition temperature boxes to match
    ''' the active temperature unit.
    ''' </summary>
    Private Sub SetUnitSettingDesignConditions()

        ' Indoor and outdoor temperatures follow _decimalLength, while the three fresh air
        ' temperatures below are held at whole numbers.
        _intCoolDBNumeric.DecimalPlaces = _decimalLength
        _intCoolWBNumeric.DecimalPlaces = _decimalLength
        _intHeatDBNumeric.DecimalPlaces = _decimalLength
        _outCoolDBNumeric.DecimalPlaces = _decimalLength
        _outHeatWBNumeric.DecimalPlaces = _decimalLength

        _afaCoolDBNumeric.DecimalPlaces = 0
        _afaCoolWBNumeric.DecimalPlaces = 0
        _afaHeatDBNumeric.DecimalPlaces = 0

        ' One unit string is shared by all eight labels, so every temperature field shows the same
        ' unit; the two RH boxes are not touched here.
        Dim unitText As String = UnitSetting.PhysicalUnitText(_valueUnitTypeKey)

        _internalDBLabel1.Text = unitText
        _internalDBLabel2.Text = unitText
        _internalWBLabel1.Text = unitText
        _outdoorWBLabel.Text = unitText
        _outdoorDBLabel.Text = unitText

        _afaCDBLabel.Text = unitText
        _afaCWBLabel.Text = unitText
        _afaHDBLabel.Text = unitText

    End Sub

#End Region

#Region " Save Application Configs"
    ''' <summary>
    ''' Writes the dialog's controls into _sourceAppConfig and the resource settings; it returns
    ''' True without writing anything when the region, product or system type combo has no
    ''' selection, and False after a full save.
    ''' </summary>
    Public Function SaveAppConfig() As Boolean

        If _region2ndComboBox.SelectedItem Is Nothing _
                OrElse _productComboBox.SelectedItem Is Nothing _
                OrElse _systemTypeComboBox.SelectedItem Is Nothing Then
            Return True
        End If

        Dim rsc As ResourceUtility.LanguageResources
        Dim currentItem As KeyValuePair(Of Integer, String)
        ' The selected item is a pair whose integer key is cast to a language resource, which is
        ' set and then written to the user region data directory.
        If _languageSelect.Items.Count > 0 Then
            If _languageSelect.SelectedItem IsNot Nothing Then
                currentItem = CType(_languageSelect.SelectedItem, KeyValuePair(Of Integer, String))
                rsc = CType(currentItem.Key, ResourceUtility.LanguageResources)
                ResourceUtility.GetInstance.SetLanguageResource(rsc)
                ResourceUtility.GetInstance.WriteLanguageFile(_userRegionDataDirectory)
            End If
        End If

        ' Only a master maintainer writes the data type. It is Production unless the test radio is
        ' checked.
        If _isMasterMaintener = True Then
            Dim dType As ResourceUtility.DataType
            dType = ResourceUtility.DataType.Production
            If _testDataRadioButton.Checked = True Then
                dType = ResourceUtility.DataType.Test
            End If
            ResourceUtility.GetInstance.SetDataType(dType)
            ResourceUtility.GetInstance.WriteDataTypeFile(_userDataDirectory)
        End If

        ' The unit setting control saves first, so the UnitSetting read for the density check
        ' below already reflects the user's unit choice.
        _unitSettiongControl1.SaveData(_sourceAppConfig)

        ' Internal Setting
        _sourceAppConfig.Internal.DB.Cooling = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _intCoolDBNumeric.Value)
        _sourceAppConfig.Internal.WB.Cooling = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _intCoolWBNumeric.Value)
        ' RH values are stored as entered, with no unit conversion.
        _sourceAppConfig.Internal.RH.Cooling = _intCoolRHNumeric.Value
        _sourceAppConfig.Internal.DB.Heating = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _intHeatDBNumeric.Value)
        ' Outdoor Setting
        _sourceAppConfig.Outdoor.DB.Cooling = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _outCoolDBNumeric.Value)
        _sourceAppConfig.Outdoor.WB.Heating = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _outHeatWBNumeric.Value)
        ' FreshAir Setting
        _sourceAppConfig.FreshAir.WB.Cooling = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _afaCoolWBNumeric.Value)
        _sourceAppConfig.FreshAir.DB.Heating = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _afaHeatDBNumeric.Value)
        _sourceAppConfig.FreshAir.DB.Cooling = _activeUnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _afaCoolDBNumeric.Value)
        _sourceAppConfig.FreshAir.RH.Cooling = _afaRHNumeric.Value
        ' Design Conditions
        _sourceAppConfig.DesignConditions.Import(_activeDesignConditions)

        With _sourceAppConfig
            .AutoSave = _autoSaveingCheckBox.Checked
            ' The value is converted to Int32 for the whole minute count kept in AutoSaveMinutes.
            .AutoSaveMinutes = Convert.ToInt32(TextTools.GetNumValue(_autoSavingNumericUpDown, False))

            .LimitOverride = _limitOverrideCheckBox.Checked
            .PasteIUIndividual = _pasteIUsCheckBox.Checked
            .UseESSR = _calculationEseerCheckBox.Checked
            .RoomLoadMargin = CInt(_loadMarginNumeric.Value)

            .SecondRegion = GetSelectRegion()
            ' If neither radio is checked, DefaultFrequency keeps its earlier value.
            If _50HzRadioBtn.Checked Then
                .DefaultFrequency = GlobalModule.FrequencyKeys.Hz50
            ElseIf _60HzRadioBtn.Checked Then
                .DefaultFrequency = GlobalModule.FrequencyKeys.Hz60
            End If


            .DefaultProDuct = Me.GetSelectProdct()
            Select Case GetSelectProdct()
                ' Refrigerant and phase come from their radios only for LC and SingleSplit; for
                ' VRF they are reset to None and single phase whatever the radios show.
                Case GlobalModule.ProductEnum.LC, GlobalModule.ProductEnum.SingleSplit
                    If _r410Radio.Checked Then
                        .Refrigerant = RefrigerantTypeKeys.R410A
                    ElseIf _r32Radio.Checked Then
                        .Refrigerant = RefrigerantTypeKeys.R32
                    End If
                    If _singlePhaseRadio.Checked Then
                        .AcPowerPhase = GlobalModule.PhaseKeys.SinglePhase
                    ElseIf _threePhaseRadio.Checked Then
                        .AcPowerPhase = GlobalModule.PhaseKeys.TriplePhase
                    End If
                Case Else
                    .Refrigerant = RefrigerantTypeKeys.None
                    .AcPowerPhase = GlobalModule.PhaseKeys.SinglePhase
            End Select
            .DefaultSystem = CType((TryCast(_systemTypeComboBox.SelectedItem, FixedSystemDivision).Key), GlobalModule.SystemTypeKeys)
            ' The leading entry of the remote combo has a Nothing value, so choosing it saves -1
            ' as the remote key.
            .DefaultRemoconKey = If(_remoteComboBox.SelectedValue Is Nothing, -1, CType(_remoteComboBox.SelectedValue, FixedRemoteController).Key)
            .PreparedByText = _preparedTextBox.Text
            .ReferenceText = _projectRefernceTextBox.Text
            ' An empty text clears the logo path; a path to a file that does not exist is not
            ' saved and the earlier path remains.
            If _userLogoTextBox.Text = "" OrElse File.Exists(_userLogoTextBox.Text) = True Then
                .UserLogoPath = _userLogoTextBox.Text
            End If
            ' The default save path changes only when the text names an existing folder; otherwise
            ' the earlier path remains.
            If Directory.Exists(_defaultPathTextBox.Text) = True Then
                .DefaultSavePath = _defaultPathTextBox.Text
            End If

            ' Densities are always stored metric: when the unit setting is imperial, both entries
            ' are converted from pounds per foot units to kilograms per metre units first.
            Dim densityR410 As Decimal = TextTools.GetNumValue(_densityR410UpDown, False)
            Dim densityR32 As Decimal = TextTools.GetNumValue(_densityR32UpDown, False)
            If Not _sourceAppConfig.UnitSetting.IsDensityMetric Then
                densityR410 = ConvertValue.DensityLbFeet_to_Kgmeter(densityR410)
                densityR32 = ConvertValue.DensityLbFeet_to_Kgmeter(densityR32)
            End If
            .LimitDensity = densityR410
            .LimitDensityR32 = densityR32
            ' The open document, when it has properties, gets the same densities and the density
            ' unit so that it agrees with the new defaults at once.
            If CurrentDocument IsNot Nothing AndAlso CurrentDocument.Properties IsNot Nothing Then
                CurrentDocument.Properties.LimitDensity = .LimitDensity
                CurrentDocument.Properties.LimitDensityR32 = .LimitDensityR32
                CurrentDocument.UnitSetting.LimitDensityUnit = _sourceAppConfig.UnitSetting.LimitDensityUnit
            End If

            .AutoNamingIU = _autoNameIUCreatCheckBox.Checked
            .DefaultIUName = _defaultIUNameTextBox.Text
            .AutoNumberIU = _autoNumberIUPasteCheckBox.Checked

            ' When only separate drawing is allowed, VRF always gets the Building mode whatever
            ' the radios say; if no rule here applies, DrawingMode keeps its earlier value.
            If _onlySeparateDraw = True AndAlso GetSelectProdct() = GlobalModule.ProductEnum.VRF Then
                .DrawingMode = GlobalModule.FloorStructureKey.Building
            ElseIf _singleDrawMode.Checked = True Then
                .DrawingMode = GlobalModule.FloorStructureKey.Single
            ElseIf _separateDrawMode.Checked = True Then
                .DrawingMode = GlobalModule.FloorStructureKey.Building
            End If

            .AutoNamingPreparedBy = _autoNameAtPreparedByCheckBox.Checked

            'IMP #11---------------------------------------------------------start
            If _kWSupport AndAlso _mainTabControl.TabPages.Contains(_pipeFactTabPage) Then
                If _pipeFactorCombo.SelectedItem IsNot Nothing Then .PipingFactor = CType(_pipeFactorCombo.SelectedItem, GlobalModule.PipingFactors)
            End If
            'IMP #11---------------------------------------------------------end
        End With

        Return False
    End Function

    Private Sub SaveDisPlayOptions()

    End Sub
#End Region

#Region "Load DesignCondition(IU)"
#Region "Load Design Condition use Unit Setting"
    ''' <summary>
    ''' Loads design conditions kept in base units into the temperature boxes, converting each to
    ''' the active unit; cooling RH is calculated from the stored dry and wet bulb values, while
    ''' fresh air RH is copied as stored.
    ''' </summary>
    Private Sub SetDesignCondition(item As AppConfig)
        Dim us As UnitSetting = Me._activeUnitSetting
        ' _dataLoading is held True only while the boxes are written and cleared after the last
        ' one.
        _dataLoading = True
        TextTools.SetNumValue(_intCoolDBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.Internal.DB.Cooling))
        TextTools.SetNumValue(_intCoolWBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.Internal.WB.Cooling))
        TextTools.SetNumValue(_intCoolRHNumeric, _calcTemp.CalcRH(item.Internal.DB.Cooling, item.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
        TextTools.SetNumValue(_intHeatDBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.Internal.DB.Heating))
        TextTools.SetNumValue(_outCoolDBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.Outdoor.DB.Cooling))
        TextTools.SetNumValue(_outHeatWBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.Outdoor.WB.Heating))
        TextTools.SetNumValue(_afaCoolWBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.FreshAir.WB.Cooling))
        TextTools.SetNumValue(_afaHeatDBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.FreshAir.DB.Heating))
        TextTools.SetNumValue(_afaCoolDBNumeric, us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, item.FreshAir.DB.Cooling))
        TextTools.SetNumValue(_afaRHNumeric, item.FreshAir.RH.Cooling)
        _dataLoading = False

    End Sub
#End Region
#Region "Load Design Condition old mode use or design condition sample not unit"
    ''' <summary>
    ''' Loads a sample design condition that carries its own metric or imperial flag, converting its
    ''' temperatures only when that scale differs from the unit shown on screen.
    ''' </summary>
    Private Sub SetDesignCondition(item As DesignCondition)
        ' isC2F is True when the chosen unit system and _valueUnitTypeKey disagree, such as metric
        ' checked while temperatures display in Fahrenheit; the actual direction is picked inside
        ' ConvertTemperatureValue.
        Dim isC2F As Boolean = False
        If _unitMetricRadioButton.Checked Then
            If Me._valueUnitTypeKey = GlobalModule.PhysicalUnit.FahrenHeit Then
                isC2F = True
            End If
        ElseIf _unitImperialRadioButton.Checked Then
            If Me._valueUnitTypeKey = GlobalModule.PhysicalUnit.Celsius Then
                isC2F = True
            End If
        End If

        _dataLoading = True
        TextTools.SetNumValue(_intCoolDBNumeric, Me.ConvertTemperatureValue(item.Internal.DB.Cooling, isC2F))
        TextTools.SetNumValue(_intCoolWBNumeric, Me.ConvertTemperatureValue(item.Internal.WB.Cooling, isC2F))
        ' RH is calculated from the sample's own dry and wet bulb values with its isImperial flag,
        ' so it does not depend on the conversion above.
        TextTools.SetNumValue(_intCoolRHNumeric, _calcTemp.CalcRH(item.isImperial, item.Internal.DB.Cooling, item.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal))
        TextTools.SetNumValue(_intHeatDBNumeric, Me.ConvertTemperatureValue(item.Internal.DB.Heating, isC2F))
        TextTools.SetNumValue(_outCoolDBNumeric, Me.ConvertTemperatureValue(item.Outdoor.DB.Cooling, isC2F))
        TextTools.SetNumValue(_outHeatWBNumeric, Me.ConvertTemperatureValue(item.Outdoor.WB.Heating, isC2F))
        TextTools.SetNumValue(_afaCoolWBNumeric, Me.ConvertTemperatureValue(item.FreshAir.WB.Cooling, isC2F))
        TextTools.SetNumValue(_afaHeatDBNumeric, Me.ConvertTemperatureValue(item.FreshAir.DB.Heating, isC2F))
        TextTools.SetNumValue(_afaCoolDBNumeric, Me.ConvertTemperatureValue(item.FreshAir.DB.Cooling, isC2F))
        ' Fresh air RH is derived from the fresh air cooling bulbs but with the Internal RH type,
        ' as written.
        TextTools.SetNumValue(_afaRHNumeric, _calcTemp.CalcRH(item.isImperial, item.FreshAir.DB.Cooling, item.FreshAir.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal))
        _dataLoading = False
    End Sub
    ''' <summary>
    ''' Converts a temperature toward _valueUnitTypeKey when isConvert is set: to Celsius, 95
    ''' becomes (95 - 32) / 9 * 5 = 35; to Fahrenheit, 20 becomes 20 * 9 / 5 + 32 = 68.
    ''' </summary>
    Private Function ConvertTemperatureValue(baseValue As Decimal, isConvert As Boolean) As Decimal
        Dim result As Decimal = Decimal.Zero
        If isConvert Then
            ' If _valueUnitTypeKey is neither Celsius nor Fahrenheit while conversion is
            ' requested, no case matches and the result stays zero.
            Select Case Me._valueUnitTypeKey
                Case GlobalModule.PhysicalUnit.Celsius  '華氏→摂氏
                    result = ((baseValue - 32) / 9) * 5
                Case GlobalModule.PhysicalUnit.FahrenHeit  '摂氏→華氏
                    result = ((baseValue * 9) / 5) + 32
            End Select
        Else
            result = baseValue
        End If
        Return result
    End Function
#End Region

    ''' <summary>
    ''' Keeps the active design conditions whose isImperial flag matches the checked unit radio, in
    ''' their original order; with neither radio checked the list is empty.
    ''' </summary>
    Private Function GetList() As List(Of DesignCondition)
        Dim resultList As New List(Of DesignCondition)
        For Each item As DesignCondition In _activeDesignConditions
            If _unitMetricRadioButton.Checked = True AndAlso item.isImperial = False Then
                resultList.Add(item)
            ElseIf _unitImperialRadioButton.Checked = True AndAlso item.isImperial = True Then
                resultList.Add(item)
            End If
        Next
        Return resultList
    End Function

    Private Sub _designConditionListBox_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _designConditionListBox.MouseDoubleClick
        If _designConditionListBox.Items.Count > 0 Then
            ' The user must confirm before the selected condition overwrites the values currently
            ' in the boxes.
            If MessageBox.Show(Me, getString("D0045M0000"), Me.Text, MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.OK Then
                Dim list As List(Of DesignCondition) = GetList()

                ' The list box is filled from GetList in the same order, so its selected index
                ' points at the same item in this list; the bounds check guards against the two
                ' falling out of step.
                If _designConditionListBox.SelectedIndex >= 0 AndAlso _designConditionListBox.SelectedIndex < list.Count Then
                    Dim selectedDesignCondition As DesignCondition = list(_designConditionListBox.SelectedIndex)
                    SetDesignCondition(selectedDesignCondition)
                End If
            End If
        End If
    End Sub

    Private Sub _editProfileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _editProfileButton.Click

        ' The dialog edits _activeDesignConditions and receives the imperial flag and config; the
        ' list box is rebuilt from GetList only when it closes with OK.
        Using dlg As DesignConditionsSetting = New DesignConditionsSetting(Me._activeDesignConditions, _unitImperialRadioButton.Checked, Me._sourceAppConfig)

            If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                _designConditionListBox.Items.Clear()
                For Each item As DesignCondition In GetList()
                    _designConditionListBox.Items.Add(item.Name)
                Next
            End If

        End Using

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the radio is checked and when it is unchecked, and each time
    ''' the list box is rebuilt to match the unit filter in GetList.
    ''' </summary>
    Private Sub _unitMetricRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _unitMetricRadioButton.CheckedChanged
        _designConditionListBox.Items.Clear()
        For Each item As DesignCondition In GetList()
            _designConditionListBox.Items.Add(item.Name)
        Next
    End Sub

    Private Sub _browseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _browseButton.Click

        Dim fDialog As New OpenFileDialog()

        ' The file dialog starts at the saved logo path when there is one, otherwise at My
        ' Documents.
        If _sourceAppConfig.UserLogoPath <> "" Then
            fDialog.InitialDirectory = _sourceAppConfig.UserLogoPath
        Else
            fDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        fDialog.Filter = "imagefile|*.gif;*.jpg;*.jpeg;*.bmp;*.wmf;*.png"
        fDialog.FilterIndex = 1
        fDialog.Title = getString("D0045F0047")

        ' The chosen file is copied into the text box only if it exists, which fires the text box
        ' handler that shows the preview.
        If fDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If File.Exists(fDialog.FileName) = True Then
                _userLogoTextBox.Text = fDialog.FileName
            End If
        End If
        ' The dialog is created without Using, so it is disposed here explicitly once the user has
        ' closed it.
        fDialog.Dispose()

    End Sub

    Private Sub _logoClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _logoClearButton.Click

        ' Clearing the text also fires _userLogoTextBox_TextChanged, which hides the error icon
        ' for the empty text.
        _UserLogoPicture.Image = Nothing
        _UserLogoPicture.ImageLocation = String.Empty
        _userLogoTextBox.Text = String.Empty

    End Sub

    Private Sub _pathBrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _pathBrowseButton.Click

        Dim folderDlg As FolderBrowserDialog = New FolderBrowserDialog

        ' The start folder is chosen in order: the current text if it is an existing folder, then
        ' the saved default path, then My Documents.
        If Directory.Exists(_defaultPathTextBox.Text) = True Then
            folderDlg.SelectedPath = _defaultPathTextBox.Text
        Else
            If _sourceAppConfig.DefaultSavePath <> "" Then
                folderDlg.SelectedPath = _sourceAppConfig.DefaultSavePath
            Else
                folderDlg.SelectedPath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
            End If
        End If
        folderDlg.ShowNewFolderButton = True

        If folderDlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' A path longer than the text box's MaxLength is refused with a message, and the
            ' earlier text stays in place.
            If folderDlg.SelectedPath.Length > _defaultPathTextBox.MaxLength Then
                MessageBox.Show(getString("D0045M0001"), "File Location", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                _defaultPathTextBox.Text = folderDlg.SelectedPath
            End If
        End If

        ' This check runs even when the dialog was cancelled, so a leftover text naming a missing
        ' folder is reported and selected for editing.
        If _defaultPathTextBox.Text.Length > 0 AndAlso Directory.Exists(_defaultPathTextBox.Text) = False Then
            MessageBox.Show(String.Format(getString("D0005M0000"), _defaultPathTextBox.Text), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _defaultPathTextBox.SelectAll()
            _defaultPathTextBox.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the logo preview and error icon in step with the text: an existing file is previewed,
    ''' a missing file shows the icon with a tooltip, and empty text clears the preview without the
    ''' icon.
    ''' </summary>
    Private Sub _userLogoTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _userLogoTextBox.TextChanged

        Dim errFlg As Boolean = False

        If _userLogoTextBox.Text = "" Then
            errFlg = True
            _logoErrPicture.Hide()
        Else
            If File.Exists(_userLogoTextBox.Text) = True Then
                _logoErrPicture.Hide()
                _UserLogoPicture.ImageLocation = _userLogoTextBox.Text
            Else
                errFlg = True
                _logoErrPicture.Show()
                _ToolTip.SetToolTip(_logoErrPicture, getString("D0045M0003"))
            End If
        End If

        ' errFlg is set for empty text as well as for a missing file, so in both cases any earlier
        ' preview image is removed.
        If errFlg Then
            _UserLogoPicture.Image = Nothing
            _UserLogoPicture.ImageLocation = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Shows the error icon with its tooltip whenever the text does not name an existing folder,
    ''' and hides it otherwise.
    ''' </summary>
    Private Sub _defaultPathTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _defaultPathTextBox.TextChanged

        If Directory.Exists(_defaultPathTextBox.Text) = True Then
            _pathErrPicture.Hide()
        Else
            _pathErrPicture.Show()
            _ToolTip.SetToolTip(_pathErrPicture, getString("D0045M0004"))
        End If

    End Sub
#End Region

End Class
