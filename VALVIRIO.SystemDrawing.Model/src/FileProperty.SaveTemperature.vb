' Moves design-condition temperatures between the property dialog's numeric controls and the
' active tubing system. SaveTemperature reads the controls into base units and compares them with
' the system's stored inner, outer and fresh-air conditions. Only when one of them differs does it
' push the new values into rooms, indoor units and condition sets, either for the active system or
' for each system of its owner collection, and then recalculate. SetDesignCondition and the reset
' button work the other way, filling the same controls from a DesignCondition or from the
' AppConfig defaults. resetRoomTemplates refills the room grid and saves it, and the two label
' methods show the current temperature and capacity unit beside the controls.
Option Explicit On
Imports SystemDrawing.Properties
Imports C1.Win.C1FlexGrid

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region " Windows フォーム デザイナ用"
#End Region

    ''' <summary>
    ''' Runs only while the condition tab page belongs to the tab control and a system is active.
    ''' Otherwise it writes nothing back, not even the admin settings at the end, because they sit
    ''' inside the same outer If.
    ''' </summary>
    Private Sub SaveTemperature()
        If _propertyTab.TabPages.Contains(_conditionTabPage) Then
            If _activeSystem Is Nothing Then
                Return
            End If
            ' Maps each numeric control to the value that every later write reads. Temperatures
            ' are converted once here from the document's display unit to base units, so
            ' comparisons and stored values share the unit the system holds.
            Dim controlToValues As New Dictionary(Of NumericUpDown, Decimal)
            controlToValues.Add(_intCoolDBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolDBNumeric.Value))
            controlToValues.Add(_intCoolWBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolWBNumeric.Value))
            ' RH controls are not passed through UnitToBaseUnit, so their values are stored
            ' exactly as shown.
            controlToValues.Add(_intCoolRHNumeric, _intCoolRHNumeric.Value)
            controlToValues.Add(_intHeatDBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intHeatDBNumeric.Value))
            controlToValues.Add(_outCoolDBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _outCoolDBNumeric.Value))
            controlToValues.Add(_outHeatWBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _outHeatWBNumeric.Value))
            controlToValues.Add(_afaCoolWBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolWBNumeric.Value))
            controlToValues.Add(_afaHeatDBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaHeatDBNumeric.Value))
            controlToValues.Add(_afaCoolDBNumeric, CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolDBNumeric.Value))
            controlToValues.Add(_afaRHNumeric, _afaRHNumeric.Value)

            ' isChanged is assigned only when a Select Case matches the pair's control, and each
            ' pair matches at most one case across the three With blocks. It therefore stays False
            ' until the first control whose value differs from the stored one, and the loop then
            ' exits. For example, if only the fresh-air RH control differs, every earlier pair
            ' leaves it False and the _afaRHNumeric pair sets it True.
            Dim isChanged As Boolean = False
            For Each pair As KeyValuePair(Of NumericUpDown, Decimal) In controlToValues
                With _activeSystem.InnerDesignCondition
                    Select Case True
                        Case pair.Key Is _intCoolDBNumeric
                            isChanged = (.DB.Cooling <> pair.Value)
                        Case pair.Key Is _intCoolWBNumeric
                            isChanged = (.WB.Cooling <> pair.Value)
                        Case pair.Key Is _intCoolRHNumeric
                            isChanged = (.RH.Cooling <> pair.Value)
                        Case pair.Key Is _intHeatDBNumeric
                            isChanged = (.DB.Heating <> pair.Value)
                    End Select
                End With
                If isChanged Then
                    Exit For
                End If
                ' The outer condition is compared only on DB.Cooling and WB.Heating, the two outer
                ' values this dialog edits.
                With _activeSystem.OuterDesignCondition
                    Select Case True
                        Case pair.Key Is _outCoolDBNumeric
                            isChanged = (.DB.Cooling <> pair.Value)
                        Case pair.Key Is _outHeatWBNumeric
                            isChanged = (.WB.Heating <> pair.Value)
                    End Select
                End With
                If isChanged Then
                    Exit For
                End If
                With _activeSystem.FreshAirCondition
                    Select Case True
                        Case pair.Key Is _afaCoolWBNumeric
                            isChanged = (.WB.Cooling <> pair.Value)
                        Case pair.Key Is _afaHeatDBNumeric
                            isChanged = (.DB.Heating <> pair.Value)
                        Case pair.Key Is _afaCoolDBNumeric
                            isChanged = (.DB.Cooling <> pair.Value)
                        Case pair.Key Is _afaRHNumeric
                            isChanged = (.RH.Cooling <> pair.Value)
                    End Select
                End With
                If isChanged Then
                    Exit For
                End If
            Next pair

            ' Nothing inside this block runs when every value equals the stored one, so an
            ' unchanged dialog shows no prompt, touches no rooms or units and does not
            ' recalculate. The admin settings after the block are still written.
            If isChanged Then
                '設定が変更されてる

                Dim isMessageSended__ As Boolean = False

                ' The caption is used only by the room question; the all-systems question below
                ' uses Application.ProductName instead.
                Dim caption As String = getString("D0081M0001")
                'FreshFlag
                Dim isFreshAir As Boolean = False
                ' A system without a SystemDivision counts as not fresh-air, which leaves the
                ' per-unit U-type test as the only way to the fresh-air values.
                If _activeSystem.SystemDivision IsNot Nothing Then
                    isFreshAir = _activeSystem.SystemDivision.IsFreshAir()
                End If

                ' New documents and systems without rooms skip the question. Answering Yes copies
                ' all eight values into each room of the active system and sets isMessageSended__,
                ' which later decides whether rooms of other systems are updated as well.
                If Not IsNew AndAlso _activeSystem.Rooms.Count > 0 Then
                    If MessageBox.Show(getString("D0081M0002"), caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        'Room全更新(手動)
                        isMessageSended__ = True
                        ' Rooms take both the inner set (CoolDB, CoolWB, CoolRH, HeatDB) and the
                        ' fresh-air set. Which set an indoor unit receives is decided per unit
                        ' below.
                        For Each targetRoom As Room In _activeSystem.Rooms
                            targetRoom.CoolDB = controlToValues.Item(_intCoolDBNumeric)
                            targetRoom.CoolWB = controlToValues.Item(_intCoolWBNumeric)
                            targetRoom.CoolRH = controlToValues.Item(_intCoolRHNumeric)
                            targetRoom.HeatDB = controlToValues.Item(_intHeatDBNumeric)
                            targetRoom.AFACDB = controlToValues.Item(_afaCoolDBNumeric)
                            targetRoom.AFACWB = controlToValues.Item(_afaCoolWBNumeric)
                            targetRoom.AFARH = controlToValues.Item(_afaRHNumeric)
                            targetRoom.AFAHDB = controlToValues.Item(_afaHeatDBNumeric)

                            ' Only units placed in the current room take its values here; a unit
                            ' whose Room is Nothing is skipped and handled later by the match
                            ' test. Fresh-air systems, and all-fresh-air U-type units in one of
                            ' the four listed system kinds, get the fresh-air values; every other
                            ' unit gets the inner values.
                            For Each iu As IndoorUnit In _activeSystem.IndoorUnits
                                If iu.Room Is Nothing Then
                                    Continue For
                                End If
                                If iu.Room Is targetRoom Then
                                    If isFreshAir OrElse (iu.IsAllFreshAir_Utype(True) AndAlso ((_activeSystem.IsSMMS_u_Standard) OrElse (_activeSystem.IsSMMS_u_FA_SameProcOtherSystem) _
                                                            OrElse (_activeSystem.IsSMMS_Infinity_Standard) OrElse (_activeSystem.IsSHRM_Advance_Standard))) Then
                                        iu.Temperature.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                                        iu.Temperature.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                                        iu.Temperature.RH.Cooling = controlToValues.Item(_afaRHNumeric)
                                        iu.Temperature.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                                    Else
                                        iu.Temperature.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                                        iu.Temperature.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                                        iu.Temperature.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)
                                        iu.Temperature.DB.Heating = controlToValues.Item(_intHeatDBNumeric)
                                    End If
                                End If
                            Next iu
                        Next targetRoom
                    End If
                End If

                ' isAllUpdate starts True, which keeps the update on the active system. The
                ' question appears only when WithoutFixedCount exceeds 1, and a Yes answer clears
                ' the flag, sending control to the Else branch that walks each system of
                ' OwnerCollection.
                Dim isAllUpdate As Boolean = True
                If _activeSystem.OwnerCollection.WithoutFixedCount > 1 Then
                    If MessageBox.Show(getString("D0081M0006"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        isAllUpdate = False
                    End If

                End If

                If (isAllUpdate = True) Then
                    '全てのIUを対象にする
                    ' V5_5_0_1・設定(面積)の結果画面に反映される必要がある
                    ' V5_5_0_1・V5_5_1_2修正 全部変わるの条件は「Room=Nothing」をもつこと
                    For Each iu As IndoorUnit In _activeSystem.IndoorUnits
                        ' Only units without a room are considered. Such a unit is overwritten
                        ' only if its four current values still equal the system's stored
                        ' condition set, so units given their own values keep them. For example,
                        ' with stored inner DB.Cooling 27 and the other three values equal, a unit
                        ' at 27 takes the new values while a unit at 26 keeps 26. This test must
                        ' run before the condition sets are overwritten below, or it would compare
                        ' against the new values.
                        If iu.Room Is Nothing Then
                            Dim isMatchedValue As Boolean = True
                            ' Same fresh-air rule as in the room loop; these units are compared
                            ' against FreshAirCondition rather than InnerDesignCondition.
                            If isFreshAir OrElse (iu.IsAllFreshAir_Utype(True) AndAlso ((_activeSystem.IsSMMS_u_Standard) OrElse (_activeSystem.IsSMMS_u_FA_SameProcOtherSystem) _
                                                    OrElse (_activeSystem.IsSMMS_Infinity_Standard) OrElse (_activeSystem.IsSHRM_Advance_Standard))) Then
                                With _activeSystem.FreshAirCondition
                                    If iu.Temperature.WB.Cooling <> .WB.Cooling Then
                                        isMatchedValue = False
                                    End If
                                    If iu.Temperature.DB.Heating <> .DB.Heating Then
                                        isMatchedValue = False
                                    End If
                                    If iu.Temperature.DB.Cooling <> .DB.Cooling Then
                                        isMatchedValue = False
                                    End If
                                    If iu.Temperature.RH.Cooling <> .RH.Cooling Then
                                        isMatchedValue = False
                                    End If
                                End With

                                If isMatchedValue Then
                                    iu.Temperature.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                                    iu.Temperature.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                                    iu.Temperature.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                                    iu.Temperature.RH.Cooling = controlToValues.Item(_afaRHNumeric)
                                End If

                            Else
                                ' When SeamlessTempDDC() returns True the comparison is skipped
                                ' and isMatchedValue stays True, so each roomless non-fresh-air
                                ' unit is overwritten regardless of its current values.
                                If _activeSystem.SeamlessTempDDC() = False Then
                                    With _activeSystem.InnerDesignCondition
                                        If iu.Temperature.DB.Cooling <> .DB.Cooling Then
                                            isMatchedValue = False
                                        End If
                                        If iu.Temperature.WB.Cooling <> .WB.Cooling Then
                                            isMatchedValue = False
                                        End If
                                        If iu.Temperature.RH.Cooling <> .RH.Cooling Then
                                            isMatchedValue = False
                                        End If
                                        If iu.Temperature.DB.Heating <> .DB.Heating Then
                                            isMatchedValue = False
                                        End If
                                    End With

                                End If

                                If isMatchedValue Then
                                    iu.Temperature.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                                    iu.Temperature.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                                    iu.Temperature.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)
                                    iu.Temperature.DB.Heating = controlToValues.Item(_intHeatDBNumeric)
                                End If

                            End If
                        End If
                    Next iu
                    '空調機設定
                    Dim setting As TemperatureBase = _activeSystem.InnerDesignCondition
                    ' Stored conditions are written only after the unit loop has read the old
                    ' ones. On the next save they become the reference for the change test at the
                    ' top.
                    setting.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                    setting.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                    setting.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)
                    setting.DB.Heating = controlToValues.Item(_intHeatDBNumeric)

                    ' Only the two outer values the dialog edits are replaced; any other outer
                    ' values keep what they held.
                    Dim outerSetting As TemperatureOuter = _activeSystem.OuterDesignCondition
                    outerSetting.DB.Cooling = controlToValues.Item(_outCoolDBNumeric)
                    outerSetting.WB.Heating = controlToValues.Item(_outHeatWBNumeric)

                    Dim freshSetting As TemperatureBase = _activeSystem.FreshAirCondition
                    ' The fresh-air set gets all four values, matching the four fields the
                    ' roomless-unit test compares.
                    freshSetting.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                    freshSetting.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                    freshSetting.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                    freshSetting.RH.Cooling = controlToValues.Item(_afaRHNumeric)

                    ' When CME_SafeFactorEnable(-100) returns False, the document's Softing2Level
                    ' is set back to 1.
                    If _activeSystem.CME_SafeFactorEnable(-100) = False Then
                        'そうでないなら強調モードを戻します
                        CurrentDocument.Softing2Level = 1
                    End If

                    ' Recalculates only after rooms, units and all three condition sets hold the
                    ' new values, so the calculation sees one consistent state.
                    _activeSystem.Calculation()
                Else
                    ' Applies the values to each system of the owner collection, using each
                    ' system's own stored conditions as the match reference.
                    For Each item As TubingSystem In _activeSystem.OwnerCollection
                        ' Systems are told apart by Text. "Central Controls" and "3D View" are
                        ' left untouched. "Ventilators" and "ERV" receive room values only when
                        ' the room question was answered Yes, followed by ErrorCheck(False); they
                        ' get no condition sets and no Calculation.
                        Select Case item.Text
                            Case "Central Controls", "3D View"
                                Continue For
                            Case "Ventilators", "ERV"
                                If (isMessageSended__) Then
                                    For Each ninsyou As Room In item.Rooms
                                        ninsyou.CoolDB = controlToValues.Item(_intCoolDBNumeric)
                                        ninsyou.CoolWB = controlToValues.Item(_intCoolWBNumeric)
                                        ninsyou.CoolRH = controlToValues.Item(_intCoolRHNumeric)
                                        ninsyou.HeatDB = controlToValues.Item(_intHeatDBNumeric)

                                        ninsyou.AFACDB = controlToValues.Item(_afaCoolDBNumeric)
                                        ninsyou.AFACWB = controlToValues.Item(_afaCoolWBNumeric)
                                        ninsyou.AFARH = controlToValues.Item(_afaRHNumeric)
                                        ninsyou.AFAHDB = controlToValues.Item(_afaHeatDBNumeric)
                                    Next ninsyou

                                    ' ErrorCheck runs only inside the Yes case, so a ventilator
                                    ' system whose rooms were not changed is not re-checked.
                                    item.ErrorCheck(False)
                                End If
                            Case Else
                                ' Rooms of this system change only when the user answered Yes for
                                ' the active system's rooms, even though the question was asked
                                ' about the active system alone.
                                If isMessageSended__ Then
                                    For Each ninsyou As Room In item.Rooms
                                        ninsyou.CoolDB = controlToValues.Item(_intCoolDBNumeric)
                                        ninsyou.CoolWB = controlToValues.Item(_intCoolWBNumeric)
                                        ninsyou.CoolRH = controlToValues.Item(_intCoolRHNumeric)
                                        ninsyou.HeatDB = controlToValues.Item(_intHeatDBNumeric)

                                        ninsyou.AFACDB = controlToValues.Item(_afaCoolDBNumeric)
                                        ninsyou.AFACWB = controlToValues.Item(_afaCoolWBNumeric)
                                        ninsyou.AFARH = controlToValues.Item(_afaRHNumeric)
                                        ninsyou.AFAHDB = controlToValues.Item(_afaHeatDBNumeric)

                                        For Each iu As IndoorUnit In item.IndoorUnits
                                            If iu.Room Is Nothing Then
                                                Continue For
                                            End If
                                            If iu.Room Is ninsyou Then
                                                ' The fresh-air test uses this item's own
                                                ' SystemDivision and system-kind checks, not the
                                                ' active system's, so units in differently typed
                                                ' systems can take different value sets.
                                                If ((item.SystemDivision IsNot Nothing AndAlso item.SystemDivision.IsFreshAir) OrElse (((item.IsSMMS_u_Standard) OrElse (item.IsSMMS_u_FA_SameProcOtherSystem) _
                                                                        OrElse (item.IsSMMS_Infinity_Standard) OrElse (item.IsSHRM_Advance_Standard)) AndAlso (iu.IsAllFreshAir_Utype(True)))) Then
                                                    iu.Temperature.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                                                    iu.Temperature.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                                                    iu.Temperature.RH.Cooling = controlToValues.Item(_afaRHNumeric)
                                                    iu.Temperature.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                                                Else
                                                    iu.Temperature.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                                                    iu.Temperature.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                                                    iu.Temperature.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)
                                                    iu.Temperature.DB.Heating = controlToValues.Item(_intHeatDBNumeric)
                                                End If
                                            End If
                                        Next iu
                                    Next ninsyou
                                End If

                                '選択されたシステムのみ更新
                                For Each iu As IndoorUnit In item.IndoorUnits
                                    ' Roomless units are compared with this item's own stored
                                    ' fresh-air or inner condition before it is replaced, so each
                                    ' system keeps units whose values differ from its own current
                                    ' set.
                                    If iu.Room Is Nothing Then
                                        Dim isMatchedValue As Boolean = True
                                        If ((item.SystemDivision IsNot Nothing AndAlso item.SystemDivision.IsFreshAir) OrElse (((item.IsSMMS_u_Standard) OrElse (item.IsSMMS_u_FA_SameProcOtherSystem) _
                                                                OrElse (item.IsSMMS_Infinity_Standard) OrElse (item.IsSHRM_Advance_Standard)) AndAlso (iu.IsAllFreshAir_Utype(True)))) Then
                                            With item.FreshAirCondition
                                                If iu.Temperature.WB.Cooling <> .WB.Cooling Then
                                                    isMatchedValue = False
                                                End If
                                                If iu.Temperature.DB.Heating <> .DB.Heating Then
                                                    isMatchedValue = False
                                                End If
                                                If iu.Temperature.DB.Cooling <> .DB.Cooling Then
                                                    isMatchedValue = False
                                                End If
                                                If iu.Temperature.RH.Cooling <> .RH.Cooling Then
                                                    isMatchedValue = False
                                                End If
                                            End With

                                            If isMatchedValue Then
                                                iu.Temperature.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                                                iu.Temperature.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                                                iu.Temperature.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                                                iu.Temperature.RH.Cooling = controlToValues.Item(_afaRHNumeric)
                                            End If

                                        Else
                                            ' As for the active system, a True SeamlessTempDDC()
                                            ' skips the comparison and overwrites each roomless
                                            ' non-fresh-air unit of this item.
                                            If item.SeamlessTempDDC() = False Then
                                                With item.InnerDesignCondition
                                                    If iu.Temperature.DB.Cooling <> .DB.Cooling Then
                                                        isMatchedValue = False
                                                    End If
                                                    If iu.Temperature.WB.Cooling <> .WB.Cooling Then
                                                        isMatchedValue = False
                                                    End If
                                                    If iu.Temperature.RH.Cooling <> .RH.Cooling Then
                                                        isMatchedValue = False
                                                    End If
                                                    If iu.Temperature.DB.Heating <> .DB.Heating Then
                                                        isMatchedValue = False
                                                    End If
                                                End With

                                            End If

                                            If isMatchedValue Then
                                                iu.Temperature.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                                                iu.Temperature.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                                                iu.Temperature.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)
                                                iu.Temperature.DB.Heating = controlToValues.Item(_intHeatDBNumeric)
                                            End If

                                        End If
                                    End If
                                Next iu
                                '空調機設定
                                Dim setting As TemperatureBase = item.InnerDesignCondition
                                ' Written after this item's unit loop for the same ordering reason
                                ' as the active system: the comparison needs the old values.
                                setting.DB.Cooling = controlToValues.Item(_intCoolDBNumeric)
                                setting.WB.Cooling = controlToValues.Item(_intCoolWBNumeric)
                                setting.DB.Heating = controlToValues.Item(_intHeatDBNumeric)
                                setting.RH.Cooling = controlToValues.Item(_intCoolRHNumeric)

                                Dim outerSetting As TemperatureOuter = item.OuterDesignCondition
                                outerSetting.DB.Cooling = controlToValues.Item(_outCoolDBNumeric)
                                outerSetting.WB.Heating = controlToValues.Item(_outHeatWBNumeric)

                                Dim freshSetting As TemperatureBase = item.FreshAirCondition
                                freshSetting.WB.Cooling = controlToValues.Item(_afaCoolWBNumeric)
                                freshSetting.DB.Heating = controlToValues.Item(_afaHeatDBNumeric)
                                freshSetting.DB.Cooling = controlToValues.Item(_afaCoolDBNumeric)
                                freshSetting.RH.Cooling = controlToValues.Item(_afaRHNumeric)

                                ' Same Softing2Level reset as for the active system, checked per
                                ' item; after it the item is recalculated and then error-checked.
                                If item.CME_SafeFactorEnable(-100) = False Then
                                    'そうでないなら強調モードを戻します
                                    CurrentDocument.Softing2Level = 1
                                End If

                                'ダクト系統
                                item.Calculation()
                                'FRI-2753
                                item.ErrorCheck(False)

                        End Select
                    Next item
                End If

            End If

            'Admin
            _activeSystem.DxCorrect_Cool = _dxCorrectCoolCheck.Checked
            ' The admin check boxes, zoning control and AHU values are saved on every call that
            ' passes the first two checks, whether or not any temperature changed.
            _activeSystem.DxCorrect_Heat = _dxCorrectHeatCheck.Checked

            ' The combo's selected item is cast to ZoningTempControls, so the combo must hold
            ' values of that enumeration.
            _activeSystem.ZoningTemperatureControl = CType(_tempCtrlCombo.SelectedItem, GlobalModule.ZoningTempControls)

            '3_10_0_10
            If (FixedDatas.PerformanceData.Any()) Then
                ' The AHU values are saved only when FixedDatas.PerformanceData has at least one
                ' entry. The first is converted as a temperature and the two required values as
                ' capacities, so all three are stored in base units.
                _activeSystem.AhuTevaTemperature = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _tevaNumeric.Value)
                _activeSystem.AhuRequireCooling = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, _ahuRequireCoolingNumeric.Value)
                _activeSystem.AhuRequireHeating = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, _ahuRequireHeatingNumeric.Value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refills the condition fields from the default conditions in AppConfig. If CurrentDocument, AppConfig or
    ''' UnitSetting is missing, the fields are left as they are. This handler writes only to the
    ''' controls; the system is changed in SaveTemperature.
    ''' </summary>
    Private Sub _resetTempButton_Click(sender As Object, e As System.EventArgs) Handles _resetTempButton.Click
        ' The checks run in this order because each later one dereferences what the earlier one
        ' tested.
        If CurrentDocument Is Nothing Then
            Return
        End If

        If CurrentDocument.AppConfig Is Nothing Then
            Return
        End If

        If CurrentDocument.UnitSetting Is Nothing Then
            Return
        End If

        ' _dataLoading is True for exactly the span of the ten control writes and False again
        ' afterwards.
        _dataLoading = True
        With CurrentDocument
            _intCoolDBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.Internal.DB.Cooling)
            _intCoolWBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.Internal.WB.Cooling)
            ' RH is calculated from the base-unit DB and WB defaults and written as is, without
            ' BaseUnitToUnit, unlike the temperature fields around it.
            _intCoolRHNumeric.Value = _calcTemp.CalcRH(.AppConfig.Internal.DB.Cooling, .AppConfig.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
            _intHeatDBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.Internal.DB.Heating)
            _outCoolDBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.Outdoor.DB.Cooling)
            _outHeatWBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.Outdoor.WB.Heating)
            _afaCoolWBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.FreshAir.WB.Cooling)
            _afaHeatDBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.FreshAir.DB.Heating)
            _afaCoolDBNumeric.Value = .UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, .AppConfig.FreshAir.DB.Cooling)
            ' Fresh-air RH uses the FreshAir DB and WB defaults but passes the same Cool kind and
            ' Internal type as the internal RH.
            _afaRHNumeric.Value = _calcTemp.CalcRH(.AppConfig.FreshAir.DB.Cooling, .AppConfig.FreshAir.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
        End With
        _dataLoading = False

    End Sub

    ''' <summary>
    ''' Fills the condition controls from a DesignCondition. Values are shown as stored when
    ''' isImpertal equals item.isImperial; otherwise they are converted into the document's
    ''' temperature unit first.
    ''' </summary>
    Private Sub SetDesignCondition(item As DesignCondition, isImpertal As Boolean)
        Dim coolDBTemp As Decimal = item.Internal.DB.Cooling
        Dim coolWBTemp As Decimal = item.Internal.WB.Cooling
        Dim coolRHTemp As Decimal = 0
        Dim heatDBTemp As Decimal = item.Internal.DB.Heating

        Dim outDBTemp As Decimal = item.Outdoor.DB.Cooling
        Dim outWBTemp As Decimal = item.Outdoor.WB.Heating

        Dim afaCoolWBTemp As Decimal = item.FreshAir.WB.Cooling
        Dim afaHeatDBTemp As Decimal = item.FreshAir.DB.Heating
        Dim afaCoolDBTemp As Decimal = item.FreshAir.DB.Cooling

        Dim afaRHTemp As Decimal = item.FreshAir.RH.Cooling

        ' If the document is set to Celsius, toUnit is Celsius and fromUnit Fahrenheit, so stored
        ' values are read as Fahrenheit; any other setting makes fromUnit Celsius. Internal and
        ' outdoor results are rounded to one decimal and fresh-air results to whole numbers, so a
        ' converted 26.67 shows as 26.7 in an internal field but 27 in a fresh-air field.
        If isImpertal <> item.isImperial Then
            '反転
            Dim toUnit As GlobalModule.PhysicalUnit = CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature)
            Dim fromUnit As GlobalModule.PhysicalUnit = IIf(toUnit = PhysicalUnit.Celsius, PhysicalUnit.FahrenHeit, PhysicalUnit.Celsius)
            Dim Decimal_Number As Integer = 1

            coolDBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(coolDBTemp, fromUnit, toUnit), Decimal_Number)
            coolWBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(coolWBTemp, fromUnit, toUnit), Decimal_Number)
            heatDBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(heatDBTemp, fromUnit, toUnit), Decimal_Number)

            outDBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(outDBTemp, fromUnit, toUnit), Decimal_Number)
            outWBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(outWBTemp, fromUnit, toUnit), Decimal_Number)

            afaCoolDBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(afaCoolDBTemp, fromUnit, toUnit), 0) 'FRI-8488
            afaCoolWBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(afaCoolWBTemp, fromUnit, toUnit), 0) 'FRI-8488
            afaHeatDBTemp = convertvalue.Round(convertvalue.ConvertTemperatureUnit(afaHeatDBTemp, fromUnit, toUnit), 0) 'FRI-8488
        End If

        ' RH is calculated from the item's raw internal values together with item.isImperial, so
        ' it does not depend on the conversion above. Fresh-air RH is taken straight from the item
        ' and is never converted.
        coolRHTemp = _calcTemp.CalcRH(item.isImperial, item.Internal.DB.Cooling, item.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
        afaRHTemp = item.FreshAir.RH.Cooling

        ' All ten values go through TextTools.SetNumValue rather than a direct Value assignment.
        TextTools.SetNumValue(_intCoolDBNumeric, coolDBTemp)
        TextTools.SetNumValue(_intCoolWBNumeric, coolWBTemp)
        TextTools.SetNumValue(_intCoolRHNumeric, coolRHTemp)
        TextTools.SetNumValue(_intHeatDBNumeric, heatDBTemp)

        TextTools.SetNumValue(_outCoolDBNumeric, outDBTemp)
        TextTools.SetNumValue(_outHeatWBNumeric, outWBTemp)

        TextTools.SetNumValue(_afaCoolDBNumeric, afaCoolDBTemp)
        TextTools.SetNumValue(_afaCoolWBNumeric, afaCoolWBTemp)
        TextTools.SetNumValue(_afaRHNumeric, afaRHTemp)
        TextTools.SetNumValue(_afaHeatDBNumeric, afaHeatDBTemp)

    End Sub

    ''' <summary>
    ''' Does nothing when the room tab page is not shown. The division is stored in
    ''' _allFreshDivision before the grid is touched, so it is already in place when
    ''' GetInitRoomTemperature and SaveRooms2 run.
    ''' </summary>
    Private Sub resetRoomTemplates(checkedSystemTypeDivision As FixedSystemDivision)
        If Not _propertyTab.TabPages.Contains(_roomTabPage) Then
            Return
        End If
        _allFreshDivision = checkedSystemTypeDivision

        With _roomsGrid
            ' Rows.Fixed is the number of header rows in the C1FlexGrid, so the loop covers data
            ' rows only; with one fixed row and four rows in total, i runs from 1 to 3.
            Dim startRow As Integer = .Rows.Fixed
            Dim lastRow As Integer = .Rows.Count - 1


            For i As Integer = startRow To lastRow Step 1
                Dim loadedRoom As Room = CType(.GetUserData(i, RoomCols.ROT), Room)
                ' Rows whose Room cell is empty are left unchanged. Every other row gets the eight
                ' initial values for these columns, with False passed for each.
                If .Item(i, RoomCols.Room) IsNot Nothing Then
                    .Item(i, RoomCols.DB) = GetInitRoomTemperature(False, RoomCols.DB)
                    .Item(i, RoomCols.WB) = GetInitRoomTemperature(False, RoomCols.WB)
                    .Item(i, RoomCols.RH) = GetInitRoomTemperature(False, RoomCols.RH)
                    .Item(i, RoomCols.DBHeat) = GetInitRoomTemperature(False, RoomCols.DBHeat)

                    .Item(i, RoomCols.AFADB_C) = GetInitRoomTemperature(False, RoomCols.AFADB_C)
                    .Item(i, RoomCols.AFAWB) = GetInitRoomTemperature(False, RoomCols.AFAWB)
                    .Item(i, RoomCols.AFARH) = GetInitRoomTemperature(False, RoomCols.AFARH)
                    .Item(i, RoomCols.AFADB_H) = GetInitRoomTemperature(False, RoomCols.AFADB_H)
                End If

            Next

        End With

        ' Called after the loop so it reads the reset cells rather than the values they held
        ' before.
        SaveRooms2(False)

    End Sub

    ''' <summary>
    ''' Writes one temperature unit text to all nine temperature unit labels. This is the unit
    ''' UnitSetting converts from in SaveTemperature, so what the labels show matches how typed
    ''' values are read.
    ''' </summary>
    Private Sub SetUnitSettingDesignConditionsTab()
        Dim unitstr As String = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
        _internalDBLabel1.Text = unitstr

        _internalDBLabel2.Text = unitstr
        _internalWBLabel.Text = unitstr

        _outDoorsDBLabel1.Text = unitstr
        _outDoorsWBLabel2.Text = unitstr

        _afaUnitLabel1.Text = unitstr
        _afaUnitLabel2.Text = unitstr
        _afaUnitLabel3.Text = unitstr

        _ahuTevaUnitLabel.Text = unitstr
    End Sub

    ''' <summary>
    ''' Same for the two AHU capacity labels, whose controls SaveTemperature converts with
    ''' PhysicalUnitType.Capacity.
    ''' </summary>
    Private Sub SetUnitSettingDesignConditionsTabCapacity()
        Dim unitstr As String = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
        _ahuRequireCoolingUnitLabel.Text = unitstr
        _ahuRequireHeatingUnitLabel.Text = unitstr

    End Sub

End Class
