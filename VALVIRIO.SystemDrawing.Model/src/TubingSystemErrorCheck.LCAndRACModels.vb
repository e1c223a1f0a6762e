' Picks the limit for one check item on the LC and RAC outdoor-unit families, using the item key,
' the build region, the connected LC set types and the outdoor unit's data, and then passes the
' item to SetLcErrorJudgment. Most methods first fetch the fixed outdoor unit with
' GetLC_FixedOutdoorUnit, and many also fetch its LC detail data through
' _tubingSystem.GetLCDetailData. The shared step comes next: SystemCheckByKey_LC_Common for LC and
' SystemCheckByKey_RAC_Common for RAC. Each method then overrides target.Limit for a few keys, so
' these overrides replace the shared value, and keys left alone keep it. Limits come from
' target.LimitItem's Limit1 to Limit5, chosen by the Condi thresholds, or from fields of the
' outdoor unit. A failed lookup exits before both the shared step and the judgment.
Partial Public Class TubingSystemErrorCheck

#Region " fields and properties "


#End Region

    ''' <summary>
    ''' SuperDigitalInverter用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_SuperDigitalInverter(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' The equivalent-length key gets no override here. Because the common step has already
            ' run, any assignment below replaces its value, and a key not assigned here reaches
            ' SetLcErrorJudgment unchanged.
            Case SystemCheckKeys.最遠配管長_相当長
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上

                'Caseのいわゆる国の判定順位として、上位4区分及びヨーロッパ、アフリカを対象とする
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.India
                        ' Europe, Global and India take Limit1 from the item's limit row. The
                        ' Africa branch below assigns the same Limit1, so the two branches differ
                        ' only in how the regions are grouped.
                        target.Limit = target.LimitItem.Limit1
                    Case FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        target.Limit = target.LimitItem.Limit1
                    ' Every other region, such as China or Japanese, gets 0 for both H1 keys.
                    Case Else
                        target.Limit = 0
                End Select

            ' All other keys keep the limit that SystemCheckByKey_LC_Common set.
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' DigitalInverterBig用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_DigitalInverterBIG(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' The outdoor unit is needed to test which LC set types are connected. Without it the
        ' method returns before the common step and before SetLcErrorJudgment, so target is left
        ' as the caller passed it.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim additionalData As Single = target.LimitItem.SystemCheckTableKey

        ' Each flag asks IsConnect_LCSetType whether one set type is connected to this outdoor
        ' unit. More than one flag can be true at once, which is why the Select Case True blocks
        ' below depend on the order of their cases.
        Dim isSingle As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitSingle)
        Dim isTwin As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitTwin)
        Dim isTriple As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitTriple)
        Dim isDoubleTwin As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitDoubleTwin)

        'トリプルもしくはダブルツインが接続されているか？
        Dim isH1Between As Boolean = (isTriple OrElse isDoubleTwin)
        'シングルもしくはツインが接続されているか？
        Dim isH1Normal As Boolean = (isSingle OrElse isTwin)

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        Dim countryKey As Integer

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' The region is read into countryKey once for the equivalent-length key. Each branch
            ' below either assigns the limit or leaves the common step's value.
            Case SystemCheckKeys.最遠配管長_相当長

                'ChecklimitのEU、MEA、IND、AFRにてOU-IU間高低差はOU_IU間落差_H2を参照するようにしている（当時のEXCELマニュアルもそれと同じ）
                'しかし方針が決まらない限り修正できないので、現状の合わせている
                countryKey = GetBuildRegionKey()

                Select Case countryKey
                    Case FirstRegionKeys.Europe
                        ' In Europe the override applies only when this brand test passes;
                        ' otherwise target.Limit keeps the common step's value.
                        If IsSolvimexBrand() Then
                            ' Select Case True takes the first true case. With a triple or double
                            ' twin connected the limit is Limit1, even if a single or twin is also
                            ' connected; with only single or twin, or with nothing, it is 0.
                            Select Case True
                                Case isH1Between
                                    target.Limit = target.LimitItem.Limit1
                                Case isH1Normal
                                    target.Limit = 0
                                Case Else
                                    target.Limit = 0
                            End Select
                        End If

                    Case FirstRegionKeys.Global
                        ' Here single or twin is tested first, so a system with both a twin and a
                        ' triple set gets Limit1, the reverse of the European and African order.
                        Select Case True
                            Case isH1Normal
                                target.Limit = target.LimitItem.Limit1
                            Case isH1Between
                                ' With only a triple or double twin connected, the unit key minus
                                ' 10000000 picks the row. A key of 10000136 gives 136 and so
                                ' Limit2, while 10000150 gives 150 and falls to Limit3.
                                Select Case ou.Key - 10000000
                                    Case 136, 137, 140, 141, 142, 143
                                        target.Limit = target.LimitItem.Limit2
                                    Case Else
                                        target.Limit = target.LimitItem.Limit3
                                End Select
                            Case Else
                                target.Limit = 0
                        End Select

                    Case FirstRegionKeys.India
                        Select Case True
                            Case isH1Normal
                                target.Limit = target.LimitItem.Limit1
                            Case isH1Between
                                target.Limit = target.LimitItem.Limit2
                            ' In India, when neither flag is set, the limit is not assigned and
                            ' the common step's value stays.
                            Case Else
                                '処理なし
                        End Select
                    ' Africa and Africa_French use the same Between-first order as the European
                    ' branch, without the brand test.
                    Case FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        Select Case True
                            Case isH1Between
                                target.Limit = target.LimitItem.Limit1
                            Case isH1Normal
                                target.Limit = 0
                            Case Else
                                target.Limit = 0
                        End Select

                    ' Regions not listed leave the equivalent-length limit as the common step set
                    ' it.
                    Case Else
                        '処理なし
                End Select

            ' Both H1 keys give Limit1 in the five listed regions and 0 elsewhere, the same split
            ' as the SuperDigitalInverter method.
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                'Caseのいわゆる国の判定順位として、上位4区分及びヨーロッパ、アフリカを対象とする
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.India
                        target.Limit = target.LimitItem.Limit1
                    Case FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        target.Limit = target.LimitItem.Limit1
                    Case Else
                        target.Limit = 0
                End Select

            Case Else
                '処理なし

        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' DigitalInverter_R32用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_DigitalInverter_R32(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Both the unit and its detail data are fetched before the common step. If either lookup
        ' fails, the method exits without running SystemCheckByKey_LC_Common or
        ' SetLcErrorJudgment.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        ' GetLCDetailData fills getData through its first argument and returns whether it
        ' succeeded. Every call in this class passes ou.Key and -1.
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' For this family the equivalent-length limit is forced to 0 in every region, which
            ' overwrites whatever the common step set.
            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = 0

            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                'OU-IU間高低差
                Select Case GetBuildRegionKey()
                    ' Only Europe, Global and Africa are listed. Africa_French is not, so it falls
                    ' to Case Else and gets 0.
                    Case FirstRegionKeys.Europe,
                        FirstRegionKeys.Global,
                        FirstRegionKeys.Africa

                        ' The comparison is strict. With Condi1 = 5000, a CoolRated of 4999 gives
                        ' Limit1, and a CoolRated of exactly 5000 gives Limit2.
                        If (getData.CoolRated < target.LimitItem.Condi1) Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If

                    Case Else
                        target.Limit = 0
                End Select

            Case Else
                '処理なし
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' SuperDigitalInverter_R32用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_SuperDigitalInverter_R32(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' The real-length limit is overridden only when the outdoor unit has no MaxRealLength
            ' of its own. When the unit has a nonzero value, the common step's limit stands.
            Case SystemCheckKeys.最遠配管長_実長
                Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
                ' Exit Select leaves only this Select block, so with no outdoor unit the method
                ' still goes on to SetLcErrorJudgment.
                If (ou Is Nothing) Then Exit Select

                If (ou.MaxRealLength = Decimal.Zero) Then
                    ' Pairs 2 to 5 of the limit row are scanned in order; pair 1 is not read. Each
                    ' CondiN holds an LCType code and LimitN holds its limit. If Condi2 is Non it
                    ' is skipped. If Condi3 equals _tubingSystem.LcType and Limit3 = 30, the limit
                    ' becomes 30 and pairs 4 and 5 are never read. If no pair matches, the limit
                    ' is unchanged.
                    For n As Integer = 2 To 5
                        Dim condition As Decimal = Decimal.Zero
                        Dim limit As Decimal = Decimal.Zero
                        Select Case n
                            Case 2
                                condition = target.LimitItem.Condi2
                                limit = target.LimitItem.Limit2
                            Case 3
                                condition = target.LimitItem.Condi3
                                limit = target.LimitItem.Limit3
                            Case 4
                                condition = target.LimitItem.Condi4
                                limit = target.LimitItem.Limit4
                            Case 5
                                condition = target.LimitItem.Condi5
                                limit = target.LimitItem.Limit5
                        End Select

                        ' CInt rounds a fractional Decimal to the nearest integer before the value
                        ' is used as an LCType.
                        Dim lcType As GlobalModule.LCType = CInt(condition)
                        If lcType = GlobalModule.LCType.Non Then Continue For
                        ' A pair whose limit is zero is skipped even when its type matches, so a
                        ' later pair with the same type can still supply the limit.
                        If limit = Decimal.Zero Then Continue For
                        If lcType = _tubingSystem.LcType Then
                            target.Limit = limit
                            Exit For
                        End If
                    Next
                End If

            ' There is no override for the equivalent-length key in this family.
            Case SystemCheckKeys.最遠配管長_相当長
                '処理なし
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                Select Case GetBuildRegionKey()
                    ' Africa_French is not listed here either, so it gets 0 for both H1 keys.
                    Case FirstRegionKeys.Europe,
                        FirstRegionKeys.Global,
                        FirstRegionKeys.Africa

                        target.Limit = target.LimitItem.Limit1

                    Case Else
                        target.Limit = 0
                End Select
            Case Else
                '処理なし
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' SPI用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_SPI_1006(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' This method needs both the outdoor unit and its detail data. A failed lookup skips the
        ' common step and the judgment.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim isSingle As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitSingle)
        Dim isTwin As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitTwin)
        Dim isTriple As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitTriple)
        Dim isDoubleTwin As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitDoubleTwin)

        'トリプルもしくはダブルツインが接続されているか？
        Dim isH1Between As Boolean = (isTriple OrElse isDoubleTwin)
        'シングルもしくはツインが接続されているか？
        Dim isH1Normal As Boolean = (isSingle OrElse isTwin)

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_実長
                'Case 1-3-1
                '欧州・アフリカ仏
                Select Case GetBuildRegionKey()
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        Select Case True
                            ' The unit's own MaxRealLength is tested first, so a nonzero value
                            ' wins over the connection-based rows. When it is zero, single or twin
                            ' gives Limit1 and triple or double twin gives Limit2. A system with
                            ' both kinds gets Limit1 because isH1Normal is tested first.
                            Case (ou.MaxRealLength <> Decimal.Zero)
                                target.Limit = ou.MaxRealLength
                            Case isH1Normal
                                target.Limit = target.LimitItem.Limit1
                            Case isH1Between
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = 0
                        End Select
                    ' In other regions the real-length limit stays as the common step set it.
                    Case Else
                        '処理なし
                End Select

            Case SystemCheckKeys.最遠配管長_相当長
                'Case 1-3-2
                '欧州・アフリカ仏
                Select Case GetBuildRegionKey()
                    ' The listed regions keep the common step's equivalent-length limit, and every
                    ' other region gets 0.
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '処理なし
                    Case Else
                        target.Limit = 0
                End Select

            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                'Case 1-3-3
                '欧州・アフリカ仏
                Select Case GetBuildRegionKey()
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        target.Limit = target.LimitItem.Limit1
                    Case FirstRegionKeys.Global, FirstRegionKeys.India
                        '冷房定格値(KCAL)
                        Dim coolRated As Decimal = getData.CoolRated
                        ' The cooling rating falls into three bands: below Condi1 gives Limit1,
                        ' below Condi2 gives Limit2, and anything else gives Limit3. With Condi1 =
                        ' 4000 and Condi2 = 8000, a rating of 6000 gives Limit2. The middle band
                        ' can only be reached when Condi1 is below Condi2.
                        Select Case True
                            Case (coolRated < target.LimitItem.Condi1)
                                target.Limit = target.LimitItem.Limit1
                            Case (coolRated < target.LimitItem.Condi2)
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = target.LimitItem.Limit3
                        End Select

                    ' China and Japanese are listed on their own but get the same 0 as any other
                    ' region.
                    Case FirstRegionKeys.China, FirstRegionKeys.Japanese
                        target.Limit = 0
                    Case Else
                        target.Limit = 0
                End Select


            Case Else
                '処理なし
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' FixedSpeed用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_FixedSpeed_1007(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' As in the SPI method, a missing unit or missing detail data ends the method before the
        ' common step.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' There is no override for the equivalent-length key in this family.
            Case SystemCheckKeys.最遠配管長_相当長
                'Case 1-4-1
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                Dim countryKey As Integer
                'Case 1-4-2
                countryKey = GetBuildRegionKey()
                '冷房定格値(KCAL)
                Dim coolRated As Decimal
                ' Global and India use three bands on the cooling rating, MiddleEast uses two, and
                ' every other region gets 0.
                Select Case countryKey
                    Case FirstRegionKeys.Global
                        coolRated = getData.CoolRated
                        Select Case True
                            Case (coolRated < target.LimitItem.Condi1)
                                target.Limit = target.LimitItem.Limit1
                            Case (coolRated < target.LimitItem.Condi2)
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = target.LimitItem.Limit3
                        End Select

                    ' This region has only two bands: below Condi1 gives Limit1 and anything else
                    ' gives Limit2. Condi2 and Limit3 are not read.
                    Case FirstRegionKeys.MiddleEast
                        coolRated = getData.CoolRated
                        Select Case True
                            Case (coolRated < target.LimitItem.Condi1)
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = target.LimitItem.Limit2
                        End Select

                    ' India uses the same three bands as Global.
                    Case FirstRegionKeys.India
                        coolRated = getData.CoolRated
                        Select Case True
                            Case (coolRated < target.LimitItem.Condi1)
                                target.Limit = target.LimitItem.Limit1
                            Case (coolRated < target.LimitItem.Condi2)
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = target.LimitItem.Limit3
                        End Select

                    Case Else
                        target.Limit = 0
                End Select

            Case Else
                '処理なし
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' SPI_R32_CoolingOnly用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_LC_SPI_R32_CoolingOnly_1008(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Like the other LC methods with detail data, this one exits before the common step when
        ' either lookup fails.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        '個別チェック処理
        SystemCheckByKey_LC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_相当長
                '処理なし
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                'Case 1-5-2
                '中近東・他
                Select Case GetBuildRegionKey()
                    ' There is no Case Else, so regions other than MiddleEast and Global keep the
                    ' H1 limit from the common step instead of getting 0.
                    Case FirstRegionKeys.MiddleEast
                        target.Limit = target.LimitItem.Limit1
                    Case FirstRegionKeys.Global
                        target.Limit = target.LimitItem.Limit1
                End Select
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                ' The minimum length limit is the outdoor unit's MinRealLength only while the
                ' document's IsPipingRuleChecked is set; otherwise the limit is 0.
                If _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked Then
                    '配管長制限値からチェック
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
            Case Else
                '処理なし
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    '2016/06/03 クールクリエイター対応_最小制限_SC (S)
    ''' <summary>
    ''' RAC_共通個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Function SystemCheckByKey_RAC_Common(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys) As Boolean

        ' The result starts False and becomes True only in the cases below that assign it. Callers
        ' in this class ignore the result and rely only on the changes made to target.
        SystemCheckByKey_RAC_Common = False

        ' Without an outdoor unit the function returns False and leaves target untouched.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Function

        Dim additionalData As Single = target.LimitItem.SystemCheckTableKey

        Select Case itemKey
            ' Ou_台数, Ou_Iu間落差_H1 and 追加冷媒量 return True without changing the limit.
            Case SystemCheckKeys.Ou_台数
                SystemCheckByKey_RAC_Common = True

            ' This key sets the limit and its unit text but does not set the result to True. For
            ' this key the function returns False even though target was changed.
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"

            ' The real-length limit is taken straight from the unit's MaxRealLength, with no
            ' fallback when that value is zero.
            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = ou.MaxRealLength
                SystemCheckByKey_RAC_Common = True

            ' This follows the same rule as the LC minimum-length check: MinRealLength when piping
            ' rules are checked, otherwise 0.
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked Then
                    '配管長制限値からチェック
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
                SystemCheckByKey_RAC_Common = True

            ' This case matches Ou_Iu間落差_H1, while the RAC methods below override the separate _下
            ' and _上 keys.
            Case SystemCheckKeys.Ou_Iu間落差_H1
                SystemCheckByKey_RAC_Common = True

            ' The limit density comes from the document properties for the current
            ' _refrigerantType and is converted to Decimal.
            Case SystemCheckKeys.限界濃度
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))
                SystemCheckByKey_RAC_Common = True

            Case SystemCheckKeys.追加冷媒量
                SystemCheckByKey_RAC_Common = True

            ' The total refrigerant limit is the outdoor unit's LimitRefregarant.
            Case SystemCheckKeys.冷媒量合計
                target.Limit = ou.LimitRefregarant
                SystemCheckByKey_RAC_Common = True

            ' Any other key returns False and leaves target unchanged.
            Case Else
                Exit Function
        End Select

    End Function
    '2016/06/03 クールクリエイター対応_最小制限_EC

    ''' <summary>
    ''' RACDaiseikai9用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_RAC_Daiseikai9_R32_10001(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Like the other RAC methods, this one needs the outdoor unit and its detail data, then
        ' runs SystemCheckByKey_RAC_Common before its own overrides.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim tableKey As Integer = ou.Key - 10000000

        '個別チェック処理
        SystemCheckByKey_RAC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            ' There is no override for the equivalent-length key, and the RAC common step does not
            ' assign it either. Its limit therefore reaches SetLcErrorJudgment as the caller set
            ' it.
            Case SystemCheckKeys.最遠配管長_相当長
                'Case 2-7-3
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                ' Only Europe, Africa and Africa_French take the unit's ElevationLimit. Global and
                ' every other region get 0.
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '基準から値を取得し設定
                        target.Limit = ou.ElevationLimit
                    Case Else
                        target.Limit = 0
                End Select
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub


    ''' <summary>
    ''' RACDaiseikai_R410A用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_RAC_Daiseikai_R410A_10002(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' A missing unit or missing detail data ends the method before the common step and the
        ' judgment.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim tableKey As Integer = getData.Key - 10000000

        '個別チェック処理
        SystemCheckByKey_RAC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_相当長
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                ' Five regions take the unit's ElevationLimit directly.
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.India, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '基準から値を取得し設定
                        target.Limit = ou.ElevationLimit
                    ' MiddleEast and NorthAmerica also start from ElevationLimit but fall back to
                    ' Limit1 when it is 0. An ElevationLimit of 0 with Limit1 = 15 gives 15, while
                    ' an ElevationLimit of 10 keeps 10.
                    Case FirstRegionKeys.MiddleEast, FirstRegionKeys.NorthAmerica
                        target.Limit = ou.ElevationLimit
                        If target.Limit = 0 Then target.Limit = target.LimitItem.Limit1
                    Case Else
                        target.Limit = 0
                End Select
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' RACInverter_R32用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_RAC_Inverter_R32_10003(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' This method has the same early exits and common step as the other RAC methods.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim tableKey As Integer = getData.Key - 10000000

        '個別チェック処理
        SystemCheckByKey_RAC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_相当長
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                ' Five regions use ElevationLimit. MiddleEast and NorthAmerica are listed
                ' separately but get the same 0 as Case Else.
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.India, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '基準から値を取得し設定
                        target.Limit = ou.ElevationLimit
                    Case FirstRegionKeys.MiddleEast
                        target.Limit = 0
                    Case FirstRegionKeys.NorthAmerica
                        target.Limit = 0
                    Case Else
                        target.Limit = 0
                End Select
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' RACInverter_R410A用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_RAC_Inverter_R410A_10004(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' This method has the same early exits and common step as the other RAC methods.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim tableKey As Integer = getData.Key - 10000000

        '個別チェック処理
        SystemCheckByKey_RAC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_相当長
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                ' Unlike the R32 inverter, this method groups MiddleEast with the regions that
                ' take ElevationLimit; NorthAmerica and the rest get 0.
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.MiddleEast, FirstRegionKeys.India, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '基準から値を取得し設定
                        target.Limit = ou.ElevationLimit
                    Case FirstRegionKeys.NorthAmerica
                        target.Limit = 0
                    Case Else
                        target.Limit = 0
                End Select
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' RACFixedSpeed用個別チェック（全リージョン一括チェック）
    ''' </summary>
    ''' <param name="target">対象項目</param>
    Private Sub SystemCheckByKey_RAC_FixedSpeed_10005(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' A missing unit or missing detail data ends the method before the common step and the
        ' judgment.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If (ou Is Nothing) Then Exit Sub

        Dim getData As FixedDatas.LCDetailData = Nothing
        If Not _tubingSystem.GetLCDetailData(getData, ou.Key, -1) Then Exit Sub

        Dim tableKey As Integer = getData.Key - 10000000

        '個別チェック処理
        SystemCheckByKey_RAC_Common(target, itemKey)

        '下記は全てのリージョンにて共通の基準値よりすぐに判定できるため、先に設定する。
        ' その他個別チェックの項目は、リージョンに依存して設定値が異なるため、下層メソッド内で行う
        '-------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_相当長
                'OU-IU間高低差
            Case SystemCheckKeys.Ou_Iu間落差_H1_下, SystemCheckKeys.Ou_Iu間落差_H1_上
                ' The regions split the same way as in the R410A inverter method: six regions take
                ' ElevationLimit, and all others get 0.
                Select Case GetBuildRegionKey()
                    'ヨーロッパ
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Global, FirstRegionKeys.MiddleEast, FirstRegionKeys.India, FirstRegionKeys.Africa, FirstRegionKeys.Africa_French
                        '基準から値を取得し設定
                        target.Limit = ou.ElevationLimit
                    Case FirstRegionKeys.NorthAmerica
                        target.Limit = 0
                    Case Else
                        target.Limit = 0
                End Select
            Case Else
        End Select

        'エラー判定を行う
        SetLcErrorJudgment(target)

    End Sub

End Class
