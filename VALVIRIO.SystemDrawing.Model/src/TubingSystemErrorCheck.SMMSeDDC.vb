' Two per-key handlers set the limit and error state of one system check item, one for the 1,02MPa
' variant and one for the 1,05MPa variant, and a helper decides which limit applies to the
' lowest-indoor-unit height check. Each handler first reads the Iu間落差_H2 result from _results and
' notes whether any indoor unit has PMVConnect set. It then picks a limit by itemKey, compares
' target.Value with that limit to set IsError, and stores target back into _results under its
' LimitItem.Order. The H1 and H2 items must already be in _results before these handlers run, or
' the helper rejects the combined condition and h2Value stays 0.
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.Strings
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.TubingSystemExtensions

Partial Public Class TubingSystemErrorCheck

#Region "PCP și SMMSe DDC 1,02MPa"

    ''' <summary>
    ''' Identifică livrarea condiției combinate pentru a verifica diferența minimă de înălțime (IU).
    ''' </summary>
    ''' <param name="is7">7HP</param>
    Private Function SMMSe_LowestIUCheckCondi(h2Value As Decimal, db52 As Boolean, Optional is7 As Boolean = False) As Boolean

        ' An h2Value of 3 or more rejects the condition before any design temperature is read.
        If h2Value >= 3 Then
            Return False
        End If

        Dim lmtOT = 46D

        If db52 Then
            lmtOT = 52D
        End If

        'Verificați 10°C ≦ OT(D) max DB ≦46°C sau ≦52°C
        Dim outDB = Convert.ToDouble(_tubingSystem.OuterDesignCondition.DB.Cooling)
        ' The cooling dry-bulb value must lie in 10..lmtOT inclusive; with db52 False, 47 fails
        ' and 46 passes.
        If outDB < 10D OrElse outDB > lmtOT Then
            Return False
        End If

        'Verificați - 5°C ≦ OT(D) max WB ≦15.5°C
        Select Case _tubingSystem.UnitType
            ' Cooling-only unit types skip the heating wet-bulb range check, since they have no
            ' heating condition to test.
            Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                'Nu
            Case Else
                Dim outWB = Convert.ToDouble(_tubingSystem.OuterDesignCondition.WB.Heating)
                If outWB < -5D OrElse outWB > 15.5D Then
                    Return False
                End If
        End Select

        Dim result As SystemCheckList.CheckItem

        ' Verifică L3max ≦50m
        result = New SystemCheckList.CheckItem
        ' A missing H1 item counts as failure, the same as a value of 50 or more; the empty Then
        ' branch simply lets the check continue.
        If _results.GetItemByItemKey(SystemCheckKeys.Ou_Iu間落差_H1, result) Then
            If result.Value < 50 Then

            Else
                Return False
            End If
        Else
            Return False
        End If

        ' Verifică L4max ≦100m
        result = New SystemCheckList.CheckItem
        ' The same pattern applies to H2: the item must exist and its value must be below 100.
        If _results.GetItemByItemKey(SystemCheckKeys.Iu間落差_H2, result) Then
            If result.Value < 100 Then

            Else
                Return False
            End If
        Else
            Return False
        End If

        '3. Verifică 90%≦(COP(D)/(COP(N)))×100≦105%  
        Dim coolHeatRate = _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100

        ' The cooling capacity ratio is scaled by 100 so it can be compared with 90..105; a ratio
        ' of 0.95 gives 95 and passes, while 1.10 gives 110 and fails.
        If coolHeatRate < 90 OrElse coolHeatRate > 105 Then
            Return False
        End If

        '4.Verificați capacitatea totală a unității PCP(D) < 20HP   ；  capacitatea totală a unității interioare PCF(D)≦20HP
        If _tubingSystem.SetOutdoorUnit Is Nothing Then
            '5. Verificați capacitatea totală a unității exterioare PCP(D) ≦ 24HP  
            If is7 Then

                If _tubingSystem.OutdoorUnits.Typical.Master.CapacityCode > 24 Then
                    Return False
                Else
                End If

            Else
                '5. Verifică capacitatea totală a unității exterioare PCP(D) ≦ 20HP
                If _tubingSystem.OutdoorUnits.Typical.Master.CapacityCode > 20 Then
                    Return False
                Else
                End If
            End If

        Else
            ' A system with a set outdoor unit never meets the combined condition; only the
            ' typical master's capacity code is checked.
            Return False
        End If


        ' Every indoor unit's cooling master must have capacity code 4 or more; with no indoor
        ' units the loop is skipped and the result is True.
        For Each iu In _tubingSystem.IndoorUnits()
            '6. Verificați capacitatea fiecărei unități interioare PCF(D) ≧ 4HP
            If iu.Master(GlobalModule.CoolHeatKeys.冷房).CapacityCode < 4D Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Setați valoarea țintă pentru verificarea sistemului PCP(DDC) și SMMSe(DDC) 1,02MPa
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSe_DDC_102(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' h2Value stays 0 when no H2 item exists, and that 0 then feeds both GetCapacityRatioMax
        ' and SMMSe_LowestIUCheckCondi.
        Dim h2Value As Decimal = 0
        Dim result As New SystemCheckList.CheckItem
        _results.GetItemByItemKey(SystemCheckKeys.Ou_Iu間落差_H1, result)
        result = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.Iu間落差_H2, result) Then
            h2Value = result.Value
        End If

        Dim capLimit = _tubingSystem.OutdoorUnits().First.Master.CapacityCode

        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            capLimit = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        Dim hasPMV = False

        ' The scan stops at the first indoor unit with PMVConnect set; with no indoor units hasPMV
        ' stays False and the PMV limits below are not applied.
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                hasPMV = True
                Exit For
            End If
        Next

        ' Visual Basic Case blocks do not fall through, so a key whose Case is empty keeps
        ' whatever Limit target arrived with.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                '確認、計算値のみ
            Case SystemCheckKeys.室内外容量比
                ' Only one bound is set, depending on which side of the minimum the value lies. A
                ' value below the minimum gets the minimum as a lower bound (IsGreater); any other
                ' value gets the maximum, which depends on h2Value, as an upper bound.
                Dim minLimit As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)

                ' Example: Value 40 with minLimit 50 gives Limit 50 and IsGreater True, so the
                ' comparison below flags an error because 40 < 50.
                If Convert.ToDouble(target.Value) < minLimit Then
                    target.Limit = minLimit
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2Value, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.最遠配管長_実長
                ' The first outdoor unit's master gives the default, and a set outdoor unit
                ' overrides it; when neither exists, Limit is left unchanged.
                If _tubingSystem.OutdoorUnits().Any Then
                    target.Limit = _tubingSystem.OutdoorUnits().First.Master.MaxRealLength
                End If
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If _tubingSystem.OutdoorUnits().Any Then
                    target.Limit = _tubingSystem.OutdoorUnits().First.Master.MaxEquivalentLength
                End If
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                End If
            ' This key has an empty Case, so it does not share the next key's assignment.
            Case SystemCheckKeys.第一分岐後の最遠実長
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                target.Limit = target.LimitItem.Limit1
                '222_10_№53_230711_ALL_1MPa_Lirm設定値の制限追加　添付資料3
                If SelectableDxRegion() Then
                    If _tubingSystem.IsMixedTCTCDxInterFace Then
                        Select Case _tubingSystem.ZoningTemperatureControl
                            Case ZoningTempControls.CheckSameCapa, ZoningTempControls.Individual, ZoningTempControls.SeparateType_DC_1MPa
                                target.Limit = 0
                        End Select
                    End If
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                ' The same rule as above applies: Limit1 by default, cleared to 0 for the listed
                ' zoning modes in a mixed DX setup.
                target.Limit = target.LimitItem.Limit1
                '221_09_№43_230523_ALL_1MPa_Lorm設定値の制限追加　添付資料4
                If SelectableDxRegion() Then
                    If _tubingSystem.IsMixedTCTCDxInterFace Then
                        Select Case _tubingSystem.ZoningTemperatureControl
                            Case ZoningTempControls.CheckSameCapa, ZoningTempControls.Individual, ZoningTempControls.SeparateType_DC_1MPa
                                target.Limit = 0
                        End Select
                    End If
                End If
            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' The same zeroing rule applies here, so this length is not checked for those
                ' zoning modes.
                target.Limit = target.LimitItem.Limit1

                '221_09_№43_230523_ALL_1MPa_Liim設定値の制限追加　添付資料4
                If SelectableDxRegion() Then
                    If _tubingSystem.IsMixedTCTCDxInterFace Then
                        Select Case _tubingSystem.ZoningTemperatureControl
                            Case ZoningTempControls.CheckSameCapa, ZoningTempControls.Individual, ZoningTempControls.SeparateType_DC_1MPa
                                target.Limit = 0
                        End Select
                    End If
                End If
            Case SystemCheckKeys.Ou_分岐配管_最大実長_LG, SystemCheckKeys.Ou_分岐配管_最大実長_LH, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN1, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN2, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN3
                '分岐管同士間の最大実長（室外機同士、室内ユニット同士を含める）	
                '囲い 80m		
                '油戻し10m		

            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                ' The same zeroing rule applies here as well.
                target.Limit = target.LimitItem.Limit1

                '221_09_№43_230523_ALL_1MPa_Lrm設定値の制限追加　添付資料4
                If SelectableDxRegion() Then
                    If _tubingSystem.IsMixedTCTCDxInterFace Then
                        Select Case _tubingSystem.ZoningTemperatureControl
                            Case ZoningTempControls.CheckSameCapa, ZoningTempControls.Individual, ZoningTempControls.SeparateType_DC_1MPa
                                target.Limit = 0
                        End Select
                    End If
                End If
            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下

                ' db52 is passed as False, so the outdoor dry-bulb ceiling used by the combined
                ' condition is 46. Limit1 applies when the condition holds and Limit2 otherwise.
                If SMMSe_LowestIUCheckCondi(h2Value, False) Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1, SystemCheckKeys.Iu間落差_H2
            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the document properties for the current
                ' _refrigerantType, converted to Decimal for the comparison.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' The first outdoor unit's master refrigerant limit is replaced by the set outdoor
                ' unit's limit when one exists.
                target.Limit = _tubingSystem.OutdoorUnits().First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                ' The PMV length limits are applied only if at least one indoor unit has
                ' PMVConnect set.
                If hasPMV Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If hasPMV Then
                    ' The minimum length passes through GetValueWithRule and becomes a lower bound
                    ' through IsGreater.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, _
                SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e, _
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, _
                SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e, _
                SystemCheckKeys.Iu_PMV間最大落差, _
                SystemCheckKeys.FSユニットグループ最大相当長, _
                SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合


            Case SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L1,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L2,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L3,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Min_L1,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Min_L2

            Case Else

        End Select

        ' A Limit of 0 means no check, and IsError is then left as it was. With IsLimitMinus the
        ' limit is negated and acts as a lower bound: Limit 40 gives -40, so a Value of -45 is an
        ' error. IsGreater also makes Limit a lower bound; otherwise Limit is an upper bound, and
        ' Value 60 against Limit 50 is an error.
        If target.Limit <> 0 Then
            Dim chkVal As Decimal = target.Limit
            If target.IsLimitMinus Then
                chkVal = chkVal * -1
                target.IsError = target.Value < chkVal
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < chkVal
                Else
                    target.IsError = target.Value > chkVal
                End If
            End If
        End If

        ' The result is written back only when _results already holds an entry for this Order;
        ' target is ByRef, so the caller sees the changes either way.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub
