' Validates a tubing system's design temperatures against allowed ranges and reports each
' violation. Outdoor cooling DB is checked first, either per indoor unit for flex-air systems or
' against one table range, and outdoor heating WB is checked after that in every case. A postions
' table of indoor and intake-air ranges is then built from the system's kind, region and DX-kit
' setup. Each indoor unit is checked against that table, and the first offender per range type is
' kept in lo_items. A final pass turns lo_items into Critical DesignCondition entries in
' _tubingSystem.ErrorLists, and matching check items in _results are updated along the way.
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports ExcelUtility
Imports ST.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck.SystemCheckKeys
Imports OBDALIA.SystemDrawing.Model

Partial Public Class TubingSystemErrorCheck

#Region " Check Methods "

    ''' <summary>エラーチェック処理（設計条件）</summary>
    Private Sub Errorcheck_Temp()

        ' DirectCast throws InvalidCastException if SystemDivision holds another type. When there
        ' is no division the value stays Nothing, and the all-fresh-air test further down guards
        ' against that explicitly.
        Dim _FrexAirType As FixedSystemDivision = Nothing
        If _tubingSystem.SystemDivision IsNot Nothing Then
            _FrexAirType = DirectCast(_tubingSystem.SystemDivision, FixedSystemDivision)
        End If

        Dim _OutdoorMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        ' Scratch values shared by every check below. Each check first fills _lowOver and
        ' _highOver with limits from FixedDatas, then replaces all three with the display-unit
        ' values it actually compares, so a check must assign all three before it tests anything.
        Dim _lowOver As Decimal = 0D
        Dim _highOver As Decimal = 0D
        Dim _outOndition As Decimal = 0D

        Dim _type As TemperaTypes

        ' Holds one entry per range type: the first indoor unit found outside that range. Later
        ' offenders of the same type are ignored. Because it is a SortedList, it also fixes the
        ' order in which errors are emitted at the end to ascending TemperaTypes value.
        Dim lo_items As System.Collections.Generic.SortedList(Of TemperaTypes, IndoorUnit)

        ' Range table keyed by TemperaTypes. Each value is a two-element array {lower, upper}, in
        ' display units for temperatures and as returned for RH. Every key read in the indoor loop
        ' has to be added here first, because the SortedList indexer throws KeyNotFoundException
        ' on a missing key.
        Dim postions As SortedList(Of TemperaTypes, Decimal())

        ' Per-indoor-unit-key ranges for the flex-air checks. Both dictionaries are created anew
        ' before the indoor loop, so what flexairiduct holds during the outdoor check is not seen
        ' there.
        Dim flexairiduct As Dictionary(Of Integer, Decimal()) = Nothing
        Dim flexairiwb As Dictionary(Of Integer, Decimal()) = Nothing


        Dim _outerCondition As TemperatureOuter = _tubingSystem.OuterDesignCondition


        ' Flex-air systems derive an outdoor DB range for each indoor unit from that unit's indoor
        ' conditions. All other systems use a single range whose reference is the lowest indoor
        ' cooling WB.
        If _tubingSystem.IsEnableFlexAirTempCheck(_FrexAirType) = True Then

            Dim lo_fa_db As Decimal = 0D, hi_fa_db As Decimal = 0D

            flexairiduct = New Dictionary(Of Integer, Decimal())


            '********************************************************************************************
            For Each _indoor As IndoorUnit In _tubingSystem.IndoorUnits
                ' The lookup returns True when a range exists for this unit's master and its
                ' indoor cooling DB, and then supplies lo_fa_db and hi_fa_db. A unit with no table
                ' entry is left out of the dictionary and places no limit on the outdoor
                ' temperature.
                If FixedDatas.GetGetMaxParamsFlexAirIDB_ODB(_FrexAirType, _OutdoorMaster, _indoor.Master.Key,
                                                               _indoor.Temperature.DB.Cooling, lo_fa_db, hi_fa_db) = True Then
                    If flexairiduct.ContainsKey(_indoor.Key) = False Then
                        flexairiduct.Add(_indoor.Key, New Decimal() {lo_fa_db, hi_fa_db})
                    Else
                        ' A repeated key narrows the stored range to the intersection: the larger
                        ' lower bound and the smaller upper bound are kept. For example, {10, 40}
                        ' followed by {15, 35} leaves {15, 35}.
                        flexairiduct(_indoor.Key)(0) = If(flexairiduct(_indoor.Key)(0) < lo_fa_db, lo_fa_db, flexairiduct(_indoor.Key)(0))
                        flexairiduct(_indoor.Key)(1) = If(flexairiduct(_indoor.Key)(1) > hi_fa_db, hi_fa_db, flexairiduct(_indoor.Key)(1))
                    End If

                End If
            Next



            ' The wet-bulb lookup for each unit is merged into the same flexairiduct entries with
            ' the same intersection rule. The outdoor DB must therefore fall inside the overlap of
            ' the DB-based and WB-based ranges for that unit.
            For Each _indoor As IndoorUnit In _tubingSystem.IndoorUnits

                If FixedDatas.GetGetMaxParamsFlexAirIWB_ODB(_FrexAirType, _OutdoorMaster, _indoor.Master.Key,
                                                             _indoor.Temperature.WB.Cooling, lo_fa_db, hi_fa_db) = True Then
                    If flexairiduct.ContainsKey(_indoor.Key) = False Then
                        flexairiduct.Add(_indoor.Key, New Decimal() {lo_fa_db, hi_fa_db})
                    Else
                        flexairiduct(_indoor.Key)(0) = If(flexairiduct(_indoor.Key)(0) < lo_fa_db, lo_fa_db, flexairiduct(_indoor.Key)(0))
                        flexairiduct(_indoor.Key)(1) = If(flexairiduct(_indoor.Key)(1) > hi_fa_db, hi_fa_db, flexairiduct(_indoor.Key)(1))
                    End If

                End If


            Next

            For Each flexaircheck As KeyValuePair(Of Integer, Decimal()) In flexairiduct

                ' The outdoor DB and the unit's bounds go through the same BaseUnitToUnit call, so
                ' the comparison and the advice text both work in display units.
                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _outerCondition.DB.Cooling)
                _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, flexaircheck.Value(0))
                _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, flexaircheck.Value(1))


                ' The test runs separately for each unit's merged range. An outdoor value of 12
                ' fails against {15, 35} but passes against {10, 40}, so a single unit with a
                ' narrow range is enough to raise the error.
                If _outOndition < _lowOver OrElse _outOndition > _highOver Then

                    _descStr = _langUty.GetString("D0063M0023")
                    '冷房設計温度
                    _advStr = _langUty.GetString("D0063M0028")

                    ' The advice template receives the lower and upper bound as text with the
                    ' unit. FindItem then drops the error when one with the same description and
                    ' advice already exists, so units that share a range produce a single entry.
                    _advStr = ReplaceErrorText(_advStr, _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _lowOver, False, False), _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _highOver, False, False), "")
                    If _tubingSystem.ErrorLists.FindItem(_descStr, _advStr, False) Is Nothing Then
                        Dim _inOnit As IndoorUnit = _tubingSystem.IndoorUnits(flexaircheck.Key)

                        ' Flex-air outdoor errors are added without an indoor unit and do not
                        ' touch any _results check item, unlike the standard branch below.
                        Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical)


                        _item.SubMessage = _advStr

                    End If

                End If


            Next

        Else


            ' The reference WB for the outdoor DB limits is the lowest of the system's inner
            ' cooling WB and every indoor unit's cooling WB. For example, inner 19 with units at
            ' 18 and 20 gives 18. With no indoor units it stays at the inner value.
            Dim inerBase As Decimal = _tubingSystem.InnerDesignCondition.WB.Cooling
            For Each _indoor As IndoorUnit In _tubingSystem.IndoorUnits

                If _indoor.Temperature.WB.Cooling < inerBase Then
                    inerBase = _indoor.Temperature.WB.Cooling

                End If

            Next

            '********************************************************************************************
            '室外温度（冷房）の下限チェック
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.OutDoorDBCooling, inerBase, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                _lowOver, _highOver, _tubingSystem.IsHighAmbient)

            ' The limits are passed through BaseUnitToUnit here, so the lookup's outputs are
            ' treated as base units and are compared in display units.
            _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _outerCondition.DB.Cooling)
            _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _lowOver)
            _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _highOver)


            ' Check item 10014 is updated only when _results reports that the key exists. Its
            ' value and both limits are recorded even when the outdoor DB is in range, and the
            ' item is written back under 10014 after the range test.
            Dim _item As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
            Dim _result As Boolean = _results.GetItemByItemKey(10014, _item)
            If _result = True Then
                _item.Value = _outOndition
                _item.TempLowerLimit = _lowOver
                _item.TempUpperLimit = _highOver
            End If

            If _outOndition < _lowOver OrElse _outOndition > _highOver Then


                If _result = True Then
                    _item.IsError = True
                    If _outOndition < _lowOver Then
                        _item.Limit = _lowOver
                        ' IsGreater is set only in the below-range case, with Limit holding the
                        ' lower bound. The above-range case stores the upper bound and leaves
                        ' IsGreater as the item already had it.
                        _item.IsGreater = True

                    ElseIf _outOndition > _highOver Then
                        _item.Limit = _highOver

                    End If

                End If
                _descStr = _langUty.GetString("D0063M0023")
                '冷房設計温度
                _advStr = _langUty.GetString("D0063M0028")

                _advStr = ReplaceErrorText(_advStr, _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _lowOver, False, False), _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _highOver, False, False), "")
                ' Unlike the flex-air branch, this error is added without a FindItem check and
                ' without an indoor unit.
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical).SubMessage = _advStr


            End If

            If _result = True Then
                _results(10014) = _item
            End If

        End If
        '********************************************************************************************
        '室外温度（暖房）の下限チェック
        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.OutDoorWBHeating, 0, _FrexAirType,
                                            _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                            _lowOver, _highOver, _tubingSystem.IsHighAmbient)

        _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _outerCondition.WB.Heating)
        _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _lowOver)
        _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _highOver)

        Dim _itemtmp As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        Dim _result2 As Boolean = _results.GetItemByItemKey(10015, _itemtmp)
        If _result2 = True Then
            _itemtmp.Value = _outOndition
            _itemtmp.TempLowerLimit = _lowOver
            _itemtmp.TempUpperLimit = _highOver
        End If

        If _outOndition < _lowOver OrElse _outOndition > _highOver Then

            If _result2 = True Then
                _itemtmp.IsError = True
                If _outOndition < _lowOver Then
                    _itemtmp.Limit = _lowOver
                    _itemtmp.IsGreater = True

                ElseIf _outOndition > _highOver Then
                    _itemtmp.Limit = _highOver

                End If


            End If
            _descStr = _langUty.GetString("D0063M0023")
            '暖房設計温度
            _advStr = _langUty.GetString("D0063M0029")
            _advStr = ReplaceErrorText(_advStr, _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _lowOver, False, False), _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, _highOver, False, False), "")
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical).SubMessage = _advStr

        End If

        ' Item 10015 is written back whenever it exists, whether or not the heating check failed,
        ' so its value and limits reflect this run.
        If _result2 = True Then
            _results(10015) = _itemtmp
        End If

        Dim _isAFA As Boolean = False

        ' The outer condition object is not read after this point. Later code that needs the
        ' outdoor cooling DB reads _tubingSystem.OuterDesignCondition directly.
        _outerCondition = Nothing

        ' All-fresh-air systems are checked only against intake-air ranges. Any other system,
        ' including one with no division, goes to the indoor ranges.
        If (Not (_FrexAirType Is Nothing)) AndAlso (_FrexAirType.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.AllFreshAir) Then
            _isAFA = True
        End If


        lo_items = New System.Collections.Generic.SortedList(Of TemperaTypes, IndoorUnit)

        postions = New System.Collections.Generic.SortedList(Of TemperaTypes, Decimal())

        ' For an all-fresh-air system, four postions keys are filled: intake-air WB cooling, DB
        ' heating, DB cooling and RH cooling. The all-fresh-air branch of the indoor loop reads
        ' only these four.
        If _isAFA = True Then
            '外気冷房処理設備
            '給気冷房WB温度の下限チェック
            Dim lo_fa_wb As Decimal = 0D, hi_fa_wb As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirWBCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_fa_wb, hi_fa_wb, _tubingSystem.IsHighAmbient)

            lo_fa_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_wb)

            hi_fa_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_wb)
            ' Intake-air temperature bounds are converted to display units before they are stored,
            ' matching the converted unit temperatures that the loop compares against them.
            postions.Add(TemperaTypes.IntakeAirWBCooling, New Decimal() {lo_fa_wb, hi_fa_wb})

            '給気暖房DB温度の下限チェック
            Dim lo_fa_db_h As Decimal = 0D, hi_fa_db_h As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBHeating, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_fa_db_h, hi_fa_db_h, _tubingSystem.IsHighAmbient)

            ' With the new U-type logic, the heating range is looked up again with
            ' ControlBoardCount and written into the same two variables. The second call therefore
            ' decides the stored range.
            If _tubingSystem.ApplyUTypeAFA_NewLogic = True Then
                FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBHeating, 0, _FrexAirType,
                                                    _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                    lo_fa_db_h, hi_fa_db_h, _tubingSystem.IsHighAmbient, _tubingSystem.ControlBoardCount)
            End If


            lo_fa_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_db_h)
            hi_fa_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_db_h)
            postions.Add(TemperaTypes.IntakeAirDBHeating, New Decimal() {lo_fa_db_h, hi_fa_db_h})

            '給気冷房DB温度の下限チェック
            Dim lo_fa_db As Decimal = 0D, hi_fa_db As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_fa_db, hi_fa_db, _tubingSystem.IsHighAmbient)

            lo_fa_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_db)
            hi_fa_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_db)
            postions.Add(TemperaTypes.IntakeAirDBCooling, New Decimal() {lo_fa_db, hi_fa_db})

            '給気冷房RH温度の下限チェック
            Dim lo_fa_rh As Decimal = 0D, hi_fa_rh As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirRHCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_fa_rh, hi_fa_rh, _tubingSystem.IsHighAmbient)

            ' RH limits are stored without BaseUnitToUnit. The indoor RH values they are compared
            ' with are also used unconverted, and the final pass shows them with a percent sign.
            postions.Add(TemperaTypes.IntakeAirRHCooling, New Decimal() {lo_fa_rh, hi_fa_rh})
        Else

            ' Mixed systems of these four kinds also get the intake-air ranges, because
            ' all-fresh-air U-type units inside them switch to the intake-air keys in the loop
            ' below. The lookups mirror the all-fresh-air branch.
            If _tubingSystem.IsMixedUtypeAFA = True Then

                If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard OrElse _tubingSystem.IsSHRM_Advance_Standard Then
                    Dim lo_fa_ahb_wb As Decimal = 0D, hi_fa_ahb_wb As Decimal = 0D
                    'AHB 給気冷房WB温度の下限チェック - MIXED APPLICATION   09.25.2015
                    FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirWBCooling, 0, _FrexAirType,
                                                        _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                        lo_fa_ahb_wb, hi_fa_ahb_wb, _tubingSystem.IsHighAmbient)

                    lo_fa_ahb_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_ahb_wb)
                    hi_fa_ahb_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_ahb_wb)
                    postions.Add(TemperaTypes.IntakeAirWBCooling, New Decimal() {lo_fa_ahb_wb, hi_fa_ahb_wb})

                    'AHB 給気暖房DB温度の下限チェック - MIXED APPLICATION   09.25.2015
                    Dim lo_fa_ahb_db_h As Decimal = 0D, hi_fa_ahb_db_h As Decimal = 0D
                    FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBHeating, 0, _FrexAirType,
                                                        _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                        lo_fa_ahb_db_h, hi_fa_ahb_db_h, _tubingSystem.IsHighAmbient)

                    If _tubingSystem.ApplyUTypeAFA_NewLogic = True Then
                        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBHeating, 0, _FrexAirType,
                                                            _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                            lo_fa_ahb_db_h, hi_fa_ahb_db_h, _tubingSystem.IsHighAmbient, _tubingSystem.ControlBoardCount)
                    End If

                    lo_fa_ahb_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_ahb_db_h)
                    hi_fa_ahb_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_ahb_db_h)
                    postions.Add(TemperaTypes.IntakeAirDBHeating, New Decimal() {lo_fa_ahb_db_h, hi_fa_ahb_db_h})

                    'AHB 給気冷房DB温度の下限チェック - MIXED APPLICATION   09.25.2015
                    Dim lo_fa_ahb_db As Decimal = 0D, hi_fa_ahb_db As Decimal = 0D
                    FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirDBCooling, 0, _FrexAirType,
                                                        _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                        lo_fa_ahb_db, hi_fa_ahb_db, _tubingSystem.IsHighAmbient)

                    lo_fa_ahb_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_fa_ahb_db)
                    hi_fa_ahb_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_fa_ahb_db)
                    postions.Add(TemperaTypes.IntakeAirDBCooling, New Decimal() {lo_fa_ahb_db, hi_fa_ahb_db})

                    '給気冷房RH温度の下限チェック - MIXED APPLICATION   09.25.2015
                    Dim lo_fa_ahb_rh As Decimal = 0D, hi_fa_ahb_rh As Decimal = 0D
                    FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IntakeAirRHCooling, 0, _FrexAirType,
                                                        _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                        lo_fa_ahb_rh, hi_fa_ahb_rh, _tubingSystem.IsHighAmbient)

                    postions.Add(TemperaTypes.IntakeAirRHCooling, New Decimal() {lo_fa_ahb_rh, hi_fa_ahb_rh})

                End If
            End If

            '室内温度（冷房）の下限チェック
            Dim lo_in_db As Decimal = 0D, hi_in_db As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorDBCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_db, hi_in_db, _tubingSystem.IsHighAmbient)

            lo_in_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_in_db)
            hi_in_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_in_db)
            postions.Add(TemperaTypes.IndoorDBCooling, New Decimal() {lo_in_db, hi_in_db})

            '2025 JIRA CME-255
            If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.MiddleEast Then
                ' Middle East builds add a range whose lower bound is the IndoorDBCooling lower
                ' bound and whose upper bound is fixed at 40 in base units, converted for display.
                ' Units whose master has special action 17 are checked against it in the loop.
                postions.Add(TemperaTypes.IuCoolDB_CME_DxCoil2025, New Decimal() {lo_in_db, _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, New Decimal(40))})
            End If


            '室内温度ダクトセンシブル（冷房）の下限チェック
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorDBCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_db, hi_in_db, _tubingSystem.IsHighAmbient, , , True)

            lo_in_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_in_db)
            hi_in_db = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_in_db)
            postions.Add(TemperaTypes.DuctSensibleDBCooling, New Decimal() {lo_in_db, hi_in_db})

            ' The WB cooling limits depend on the outdoor cooling DB, which is passed in base
            ' units as the reference value.
            Dim in_odb = _tubingSystem.OuterDesignCondition.DB.Cooling

            '室内温度（冷房）の下限チェック
            Dim lo_in_wb As Decimal = 0D, hi_in_wb As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorWBCooling, in_odb, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_wb, hi_in_wb, _tubingSystem.IsHighAmbient)

            lo_in_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_in_wb)
            hi_in_wb = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_in_wb)
            postions.Add(TemperaTypes.IndoorWBCooling, New Decimal() {lo_in_wb, hi_in_wb})

            '2025 JIRA CME-255
            If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.MiddleEast Then
                ' As for DB, the Middle East WB range keeps the table's lower bound and fixes the
                ' upper bound at 30 in base units, converted for display.
                postions.Add(TemperaTypes.IuCoolWB_CME_DxCoil2025, New Decimal() {lo_in_wb, _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, New Decimal(30))})

            End If

            '室内温度（冷房）の下限チェック
            Dim lo_in_rh As Decimal = 0D, hi_in_rh As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorRHCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_rh, hi_in_rh, _tubingSystem.IsHighAmbient)

            postions.Add(TemperaTypes.IndoorRHCooling, New Decimal() {lo_in_rh, hi_in_rh})

            '室内温度（冷房）の下限チェック
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorRHCooling, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_rh, hi_in_rh, _tubingSystem.IsHighAmbient, , , True)

            ' The duct-sensible RH range comes from the lookup with the True flag and is stored
            ' under its own key. The loop chooses it only for units whose master has a
            ' duct-sensible formula.
            postions.Add(TemperaTypes.DuctSensibleRHCooling, New Decimal() {lo_in_rh, hi_in_rh})

            '室内温度（暖房）の下限チェック
            Dim lo_in_db_h As Decimal = 0D, hi_in_db_h As Decimal = 0D
            FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorDBHeating, 0, _FrexAirType,
                                                _OutdoorMaster, _tubingSystem.LimitOverrides, _unitSet,
                                                lo_in_db_h, hi_in_db_h, _tubingSystem.IsHighAmbient, 0, _tubingSystem)

            lo_in_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, lo_in_db_h)
            hi_in_db_h = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, hi_in_db_h)
            postions.Add(TemperaTypes.IndoorDBHeating, New Decimal() {lo_in_db_h, hi_in_db_h})

        End If

        '***********************
        '' #4632

        If _tubingSystem.IsMixedTCTCDxInterFace Then

            ' The DX-kit call returns six values in three min/max pairs: cooling DB, cooling WB
            ' and heating DB. It takes _unitSet, and no BaseUnitToUnit is applied here. A pair is
            ' stored only when both of its bounds are non-zero, so a zero means no range for that
            ' pair.
            Dim TempDxKits() As Decimal = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(_tubingSystem.ZoningTemperatureControl,
                                                             _tubingSystem.IsHighAmbient, _unitSet)

            If TempDxKits(0) <> 0 AndAlso TempDxKits(1) <> 0 Then
                ' minDB, maxDB
                postions.Add(TemperaTypes.IndoorDBCoolingUSeriesDxKitOffset, New Decimal() {TempDxKits(0), TempDxKits(1)})
            End If

            If TempDxKits(2) <> 0 AndAlso TempDxKits(3) <> 0 Then
                ' minWB, maxWB
                postions.Add(TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset, New Decimal() {TempDxKits(2), TempDxKits(3)})
            End If

            If TempDxKits(4) <> 0 AndAlso TempDxKits(5) <> 0 Then
                ' minDBH, maxDBH
                postions.Add(TemperaTypes.IndoorDBHeatingUSeriesDxKitOffset, New Decimal() {TempDxKits(4), TempDxKits(5)})
            End If

        End If

        ' Fresh dictionaries for the indoor loop. From here on they hold only units found out of
        ' range, keyed by indoor unit key, and the final pass reads their bounds to word the
        ' flex-air errors.
        flexairiduct = New System.Collections.Generic.Dictionary(Of Integer, Decimal())
        flexairiwb = New System.Collections.Generic.Dictionary(Of Integer, Decimal())

        For Each _indoor As IndoorUnit In _tubingSystem.IndoorUnits
            If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
                Dim _isAllFreshAirUtype As Boolean = _indoor.IsAllFreshAir_Utype()
            End If

            ' Cooling-only units skip both heating checks, the intake-air one and the indoor DB
            ' heating one. All cooling checks still run for them.
            Dim _coolingonly As Boolean = _indoor.IsCoolingOnly
            Dim _temp As TemperatureBase = _indoor.Temperature
            _type = TemperaTypes.none

            Dim chksystem As SystemCheckKeys = SystemCheckKeys.トータル
            Dim chkitem As SystemCheckList.CheckItem

            ' Each unit of an all-fresh-air system is checked against the four intake-air ranges,
            ' with the fixed result keys 10016 to 10019. Temperatures are converted before
            ' comparing, while RH is compared as read.
            If _isAFA = True Then

                '上記からの、給気冷房WB温度のオーバーチェック
                _type = TemperaTypes.IntakeAirWBCooling
                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)

                ' Only the first unit outside a range creates the lo_items entry and fills the
                ' check item. For later units ContainsKey is true and nothing is recorded, so the
                ' check item keeps describing that first offender.
                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                    If lo_items.ContainsKey(_type) = False Then
                        lo_items.Add(_type, _indoor)
                        chkitem = New SystemCheckList.CheckItem
                        If _results.GetItemByItemKey(10016, chkitem) Then
                            chkitem.Value = _outOndition
                            chkitem.TempLowerLimit = postions(_type)(0)
                            chkitem.TempUpperLimit = postions(_type)(1)
                            chkitem.IsError = True
                            If _outOndition < postions(_type)(0) Then
                                chkitem.IsGreater = True
                                chkitem.Limit = postions(_type)(0)
                            ElseIf _outOndition > postions(_type)(1) Then
                                chkitem.Limit = postions(_type)(1)
                            End If
                            _results(10016) = chkitem
                        End If
                    End If
                End If

                '上記からの、給気冷房DB温度のオーバーチェック
                _type = TemperaTypes.IntakeAirDBCooling
                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)

                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                    If lo_items.ContainsKey(_type) = False Then
                        lo_items.Add(_type, _indoor)
                        chkitem = New SystemCheckList.CheckItem
                        If _results.GetItemByItemKey(10018, chkitem) Then
                            chkitem.Value = _outOndition
                            chkitem.TempLowerLimit = postions(_type)(0)
                            chkitem.TempUpperLimit = postions(_type)(1)
                            chkitem.IsError = True
                            If _outOndition < postions(_type)(0) Then
                                chkitem.IsGreater = True
                                chkitem.Limit = postions(_type)(0)
                            ElseIf _outOndition > postions(_type)(1) Then
                                chkitem.Limit = postions(_type)(1)
                            End If
                            _results(10018) = chkitem
                        End If
                    End If
                End If

                '上記からの、給気冷房RH温度のオーバーチェック
                _type = TemperaTypes.IntakeAirRHCooling
                _outOndition = _temp.RH.Cooling

                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                    If lo_items.ContainsKey(_type) = False Then
                        lo_items.Add(_type, _indoor)
                        chkitem = New SystemCheckList.CheckItem
                        If _results.GetItemByItemKey(10019, chkitem) Then
                            chkitem.Value = _outOndition
                            chkitem.TempLowerLimit = postions(_type)(0)
                            chkitem.TempUpperLimit = postions(_type)(1)
                            chkitem.IsError = True
                            If _outOndition < postions(_type)(0) Then
                                chkitem.IsGreater = True
                                chkitem.Limit = postions(_type)(0)
                            ElseIf _outOndition > postions(_type)(1) Then
                                chkitem.Limit = postions(_type)(1)
                            End If
                            _results(10019) = chkitem
                        End If
                    End If
                End If

                ' Heating is skipped for cooling-only units, so their heating DB is never compared
                ' against the intake-air heating range.
                If _coolingonly = False Then
                    _type = TemperaTypes.IntakeAirDBHeating
                    _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Heating)
                    '上記からの、給気暖房DB温度のオーバーチェック
                    If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                        If lo_items.ContainsKey(_type) = False Then
                            lo_items.Add(_type, _indoor)
                            chkitem = New SystemCheckList.CheckItem
                            If _results.GetItemByItemKey(10017, chkitem) Then
                                chkitem.Value = _outOndition
                                chkitem.TempLowerLimit = postions(_type)(0)
                                chkitem.TempUpperLimit = postions(_type)(1)
                                chkitem.IsError = True
                                If _outOndition < postions(_type)(0) Then
                                    chkitem.IsGreater = True
                                    chkitem.Limit = postions(_type)(0)
                                ElseIf _outOndition > postions(_type)(1) Then
                                    chkitem.Limit = postions(_type)(1)
                                End If
                                _results(10017) = chkitem
                            End If
                        End If
                    End If
                End If

            Else

                ' Flex-air units get per-unit limits from tables keyed on the outdoor cooling DB
                ' instead of from postions. Each out-of-range unit gets its own generated type
                ' key, so each such unit yields its own lo_items entry and its own error.
                If _tubingSystem.IsEnableFlexAirTempCheck(_FrexAirType) = True Then

                    If flexairiduct.ContainsKey(_indoor.Key) = False Then
                        ' The key is 10000 plus the number of units already recorded: the first
                        ' offender gets 10000 and the second 10001. A unit within range adds
                        ' nothing, so the next unit tries the same number. The final pass decodes
                        ' the 10000 to 19999 band back to flex-air DB.
                        _type = CType(10000 + flexairiduct.Count, TemperaTypes)
                        _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)
                        ' The lookup receives the outdoor cooling DB in base units. When it finds
                        ' no entry, the unit gets no flex DB check at all.
                        If FixedDatas.GetGetMaxParamsFlexAirODB_IDB(_FrexAirType, _OutdoorMaster, _indoor.Master.Key, _tubingSystem.OuterDesignCondition.DB.Cooling, _lowOver, _highOver) = True Then
                            _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _lowOver)
                            _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _highOver)
                            If _outOndition < _lowOver OrElse _outOndition > _highOver Then
                                If lo_items.ContainsKey(_type) = False Then
                                    lo_items.Add(_type, _indoor)
                                    chkitem = New SystemCheckList.CheckItem
                                    ' Result item 10010 is shared by all flex-air DB offenders and
                                    ' rewritten by each one, because each offender has a new type
                                    ' key. After the loop it therefore describes the last
                                    ' offender, unlike the standard checks.
                                    If _results.GetItemByItemKey(10010, chkitem) Then
                                        chkitem.Value = _outOndition
                                        chkitem.TempLowerLimit = _lowOver
                                        chkitem.TempUpperLimit = _highOver
                                        chkitem.IsError = True
                                        If _outOndition < _lowOver Then
                                            chkitem.IsGreater = True
                                            chkitem.Limit = _lowOver
                                        Else
                                            chkitem.Limit = _highOver
                                        End If
                                        _results(10010) = chkitem
                                    End If
                                End If
                                ' A unit enters flexairiduct only when out of range, together with
                                ' its lo_items entry, so the final pass can find its bounds by
                                ' indoor key. The stored bounds are already converted and are
                                ' formatted directly.
                                flexairiduct.Add(_indoor.Key, New Decimal() {_lowOver, _highOver})
                            End If
                        End If
                    End If

                    If flexairiwb.ContainsKey(_indoor.Key) = False Then
                        _type = CType(20000 + flexairiwb.Count, TemperaTypes)
                        _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)
                        ' Here the range test runs on base-unit values before conversion, while
                        ' the converted WB is what the check item records. The unit is stored only
                        ' when it is out of range, using a key in the 20000 band.
                        If FixedDatas.GetGetMaxParamsFlexAirODB_IWB(_FrexAirType, _OutdoorMaster,
                                    _indoor.Master.Key, _tubingSystem.OuterDesignCondition.DB.Cooling, _lowOver, _highOver) = True _
                           AndAlso (_temp.WB.Cooling < _lowOver OrElse _temp.WB.Cooling > _highOver) Then
                            _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _lowOver)
                            _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _highOver)
                            If lo_items.ContainsKey(_type) = False Then
                                lo_items.Add(_type, _indoor)
                                chkitem = New SystemCheckList.CheckItem
                                If _results.GetItemByItemKey(10011, chkitem) Then
                                    chkitem.Value = _outOndition
                                    chkitem.TempLowerLimit = _lowOver
                                    chkitem.TempUpperLimit = _highOver
                                    chkitem.IsError = True
                                    If _outOndition < _lowOver Then
                                        chkitem.IsGreater = True
                                        chkitem.Limit = _lowOver
                                    Else
                                        chkitem.Limit = _highOver
                                    End If
                                    _results(10011) = chkitem
                                End If
                            End If
                            flexairiwb.Add(_indoor.Key, New Decimal() {_lowOver, _highOver})
                        End If
                    End If

                Else

                    ' Infinity U-type flex-air units use fixed ranges instead of a table lookup:
                    ' 18 to 39 for DB and 15 to 29 for WB, in base units. Their type keys are encoded
                    ' in the 30000 and 40000 bands.
                    If _tubingSystem.IsSMMS_Infinity_Standard AndAlso _indoor.IsFlexAirUType() Then

                        If flexairiduct.ContainsKey(_indoor.Key) = False Then
                            ' These units share flexairiduct, flexairiwb and result keys 10010 and
                            ' 10011 with the table-driven flex-air branch above. Only the key band
                            ' differs.
                            _type = CType(30000 + flexairiduct.Count, TemperaTypes)
                            _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)

                            _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 18D)
                            _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 39D)

                            ' For example, a DB of 40 is above 39, so the unit gets key 30000 plus
                            ' the current count and its fixed bounds go into flexairiduct for the
                            ' message.
                            If _outOndition < _lowOver OrElse _outOndition > _highOver Then
                                If lo_items.ContainsKey(_type) = False Then
                                    lo_items.Add(_type, _indoor)
                                    chkitem = New SystemCheckList.CheckItem
                                    If _results.GetItemByItemKey(10010, chkitem) Then
                                        chkitem.Value = _outOndition
                                        chkitem.TempLowerLimit = _lowOver
                                        chkitem.TempUpperLimit = _highOver
                                        chkitem.IsError = True
                                        If _outOndition < _lowOver Then
                                            chkitem.IsGreater = True
                                            chkitem.Limit = _lowOver
                                        Else
                                            chkitem.Limit = _highOver
                                        End If
                                        _results(10010) = chkitem
                                    End If

                                End If
                                flexairiduct.Add(_indoor.Key, New Decimal() {_lowOver, _highOver})
                            End If

                        End If

                        If flexairiwb.ContainsKey(_indoor.Key) = False Then
                            _type = CType(40000 + flexairiwb.Count, TemperaTypes)
                            _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)

                            _lowOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 15D)
                            _highOver = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 29D)

                            If _outOndition < _lowOver OrElse _outOndition > _highOver Then
                                If lo_items.ContainsKey(_type) = False Then
                                    lo_items.Add(_type, _indoor)
                                    chkitem = New SystemCheckList.CheckItem
                                    If _results.GetItemByItemKey(10011, chkitem) Then
                                        chkitem.Value = _outOndition
                                        chkitem.TempLowerLimit = _lowOver
                                        chkitem.TempUpperLimit = _highOver
                                        chkitem.IsError = True
                                        If _outOndition < _lowOver Then
                                            chkitem.IsGreater = True
                                            chkitem.Limit = _lowOver
                                        Else
                                            chkitem.Limit = _highOver
                                        End If
                                        _results(10011) = chkitem
                                    End If

                                End If
                                flexairiwb.Add(_indoor.Key, New Decimal() {_lowOver, _highOver})
                            End If
                        End If

                    Else

                        Dim jcDXCoilSpecialActionCheck As Integer = 0

                        Dim IsRunNewCheck_J082 As Boolean = False

                        ' The 2025 Middle East check applies only to units whose master has
                        ' SpecialActionKey 17. Units without a master fall through to the standard
                        ' checks.
                        If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.MiddleEast Then

                            If _indoor.Master IsNot Nothing Then
                                If _indoor.Master.SpecialActionKey = 17 Then
                                    IsRunNewCheck_J082 = True
                                End If
                            End If
                        End If

                        If jcDXCoilSpecialActionCheck <> 0 Then

                            _type = TemperaTypes.IuCoolDB_CME_DxCoil
                            _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)
                            chksystem = SystemCheckKeys.Temp_InDB_Cool

                            If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                If lo_items.ContainsKey(_type) = False Then
                                    lo_items.Add(_type, _indoor)
                                    chkitem = New SystemCheckList.CheckItem
                                    If _results.GetItemByItemKey(chksystem, chkitem) Then
                                        chkitem.Value = _outOndition
                                        chkitem.TempLowerLimit = postions(_type)(0)
                                        chkitem.TempUpperLimit = postions(_type)(1)
                                        chkitem.IsError = True
                                        If _outOndition < postions(_type)(0) Then
                                            chkitem.IsGreater = True
                                            chkitem.Limit = postions(_type)(0)
                                        ElseIf _outOndition > postions(_type)(1) Then
                                            chkitem.Limit = postions(_type)(1)
                                        End If
                                        _results(chksystem) = chkitem
                                    End If
                                End If
                            End If

                            _type = TemperaTypes.IuCoolWB_CME_DxCoil
                            _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)
                            chksystem = SystemCheckKeys.Temp_InWB_Cool

                            If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
                                If _indoor.IsAllFreshAir_Utype() Then
                                    _type = TemperaTypes.IntakeAirWBCooling
                                    chksystem = SystemCheckKeys.Temp_AFA_InWB_Cool
                                End If
                            End If

                            If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                If lo_items.ContainsKey(_type) = False Then
                                    lo_items.Add(_type, _indoor)
                                    chkitem = New SystemCheckList.CheckItem
                                    If _results.GetItemByItemKey(chksystem, chkitem) Then
                                        chkitem.Value = _outOndition
                                        chkitem.TempLowerLimit = postions(_type)(0)
                                        chkitem.TempUpperLimit = postions(_type)(1)
                                        chkitem.IsError = True
                                        If _outOndition < postions(_type)(0) Then
                                            chkitem.IsGreater = True
                                            chkitem.Limit = postions(_type)(0)
                                        ElseIf _outOndition > postions(_type)(1) Then
                                            chkitem.Limit = postions(_type)(1)
                                        End If
                                        _results(chksystem) = chkitem
                                    End If
                                End If
                            End If
                        Else

                            ' The 2025 ranges are used as stored, with no all-fresh-air, DX-kit or
                            ' duct-sensible substitution. Results go to the standard indoor DB and
                            ' WB check items.
                            If IsRunNewCheck_J082 Then
                                _type = TemperaTypes.IuCoolDB_CME_DxCoil2025
                                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)
                                chksystem = SystemCheckKeys.Temp_InDB_Cool

                                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                    If lo_items.ContainsKey(_type) = False Then
                                        lo_items.Add(_type, _indoor)
                                        chkitem = New SystemCheckList.CheckItem
                                        If _results.GetItemByItemKey(chksystem, chkitem) Then
                                            chkitem.Value = _outOndition
                                            chkitem.TempLowerLimit = postions(_type)(0)
                                            chkitem.TempUpperLimit = postions(_type)(1)
                                            chkitem.IsError = True
                                            If _outOndition < postions(_type)(0) Then
                                                chkitem.IsGreater = True
                                                chkitem.Limit = postions(_type)(0)
                                            ElseIf _outOndition > postions(_type)(1) Then
                                                chkitem.Limit = postions(_type)(1)
                                            End If
                                            _results(chksystem) = chkitem
                                        End If
                                    End If
                                End If

                                _type = TemperaTypes.IuCoolWB_CME_DxCoil2025
                                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)
                                chksystem = SystemCheckKeys.Temp_InWB_Cool

                                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                    If lo_items.ContainsKey(_type) = False Then
                                        lo_items.Add(_type, _indoor)
                                        chkitem = New SystemCheckList.CheckItem
                                        If _results.GetItemByItemKey(chksystem, chkitem) Then
                                            chkitem.Value = _outOndition
                                            chkitem.TempLowerLimit = postions(_type)(0)
                                            chkitem.TempUpperLimit = postions(_type)(1)
                                            chkitem.IsError = True
                                            If _outOndition < postions(_type)(0) Then
                                                chkitem.IsGreater = True
                                                chkitem.Limit = postions(_type)(0)
                                            ElseIf _outOndition > postions(_type)(1) Then
                                                chkitem.Limit = postions(_type)(1)
                                            End If
                                            _results(chksystem) = chkitem
                                        End If
                                    End If
                                End If

                            Else

                                '上記からの、室内温度（冷房）のオーバーチェック  
                                _type = TemperaTypes.IndoorDBCooling
                                ' The standard path starts with the IndoorDBCooling range and
                                ' check item, then applies substitutions in order, each later one
                                ' overriding the type set by an earlier one. A duct-sensible unit
                                ' therefore ends on DuctSensibleDBCooling even if it is also
                                ' all-fresh-air U-type, while chksystem keeps the last value it
                                ' was given.
                                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Cooling)
                                chksystem = SystemCheckKeys.Temp_InDB_Cool


                                ' All-fresh-air U-type units in these system kinds switch to the
                                ' intake-air range and the matching all-fresh-air check item. The
                                ' intake-air keys come from the mixed-system setup above.
                                If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard OrElse _tubingSystem.IsSHRM_Advance_Standard Then
                                    If _indoor.IsAllFreshAir_Utype() Then
                                        _type = TemperaTypes.IntakeAirDBCooling
                                        chksystem = SystemCheckKeys.Temp_AFA_InDB_Cool
                                    End If
                                End If

                                ' TCTC DX-interface units whose master has special action 16 use
                                ' the DX-kit offset range when one was stored. They keep the
                                ' current check item.
                                If _tubingSystem.DxIfType = GlobalModule.DxIFType.TCTC AndAlso
                               _indoor.Master IsNot Nothing AndAlso _indoor.Master.SpecialActionKey = 16 Then

                                    If postions.ContainsKey(TemperaTypes.IndoorDBCoolingUSeriesDxKitOffset) Then
                                        _type = TemperaTypes.IndoorDBCoolingUSeriesDxKitOffset

                                    End If
                                End If

                                ' A non-empty duct-sensible formula switches to the duct-sensible
                                ' range and compares the room's cooling DB, taken as stored
                                ' without conversion. When there is no room, the converted indoor
                                ' DB is still compared against the duct-sensible range.
                                If _indoor.Master IsNot Nothing AndAlso _indoor.Master.DuctSensibleFormula <> "" Then
                                    If postions.ContainsKey(TemperaTypes.DuctSensibleDBCooling) Then
                                        _type = TemperaTypes.DuctSensibleDBCooling
                                        If _indoor.Room IsNot Nothing Then
                                            _outOndition = _indoor.Room.CoolDB
                                        End If
                                    End If

                                End If

                                ' The test uses whichever _type and _outOndition the substitutions
                                ' left, and records the result under chksystem.
                                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                    If lo_items.ContainsKey(_type) = False Then
                                        lo_items.Add(_type, _indoor)
                                        chkitem = New SystemCheckList.CheckItem
                                        If _results.GetItemByItemKey(chksystem, chkitem) Then
                                            chkitem.Value = _outOndition
                                            chkitem.TempLowerLimit = postions(_type)(0)
                                            chkitem.TempUpperLimit = postions(_type)(1)
                                            chkitem.IsError = True
                                            If _outOndition < postions(_type)(0) Then
                                                chkitem.IsGreater = True
                                                chkitem.Limit = postions(_type)(0)
                                            ElseIf _outOndition > postions(_type)(1) Then
                                                chkitem.Limit = postions(_type)(1)
                                            End If
                                            _results(chksystem) = chkitem
                                        End If
                                    End If
                                End If

                                '上記からの、室内温度（冷房）のオーバーチェック  
                                _type = TemperaTypes.IndoorWBCooling
                                ' WB follows the DB pattern of all-fresh-air and DX-kit
                                ' substitutions, but has no duct-sensible substitution.
                                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.WB.Cooling)
                                chksystem = SystemCheckKeys.Temp_InWB_Cool

                                If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard OrElse _tubingSystem.IsSHRM_Advance_Standard Then
                                    If _indoor.IsAllFreshAir_Utype() Then
                                        _type = TemperaTypes.IntakeAirWBCooling
                                        chksystem = SystemCheckKeys.Temp_AFA_InWB_Cool
                                    End If
                                End If

                                If _tubingSystem.DxIfType = GlobalModule.DxIFType.TCTC AndAlso
                                  _indoor.Master IsNot Nothing AndAlso _indoor.Master.SpecialActionKey = 16 Then

                                    If postions.ContainsKey(TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset) Then
                                        _type = TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset

                                    End If
                                End If


                                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                                    If lo_items.ContainsKey(_type) = False Then
                                        lo_items.Add(_type, _indoor)
                                        chkitem = New SystemCheckList.CheckItem
                                        If _results.GetItemByItemKey(chksystem, chkitem) Then
                                            chkitem.Value = _outOndition
                                            chkitem.TempLowerLimit = postions(_type)(0)
                                            chkitem.TempUpperLimit = postions(_type)(1)
                                            chkitem.IsError = True
                                            If _outOndition < postions(_type)(0) Then
                                                chkitem.IsGreater = True
                                                chkitem.Limit = postions(_type)(0)
                                            ElseIf _outOndition > postions(_type)(1) Then
                                                chkitem.Limit = postions(_type)(1)
                                            End If
                                            _results(chksystem) = chkitem
                                        End If
                                    End If
                                End If

                            End If


                        End If
                    End If

                End If

                '上記からの、室内温度（冷房）のオーバーチェック  
                _type = TemperaTypes.IndoorRHCooling
                ' RH is compared as read. This check and the heating check below run for every
                ' unit of a system that is not all-fresh-air, flex-air and Infinity units
                ' included.
                _outOndition = _temp.RH.Cooling
                chksystem = SystemCheckKeys.Temp_InRH

                If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard OrElse _tubingSystem.IsSHRM_Advance_Standard Then
                    If _indoor.IsAllFreshAir_Utype() Then
                        _type = TemperaTypes.IntakeAirRHCooling
                        chksystem = SystemCheckKeys.Temp_AFA_RH
                    End If
                End If

                ' Duct-sensible units compare the room's cooling RH. The duct-sensible override
                ' comes after the all-fresh-air one, so it wins when both apply.
                If _indoor.Master IsNot Nothing AndAlso _indoor.Master.DuctSensibleFormula <> "" Then
                    If postions.ContainsKey(TemperaTypes.DuctSensibleRHCooling) Then
                        _type = TemperaTypes.DuctSensibleRHCooling
                        If _indoor.Room IsNot Nothing Then
                            _outOndition = _indoor.Room.CoolRH
                        End If

                    End If

                End If

                If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                    If lo_items.ContainsKey(_type) = False Then
                        lo_items.Add(_type, _indoor)
                        chkitem = New SystemCheckList.CheckItem
                        If _results.GetItemByItemKey(chksystem, chkitem) Then
                            chkitem.Value = _outOndition
                            chkitem.TempLowerLimit = postions(_type)(0)
                            chkitem.TempUpperLimit = postions(_type)(1)
                            chkitem.IsError = True
                            If _outOndition < postions(_type)(0) Then
                                chkitem.IsGreater = True
                                chkitem.Limit = postions(_type)(0)
                            ElseIf _outOndition > postions(_type)(1) Then
                                chkitem.Limit = postions(_type)(1)
                            End If
                            _results(chksystem) = chkitem
                        End If
                    End If
                End If

                If _coolingonly = False Then

                    '上記からの、室内温度（暖房）のオーバーチェック  
                    _type = TemperaTypes.IndoorDBHeating
                    ' Heating uses the same substitutions as cooling DB except the duct-sensible
                    ' one. An all-fresh-air U-type unit moves to intake-air DB heating, and then
                    ' the DX-kit heating offset can override that.
                    _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _temp.DB.Heating)
                    chksystem = SystemCheckKeys.Temp_InDB_Heat

                    If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard OrElse _tubingSystem.IsSHRM_Advance_Standard Then
                        If _indoor.IsAllFreshAir_Utype() Then
                            _type = TemperaTypes.IntakeAirDBHeating
                            chksystem = SystemCheckKeys.Temp_AFA_InDB_Heat
                        End If
                    End If

                    If _tubingSystem.DxIfType = GlobalModule.DxIFType.TCTC AndAlso
                      _indoor.Master IsNot Nothing AndAlso _indoor.Master.SpecialActionKey = 16 Then

                        If postions.ContainsKey(TemperaTypes.IndoorDBHeatingUSeriesDxKitOffset) Then
                            _type = TemperaTypes.IndoorDBHeatingUSeriesDxKitOffset
                        End If

                    End If

                    If _outOndition < postions(_type)(0) OrElse _outOndition > postions(_type)(1) Then
                        If lo_items.ContainsKey(_type) = False Then
                            lo_items.Add(_type, _indoor)
                            chkitem = New SystemCheckList.CheckItem
                            If _results.GetItemByItemKey(chksystem, chkitem) Then
                                chkitem.Value = _outOndition
                                chkitem.TempLowerLimit = postions(_type)(0)
                                chkitem.TempUpperLimit = postions(_type)(1)
                                chkitem.IsError = True
                                If _outOndition < postions(_type)(0) Then
                                    chkitem.IsGreater = True
                                    chkitem.Limit = postions(_type)(0)
                                ElseIf _outOndition > postions(_type)(1) Then
                                    chkitem.Limit = postions(_type)(1)
                                End If
                                _results(chksystem) = chkitem
                            End If
                        End If
                    End If

                End If
            End If

        Next

        ' A system-level indoor WB check, skipped for all-fresh-air systems. The inner design
        ' cooling WB is tested against one range, chosen so that a range type already flagged by a
        ' unit is not reported twice.
        If _isAFA = False Then
            ''  #2557

            Dim IuWB_EI_Key As TemperaTypes = TemperaTypes.none
            If lo_items.ContainsKey(TemperaTypes.IndoorWBCooling) = False Then
                ' ① 室内機が存在しない場合 ⇒ チェックする
                IuWB_EI_Key = TemperaTypes.IndoorWBCooling
            End If

            ' For example, if a unit already tripped IndoorWBCooling but a DX-kit offset range
            ' exists and is not flagged, the inner WB is tested against the offset range. If the
            ' offset range is flagged too, nothing is tested.
            If postions.ContainsKey(TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset) Then
                If lo_items.ContainsKey(TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset) = False Then
                    ' ② 室内機が存在する場合 
                    '    ②-1 オーバーしていない ⇒ チェックする
                    IuWB_EI_Key = TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset
                Else
                    '    ②-2 オーバーしている ⇒ チェックしない
                    IuWB_EI_Key = TemperaTypes.none
                End If
            End If

            If IuWB_EI_Key <> TemperaTypes.none Then

                _outOndition = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, _tubingSystem.InnerDesignCondition.WB.Cooling)

                Dim LowerLimit As Decimal = postions(IuWB_EI_Key)(0)
                Dim UpperLimit As Decimal = postions(IuWB_EI_Key)(1)

                ' An out-of-range design value is recorded with no indoor unit, so its error in
                ' the final pass carries Nothing as the unit. Check item 10011 is updated for it.
                If _outOndition < LowerLimit OrElse _outOndition > UpperLimit Then
                    ' This Add cannot meet a duplicate key, because the chosen key was just
                    ' confirmed absent from lo_items.
                    lo_items.Add(IuWB_EI_Key, Nothing)
                    Dim chkitem As New SystemCheckList.CheckItem
                    If _results.GetItemByItemKey(10011, chkitem) Then
                        chkitem.Value = _outOndition
                        chkitem.TempLowerLimit = LowerLimit
                        chkitem.TempUpperLimit = UpperLimit
                        chkitem.IsError = True

                        If _outOndition < LowerLimit Then
                            chkitem.IsGreater = True
                            chkitem.Limit = LowerLimit
                        Else
                            chkitem.Limit = UpperLimit
                        End If
                        _results(10011) = chkitem
                    End If

                End If
            End If
        End If

        ' Each lo_items entry becomes one Critical DesignCondition error with the common
        ' description D0063M0023. The Select picks the advice text by range type, and the unit
        ' text defaults to the temperature unit.
        If lo_items.Count > 0 Then
            _descStr = _langUty.GetString("D0063M0023")
            For Each _item As KeyValuePair(Of TemperaTypes, IndoorUnit) In lo_items

                Dim _unitStr As String = _unitSet.GetUnitText(PhysicalUnitType.Temperature)
                Select Case _item.Key

                    Case TemperaTypes.IntakeAirDBCooling, TemperaTypes.IndoorDBCooling, TemperaTypes.IuCoolDB_CME_DxCoil, TemperaTypes.IuCoolDB_CME_DxCoil2025, TemperaTypes.DuctSensibleDBCooling
                        '上記からの、室内温度（冷房）のオーバーチェック
                        _advStr = _langUty.GetString("D0063M0024")

                    Case TemperaTypes.IntakeAirWBCooling, TemperaTypes.IndoorWBCooling, TemperaTypes.IuCoolWB_CME_DxCoil, TemperaTypes.IuCoolWB_CME_DxCoil2025
                        '上記からの、給気冷房WB温度のオーバーチェック
                        _advStr = _langUty.GetString("D0063M0025")

                    Case TemperaTypes.IntakeAirRHCooling, TemperaTypes.IndoorRHCooling, TemperaTypes.DuctSensibleRHCooling
                        '上記からの、給気冷房RH温度のオーバーチェック
                        _advStr = _langUty.GetString("D0063M0026")
                        ' RH ranges are shown with a percent sign instead of the temperature unit.
                        _unitStr = "%"

                    Case TemperaTypes.IntakeAirDBHeating, TemperaTypes.IndoorDBHeating
                        '上記からの、給気暖房DB温度のオーバーチェック
                        _advStr = _langUty.GetString("D0063M0027")

                    Case Else

                        ' Generated flex-air keys are decoded by band: the 10000s and 30000s are
                        ' DB, and the 20000s and 40000s are WB. Their bounds come from the flex
                        ' dictionaries through the offending unit's key, and Continue For skips
                        ' the postions-based formatting below, since postions has no such keys.
                        If CInt(_item.Key) >= 10000 AndAlso CInt(_item.Key) <= 19999 Then
                            'flexairiduct
                            _advStr = _langUty.GetString("D0063M0024")
                            Dim ary As Decimal() = flexairiduct(_item.Value.Key)

                            ' Bounds are formatted with one decimal place followed by the unit
                            ' text, so 18 becomes "18.0" plus the unit. FindItem then suppresses
                            ' an error whose description and advice exactly match an existing one.
                            _advStr = ReplaceErrorText(_advStr, CDec(ary(0)).ToString("0.0") & _unitStr, CDec(ary(1)).ToString("0.0") & _unitStr, "")
                            If _tubingSystem.ErrorLists.FindItem(_descStr, _advStr, False) Is Nothing Then
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, _item.Value).SubMessage = _advStr
                            End If
                            Continue For
                        ElseIf CInt(_item.Key) >= 20000 AndAlso CInt(_item.Key) <= 29999 Then
                            'flexairiwb
                            _advStr = _langUty.GetString("D0063M0025")
                            Dim ary As Decimal() = flexairiwb(_item.Value.Key)

                            _advStr = ReplaceErrorText(_advStr, CDec(ary(0)).ToString("0.0") & _unitStr, CDec(ary(1)).ToString("0.0") & _unitStr, "")
                            If _tubingSystem.ErrorLists.FindItem(_descStr, _advStr, False) Is Nothing Then
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, _item.Value).SubMessage = _advStr
                            End If
                            Continue For

                        ElseIf CInt(_item.Key) >= 30000 AndAlso CInt(_item.Key) <= 39999 Then
                            'flexairiduct Infinity Model
                            _advStr = _langUty.GetString("D0063M0024")
                            Dim ary As Decimal() = flexairiduct(_item.Value.Key)

                            _advStr = ReplaceErrorText(_advStr, CDec(ary(0)).ToString("0.0") & _unitStr, CDec(ary(1)).ToString("0.0") & _unitStr, "")
                            If _tubingSystem.ErrorLists.FindItem(_descStr, _advStr, False) Is Nothing Then
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, _item.Value).SubMessage = _advStr
                            End If
                            Continue For
                        ElseIf CInt(_item.Key) >= 40000 AndAlso CInt(_item.Key) <= 49999 Then
                            'flexairiwb Infinity Model
                            _advStr = _langUty.GetString("D0063M0025")
                            Dim ary As Decimal() = flexairiwb(_item.Value.Key)

                            _advStr = ReplaceErrorText(_advStr, CDec(ary(0)).ToString("0.0") & _unitStr, CDec(ary(1)).ToString("0.0") & _unitStr, "")
                            If _tubingSystem.ErrorLists.FindItem(_descStr, _advStr, False) Is Nothing Then
                                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, _item.Value).SubMessage = _advStr
                            End If
                            Continue For

                        ElseIf _item.Key = TemperaTypes.IndoorDBCoolingUSeriesDxKitOffset Then

                            ' The DX-kit offset keys reuse the advice texts for DB cooling, WB
                            ' cooling and DB heating, then fall through to the postions formatting
                            ' below.
                            _advStr = _langUty.GetString("D0063M0024")

                        ElseIf _item.Key = TemperaTypes.IndoorWBCoolingUSeriesDxKitOffset Then

                            _advStr = _langUty.GetString("D0063M0025")

                        ElseIf _item.Key = TemperaTypes.IndoorDBHeatingUSeriesDxKitOffset Then

                            _advStr = _langUty.GetString("D0063M0027")

                        End If
                End Select


                ' Named range types take their bounds from postions, already in display units or
                ' percent for RH. The error is added without a duplicate check and with the
                ' recorded unit, which is Nothing for the system-level WB entry.
                _advStr = ReplaceErrorText(_advStr, postions(_item.Key)(0).ToString("0.0") & _unitStr, postions(_item.Key)(1).ToString("0.0") & _unitStr, "")
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, _item.Value).SubMessage = _advStr
            Next

        End If

    End Sub

#End Region    '## EndRegion 内部メソッド

End Class
