' Fills the indoor unit dialog's model, fan speed and first remote controller combo boxes from
' catalog data, driven by the selected unit division and the active system. RefreshModelCombo
' rebuilds _modelComboBox and _modelList together from a source chosen by the _utype flags,
' selects the first entry, and then sets _noCheckSens and _isHeatOnly. RefreshFanCombo and the fan
' combo's Format handler both read GetSelectModel, so they reflect whatever model the model combo
' currently holds. Refresh1stRemoteCombo filters remote controllers into _1stRmList and the C1
' header combo. It then calls SetDisconItem to add back the initial controller unless filtering
' rejected it, and finally refreshes the schedule timer combo.
Option Explicit On
Option Infer On

Imports Belnedex.Class3D
Imports Belnedex.CadDrawing.BasicObjects
Imports C1.Win.C1List
Imports Belnedex.CadDrawing.Walls


Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase


    '日本の場合true

    Private Sub RefreshModelCombo()
        ' Each item's combo text is also used as its key in _modelList, so the combo and the
        ' dictionary are cleared together to keep them in step.
        _modelComboBox.Items.Clear()
        _modelList.Clear()

        ' When no division is selected, both lists stay empty and the flag block below is skipped,
        ' but the combo's enabled state is still set at the end.
        Dim _idtype As FixedIndoorUnitDivision = GetSelectType()

        If _idtype Is Nothing Then

        Else
            ' With an active system that has a division, models come from family-specific tables.
            ' Otherwise they come from the general FixedDatas.IndoorUnits catalog, filtered by
            ' division and region.
            If _activeSystem IsNot Nothing AndAlso _activeSystem.SystemDivision IsNot Nothing Then

                ' LC and RAC systems use the LC detail tables in the Else branch. All other
                ' systems are split into IMS and the LargePAC / VRF / FlexAIR tables.
                If Not _utype.LC AndAlso Not _utype.RAC Then
                    If Not _utype.IMS Then
                        ' A large packaged system offers exactly one model, its LargePACDetail
                        ' indoor unit, keyed by the bare model name.
                        If _utype.LargePAC Then
                            '大型パッケージエアコン
                            _modelList.Add(_activeSystem.LargePACDetail.Indoorunit.ModelName, _activeSystem.LargePACDetail.Indoorunit)
                            _modelComboBox.Items.Add(_activeSystem.LargePACDetail.Indoorunit.ModelName)
                        ElseIf _utype.VRF OrElse _utype.FlexAIR Then
                            'VRF、FlexAIR
                            Dim imList = FixedDatas.GetUsebleVRFIndoorUnits(_idtype.Key, CurrentDocument.Properties.SecondRegion, CInt(CurrentDocument.Properties.Cycle),
                                                                            _activeSystem.SystemDivisionKey, _activeSystem.DxIfType, CurrentDocument.AgeNumber, False)
                            ' For VRF and FlexAIR, each key is the model name plus its cooling
                            ' capacity text. Equal keys get a counter suffix so the dictionary Add
                            ' does not collide.
                            If imList.Any Then
                                For Each fm In imList
                                    Dim mName As String = fm.ModelName & " (" & BtoDCapaText(fm.CoolCapacity) & ")"
                                    ' Example: with only "X (5.6)" present, cnt is 1 and the new
                                    ' key becomes "X (5.6)(1)". With "X (5.6)" and "X (5.6)(1)"
                                    ' present, cnt is 2 and the key becomes "X (5.6)(2)". The
                                    ' existing key matches itself, so cnt is at least 1 inside
                                    ' this branch.
                                    If _modelList.ContainsKey(mName) Then
                                        'キーが存在する場合、同系能力を検索する
                                        Dim cnt As Integer = 0
                                        For Each lKey In _modelList.Keys
                                            If lKey.StartsWith(mName) Then cnt += 1
                                        Next
                                        If cnt > 0 Then
                                            mName += "(" & cnt.ToString & ")"
                                        End If
                                    End If
                                    _modelComboBox.Items.Add(mName)
                                    _modelList.Add(mName, fm)
                                Next
                            End If
                        End If
                    Else
                        'IMS
                        For Each kvp In _imsIuList
                            ' For IMS, the stored list is matched to the selected division with
                            ' Equals, and each unit is keyed by its bare model name.
                            If kvp.Key.Equals(_idtype) Then
                                For Each fm In kvp.Value.Values
                                    _modelList.Add(fm.ModelName, fm)
                                    _modelComboBox.Items.Add(fm.ModelName)
                                Next
                            End If
                        Next
                    End If
                Else
                    Dim iuList As SortedList(Of Integer, FixedIndoorUnit) = Nothing

                    ' In the Japanese build region, the JP table filters on many system attributes
                    ' (phase, corrosion options, wireless, the master outdoor unit and more).
                    ' Other regions use LC_Details with a shorter filter.
                    If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                        iuList = FixedDatas.LCDetails_JP.GetUsableIndoorUnits(_activeSystem.SystemDivision.Key,
                                                                              _activeSystem.Document.Properties.SecondRegion,
                                                                              _activeSystem.Document.Properties.Cycle,
                                                                              _activeSystem.PhazeType,
                                                                              _activeSystem.AntiCorrosion,
                                                                              _activeSystem.HeavyAntiCorrosion,
                                                                              _activeSystem.UnitType,
                                                                              _activeSystem.LcType,
                                                                              _activeSystem.LC_UseWireless,
                                                                              _activeSystem.LC_DifferCombi,
                                                                              _activeSystem.OutdoorUnits.Typical.Master.Key,
                                                                              _activeSystem.UnitClassKey, True, _activeSystem.Document.AgeNumber)
                    Else
                        iuList = FixedDatas.LC_Details.GetUsableIndoorUnits(_activeSystem.SystemDivision,
                                                                                 _activeSystem.Document.Properties.SecondRegion,
                                                                                 _activeSystem.Document.Properties.Cycle,
                                                                                 _activeSystem.OutdoorUnits.Typical.Master.Key,
                                                                                 _activeSystem.LcType, True, _activeSystem.Document.AgeNumber)

                    End If

                    ' A unit is kept only when its Division is the same object as the selected
                    ' type (a reference test with Is). Model names already added are skipped, so a
                    ' name repeated in iuList yields one item.
                    For Each fiu In iuList.Values
                        If Not fiu.Division Is Nothing AndAlso fiu.Division Is _idtype _
                            AndAlso Not _modelList.ContainsKey(fiu.ModelName) Then
                            _modelList.Add(fiu.ModelName, fiu)
                            _modelComboBox.Items.Add(fiu.ModelName)
                        End If
                    Next
                End If
                '----------
            Else
                Dim newIULimite As Boolean = False
                With FixedDatas.Region_ModelEnums
                    If .ContainsKey(CInt(CurrentDocument.Properties.SecondRegion)) Then
                        newIULimite = .Item(CInt(CurrentDocument.Properties.SecondRegion)).PMVLess
                    End If
                End With

                If CurrentDocument IsNot Nothing AndAlso CurrentDocument.ActiveSystem IsNot Nothing Then
                    Dim jpMiniOne As Boolean = CurrentDocument.ActiveSystem.IsJPmini_1fan
                End If


                ' The general catalog path keeps units whose Key is below 10000000, that are not
                ' hidden, whose DivisionKey matches the selected type, and whose region list
                ' contains the document's second region.
                For Each FIU In FixedDatas.IndoorUnits