#End Region

#Region "PCP și SMMSe DDC 1,05MPa"

    ''' <summary>
    ''' Setați valoarea țintă pentru verificarea sistemului de PCP (DDC) și SMMSe (DDC) 1,05MPa
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSe_DDC_105(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' The setup is the same as in the 1,02MPa handler: h2Value defaults to 0 and hasPMV is
        ' found by a scan that stops at the first match.
        Dim h2Value As Decimal = 0
        Dim result As New SystemCheckList.CheckItem
        _results.GetItemByItemKey(SystemCheckKeys.Ou_Iu間落差_H1, result)
        result = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.Iu間落差_H2, result) Then
            h2Value = result.Value
        End If

        Dim capLimit = _tubingSystem.OutdoorUnits().First.Master.CapacityCode

        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            capLimit = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        Dim hasPMV = False

        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                hasPMV = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                '確認、計算値のみ
            Case SystemCheckKeys.室内外容量比
                Dim minLimit As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)

                ' The bound is chosen as in the 1,02MPa handler: the minimum as a lower bound
                ' below it, otherwise the h2Value-dependent maximum as an upper bound.
                If Convert.ToDouble(target.Value) < minLimit Then
                    target.Limit = minLimit
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2Value, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.最遠配管長_実長
                ' A set outdoor unit overrides the first outdoor unit's master length.
                If _tubingSystem.OutdoorUnits().Any Then
                    target.Limit = _tubingSystem.OutdoorUnits().First.Master.MaxRealLength
                End If
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If _tubingSystem.OutdoorUnits().Any Then
                    target.Limit = _tubingSystem.OutdoorUnits().First.Master.MaxEquivalentLength
                End If
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                End If
            ' This Case is empty, so this key keeps its incoming Limit.
            Case SystemCheckKeys.第一分岐後の最遠実長
            ' Unlike the 1,02MPa handler, these length limits are not cleared for mixed DX zoning
            ' modes; Limit1 always applies.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_分岐配管_最大実長_LG, SystemCheckKeys.Ou_分岐配管_最大実長_LH, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN1, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN2, SystemCheckKeys.Ou_分岐配管_最大実長_LGHGN3
                '分岐管同士間の最大実長（室外機同士、室内ユニット同士を含める）	
                '囲い 80m		
                '油戻し10m		

            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下

                ' The dry-bulb ceiling becomes 52 only when the build region is MiddleEast; in
                ' every other region it stays 46.
                If SMMSe_LowestIUCheckCondi(h2Value, GetBuildRegionKey() = FirstRegionKeys.MiddleEast) Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1, SystemCheckKeys.Iu間落差_H2
            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The limit density is read from the document properties for _refrigerantType, as
                ' in the 1,02MPa handler.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' A set outdoor unit's refrigerant limit takes precedence over the first outdoor
                ' unit's master value.
                target.Limit = _tubingSystem.OutdoorUnits().First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                If hasPMV Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If hasPMV Then
                    ' When any indoor unit uses PMV, the minimum PMV length is a lower bound
                    ' derived through GetValueWithRule.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, _
                SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e, _
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, _
                SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e, _
                SystemCheckKeys.Iu_PMV間最大落差, _
                SystemCheckKeys.FSユニットグループ最大相当長, _
                SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合


            Case SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L1,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L2,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Max_L3,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Min_L1,
                SystemCheckKeys.MultiNoOutdoor_RefrigLevel_Min_L2

            Case Else

        End Select

        ' The evaluation matches the 1,02MPa handler: a zero Limit skips the check, and
        ' IsLimitMinus or IsGreater turn the limit into a lower bound.
        If target.Limit <> 0 Then
            Dim chkVal As Decimal = target.Limit
            If target.IsLimitMinus Then
                chkVal = chkVal * -1
                target.IsError = target.Value < chkVal
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < chkVal
                Else
                    target.IsError = target.Value > chkVal
                End If
            End If
        End If

        ' Only an existing Order entry in _results is overwritten; no new entry is added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

#End Region

End Class
