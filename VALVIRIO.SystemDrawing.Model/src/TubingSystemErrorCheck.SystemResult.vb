' Rebuilds the list of check items for one tubing system and evaluates each item against a limit
' table chosen from the kind of system. RefreshSystemResult clears _results and picks a table key.
' It then seeds _results with the FixedDatas.LimitValues rows for that key and with every error
' item above 10000, and copies that seeded set into _results_SaveLimitItems. Each SystemCheckKeys
' value then runs GetValueSystemCheck, GetLimitSystemCheck and RecheckByOverrideLimit in turn,
' with SetUnitType fixing display units and GetLimitSystemCheck choosing the table-specific
' routine. Item 1001 is set last as the overall error flag, and when change tracking is requested,
' _savedValues is carried between calls so limit overrides can be cleared and the refresh rerun
' once.
Partial Public Class TubingSystemErrorCheck
#Region "Fields"
#End Region

    ''' <summary>
    ''' With checkValueChange False the method only rebuilds and evaluates the items. With True it
    ''' also runs Errorcheck_Temp and compares every item value with _savedValues from the previous
    ''' tracked call. A change there clears the system's limit overrides, and the refresh repeats
    ''' once if any overrides existed.
    ''' </summary>
    Public Sub RefreshSystemResult(Optional ByVal checkValueChange As Boolean = False)
        ' Taken before the clear so the empty-system branch below can tell whether the previous
        ' refresh produced any items, and only then clear limit overrides.
        Dim saveValueCount As Integer = _results.Count

        _results.Clear()
        Dim chkItem As New SystemCheckList.CheckItem

        ' Without a system division no table key can be chosen, so the method returns before
        ' _refrigerantType or any item is set. Item 1001 is flagged only if the list still holds
        ' it.
        If Me._tubingSystem.SystemDivision Is Nothing Then
            If _results.GetItemByItemKey(1001, chkItem) Then
                chkItem.IsError = True  '項目がエラーだということを表す。
                ' The edited item is stored back under its LimitItem.Order, the same key that
                ' table rows are added under further down.
                _results.Item(chkItem.LimitItem.Order) = chkItem
            End If
            Return
        End If
        ' Stored in a field before any check routine runs.
        _refrigerantType = _tubingSystem.SystemDivision.RefrigerantType

        ' A system counts as empty when it has no outdoor units. For a large PAC, OutdoorUnits is
        ' ignored, and only whether the System1 group of LargePACUnits holds any unit decides
        ' this.
        Dim notIsOutdoor As Boolean = _tubingSystem.OutdoorUnits.Count = 0
        If _tubingSystem.isLargePAC Then notIsOutdoor = _tubingSystem.LargePACUnits(GlobalModule.LargePACSysPos.System1).Units.Any = False
        ' Empty system, with no outdoor or no indoor units: item 1001 is flagged and no values or
        ' limits are computed.
        If notIsOutdoor OrElse _tubingSystem.IndoorUnits.Count = 0 Then
            If _results.GetItemByItemKey(1001, chkItem) Then
                chkItem.IsError = True
                _results.Item(chkItem.LimitItem.Order) = chkItem

            End If
            '系統の何もないとき

            '2013/07/08Add増えると削除
            If saveValueCount > 0 Then
                ' Overrides are cleared only when the previous refresh had produced items, so
                ' repeated refreshes of an empty system do not clear them each time.
                _tubingSystem.Document.ClearLimitOverride(_tubingSystem, True)  '2013/07/08Add
            End If

            If checkValueChange Then
                ' Marks the system as new so the next tracked refresh treats its values as changed
                ' even though _savedValues may be empty.
                _isNewSystem = True
            End If
            Return
        End If
        ' The table key starts from the outdoor master and is then overridden by the blocks below
        ' in order, so the last matching rule wins. For example, a renewal-mode system that is
        ' also a DX kit 0 to 10 ends with the DX kit key, because that block runs later.
        Dim CheckKey As Integer
        CheckKey = _tubingSystem.GetSystemOuMaster.SystemCheckTableKey
        If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
            Dim save As FixedDatas.LCDetailData = Nothing
            ' The LC or RAC detail key replaces the master key only when GetLCDetailData reports
            ' success; otherwise the master key is kept.
            If _tubingSystem.GetLCDetailData(save, -1, -1) Then
                CheckKey = save.SystemCheckTableKey
            End If
        ElseIf _tubingSystem.isLargePAC Then
            CheckKey = _tubingSystem.LargePACDetail.SystemCheckKey
        ElseIf _tubingSystem.IsIMS AndAlso _tubingSystem.SystemDivision IsNot Nothing Then
            CheckKey = _tubingSystem.SystemDivisionKey
        End If

        If _tubingSystem.isUtypeAllFresh OrElse _tubingSystem.isAPtypeAllFresh Then
            ' The Integer key is tested as a condition, so any nonzero key replaces CheckKey and a
            ' zero key leaves the earlier choice in place.
            If _tubingSystem.SystemDivision.SystemCheck_AllFreshAir Then
                CheckKey = _tubingSystem.SystemDivision.SystemCheck_AllFreshAir
            End If
        End If

        ' Same rule as the block above for this advance fresh-air variant: a nonzero all-fresh-air
        ' key wins.
        If _tubingSystem.isUtypeAllFresh_SHRM_Advance Then
            If _tubingSystem.SystemDivision.SystemCheck_AllFreshAir Then
                CheckKey = _tubingSystem.SystemDivision.SystemCheck_AllFreshAir
            End If
        End If

        If _tubingSystem.RenewalMode Then
            ' The renewal table key is used only when it is nonzero.
            If _tubingSystem.SystemDivision.SystemCheckTableKey_Renewal Then
                CheckKey = _tubingSystem.SystemDivision.SystemCheckTableKey_Renewal
            End If
        End If

        ' DX kit systems use the division's DDC key when it is nonzero. Otherwise, as written,
        ' every DxIfType value leaves CheckKey at 102.
        If _tubingSystem.isUtypeDxKit0to10 Then
            If _tubingSystem.SystemDivision.SystemCheck_DDC Then
                CheckKey = _tubingSystem.SystemDivision.SystemCheck_DDC
            Else
                If _tubingSystem.DxIfType = 0 Then
                    CheckKey = 102
                ElseIf _tubingSystem.DxIfType = GlobalModule.DxIFType.TCC Then
                    CheckKey = 105
                    CheckKey = 102
                Else
                    CheckKey = 102
                End If
            End If
        End If

        ' For a mixed TCC/DX interface system, TF and DDC_TF zoning force key 102, overriding
        ' every earlier rule.
        If _tubingSystem.IsMixedTCTCDxInterFace Then
            '混合系統のときで
            If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TF OrElse
                        _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC_TF Then
                'TFのときは チェックテーブルは ＤＤＣTFのみを表示
                CheckKey = 102
            End If
        End If

        ' A nonzero single-connect key has the final say over all of the rules above; zero means
        ' no override.
        Dim chkKey2 As Integer = _tubingSystem.GetSingleConnectSystemCheckKey(False)
        If chkKey2 <> 0 Then
            CheckKey = chkKey2
        End If

        '   CheckKeyに対応するリストをFixedLimitValueに作る
        For Each chk In FixedDatas.LimitValues
            ' Only the limit rows of the chosen table become items, with their results reset to
            ' defaults before SetUnitType and evaluation.
            If chk.SystemCheckTableKey = CheckKey Then
                Dim chkItem2 As New SystemCheckList.CheckItem
                chkItem2.ItemKey = chk.ItemNo
                ' Rows whose item number has no ErrorCheckItems entry keep an empty ItemText.
                If FixedDatas.ErrorCheckItems.Contains(chk.ItemNo) Then
                    chkItem2.ItemText = FixedDatas.ErrorCheckItems(chk.ItemNo).Name
                End If
                chkItem2.LimitItem = chk
                chkItem2.Value = 0
                chkItem2.IsError = False 'チェック結果なかったらエラーでない⇒Falseを設定
                chkItem2.IsLimitMinus = False
                chkItem2.IsGreater = False
                chkItem2.Unit = ""
                chkItem2.DecimalDigits = 0
                chkItem2.UnitType = 0
                ' Called after the defaults are set, so keys SetUnitType does not list keep an
                ' empty unit, 0 decimals and UnitType 0.
                Call SetUnitType(chkItem2)

                ' Items are keyed by the row's Order, and only the first row for a given Order is
                ' kept when the table repeats one.
                If Not (_results.ContainsKey(chk.Order)) Then _results.Add(chk.Order, chkItem2)  '2009/11/09　エラーチェックエラーの重複対応


            End If
        Next
        ' Error items with keys above 10000 are added whatever the table is. They are keyed by
        ' their own item key and carry no LimitItem, so later code that writes back through
        ' LimitItem.Order is not used for them.
        For Each errItem In FixedDatas.ErrorCheckItems.Where(Function(ei) ei.Key > 10000)
            Dim item As New SystemCheckList.CheckItem
            item.ItemKey = errItem.Key
            item.ItemText = errItem.Name
            item.LimitItem = Nothing
            item.Value = 0
            item.IsError = False
            item.IsLimitMinus = False
            item.IsGreater = False

            ' Unit choice: 10001 is a count with no decimals. 10012 is a percent with no decimals,
            ' and 10020 to 10022 are percents with two decimals. Every other key is a temperature
            ' with one decimal in the unit set's temperature unit.
            Select Case errItem.Key
                Case 10001
                    item.Unit = "Unit"
                    item.DecimalDigits = 0
                    item.UnitType = 0
                Case 10012
                    item.DecimalDigits = 0
                    item.Unit = "%"
                Case 10020, 10021, 10022
                    item.DecimalDigits = 2
                    item.Unit = "%"
                Case Else
                    item.Unit = _unitSet.GetUnitText(PhysicalUnitType.Temperature, False)
                    item.DecimalDigits = 1
                    item.UnitType = GlobalModule.PhysicalUnitType.Temperature
            End Select
            _results.Add(errItem.Key, item)
        Next

        ' Holds each item as seeded, before any value, limit or error state is filled in by the
        ' loops below.
        _results_SaveLimitItems.Clear()
        For Each ch In _results
            _results_SaveLimitItems.Add(ch.Key, ch.Value)
        Next
        ' Keys in the first two Case lists are set aside and evaluated after every other key below
        ' 10000, in enum order among themselves. Enum values of 10000 and above are not evaluated
        ' by these loops.
        Dim exChkKeys As New List(Of SystemCheckKeys)
        For Each en In System.Enum.GetValues(GetType(SystemCheckKeys))
            Dim chk As SystemCheckKeys = en
            Select Case chk
                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.Iu_接続台数, SystemCheckKeys.Iu_落差最大値_Ouより上,
                        SystemCheckKeys.Iu_落差最小値_Ouより下, SystemCheckKeys.メイン配管最大実長, SystemCheckKeys.メイン配管最大相当長,
                        SystemCheckKeys.CapacityRatio_HP_日本用, SystemCheckKeys.CapacityRatio_Rank_日本用
                    exChkKeys.Add(en)
                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    exChkKeys.Add(en)
                Case Else
                    If CInt(chk) < 10000 Then
                        Dim save As New SystemCheckList.CheckItem
                        ' Only keys that the chosen table seeded are evaluated; the lookup is by
                        ' item key, not by the Order key of the dictionary. The value is filled
                        ' first, then the limit for CheckKey is applied, then override limits are
                        ' rechecked.
                        If _results.GetItemByItemKey(chk, save) Then
                            GetValueSystemCheck(save, chk)
                            GetLimitSystemCheck(save, chk, CheckKey)
                            RecheckByOverrideLimit(save, chk) '2013/05/09　除外定数の場合lessthanオーバーライドをクリア
                        End If
                    End If
            End Select
        Next
        ' The deferred keys are not filtered by the 10000 bound but go through the same three
        ' steps.
        For Each chk In exChkKeys
            Dim save As New SystemCheckList.CheckItem
            If _results.GetItemByItemKey(chk, save) Then
                GetValueSystemCheck(save, chk)
                GetLimitSystemCheck(save, chk, CheckKey)
                RecheckByOverrideLimit(save, chk) '2013/05/09　除外定数の場合lessthanオーバーライドをクリア
            End If
        Next

        If checkValueChange Then
            ' Temperature error checking runs only in tracked refreshes, after every limit check.
            Errorcheck_Temp() '2010/01/08
        End If

        '   _results　に対して　値を設定する
        Dim saveLiquidTube As New SystemCheckList.CheckItem
        ' During evaluation item 1038 carries its density in Identifier. Here it is moved into
        ' Value, and Identifier is cleared so the value is not read twice.
        If _results.GetItemByItemKey(1038, saveLiquidTube) Then
            Dim dencityValue As Decimal = saveLiquidTube.Identifier
            saveLiquidTube.Value = dencityValue
            saveLiquidTube.Identifier = Nothing
            ' Written back only if the item's Order key is still present.
            If _results.ContainsKey(saveLiquidTube.LimitItem.Order) Then _results.Item(saveLiquidTube.LimitItem.Order) = saveLiquidTube
        End If


        ' Without a system division the system is treated as not U-type, so the rank rate relief
        ' below does not apply.
        Dim isUtyp As Boolean = False
        If _tubingSystem.SystemDivision IsNot Nothing Then
            isUtyp = _tubingSystem.SystemDivision.IsUtypeSystem
        End If

        Dim check1078_rate_cold As New SystemCheckList.CheckItem
        Dim check1079_rate_hot As New SystemCheckList.CheckItem
        ' For U-type systems, when exactly one of the cold (1078) and hot (1079) rank rate items
        ' is in error, that error is cleared. Only both failing together keeps them flagged; other
        ' systems keep both flags as computed.
        If _results.GetItemByItemKey(ErrorCheckItemKeys.HP_Rank_Rate1_1078, check1078_rate_cold) AndAlso
                    _results.GetItemByItemKey(ErrorCheckItemKeys.HP_Rank_Rate2_1079, check1079_rate_hot) Then
            If (check1078_rate_cold.IsError = False AndAlso check1079_rate_hot.IsError = True) Then
                If isUtyp Then
                    check1079_rate_hot.IsError = False
                    _results.Item(check1079_rate_hot.LimitItem.Order) = check1079_rate_hot
                End If
            ElseIf (check1078_rate_cold.IsError = True AndAlso check1079_rate_hot.IsError = False) Then
                If isUtyp Then
                    check1078_rate_cold.IsError = False
                    _results.Item(check1078_rate_cold.LimitItem.Order) = check1078_rate_cold
                End If
            End If
        End If


        ' isError becomes True for any erroring item other than 1001 and 1038. Without tracking
        ' the loop stops at the first error, since only the flag is needed. With tracking it runs
        ' to the end to record every value.
        Dim isError As Boolean = False
        Dim isChangevalue As Boolean = False
        Dim saveCount As Integer = _savedValues.Count
        Dim newValues As New Dictionary(Of Integer, Decimal)
        For Each chk As SystemCheckList.CheckItem In _results.Values
            If chk.ItemKey <> 1001 Then
                If chk.IsError Then
                    If chk.ItemKey <> 1038 Then
                        isError = True
                    End If
                    If isError AndAlso checkValueChange = False Then Exit For
                End If
            End If
            If checkValueChange Then
                If isChangevalue = False Then
                    ' A change counts only when there are earlier saved values or the system is
                    ' marked new. Example: saved {1002: 4} and now 1002 = 5, or a key missing from
                    ' the saved set, sets isChangevalue.
                    If saveCount > 0 OrElse _isNewSystem Then
                        If _savedValues.ContainsKey(chk.ItemKey) = False OrElse _savedValues.Item(chk.ItemKey) <> chk.Value Then
                            isChangevalue = True
                        End If
                    End If
                End If
                newValues.Add(chk.ItemKey, chk.Value)
            End If
        Next

        If checkValueChange Then
            ' The saved values are replaced on every tracked run, whether or not anything changed.
            _savedValues = newValues
            If isChangevalue Then
                If saveCount > 0 OrElse _isNewSystem Then
                    _isNewSystem = False
                    Dim isOverrideClear As Boolean = _tubingSystem.LimitOverrides.Count > 0
                    ' Overrides are cleared because they were set against the old values. If any
                    ' existed, the limits differ now, so results are rebuilt once with tracking
                    ' off. This stops further recursion and leaves the _savedValues just stored.
                    _tubingSystem.Document.ClearLimitOverride(_tubingSystem, True)  '2013/07/08Add
                    If isOverrideClear Then
                        Call RefreshSystemResult(False)
                        ' The inner call has already set item 1001, so this run ends here.
                        Exit Sub
                    End If
                End If
            End If
        End If

        'チュービングされていないIouがあるとエラー発生
        Dim isChkTube As Boolean = False
        ' A system with no tubes at all, or with any indoor unit lacking a connected tube, counts
        ' as not fully tubed.
        If _tubingSystem.Tubes.Count = 0 Then isChkTube = True
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.GetConnectTube Is Nothing Then
                isChkTube = True
                Exit For
            End If
        Next

        ' Item 1001 is the overall flag. It is an error when any other item (except 1038) is in
        ' error; otherwise it is an error only when tubing is incomplete.
        If _results.GetItemByItemKey(1001, chkItem) Then
            chkItem.IsError = isError
            If isError = False Then
                If isChkTube Then chkItem.IsError = True
            End If
            _results.Item(chkItem.LimitItem.Order) = chkItem
        End If
    End Sub
    ''' <summary>
    ''' Maps an item key to its display unit text, decimal places and physical unit type. Keys not
    ''' listed keep whatever the caller set. Physical quantities take their unit text from _unitSet,
    ''' so they follow the chosen unit system, while fixed texts such as "Unit", "HP" and "%" do
    ''' not. ByRef lets the changes reach the caller's item.
    ''' </summary>
    Private Sub SetUnitType(ByRef item As SystemCheckList.CheckItem)
        Select Case item.ItemKey
            ' Unit counts set only the text; the decimals stay at the caller's value.
            Case 1002
                item.Unit = "Unit"
            Case 1003
                item.Unit = "Unit"
            ' Total horsepower is shown with one decimal in HP.
            Case ErrorCheckItemKeys.Total_HP  '=  1004
                item.DecimalDigits = 1
                item.Unit = "HP"
            Case ErrorCheckItemKeys.Capacity_in_Outdoor_input_kW_1005, ErrorCheckItemKeys.Capacity_in_Outdoor_input_kW_nominal_1006,
                        ErrorCheckItemKeys.ER_III_input_Power_1007, ErrorCheckItemKeys.ER_III_cooling_capacity_1008,
                        ErrorCheckItemKeys.ER_III_heating_capacity_1009, ErrorCheckItemKeys.Capacity_of_all_indoor_unit_standard_1010

                ' UnitType is set before GetUnitText so the text matches the capacity unit of the
                ' current unit set.
                item.UnitType = GlobalModule.PhysicalUnitType.Capacity
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
                '2008/09/02
            Case ErrorCheckItemKeys.No_of_connected_Indoor_unit_not_divided_by_100_1011
                ' Only the decimals change here; the unit text stays as the caller set it.
                item.DecimalDigits = 2
            Case ErrorCheckItemKeys.Outdoor_unit_Total_connected_length_actual_length_1012
                item.DecimalDigits = 1

            Case ErrorCheckItemKeys.HP_Rate1_1013, ErrorCheckItemKeys.HP_Rank_Rate1_1078
                item.DecimalDigits = 1
                item.Unit = "%"

            Case ErrorCheckItemKeys.Piping_Size_main1_1014, ErrorCheckItemKeys.Piping_Size_main2_1015, ErrorCheckItemKeys.Piping_Size_main3_1016,
                ErrorCheckItemKeys.Piping_Size_main4_1017, ErrorCheckItemKeys.Piping_Size_main5_1018, ErrorCheckItemKeys.Piping_Size_main6_1019,
                ErrorCheckItemKeys.Piping_Size_main7_1020, ErrorCheckItemKeys.Piping_Size_main8_1021, ErrorCheckItemKeys.Piping_Size_main9_1022,
                ErrorCheckItemKeys.Piping_Size_main10_1023, ErrorCheckItemKeys.Piping_Size_main11_1024, ErrorCheckItemKeys.Piping_Size_branch1_1025,
            ErrorCheckItemKeys.Piping_Size_branch2_1026, ErrorCheckItemKeys.Piping_Size_branch3_1027, ErrorCheckItemKeys.Piping_Size_branch4_1028,
            ErrorCheckItemKeys.Piping_Size_branch5_1029, ErrorCheckItemKeys.Piping_Size_branch6_1030, ErrorCheckItemKeys.Piping_Size_branch7_1031,
            ErrorCheckItemKeys.Piping_Size_branch8_1032, ErrorCheckItemKeys.Piping_Size_branch9_1033, ErrorCheckItemKeys.Piping_Size_branch10_1034,
            ErrorCheckItemKeys.Piping_Size_branch11_1035, ErrorCheckItemKeys.Piping_Size_branch12_1036, ErrorCheckItemKeys.Piping_Size_branch13_1037,
            ErrorCheckItemKeys.Piping_size_about_ME_side_branch_1049, ErrorCheckItemKeys.Piping_size_about_IU_side_branch_1050, ErrorCheckItemKeys.Re_G_PipingSize_1063,
            ErrorCheckItemKeys.Re_L_PipingSize_1062, 1064, 1065, 1066,
            1074, 1075, 1076, 1077,
            ErrorCheckItemKeys.Piping_size_Ball_valve_size_1081, ErrorCheckItemKeys.Piping_size_Ball_valve_size_set_1082,
            ErrorCheckItemKeys.Piping_size_main_Ball_valve_tube_size_set_1083, ErrorCheckItemKeys.Pipesize_after_Ball_valve_in_ME_side_branch_1084,
            ErrorCheckItemKeys.Pipesize_after_Ball_valve_in_IU_side_branch_1085, ErrorCheckItemKeys.Pipesize_LEV_side_tube_size_1086
            '2013/06/06　ADD
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                ' All pipe size items share the length unit with two decimals.
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
            Case ErrorCheckItemKeys.Pipesize_HPC_side_tube_size_1089,
                         ErrorCheckItemKeys.Pipesize_HPC_and_bypass_tube_size_1090,
                         ErrorCheckItemKeys.Pipesize_Suction_tube_size_1091
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
            Case 1038
                ' Item 1038 is shown as a density; RefreshSystemResult later moves its value out
                ' of Identifier.
                item.UnitType = GlobalModule.PhysicalUnitType.Dencity
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
            Case ErrorCheckItemKeys.Re_L_L_1039, ErrorCheckItemKeys.f_refrigerant_charged_in_the_indoor_units_1040
                ' Refrigerant amounts are weights with three decimals.
                item.UnitType = GlobalModule.PhysicalUnitType.Weight
                item.DecimalDigits = 3
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
            Case ErrorCheckItemKeys.Re_L_L0_1041, ErrorCheckItemKeys.Re_L_L1_1042, ErrorCheckItemKeys.Re_L_Lm_1043,
                ErrorCheckItemKeys.Re_L_Ln_1044, ErrorCheckItemKeys.Re_L_L2_1045, ErrorCheckItemKeys.Re_L_L2_1046,
                ErrorCheckItemKeys.Re_L_L3_1047, ErrorCheckItemKeys.L_ReAcc_1048,
                ErrorCheckItemKeys.Re_L_L6_1051, ErrorCheckItemKeys.Re_L_L7_1052, ErrorCheckItemKeys.L_ReAcc_1048, 1071,
                1072, 1073
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
            Case ErrorCheckItemKeys.KH_Check_SMMS_K_1053
                ' Shown as a percent with one decimal.
                item.DecimalDigits = 1
                item.Unit = "%"
            Case 1054, 1055, 1056, 1057 _
                    , 1058, 1087
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)

            Case ErrorCheckItemKeys.Re_L_L_acc_1059
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)

            Case ErrorCheckItemKeys.Piping_Size_main_1069, ErrorCheckItemKeys.Piping_Size_branch_1068, ErrorCheckItemKeys.Piping_Size_Cool_Check_1067
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)

            Case 1071, 1072, 1073
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)

            Case 1080

                ' Fixed pressure text with four decimals, not converted through _unitSet, and
                ' UnitType stays as the caller set it.
                item.DecimalDigits = 4
                item.Unit = "kg/cm²"
            Case 1088
                item.UnitType = GlobalModule.PhysicalUnitType.Length
                item.DecimalDigits = 2
                item.Unit = _unitSet.GetUnitText(item.UnitType, False)
        End Select
    End Sub
    '旧チェックテーブルを入れる時は　KeyとItemnoが一致しない項目がある。

    Private Sub GetLimitSystemCheck(ByRef target As SystemCheckList.CheckItem, ByVal chkKey As SystemCheckKeys,
                                    ByVal tebleKey As Integer)
        ' Dispatches on the table key chosen in RefreshSystemResult to the routine that sets
        ' limits for one check key. A key with no Case runs no routine and leaves target as the
        ' value step left it. Some table keys serve two system kinds and branch on a system
        ' property or the build region.
        Select Case tebleKey
            Case SysCheckTableKeys.SMMS_e_Standard
                SystemCheckByKey_SMMSe_101(target, chkKey)
            Case SysCheckTableKeys.SMMS_e_DDC                       '102
                SystemCheckByKey_SMMSe_DDC_102(target, chkKey)
            Case SysCheckTableKeys.SMMS_e_AllFreshAir               '103
                SystemCheckByKey_SMMS_e_All_Outside_Air_103(target, chkKey)
            Case SysCheckTableKeys.SMMS_e_SaveRef
                SystemCheckByKey_SMMSe_104(target, chkKey)
            Case SysCheckTableKeys.SMMS_e_DDC_SP    ' 105
                SystemCheckByKey_SMMSe_DDC_105(target, chkKey)
            Case SysCheckTableKeys.SHRM_e   ' 201
                SystemCheckByKey_SHRMe_201(target, chkKey)
            Case SysCheckTableKeys.Mini_SMMS_e  ' 301
                SystemCheckByKey_MiNi_SMMS_e_301(target, chkKey)
            Case SysCheckTableKeys.MiNi_SMMSe_8_10HP    ' 302
                SystemCheckByKey_MiniSMMSe_8_10HP_302(target, chkKey)
            Case SysCheckTableKeys.MiNi_SMMS_e_AllRooftop   ' 303
                SystemCheckByKey_MiNi_SMMSe_RoofTop_303(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_401
                SystemCheckByKey_Side_blow_VRF401(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_402
                SystemCheckByKey_Side_blow_VRF402(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_403
                SystemCheckByKey_Side_blow_VRF403(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_404
                SystemCheckByKey_Side_blow_VRF404(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_405
                SystemCheckByKey_Side_blow_VRF405(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_406
                SystemCheckByKey_Side_blow_VRF406(target, chkKey)
            Case SysCheckTableKeys.Mini_SMMS
                SystemCheckByKey_MiNi_SMMS_501(target, chkKey)
            Case SysCheckTableKeys.Mini_SMMS_502
                SystemCheckByKey_MiNi_SMMS_502(target, chkKey)
            Case SysCheckTableKeys.Mini_SMMS_R32
                SystemCheckByKey_MiNiSMMS_R32_503(target, chkKey)
            Case SysCheckTableKeys.SideBlowVRF_R32
                SystemCheckByKey_SideBlowVRF_R32_504(target, chkKey)
            Case SysCheckTableKeys.SMMS_7
                ' The SMMS 7 table key is shared, and IsEur_SD_CNC decides which routine applies.
                If _tubingSystem.IsEur_SD_CNC Then
                    SystemCheckByKey_EurSD_CNC_601(target, chkKey)
                Else
                    SystemCheckByKey_SMMS7_601(target, chkKey)
                End If
            Case SysCheckTableKeys.SMMS_7_DDC
                SystemCheckByKey_SMMS7_DDC_602(target, chkKey)
            Case SysCheckTableKeys.SMMS_7_AllFreshAir
                SystemCheckByKey_SMMS7_All_Outside_Air_603(target, chkKey)
            Case SysCheckTableKeys.Mini_SMMS_7
                SystemCheckByKey_MiNi_SMMS_7_701(target, chkKey)

            Case SysCheckTableKeys.LC_DigitalInverter
                SystemCheckByKey_LC_DigitalInverter(target, chkKey)
            Case SysCheckTableKeys.LC_SDI_orSMMS_uAFA
                ' The key is shared by LC and SMMS u AFA systems, and IsLC chooses between them.
                If _tubingSystem.IsLC Then
                    SystemCheckByKey_LC_SuperDigitalInverter(target, chkKey)
                Else
                    SystemCheckByKey_SMMSuAFA_1002(target, chkKey)
                End If
            Case SysCheckTableKeys.LC_DigitalInverterBIG   ' 807
                SystemCheckByKey_LC_DigitalInverterBIG(target, chkKey)
            Case SysCheckTableKeys.LC_DigitalInverter_R32
                SystemCheckByKey_LC_DigitalInverter_R32(target, chkKey)

            Case SysCheckTableKeys.LC_SuperDigitalInverter_R32
                SystemCheckByKey_LC_SuperDigitalInverter_R32(target, chkKey)

            Case SysCheckTableKeys.LC_StablePowerInverter   ' 1006()
                SystemCheckByKey_LC_SPI_1006(target, chkKey)
            Case SysCheckTableKeys.LC_FixedSpeed            '1007(1008)
                SystemCheckByKey_LC_FixedSpeed_1007(target, chkKey)
            Case SysCheckTableKeys.LC_SPI_R32_CoolingOnly   ' 1008
                SystemCheckByKey_LC_SPI_R32_CoolingOnly_1008(target, chkKey)

            Case SysCheckTableKeys.RAC_Daiseikai9_R32       ' 10001
                SystemCheckByKey_RAC_Daiseikai9_R32_10001(target, chkKey)
            Case SysCheckTableKeys.RAC_Daiseikai_R410A      ' 10002
                SystemCheckByKey_RAC_Daiseikai_R410A_10002(target, chkKey)
            Case SysCheckTableKeys.RAC_Inverter_R32         ' 10003
                SystemCheckByKey_RAC_Inverter_R32_10003(target, chkKey)
            Case SysCheckTableKeys.RAC_Inverter_R410A   ' 10004
                SystemCheckByKey_RAC_Inverter_R410A_10004(target, chkKey)   ' 10004
            Case SysCheckTableKeys.RAC_FixedSpeed   ' 10005
                SystemCheckByKey_RAC_FixedSpeed_10005(target, chkKey)

            Case SysCheckTableKeys.IMS_R410A, SysCheckTableKeys.IMS_R32    ' 20000 or 20001()
                SystemCheckByKey_IMS_20000to20001(target, chkKey)
            Case SysCheckTableKeys.SMMS_u_Std_OverSea   ' 801
                SystemCheckByKey_SMMSu_801(target, chkKey)
            Case SysCheckTableKeys.SMMS_u_AFA_OverSea   ' 802
                SystemCheckByKey_SMMSuAFA_802(target, chkKey)


            Case SysCheckTableKeys.SMMS_u_NA
                ' The build region decides between the North America routine and the EUR routine
                ' for this shared key.
                If GetBuildRegionKey() = FirstRegionKeys.NorthAmerica Then
                    SystemCheckByKey_SMMSu_NA(target, chkKey)
                Else
                    'EUR
                    Call SystemCheckByKey_SHRMu_EUR(target, chkKey)
                End If
            Case SysCheckTableKeys.SHRM_Advance_3pipe ' 804
                Call SystemCheckByKey_SHRM_Advance_3pipe_804(target, chkKey)
            Case SysCheckTableKeys.SHRM_Advance_2pipe ' 805
                Call SystemCheckByKey_SHRM_Advance_2pipe_805(target, chkKey)
            Case SysCheckTableKeys.SHRM_Advance_AllFreshAir ' 806
                Call SystemCheckByKey_SHRM_Advance_AllFreshAir_806(target, chkKey)


            Case SysCheckTableKeys.SMMS_u_Standard            ' 1000
                SystemCheckByKey_SMMSu_1000(target, chkKey)
            Case SysCheckTableKeys.SMS_u_Renewal  ' 1003
                SystemCheckByKey_SMSuR_1003(target, chkKey)
            Case SysCheckTableKeys.SMMS_i_FLEX  ' 2000
                SystemCheckByKey_SMMSiFlex_2000(target, chkKey)

            Case SysCheckTableKeys.Super_Multi_mini  ' 3000
                SystemCheckByKey_SuperMultiMini_3000(target, chkKey)

                ' Marks that two capacity ratios apply. This is set to True each time one of these
                ' three tables is checked.
                _twoCapacityRatio = True
            Case SysCheckTableKeys.SuperMulti_mini1fan
                SystemCheckByKey_SuperMultiMini1fan_3001(target, chkKey)
                _twoCapacityRatio = True
            Case SysCheckTableKeys.SM_MiniR32_1fan
                SystemCheckByKey_MiniR32_1FAN_JP(target, chkKey)
                _twoCapacityRatio = True
            Case SysCheckTableKeys.SMMS_i  ' 4000
                SystemCheckByKey_SMMSi_4000(target, chkKey)
            Case SysCheckTableKeys.SMMS_i_Renewal  ' 5000
                SystemCheckByKey_SMMSiRenewal_5000(target, chkKey)
            Case SysCheckTableKeys.FlexAir_SMMS
                SystemCheckByKey_FlexAir_6000(target, chkKey)
            Case SysCheckTableKeys.FlexAir_SideBlow
                SystemCheckByKey_FlexAir_6001(target, chkKey)
            Case SysCheckTableKeys.FlexAir_2Series_SideBlow
                SystemCheckByKey_FlexAir_6002(target, chkKey)
            Case SysCheckTableKeys.SMMS_JPN
                SystemCheckByKey_SMMS_JPN_7000(target, chkKey)
            Case SysCheckTableKeys.LargePAC
                SystemCheckByKey_LargePAC_10504(target, chkKey)

        End Select
    End Sub

End Class
