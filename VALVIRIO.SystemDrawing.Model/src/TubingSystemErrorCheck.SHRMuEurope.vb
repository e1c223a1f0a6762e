' Picks the limit for one system check item of a tubing system and flags the item as an error when
' its measured value breaks that limit, with one routine per product family. Each routine first
' reads earlier results from the shared _results collection, namely the largest and smallest
' indoor capacity before the first branch. It then looks at the outdoor unit master and the indoor
' units, and chooses a limit for the given key from the item's LimitItem fields. The choice
' depends on conditions such as outdoor unit position, hot water modules, flow selectors and
' capacity code. After the selection, a nonzero limit is compared with the value, and the item
' replaces its entry in _results by order key only if that entry still exists. A third routine
' hands its arguments unchanged to another family's routine.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

#Region "配管設計判定"

Partial Public Class TubingSystemErrorCheck

#Region "Local Value"

#End Region


#Region "判定"

    ''' <summary>
    ''' 判定処理
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    Private Sub SystemCheckByKey_SHRMu_EUR(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        'SHRMUの分岐後ライン数
        Dim branches_NS_L0 As Decimal = 0
        'SHRMUのL0
        Dim heights_OS_H0 As Decimal = 0

        Dim checkitem0 As New SystemCheckList.CheckItem
        ' The largest indoor capacity before the first branch goes into branches_NS_L0 and the
        ' smallest into heights_OS_H0. Later cases use them as thresholds, for example a
        ' comparison with 3, and as the argument of GetCapacityRatioMax. When a lookup fails, the
        ' variable keeps 0.
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最大値, checkitem0) Then
            branches_NS_L0 = checkitem0.Value
        End If
        ' A fresh item is used so that a failed second lookup cannot leave the first item's value
        ' behind to be read.
        checkitem0 = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最小値, checkitem0) Then
            heights_OS_H0 = checkitem0.Value
        End If

        '室外機タイプ
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        ' Without an outdoor unit master nothing below runs, so the target is neither evaluated
        ' nor written back to _results.
        If ouMaster IsNot Nothing Then
            '容量コード
            Dim capacity As Decimal = ouMaster.CapacityCode

            ''システム内に1台でもPMV接続があるかのフラグ
            Dim isExistPMV As Boolean = False
            ' Stops at the first indoor unit with PMVConnect set; the flag only gates the two PMV
            ' length cases.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                If iu.PMVConnect Then
                    isExistPMV = True
                    Exit For
                End If
            Next

            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    '台数は主制約の単位から取得する

                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数

                    ' The base maximum indoor count may be lowered below when a central controller
                    ' exists.
                    target.Limit = getMaxIndoorCount()

                    target.Unit = "Unit"

                    'CentralControlがあるかどうか（APP以外で）
                    Dim bName = CStr(_tubingSystem.Key)
                    Dim bIsIncludeUiApp As Boolean = False
                    Dim bIsIncludeCloud As Boolean = False
                    Dim centralControllers As List(Of CentralControllerImage) = Nothing
                    ' When a central controller is found for this system's key, the smaller of the
                    ' two limits wins; for example 64 and a Limit1 of 48 give 48.
                    If CentralControl.ExistsController(bName, bIsIncludeUiApp, bIsIncludeCloud, centralControllers) Then
                        target.Limit = Math.Min(target.Limit, target.LimitItem.Limit1)
                    End If

                Case SystemCheckKeys.室内外容量比
                    Dim ratioMin As Double = _tubingSystem.GetCapacityRatioMin()

                    ' A ratio below the minimum turns the check into a lower-bound test. For
                    ' example, a value of 0.4 with a minimum of 0.5 stores 0.5 with IsGreater set,
                    ' so the comparison below reports an error; otherwise the maximum ratio is the
                    ' upper limit.
                    If Convert.ToDouble(target.Value) < ratioMin Then
                        '最低値未満だった場合は、最低値を格納し不等号も反転して記録
                        target.Limit = CDec(ratioMin)
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(, heights_OS_H0)
                    End If

                Case SystemCheckKeys.液管総延長_実長
                    ' The additional charge amount only matters for set products. A set product
                    ' with a charge of 120 takes Limit2, while 150, or any non-set product, takes
                    ' Limit1.
                    Dim chargeAmount As Decimal = CDec(_tubingSystem.AdditionalChargeAmount(True))
                    If ouMaster.SetFlag AndAlso chargeAmount <= 140 Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                Case SystemCheckKeys.最遠配管長_実長

                    target.Limit = ouMaster.MaxRealLength

                Case SystemCheckKeys.最遠配管長_相当長

                    target.Limit = ouMaster.MaxEquivalentLength

                Case SystemCheckKeys.第一分岐後の最遠相当長Li

                    ' With the flow selector connection condition, a largest capacity of 3 or less
                    ' selects Limit2 and anything above selects Limit4. Without it, the same split
                    ' selects Limit1 or Limit3.
                    If _tubingSystem.SplCondi_forSHRMu_FsConnect() Then
                        If branches_NS_L0 <= 3 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit4
                        End If
                    ElseIf branches_NS_L0 <= 3 Then
                        'CAP_MAX_SHRMuが3以下の時
                        target.Limit = target.LimitItem.Limit1
                    ElseIf branches_NS_L0 > 3 Then
                        'CAP_MAX_SHRMuが3よりも大きい時
                        target.Limit = target.LimitItem.Limit3
                    End If

                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                ' Capacity codes at or above Condi1 always get Limit6. Below it, heights_OS_H0
                ' against Condi2 picks the Limit2 or Limit4 branch.
                Case SystemCheckKeys.メイン配管最大実長, SystemCheckKeys.メイン配管最大相当長
                    If capacity < target.LimitItem.Condi1 Then
                        If heights_OS_H0 <= target.LimitItem.Condi2 Then
                            ' For a non-set product with a main tube, the base limit is raised one
                            ' step when the tube already exceeds it. For example, under Limit2 a
                            ' tube longer than Limit2 gets Limit3; the actual length or the
                            ' equivalent length is measured, matching the key.
                            target.Limit = target.LimitItem.Limit2
                            'セット品でなく、メイン配管がある場合
                            If Not ouMaster.SetFlag AndAlso _tubingSystem.MainTube IsNot Nothing Then

                                Dim length As Decimal = _tubingSystem.MainTube.Length
                                If itemKey = SystemCheckKeys.メイン配管最大相当長 Then
                                    length = _tubingSystem.MainTube.EquivalentLength
                                End If
                                If length > target.LimitItem.Limit2 Then
                                    target.Limit = target.LimitItem.Limit3
                                End If
                            End If
                        Else
                            ' Same one-step raise as above, from Limit4 to Limit5, when the
                            ' measured main tube length exceeds Limit4.
                            target.Limit = target.LimitItem.Limit4
                            'セット品でなく、メイン配管がある場合
                            If Not ouMaster.SetFlag AndAlso _tubingSystem.MainTube IsNot Nothing Then

                                Dim length As Decimal = _tubingSystem.MainTube.Length
                                If itemKey = SystemCheckKeys.メイン配管最大相当長 Then
                                    length = _tubingSystem.MainTube.EquivalentLength
                                End If
                                If length > target.LimitItem.Limit4 Then
                                    target.Limit = target.LimitItem.Limit5
                                End If
                            End If
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit6
                    End If

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長

                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.マルチポートFS_Iu最大実長

                    '判定対象のシステム内になにかしらのマルチポートＦＳがひとつでもあれば判定する
                    If _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Master IsNot Nothing AndAlso fs.Master.IsMulti).Any() Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.分岐部間の最大相当長

                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最大値_Ouより上

                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最小値_Ouより下

                    '室外機の位置により条件が異なるため、値の検索キーを変更する
                    '室外機の高さ
                    Dim area As OuPositions = _tubingSystem.OutdoorunitPosition
                    ' With the outdoor unit above, a main pipe size-up takes priority (Limit1);
                    ' otherwise heights_OS_H0 of 3 or less gives Limit2 and more gives Limit3.
                    ' With the outdoor unit below, Limit4 always applies.
                    If area = OuPositions.Upper Then
                        If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf heights_OS_H0 <= 3 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    Else        'Ou位置が下である場合
                        target.Limit = target.LimitItem.Limit4
                    End If

                Case SystemCheckKeys.Iu間落差_H2

                    ' Scans all indoor elevations for the highest and lowest. The running minimum
                    ' starts at Decimal.MaxValue and the maximum at Decimal.MinValue, so the first
                    ' unit sets both.
                    Dim lowest As Decimal = Decimal.MaxValue
                    Dim highest As Decimal = Decimal.MinValue
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        lowest = Math.Min(lowest, iu.Elevation)
                        highest = Math.Max(highest, iu.Elevation)
                    Next
                    ' In this case heights_OS_H0 is replaced by the elevation spread. For example,
                    ' elevations 2 and 5.5 give 3.5, which is above 3, so a limit is chosen; a
                    ' spread of 3 or less leaves the limit unchanged.
                    heights_OS_H0 = Math.Abs(highest - lowest)
                    If heights_OS_H0 > 3 Then
                        Dim area As OuPositions = _tubingSystem.OutdoorunitPosition
                        If area = OuPositions.Upper Then   '位置が上
                            ' The cooling capacity ratio is compared in percent, so 1.04 becomes
                            ' 104, is at most 105 and picks Limit1; 1.06 picks Limit4.
                            If _tubingSystem.CapacityRatio(CoolHeatKeys.冷房) * 100.0# <= 105.0# Then
                                target.Limit = target.LimitItem.Limit1
                            Else
                                target.Limit = target.LimitItem.Limit4
                            End If
                        ElseIf _tubingSystem.OutdoorUnits.Count = 3 Then '三段重ねの場合
                            target.Limit = target.LimitItem.Limit3
                        ElseIf _tubingSystem.CapacityRatio(CoolHeatKeys.冷房) * 100.0# <= 105.0# Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit5
                        End If
                    End If
                    'HWMがあった場合は除外
                    If _tubingSystem.IsExistHWM() Then
                        ' When a hot water module exists, this item is dropped from _results, and
                        ' the write-back at the end skips it because its order key is gone. The
                        ' HWM-specific keys below cover that situation instead.
                        _results.Remove(target.LimitItem.Order)
                    End If

                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上
                    '室外機が上
                    If _tubingSystem.IsExistHWM() Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        ' Without a hot water module, the HWM variant of the check is removed so
                        ' it is not reported.
                        _results.Remove(target.LimitItem.Order)
                    End If
                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                    '室外機が下

                    If _tubingSystem.IsExistHWM() Then
                        ' The outdoor capacity code is compared with Condi1 to pick between Limit1
                        ' and Limit2.
                        If capacity < target.LimitItem.Condi1 Then          '32馬力未満   UNITコード32未満
                            target.Limit = target.LimitItem.Limit1
                        Else            '32馬力以上  （UNITコード32以上）
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        _results.Remove(target.LimitItem.Order)
                    End If


                Case SystemCheckKeys.室外機間落差_H4
                    ' Differences in height between outdoor units only exist with two or more
                    ' units, so a single-unit system drops this item.
                    If _tubingSystem.OutdoorUnits.Count > 1 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        _results.Remove(target.LimitItem.Order)
                    End If

                Case SystemCheckKeys.FS配下分岐の室内機間落差_H3
                    '判定対象のシステム内になにかしらのＦＳがひとつでもあれば判定する
                    If _tubingSystem.FlowSelectors.Any Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.マルチFS後の室内間落差H5
                    '判定対象のシステム内になにかしらのマルチポートＦＳがひとつでもあれば判定する
                    If _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Master IsNot Nothing AndAlso fs.Master.IsMulti).Any() Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.限界濃度

                    ' The limit comes from the document properties for the refrigerant type held
                    ' in _refrigerantType.
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))

                Case SystemCheckKeys.冷媒量合計

                    ' The smaller of the outdoor unit's refrigerant limit and 15.96 per indoor
                    ' unit is used. For example, 4 indoor units give 63.84, which wins over an
                    ' outdoor limit of 70; with an EN378 option, 59.86 then caps it.
                    Dim limit As Decimal = CDec(Math.Min(ouMaster.LimitRefregarant, 15.96 * _tubingSystem.IndoorUnits.Count))

                    'EN378
                    If _tubingSystem.LegislCompEN378 OrElse _tubingSystem.LegislCompEN378_Tox Then
                        limit = CDec(Math.Min(limit, 59.86))
                    End If

                    target.Limit = limit

                Case SystemCheckKeys.PMV_Iu最大実長
                    '判定対象のシステム内にPMV接続ＩＵがあれば判定する
                    If isExistPMV Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.PMV_Iu最小実長
                    '判定対象のシステム内にPMV接続ＩＵがあれば判定する
                    If isExistPMV Then
                        ' The minimum length is passed through GetValueWithRule, and IsGreater
                        ' makes it a lower bound, so values below it are errors.
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        target.IsGreater = True
                    End If
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                    If _tubingSystem.IsExistHWM Then
                        '室外機の位置により条件が異なるため、値の検索キーを変更する
                        '室外機の高さ
                        Dim area As OuPositions = _tubingSystem.OutdoorunitPosition
                        ' With the outdoor unit above, Limit1 applies; otherwise the capacity code
                        ' against Condi2 picks Limit2 or Limit3.
                        If area = OuPositions.Upper Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf capacity < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If
                Case SystemCheckKeys.HWM間落差_SHRMu
                    ' A height difference between hot water modules only exists with more than one
                    ' of them; otherwise the limit stays as it came.
                    If _tubingSystem.IndoorUnits.Where(Function(iu) iu.IsHotWaterModule).Count > 1 Then
                        '室外機の位置により条件が異なるため、値の検索キーを変更する
                        '室外機の高さ
                        Dim area As OuPositions = _tubingSystem.OutdoorunitPosition
                        If area = OuPositions.Upper Then     '位置が上
                            target.Limit = target.LimitItem.Limit1
                        ElseIf capacity < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If

                ' The 4, 8 and 12 port variants all take their own item's Limit1.
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート    '4ポート
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート    '8ポート
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート    '12ポート
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.FSユニット_室内機間最大実長
                    target.Limit = target.LimitItem.Limit1
                    ' Reads the stored result for this same key from _results. When its value is
                    ' 110 or more, the limit is raised to Limit2, and otherwise it stays at
                    ' Limit1.
                    Dim checkitem As New SystemCheckList.CheckItem
                    If _results.GetItemByItemKey(SystemCheckKeys.FSユニット_室内機間最大実長, checkitem) Then
                        If checkitem.Value >= 110 Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If

                Case Else

                    '処理なし

            End Select

            ' A limit of 0 means no check, and IsError is left as it was. IsLimitMinus negates the
            ' limit and flags values below it; for example, a limit of 40 and a value of -45 give
            ' an error. IsGreater treats the limit as a minimum, and otherwise it is a maximum.
            If target.Limit <> 0 Then
                '制限値と入力値の比較
                Dim limit As Decimal = target.Limit
                If target.IsLimitMinus Then
                    limit *= -1
                    target.IsError = target.Value < limit
                Else
                    If target.IsGreater Then
                        target.IsError = target.Value < limit
                    Else
                        target.IsError = target.Value > limit
                    End If
                End If
            End If

            ' Writes back only when the order key is still in _results, so items removed by a case
            ' above are not put back.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If

        End If

    End Sub


    ''' <summary>
    ''' 判定処理(EurSD)
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    Private Sub SystemCheckByKey_EurSD_CNC_601(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '' 配管設計判定 ''

        'SHRMUのL0
        Dim heights_OS_L0 As Decimal = 0
        ' Only the smallest capacity before the first branch is kept here. It feeds
        ' GetCapacityRatioMax and stays 0 when the lookup fails.
        Dim checkitem0 As New SystemCheckList.CheckItem

        'CAP_MAX_SHRMuを取得
        _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最大値, checkitem0)
        checkitem0 = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最小値, checkitem0) Then
            heights_OS_L0 = checkitem0.Value
        End If

        '室外機タイプ
        Dim ouMaster = _tubingSystem.OutdoorUnits.First.Master
        Dim setOuMaster = _tubingSystem.SetOutdoorUnit
        '容量コード
        Dim capacity As Decimal = ouMaster.CapacityCode
        Dim setCapacity = If(setOuMaster Is Nothing, Nothing, setOuMaster.CapacityCode)

        ''システム内に1台でもPMV接続があるかのフラグ
        Dim isExistPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                isExistPMV = True
                Exit For
            End If
        Next

        _tubingSystem.IsMixedDxInterFace()

        If GlobalModule.SelectableDxRegion Then
            '室内機と混ざっているDXのインターフェース（リモコンコネクター）の種類を取得する
            If _tubingSystem.IsMixedTCTCDxInterFace AndAlso Not _tubingSystem.isUtypeDxKit0to10 Then
                Dim ITF = _tubingSystem.ZoningTemperatureControl
            End If
        End If

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                '台数は主制約の単位から取得する

                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数

                target.Limit = getMaxIndoorCount()

                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比
                Dim ratioMin As Double = _tubingSystem.GetCapacityRatioMin()

                ' Same lower-bound switch as in the SHRMu routine: a value below the minimum ratio
                ' stores the minimum with IsGreater set, and otherwise the maximum is used.
                If Convert.ToDouble(target.Value) < ratioMin Then
                    '最低値未満だった場合は、最低値を格納し不等号も反転して記録
                    target.Limit = CDec(ratioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(, heights_OS_L0)
                End If

            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1


            Case SystemCheckKeys.最遠配管長_実長

                target.Limit = ouMaster.MaxRealLength
                If setOuMaster IsNot Nothing Then
                    target.Limit = setOuMaster.MaxRealLength
                End If


            Case SystemCheckKeys.最遠配管長_相当長

                target.Limit = ouMaster.MaxEquivalentLength
                If setOuMaster IsNot Nothing Then
                    target.Limit = setOuMaster.MaxEquivalentLength
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li

                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長


                target.Limit = target.LimitItem.Limit1


            Case SystemCheckKeys.メイン配管最大相当長

                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou_Iu間落差_H1
                '室外機の高さ
                Dim posiotion As OuPositions = _tubingSystem.OutdoorunitPosition
                ' The outdoor unit being above selects Limit1, and any other position selects
                ' Limit2.
                If posiotion = OuPositions.Upper Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.Iu間落差_H2

                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.PMV_Iu最大実長
                '判定対象のシステム内にPMV接続ＩＵがあれば判定する
                If isExistPMV Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                '判定対象のシステム内にPMV接続ＩＵがあれば判定する
                If isExistPMV Then
                    ' The minimum PMV length is passed through GetValueWithRule and checked as a
                    ' lower bound.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.限界濃度

                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))


            Case SystemCheckKeys.冷媒量合計

                ' The set outdoor unit's refrigerant limit replaces the first outdoor unit's limit
                ' when a set unit exists.
                Dim limit As Decimal = ouMaster.LimitRefregarant
                If setOuMaster IsNot Nothing Then
                    limit = setOuMaster.LimitRefregarant
                End If

                target.Limit = limit

            ' These keys choose no limit, so the comparison below uses whatever Limit the target
            ' already carries and is skipped when that is 0.
            Case SystemCheckKeys.Ou_馬力合計
            Case SystemCheckKeys.Ou_冷房合計_kW
            Case SystemCheckKeys.Ou_暖房合計_kW
            Case SystemCheckKeys.Iu_冷房定格合計_kW
            Case SystemCheckKeys.Iu_冷房補正合計_kW
            Case SystemCheckKeys.Iu_暖房定格合計_kW
            Case SystemCheckKeys.Iu_暖房補正合計_kW
            Case SystemCheckKeys.Iu_容量コード合計
            Case SystemCheckKeys.Ou_容量コード合計
            Case SystemCheckKeys.第一分岐後の最遠実長
            Case SystemCheckKeys.室外機間の最遠相当長LO
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
            Case SystemCheckKeys.マルチポートFS_Iu最大実長
            Case SystemCheckKeys.Ou_接続配管_最大相当長
            Case SystemCheckKeys.分岐部間の最大相当長
            Case SystemCheckKeys.Ou_落差最大値
            Case SystemCheckKeys.Ou_落差最小値
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.最遠配管_最短配管_差分
        End Select

        ' Same comparison rules as in the SHRMu routine: 0 skips the check, IsLimitMinus negates
        ' the limit and tests below it, and IsGreater tests below the limit, while otherwise
        ' values above it are errors.
        If target.Limit <> 0 Then
            '制限値と入力値の比較
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit *= -1
                target.IsError = target.Value < limit
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If
        End If

        ' The item replaces its _results entry only when its order key is present.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' Delegates to the SMMSu 801 routine with the same key; target is passed by reference, so that
    ''' routine's changes reach the caller.
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSu_1000(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        SystemCheckByKey_SMMSu_801(target, itemKey)

    End Sub

#End Region

End Class

#End Region