#Region "モデル選択"
                    '過去データ補正処理と、新しいデータを処理する処理に変更。
                    '補正処理は基幹チームにお任せする。旧データのIndoorunitproperty2に書いてなくてもIndoor-Unitに書いてあれば、
                    '見えるはず。
                    If FIU.Key < 10000000 AndAlso Not FIU.HideFlag Then
#End Region

                        ' A'もみる判定
                        If FIU.DivisionKey = _idtype.Key AndAlso FIU.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) Then
                            ' Keys and collision suffixes follow the same name-plus-capacity
                            ' scheme as the VRF branch, e.g. "X (5.6)" then "X (5.6)(1)".
                            Dim mName As String = FIU.ModelName & " (" & BtoDCapaText(FIU.CoolCapacity) & ")"
                            If _modelList.ContainsKey(mName) Then
                                'キーが存在する場合、同系能力を検索する
                                Dim cnt As Integer = 0
                                For Each lKey In _modelList.Keys
                                    If lKey.StartsWith(mName) Then cnt += 1
                                Next
                                If cnt > 0 Then
                                    mName += "(" & cnt.ToString & ")"
                                End If
                            End If
                            _modelComboBox.Items.Add(mName)
                            _modelList.Add(mName, FIU)
                        End If
                    End If
                Next
            End If
        End If


        If Not _idtype Is Nothing Then

            ' The first model is selected only when the list is not empty. The selection is
            ' made before the flags below because the ExceptCapa check reads GetSelectModel.
            If _modelComboBox.Items.Count > 0 Then _modelComboBox.SelectedIndex = 0

            ' The division type sets the default flags. Fresh units skip the sensible check only
            ' when the type has no SensibleFactor entries. Ventilation-like and carry-in types
            ' always skip it. The two heat pump heating types are heat-only.
            Select Case _idtype.TypeEnum
                Case FixedIndoorUnitDivision.TypeEnums.Fresh
                    _noCheckSens = (_idtype.SensibleFactor.Length = 0)
                    _isHeatOnly = False
                Case FixedIndoorUnitDivision.TypeEnums.Ventilation
                    _noCheckSens = True
                    _isHeatOnly = False
                Case FixedIndoorUnitDivision.TypeEnums.VentilationWithHeater, FixedIndoorUnitDivision.TypeEnums.Carryins, FixedIndoorUnitDivision.TypeEnums.ExceptPools
                    _noCheckSens = True
                    _isHeatOnly = False
                Case FixedIndoorUnitDivision.TypeEnums.HeatpumpEliminationOfMainSpaceHeatingLoad
                    _isHeatOnly = True
                    _noCheckSens = False
                Case FixedIndoorUnitDivision.TypeEnums.HeatpumpHeatingPurpose
                    _isHeatOnly = True
                    _noCheckSens = False
                Case Else
                    _isHeatOnly = False
                    _noCheckSens = False
            End Select

            ' In the Japanese build region, a selected model marked ExceptCapa replaces the type
            ' defaults with the Fresh rule. This needs the first-item selection made above.
            If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                If GetSelectModel() IsNot Nothing AndAlso GetSelectModel.SpecialActionKey = SpecialAction.ExceptCapa Then   'AZG0013
                    _noCheckSens = (_idtype.SensibleFactor.Length = 0)
                    _isHeatOnly = False
                End If
            End If

            ' RAC and IMS are checked last, so their "skip sensible check" setting wins over every
            ' earlier assignment.
            If _utype.RAC Then
                _noCheckSens = True
            ElseIf _utype.IMS Then
                _noCheckSens = True
            End If

            initializeUnitLabels(Me, False)
        End If

        ' The model combo is disabled while _isAutoSizing is True, whether or not a division is
        ' selected.
        SetComboBoxEnabled(_modelComboBox, Not _isAutoSizing)

    End Sub

    ''' <summary>
    ''' Rebuilds the fan speed items from the selected model's FanSpeeds category: one to five
    ''' FanSpeeds values, from High down to Low. With no model, or an unknown category, the list is
    ''' left empty and the combo and its button are disabled.
    ''' </summary>
    Private Sub RefreshFanCombo()
        _fanSpeedComboBox.Items.Clear()

        Dim model As FixedIndoorUnit = GetSelectModel()

        If model IsNot Nothing Then

            SetComboBoxEnabled(_fanSpeedComboBox, True)
            _fanSpeedButton.Enabled = True
            ' Simple mode offers only High. The Format handler shows an airflow value for that
            ' item instead of a speed name.
            If RootConstants.IsSimpleMode Then
                _fanSpeedComboBox.Items.Add(FanSpeeds.High)
            Else
                Select Case model.FanSpeeds
                    Case FixedIndoorUnit.FanSpeedTypeEnums.High
                        _fanSpeedComboBox.Items.Add(FanSpeeds.High)
                    Case FixedIndoorUnit.FanSpeedTypeEnums.HighToLow
                        _fanSpeedComboBox.Items.Add(FanSpeeds.High)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.Low)
                    Case FixedIndoorUnit.FanSpeedTypeEnums.HighMediumLow
                        _fanSpeedComboBox.Items.Add(FanSpeeds.High)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.Medium)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.Low)
                    Case FixedIndoorUnit.FanSpeedTypeEnums.Five
                        _fanSpeedComboBox.Items.Add(FanSpeeds.High)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.MediumPlus)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.Medium)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.LowPlus)
                        _fanSpeedComboBox.Items.Add(FanSpeeds.Low)
                    Case Else '20110228エラーとするケース
                        SetComboBoxEnabled(_fanSpeedComboBox, False)
                        _fanSpeedButton.Enabled = False
                End Select
            End If

        Else
            '20110228エラーとするケース
            SetComboBoxEnabled(_fanSpeedComboBox, False)
            _fanSpeedButton.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Turns each FanSpeeds item into display text. Every speed except High in simple mode shows
    ''' the localized name resolved through GetFanSpdNameID with a second argument of 0.
    ''' </summary>
    Private Sub fanCmbo_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _fanSpeedComboBox.Format
        If TypeOf (e.ListItem) Is FanSpeeds Then
            Dim name As FanSpeeds = DirectCast(e.ListItem, FanSpeeds)
            Select Case CType(e.ListItem, FanSpeeds)
                Case FanSpeeds.Low
                    e.Value = getString(FixedDatas.GetFanSpdNameID(name, 0))
                Case FanSpeeds.MediumPlus
                    e.Value = getString(FixedDatas.GetFanSpdNameID(name, 0))
                Case FanSpeeds.Medium
                    e.Value = getString(FixedDatas.GetFanSpdNameID(name, 0))
                Case FanSpeeds.LowPlus
                    e.Value = getString(FixedDatas.GetFanSpdNameID(name, 0))
                Case FanSpeeds.High '通常の風速名表示と同時にシンプルモードの風量も更新する
                    If RootConstants.IsSimpleMode Then
                        Dim fm As FixedIndoorUnit = GetSelectModel()
                        ' With no selected model, this leaves the outer Select. Neither airflow
                        ' nor name text is written, and e.Value keeps the value the control
                        ' supplied.
                        If fm Is Nothing Then Exit Select
                        Dim flowVal As Decimal
                        Dim txt As String

                        ' Select Case True takes the first matching flag. IMS units read AirflowH,
                        ' RAC/LC units go through their LC detail record to Iu_AirHigh, and all
                        ' others read AirflowHigh from IndoorUnitProperties2.
                        Select Case True
                            Case fm.isIMS
                                Dim imsProp = FixedDatas.IMS_IuProperties.Where(Function(x) x.UnitKey = fm.Key).FirstOrDefault
                                If imsProp IsNot Nothing Then flowVal = imsProp.AirflowH
                            Case fm.isRAC, fm.isLC
                                Dim prop As FixedDatas.LCDetailData = Nothing
                                ' GetLCDetailData fills prop only when it returns True. Its record
                                ' Key then selects the LC unit property row.
                                If _activeSystem.GetLCDetailData(prop, -1, fm.Key) Then
                                    Dim lcunitProp = FixedDatas.LCunit_Properties.Where(Function(x) x.LcDetailKey = prop.Key).FirstOrDefault

                                    If Not lcunitProp Is Nothing Then flowVal = lcunitProp.Iu_AirHigh
                                End If

                            Case Else
                                Dim fqIU2 = FixedDatas.IndoorUnitProperties2.Where(Function(x) x.IndoorUnitKey = fm.Key)
                                If fqIU2.Any Then flowVal = fqIU2.First.AirflowHigh
                        End Select

                        ' If no source record was found, flowVal keeps the Decimal default of 0,
                        ' so a zero airflow is shown in the user's unit.
                        txt = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.AirFlow, flowVal, False, False)

                        e.Value = txt
                        ' Returns here so the speed name assigned after this block does not
                        ' overwrite the airflow text.
                        Exit Sub

                    End If

                    e.Value = getString(FixedDatas.GetFanSpdNameID(name, 0))
            End Select

        End If
    End Sub

#Region "Dropdown選択時に情報を基に生成、無ければCreate"

    ''' <summary>
    ''' Information for combo box item contents by type.
    ''' </summary>
    Private Sub SetDisconItem(targetObj As Object,
                               ByVal dictKey As String, ByVal cbxText As String,
                                ByRef cbxDict As Object, ByVal cbxCntrl As Object,
                                cbxItmType As ComboItemTypes)
        '216行目時、同requestをIn VHArray.vb
        '更新されてない可能性あり(ENOAPRO-146)

        If targetObj Is Nothing Then Return
        ' Any missing argument, or a None item type, makes the call a no-op, so callers can pass
        ' unchecked values.
        If String.IsNullOrEmpty(dictKey) Then Return
        If String.IsNullOrEmpty(cbxText) Then Return
        If cbxDict Is Nothing Then Return
        If cbxCntrl Is Nothing Then Return
        If cbxItmType = ComboItemTypes.None Then Return

        '基本的に引数を逆にしたい
        'だが、目の前のリストと、接続情報と、引数のコンテンツ情報が合わない可能性がある
        '特にＶＨ
        'II-B リモコン情報
        '内容メモ
        '対象に既にキーが有り、
        'コンボのリストに、そのキーに対応する表示がある場合はそれを対象にし、無ければAdd
        '両方ある場合、同じであればそのまま、違うならば対象に既存の物を設定しなおす
        '対象にキーがなく、コンボにのみ対応する表示が有る場合は、そのキーをコンボの物に変える

        Dim isContain As Boolean = False

        ' isContain is True when the item must not be added: either it does not fit the selected
        ' type or model, or it is already present. When it stays False, the item is added to both
        ' the dictionary and the combo.
        Dim sld_idtype As FixedIndoorUnitDivision
        sld_idtype = GetSelectType()
        Dim sel_Model As FixedIndoorUnit = GetSelectModel()

        Select Case cbxItmType

            ' A remote controller is rejected when the model has a list for the active system
            ' division that lacks its key. If the model has no such list, it is rejected when the
            ' type's non-empty RemoteControllersNew lacks its key. If both lists are absent, it
            ' passes this test.
            Case ComboItemTypes.RemoteController, ComboItemTypes.WirelessSender
                If Not TypeOf (cbxDict) Is Dictionary(Of String, FixedRemoteController) Then Return
                Dim rc As FixedRemoteController = TryCast(targetObj, FixedRemoteController)

                If Not rc Is Nothing Then
                    If sel_Model.ContainsRemoteControllers(_activeSysDiv) Then
                        If Not sel_Model.RemoteControllers(_activeSysDiv).ContainsKey(rc.Key) Then
                            isContain = True
                        End If
                    Else
                        If Not sld_idtype.RemoteControllersNew Is Nothing AndAlso sld_idtype.RemoteControllersNew.Count > 0 Then
                            If Not sld_idtype.RemoteControllersNew.ContainsKey(rc.Key) Then
                                isContain = True
                            End If
                        End If

                    End If
                End If

                ' Even a compatible item is not added again when an entry with the key dictKey
                ' or with the same Name as cbxText is already in the dictionary.
                If isContain = False Then
                    ' The duplicate test matches either the dictionary key or the display Name. A
                    ' controller already listed under a different key but with the same name is
                    ' therefore not added twice.
                    isContain = CType(cbxDict, Dictionary(Of String, FixedRemoteController)).Where(Function(kvp As KeyValuePair(Of String, FixedRemoteController)) As Boolean
                                                                                                         'ENOアプロではId（リモコン型番）
                                                                                                         Return kvp.Key = dictKey OrElse kvp.Value.Name = cbxText
                                                                                                     End Function).Any
                End If
            Case ComboItemTypes.ScheduleTimer

                If Not TypeOf (cbxDict) Is Dictionary(Of String, FixedCentralController) Then Return
                ' Schedule timers depend on the currently selected first remote controller, not on
                ' targetObj. With no controller, or one without schedule timer support, nothing is
                ' added.
                Dim rc As FixedRemoteController = GetSelect1stRm()


                'リモコンが対応していないときはisContain = True として処理を終了
                If rc Is Nothing OrElse rc.ScheduleTimerSupport = False Then
                    isContain = True
                End If

                If isContain = False Then
                    isContain = CTypeDynamic(Of Dictionary(Of String, FixedCentralController))(cbxDict).Where(Function(kvp As KeyValuePair(Of String, FixedCentralController)) As Boolean
                                                                                                                    'ENOアプロではId（リモコン型番）
                                                                                                                    Return kvp.Value.Name = cbxText
                                                                                                                End Function).Any
                End If

            Case ComboItemTypes.CeilingPanel

                If Not TypeOf (cbxDict) Is Dictionary(Of String, FixedIndoorUnit_Option) Then Return
                Dim rc As FixedIndoorUnit_Option = TryCast(targetObj, FixedIndoorUnit_Option)

                If Not rc Is Nothing Then
                    ' A ceiling panel is rejected when the selected model has no panels, or its
                    ' panel list lacks the option's key. Duplicates are then checked by Name only.
                    If Not sel_Model.ContainsPanels Then
                        isContain = True
                    ElseIf Not sel_Model.Panels.ContainsKey(rc.Key) Then
                        isContain = True
                    End If
                End If

                If isContain = False Then
                    isContain = CTypeDynamic(Of Dictionary(Of String, FixedIndoorUnit_Option))(cbxDict).Where(Function(kvp As KeyValuePair(Of String, FixedIndoorUnit_Option)) As Boolean
                                                                                                                             'ENOアプロではId（リモコン型番）
                                                                                                                             Return kvp.Value.Name = cbxText
                                                                                                                         End Function).Any
                End If


        End Select


        If isContain = False Then

            ' Add is late-bound, so it resolves against the concrete dictionary type that was
            ' checked above; for LocationList, no type check is done. LocationList never enters
            ' the checks above, so after the guards it is always added.
            CTypeDynamic(Of Object)(cbxDict).Add(dictKey, targetObj)
            Dim isFirst As Boolean

            ' Only RemoteController is inserted below the first row; the header combo's first row
            ' is the "None" entry from Refresh1stRemoteCombo.
            Select Case cbxItmType
                Case ComboItemTypes.RemoteController
                    isFirst = True
                Case ComboItemTypes.ScheduleTimer, ComboItemTypes.WirelessSender, ComboItemTypes.CeilingPanel
                    isFirst = False
                Case Else
                    isFirst = False
            End Select

            Select Case cbxItmType
                Case ComboItemTypes.RemoteController, ComboItemTypes.WirelessSender, ComboItemTypes.ScheduleTimer, ComboItemTypes.CeilingPanel
                    Dim cmbox As C1.Win.C1List.C1Combo = CType(cbxCntrl, C1Combo)
                    ' Example: for a remote controller list holding just the "None" row,
                    ' InsertItem at 1 puts the new row after it. A schedule timer or panel goes to
                    ' index 0, at the top. An empty combo simply gets AddItem.
                    If cmbox.ListCount = 0 Then
                        cmbox.AddItem(cbxText)
                    Else
                        If isFirst Then
                            cmbox.InsertItem(cbxText, 1)

                        Else
                            cmbox.InsertItem(cbxText, 0)
                        End If
                    End If

                ' Location lists are plain ComboBoxes and always receive the new text at the top.
                Case ComboItemTypes.LocationList

                    Dim cmbox As ComboBox = CType(cbxCntrl, ComboBox)
                    If cmbox.Items.Count > 0 Then
                        cmbox.Items.Insert(0, cbxText)

                    Else
                        cmbox.Items.Add(cbxText)

                    End If

            End Select

        End If


    End Sub

    Private Sub Refresh1stRemoteCombo()

        ' The Japanese custom specification has its own refresh routine and skips everything
        ' below.
        If _jpCustom Then
            '反映優先順  グリッド→ＤＢ
            'UIUは該当するコモンゾーンを１つに限定しない
            '日本カスタム仕様の場合
            Refresh1stRmc_JpCustom()
            Exit Sub
        End If

        Try

            ' BeginControlUpdate is paired with EndControlUpdate in the Finally block, so the
            ' combo resumes updating even if filtering throws.
            BeginControlUpdate(_rmHeaderC1Combo)

            _1stRmList.Clear()

            _rmHeaderC1Combo.ClearItems()
            ' Each header row holds four ';'-separated columns: model number, name, max count, and
            ' "Yes" when schedule timers are supported. The first row is always the None entry.
            _rmHeaderC1Combo.AddItem(Item_None & ";" & Item_None & ";" & ";")

            Dim currentProduct As ProductEnum = ProductEnum.None
            Dim currentRegion As SecondRegionKeys = SecondRegionKeys.None
            Dim currentCycle As CycleKeys = CycleKeys.none

            ' Without a tubing system copy or a document, product, region and cycle stay None, and
            ' those values are what CheckCombined receives.
            If _tubingSystemCopy IsNot Nothing Then
                currentProduct = _tubingSystemCopy.Product
            End If

            If CurrentDocument IsNot Nothing Then
                currentRegion = CurrentDocument.Properties.SecondRegion
                currentCycle = CurrentDocument.Properties.Cycle
            End If

            Dim chkedRms As New List(Of FixedRemoteController)

            Dim _idtype As FixedIndoorUnitDivision = GetSelectType()
            Dim fm As FixedIndoorUnit = GetSelectModel()
            Dim schTmrFlg As Boolean = False
            ' Without both a selected type and a model, only the None row remains and the schedule
            ' timer combo is not refreshed.
            If _idtype IsNot Nothing AndAlso fm IsNot Nothing Then
                '非表示になっているリモコンの確認
                '通常の1stRmc
                Dim rm As FixedRemoteController

                'VRFも含む共通1stリモコン選択
                If fm.IncludeRemoteController IsNot Nothing Then
                    ' The model's bundled controller is listed first without filtering. The loop
                    ' below then skips any controller with the same model number through the
                    ' ContainsKey test.
                    rm = fm.IncludeRemoteController
                    _1stRmList.Add(rm.ModelNumber, rm)
                    If rm.ScheduleTimerSupport Then schTmrFlg = True
                    Dim line As String = rm.ModelNumber & ";"
                    line += rm.Name & ";"
                    line += rm.Maxcount.ToString & ";"
                    If rm.ScheduleTimerSupport Then line += "Yes"

                    _rmHeaderC1Combo.AddItem(line)

                End If
                '------------------------------------------------------------------------------------

                For Each remoteController As FixedRemoteController In GetRemoteControllers(False)
                    '2012/8/23 CheckCombined追加,いらない部分を整理
                    Dim isUsable As Boolean = remoteController.CheckCombined(currentProduct, currentRegion, currentCycle, True)

                    If isUsable Then
                        isUsable = CheckLimitedRemoteControllers(remoteController)
                    End If

                    '2021/02/08 室内機に設置されているオプションの中で、非再組合せ情報が存在する場合
                    If isUsable Then
                        ' Any accessory on the unit whose key appears in the controller's
                        ' NotCombiOptions rules the controller out and records it as rejected.
                        For Each ic In _indoorUnit.Accessories
                            If remoteController.NotCombiOptions.ContainsKey(ic.Key) Then
                                isUsable = False
                                '2022/07/12 WCエンセラ標準化対応 PMVエリアに移行に伴う処理修正
                                '非表示フラグから非表示リモコンへの移行
                                chkedRms.Add(remoteController)
                                Exit For
                            End If
                        Next
                    End If

                    ' The model's list for the active system division has priority. If it is
                    ' empty, the type's RemoteControllersNew list decides. If both are empty, the
                    ' controller stays usable.
                    If isUsable AndAlso _idtype IsNot Nothing AndAlso _idtype.RemoteControllersNew IsNot Nothing Then
                        'System Divsionのreomte controllersがなければ全て表示。
                        '2013/4/26
                        If fm.RemoteControllers(_activeSysDiv).Count > 0 Then
                            isUsable = fm.RemoteControllers(_activeSysDiv).ContainsKey(remoteController.Key)
                        ElseIf _idtype.RemoteControllersNew.Count > 0 Then
                            isUsable = _idtype.RemoteControllersNew.ContainsKey(remoteController.Key)
                        End If

                        '2021/02/08 リモコンが表示対象の場合、異年式対応できていないリモコン情報は非表示とする
                        If isUsable AndAlso CurrentDocument.AgeNumber = 0 AndAlso
                        remoteController.AgeNumber <> AgeNumber.TypeNew Then
                            isUsable = False
                        End If
                    End If
                    If isUsable Then
                        ' Controllers are listed once per model number. Hidden controllers are not
                        ' listed but are also not recorded as rejected, so a hidden initial
                        ' controller can still be added back below.
                        If _1stRmList.ContainsKey(remoteController.ModelNumber) Then

                        Else
                            ''2022/07/12 WCエンセラ標準化対応 PMVエリアに移行に伴う処理修正
                            ''非表示フラグから非表示リモコンへの移行
                            If Not remoteController.HideFlag Then
                                _1stRmList.Add(remoteController.ModelNumber, remoteController)
                                If remoteController.ScheduleTimerSupport Then
                                    schTmrFlg = True
                                End If
                                Dim line As String = remoteController.ModelNumber & ";"
                                line += remoteController.Name & ";"
                                line += remoteController.Maxcount.ToString & ";"
                                If remoteController.ScheduleTimerSupport Then line += "Yes"
                                _rmHeaderC1Combo.AddItem(line)
                            End If
                        End If
                    Else
                        chkedRms.Add(remoteController)
                    End If
                Next
                ' The initial controller is added back unless a filter rejected it. In that case
                ' the schedule timer flag comes from that controller alone, replacing what the
                ' loop gathered.
                If Not _initialRMCHdr Is Nothing AndAlso chkedRms.Contains(_initialRMCHdr) = False Then
                    'デフォルト　または選択系統のモデル変更の場合

                    If _initialRMCHdr.ScheduleTimerSupport Then schTmrFlg = True Else schTmrFlg = False
                    ' The row text uses the same four-column layout as the rows built in the loop.
                    ' The model number is the key, matching _1stRmList.
                    Dim txt As String = String.Format("{0};{1};{2};{3}", _initialRMCHdr.ModelNumber, _initialRMCHdr.Name, _initialRMCHdr.Maxcount.ToString, If(_initialRMCHdr.ScheduleTimerSupport, "Yes", ""))
                    SetDisconItem(_initialRMCHdr, _initialRMCHdr.ModelNumber, txt, _1stRmList, _rmHeaderC1Combo, ComboItemTypes.RemoteController)
                End If
                ' The flag passed here is True only when a listed controller, or the re-added
                ' initial one, supports schedule timers.
                RefreshScheduleTmrCombo(schTmrFlg)
            End If
        Finally
            EndControlUpdate(_rmHeaderC1Combo)

        End Try

    End Sub
#End Region


End Class
