' Holds the HWM-mixed parts of the tubing-system error check, working on the shared _tubingSystem
' and on items already stored in _results. Three per-key functions, one for SMMS-u, one for
' SMMS-si and one for side-blow systems, each resolve target.Limit for one check item from its
' LimitItem thresholds and the outdoor-unit setup. Only when a case sets ret = True do they pass
' the item to SetErrorList. The Sub routines add error entries, either directly to
' _tubingSystem.ErrorLists or through SetHWMErrorMessage. Items read back from _results, such as
' Li and the two H2 limit items, only contribute once they have been stored there.
Option Strict Off
Imports VALVIRIO.Belnedex.CadDrawing.Model.DrawingObjects
Imports VALVIRIO.Belnedex.DrawingObjects


Partial Public Class TubingSystemErrorCheck

#Region "個別チェック(HWM混在機)"
    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     HWM混在SystemcCheckListの個別チェック</summary>
    ''' <param name="target">[I/O]対象項目。注意:Error系(AutoCheck=False相当)は基本的にAutoCheck=True相当。</param>
    ''' <param name="itemKey">[IN]項目Key</param>
    ''' <returns>True:エラーあり, False:エラーなし</returns>
    ''' <remarks>
    ''' 【方針】個別チェックが必要なAutoCheck=Trueの個別項目をcase句で列挙。
    '''         →必要があればここに追加。複数系列に対応する場合(例：SMMS-u,SMMS-si)は1項目でif分岐する。
    ''' 【要注意】・エラー以外の項目(AutoCheck=False相当)については列挙の必要なし。(誤対応の要因になる)
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Function SystemCheckByKey_SMMSu_ForHWM(ByRef target As SystemCheckList.CheckItem, _
                                                   ByVal itemKey As SystemCheckKeys) As Boolean
        ' ret acts as a "handled here" flag: only cases that assign ret = True reach
        ' SetErrorList(target) at the end, while cases that merely assign target.Limit still
        ' return False.
        Dim ret As Boolean
        Const INIT_RET As Boolean = False
        ' 取り敢えず失敗で初期化
        ret = INIT_RET

        '---------------------------------------------
        ' 対象外
        '---------------------------------------------
        If (Me.IsHWMTargetRegion() = False) Then    ' SMMS-uのみ出来たので対象を「海外」→「HWM対象地域」へ変更。SMMS-siも同じ海外(中国)なので部分的に対応できれば追記。
            Return ret
        End If
        ' Either gate returns False with target untouched, so systems outside an HWM target region
        ' or without any HWM unit keep the caller's generic handling.
        If (Me._tubingSystem.IsExistHWM = False) Then
            Return ret
        End If

        '---------------------------------------------
        ' 個別チェック処理
        '---------------------------------------------
        Const HWMID As GlobalModule.IndoorunitTypes = GlobalModule.IndoorunitTypes.HotWaterModule

        Dim ExistHWM As Boolean = Me.IsExistIduType(HWMID)
        ' The predicate compares each unit with itself, so existIdu is True whenever IndoorUnits
        ' holds at least one element.
        Dim existIdu As Boolean = (From i As IndoorUnit In _tubingSystem.IndoorUnits _
                                    Where i Is i Select i).Any()

        ' Example: an aggregate ratio of 1.10 gives True and later keeps GoodH2 False, while 1.00
        ' gives False.
        Dim capBaiMoreThan105 As Boolean = Convert.ToDouble(Me.GetAggregateValue(SystemCheckKeys.室内外容量比)) > 1.05   ' 室内外容量比 > 1.05

        Const DefNoCapacity As Decimal = -1
        Dim OuCap As Decimal = DefNoCapacity                                        ' 代表番号未発行なら接続代表室外機の容量コード
        ' For a set model the judging code comes from SetOutdoorUnit; otherwise it comes from the
        ' Master of the first outdoor unit, so the -1 default is overwritten on both paths.
        If (Me.GetOduSetFlag) Then
            OuCap = Me._tubingSystem.SetOutdoorUnit.CapacityCode                    ' SET品型式なら判定用コード
        Else
            Dim msRefOu As OutdoorUnit = Me._tubingSystem.OutdoorUnits.First()      '複数台接続はNG
            OuCap = msRefOu.Master.CapacityCode                                     ' Set型式以外なら代表番号マスタの容量コード：
        End If

        ' If the Li item is not yet in _results, Li stays 0 and therefore falls into the lowest
        ' tier of the Li case below whenever Condi1 is positive.
        Dim Li As Decimal = 0                                                       ' 第1ブランチから一番遠い室内機までの相当長Li
        Dim rtn2534 As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        If (Me._results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠相当長Li, rtn2534)) Then
            Li = rtn2534.Value
        End If

        '接続代表室外機
        Dim ou_set As FixedOutdoorUnit = Me._tubingSystem.SetOutdoorUnit       '接続代表室外機
        ' ou stays Nothing unless the outdoor list, its first element and that element's Master
        ' all exist, whereas ou_set is taken from SetOutdoorUnit without such a check.
        Dim ou As FixedOutdoorUnit = Nothing
        If Not Me._tubingSystem.OutdoorUnits Is Nothing _
            AndAlso Not Me._tubingSystem.OutdoorUnits.FirstOrDefault() Is Nothing _
            AndAlso Not Me._tubingSystem.OutdoorUnits.First().Master Is Nothing Then

            ou = Me._tubingSystem.OutdoorUnits.First().Master
        End If

        ''-途中で分岐管が接続してない場合、代表室外機の配管長を制限値に採用する。
        Select Case itemKey
            '◆SMMS系列全般との共通項目の判定もぜんぶ実施する。
            Case SystemCheckKeys.液管総延長_実長
                ' Set models use Limit2 and others use Limit1; this case, like the other
                ' Limit-only cases, leaves ret False.
                If (Me.GetOduSetFlag = True) Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If (Me.GetOduSetFlag = True) Then
                    target.Limit = ou_set.MaxEquivalentLength
                Else
                    target.Limit = ou.MaxEquivalentLength
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If (Me.GetOduSetFlag = True) Then
                    target.Limit = ou_set.MaxRealLength
                Else
                    target.Limit = ou.MaxRealLength
                End If

            '室外アンバランス
            '※室外アンバランス関連項目はError系なので、判定必要な場合、ここに個別処理を実装する。

            'メイン配管最大実長　←追加要望 #2138
            'メイン配管の最大相当長・実長　
            Case SystemCheckKeys.メイン配管最大実長
                ' Tiered by capacity code. Example with Condi1 = 14 and Condi2 = 20: OuCap 12
                ' gives Limit1, 16 gives Limit2, and 20 or above matches neither case, so
                ' target.Limit keeps its previous value.
                Select Case OuCap
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2
                End Select
            Case SystemCheckKeys.メイン配管最大相当長
                Select Case OuCap
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2
                End Select
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' Same tiering as above, but keyed on the Li value read from _results instead of
                ' the capacity code.
                Select Case Li
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2
                End Select
            ' These four items always take Limit1 regardless of the outdoor-unit setup.
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                Dim GoodMode As Boolean = False     'モード区分　冷房専用,冷暖同時以外は0
                Dim GoodH2 As Boolean = False       'H2<Ex以下か否か
                Dim GoodSingle As Boolean = False   'シングルSMMS-uのみのシステムは0
                Dim GoodMainPipe As Boolean = False '主管縮小が発生してないことを確認する
                Dim GoodIdu As Boolean = False      'エアコンの室内機と接続してないか
                Dim GoodHWM As Boolean = False      'HWMが混在してないか
                ' The six Good flags must all be True to get Limit1; any single False drops to the
                ' Condi2/Condi3 tiers on ElvH2.
                If (Me.ElvH2 < target.LimitItem.Condi1) Then
                    GoodMode = True
                End If
                If (capBaiMoreThan105 = False) Then
                    GoodH2 = True
                End If
                GoodSingle = Me.GetOduSetFlag
                ' GoodMainPipe needs at least one FreshAirIntake unit, and every such unit must
                ' have a Master and an ActualSumCapacity_ForFittings below 14. Example: 3 such
                ' units with only 2 qualifying gives 3 <> 2, so the flag stays False.
                Dim useFsIu = From row As IndoorUnit In _tubingSystem.IndoorUnits _
                                Where row.MasterDivision IsNot Nothing AndAlso row.MasterDivision.TypeEnum = GlobalModule.IndoorunitTypes.FreshAirIntake
                Dim cnt_useFsIu As Integer = 0
                Dim cnt_useFsIuPipeSizeOK As Integer = 0
                If (useFsIu IsNot Nothing) Then
                    cnt_useFsIu = useFsIu.Count
                    cnt_useFsIuPipeSizeOK = (From row As IndoorUnit In useFsIu _
                    Where row.Master IsNot Nothing _
                        AndAlso row.ActualSumCapacity_ForFittings() < 14).Count()
                End If
                If (cnt_useFsIu > 0) Then
                    If (cnt_useFsIu = cnt_useFsIuPipeSizeOK) Then
                        GoodMainPipe = True
                    End If
                End If
                GoodIdu = Not existIdu
                GoodHWM = Not ExistHWM

                If GoodMode AndAlso GoodH2 AndAlso GoodSingle AndAlso GoodMainPipe AndAlso GoodIdu AndAlso GoodHWM Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    ' Fallback tiers on ElvH2: below Condi2 gives Limit2, below Condi3 gives
                    ' Limit3, and otherwise target.Limit is left unchanged.
                    If (Me.ElvH2 < target.LimitItem.Condi2) Then 'FSを考慮しない場合 または 戻り最上流でつなぐFSがない場合
                        target.Limit = target.LimitItem.Limit2
                    ElseIf (Me.ElvH2 < target.LimitItem.Condi3) Then  'FSを上流部で使用している場合
                        target.Limit = target.LimitItem.Limit3
                    End If
                End If

                ret = True
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                Dim GoodMode As Boolean = False     'モード区分　冷房専用,冷暖同時以外は0
                Dim GoodH2 As Boolean = False       'H2<Ex以下か否か
                Dim GoodSingle As Boolean = False   'シングルSMMS-uのみのシステムは0
                Dim GoodMainPipe As Boolean = False '主管縮小が発生してないことを確認する
                Dim GoodIdu As Boolean = False      'エアコンの室内機と接続してないか
                Dim GoodHWM As Boolean = False      'HWMが混在してないか
                If (Me.ElvH2 < target.LimitItem.Condi1) Then
                    GoodMode = True
                End If
                If (capBaiMoreThan105 = False) Then
                    GoodH2 = True
                End If
                ' Unlike the item above, GoodSingle here comes from the outdoor-unit count rather
                ' than GetOduSetFlag, and GoodMainPipe is simply the negation of
                ' IsMainPipeSizeDown.
                GoodSingle = (Me._tubingSystem.OutdoorUnits.Count = 1)
                GoodMainPipe = Not Me.IsMainPipeSizeDown
                GoodIdu = Not existIdu
                GoodHWM = Not ExistHWM

                If GoodMode AndAlso GoodH2 AndAlso GoodSingle AndAlso GoodMainPipe AndAlso GoodIdu AndAlso GoodHWM Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    If (Me.ElvH2 < target.LimitItem.Condi2) Then 'FSを考慮しない場合 または 戻り最上流でつなぐFSがない場合
                        target.Limit = target.LimitItem.Limit2
                    ElseIf (Me.ElvH2 < target.LimitItem.Condi3) Then  'FSを上流部で使用している場合
                        target.Limit = target.LimitItem.Limit3
                    End If
                End If

                ret = True
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                ' With SMMSu_ExistMidAP_HWM set, fixed limits replace the table values: 3 for
                ' Upper or Mixed, 10 for Lower, and 0 for any other position.
                If (Me._tubingSystem.SMMSu_ExistMidAP_HWM) Then
                    Select Case Me._tubingSystem.OutdoorunitPosition
                        Case GlobalModule.OuPositions.Upper, GlobalModule.OuPositions.Mixed
                            target.Limit = CType(3, Decimal)
                        Case GlobalModule.OuPositions.Lower
                            target.Limit = CType(10, Decimal)
                        Case Else
                            target.Limit = CType(0, Decimal)
                    End Select
                Else
                    ' 室外機が上の場合の制限値
                    Dim rtn1054 As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                    ' The Boolean results of both lookups are ignored; a key not found leaves the
                    ' freshly constructed CheckItem, which is why LimitItem is tested for Nothing
                    ' below.
                    Me._results.GetItemByItemKey(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, rtn1054)
                    ' 室外機が下の場合の制限値
                    Dim rtn1055 As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                    Me._results.GetItemByItemKey(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下, rtn1055)

                    Dim _OuPos As GlobalModule.OuPositions = Me._tubingSystem.OutdoorunitPosition()
                    Select Case _OuPos
                        Case GlobalModule.OuPositions.Upper
                            target.Limit = rtn1054.LimitItem.Limit1
                        Case GlobalModule.OuPositions.Lower, GlobalModule.OuPositions.Mixed
                            ' 室外機が下の制限値を適用
                            Dim rtn_HWM As SystemCheckList.CheckItem = rtn1055
                            ' When the lower-position item has no LimitItem, the upper-position
                            ' item's thresholds are used instead.
                            If (rtn_HWM.LimitItem Is Nothing) Then
                                rtn_HWM = rtn1054
                            End If
                            ' Condi1 = 0 means no capacity split, so Limit1 applies directly; Exit
                            ' Select leaves the enclosing Select Case _OuPos.
                            If (rtn_HWM.LimitItem.Condi1 = 0) Then
                                target.Limit = rtn_HWM.LimitItem.Limit1
                                Exit Select
                            End If
                            'まず，x
                            Select Case OuCap
                                ' Example with Condi1 = 14 and Condi2 = 20: OuCap 10 gives Limit1,
                                ' 14 gives Limit2, and 25 gives 0.
                                Case Is < rtn_HWM.LimitItem.Condi1
                                    target.Limit = rtn_HWM.LimitItem.Limit1
                                Case Is < rtn_HWM.LimitItem.Condi2
                                    target.Limit = rtn_HWM.LimitItem.Limit2
                                Case Else
                                    target.Limit = 0
                            End Select
                        Case Else
                            target.Limit = 0
                    End Select
                End If
                ret = True
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                target.Limit = target.LimitItem.Limit1
                ret = True
            Case SystemCheckKeys.HWM混在_HWM間落差, SystemCheckKeys.HWM間落差_SHRMu
                Dim _OuPos As GlobalModule.OuPositions = Me._tubingSystem.OutdoorunitPosition()
                Select Case _OuPos
                    Case GlobalModule.OuPositions.Upper
                        target.Limit = target.LimitItem.Limit1
                    Case GlobalModule.OuPositions.Lower, GlobalModule.OuPositions.Mixed
                        ' This tiering starts from Condi2/Limit2 instead of Condi1, and a capacity
                        ' at or above Condi3 yields a limit of 0.
                        Select Case OuCap
                            Case Is < target.LimitItem.Condi2
                                target.Limit = target.LimitItem.Limit2
                            Case Is < target.LimitItem.Condi3
                                target.Limit = target.LimitItem.Limit3
                            Case Else
                                target.Limit = 0
                        End Select
                    Case Else
                        target.Limit = 0
                End Select

                ' 暫定.
                If (Me._tubingSystem.SMMSu_ExistMidAP_HWM = True) Then
                    target.Limit = CType(3, Decimal)
                End If

                ret = True

            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5    '液管長さH5(HWM上-室内機間)
                If (Me._tubingSystem.SMMSu_ExistMidAP_HWM = True) Then
                    Select Case Me._tubingSystem.OutdoorunitPosition
                        Case GlobalModule.OuPositions.Upper, GlobalModule.OuPositions.Mixed
                            target.Limit = CType(3, Decimal)
                        Case GlobalModule.OuPositions.Lower
                            target.Limit = CType(10, Decimal)
                        ' For any other position the limit is left as it was, whereas the
                        ' non-mid-AP branch below sets 0.
                        Case Else
                    End Select
                Else
                    Select Case Me._tubingSystem.OutdoorunitPosition
                        Case GlobalModule.OuPositions.Upper
                            target.Limit = target.LimitItem.Limit1
                        Case GlobalModule.OuPositions.Lower, GlobalModule.OuPositions.Mixed
                            Select Case OuCap
                                Case Is < target.LimitItem.Condi2
                                    target.Limit = target.LimitItem.Limit2
                                Case Is < target.LimitItem.Condi3
                                    target.Limit = target.LimitItem.Limit3
                                Case Else
                                    target.Limit = 0
                            End Select
                        Case Else
                            target.Limit = 0
                    End Select
                End If
                ret = True
            ' These keys are matched but have no body, so target is untouched, ret stays False and
            ' SetErrorList is not called.
            Case SystemCheckKeys.第一分岐後の最遠実長
            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
            Case SystemCheckKeys.マルチポートFS_Iu最大実長
            Case SystemCheckKeys.Ou_落差最大値
            Case SystemCheckKeys.Ou_落差最小値
            Case SystemCheckKeys.ALL外調室内機間落差
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2
            Case SystemCheckKeys.MiNi7用_液管総延実長_最大
            Case SystemCheckKeys.MiNi7用_液管総延実長_最小
        End Select

        If (ret = True) Then
            SetErrorList(target)
        End If
        Return ret
    End Function


    Private Function SystemCheckByKey_SMMSi_ForHWM(ByRef target As SystemCheckList.CheckItem, _
                                                 ByVal itemKey As SystemCheckKeys) As Boolean
        Dim ret As Boolean
        Const INIT_RET As Boolean = False
        ' 取り敢えず失敗で初期化
        ret = INIT_RET

        '---------------------------------------------
        ' 対象外
        '---------------------------------------------
        If (Me.IsHWMTargetRegion() = False) Then
            Return ret
        End If
        If (Me._tubingSystem.IsExistHWM = False) Then
            Return ret
        End If

        Dim region As GlobalModule.FirstRegionKeys = GlobalModule.FirstRegionKeys.Other
        region = GetBuildRegionKey()

        ' Beyond the shared gates, SMMS-si handling applies only when the build region is China;
        ' every other region returns False.
        If (region <> GlobalModule.FirstRegionKeys.China) Then
            Return ret
        End If
        '---------------------------------------------
        ' 個別チェック処理
        '---------------------------------------------
        Select Case itemKey
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' Returning False leaves Li to whatever handling the caller does for unhandled
                ' items.
                ret = False     ' 中国では使用しない
            Case SystemCheckKeys.Iu間落差_H2
                ' ret = True without assigning a limit registers the item through SetErrorList
                ' with the Limit it already carries.
                ret = True      ' HWMの有り無しに分かれない

            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                ret = True
                ' Both H2 keys share one limit from GetCMN_Limit_H2, so the outdoor-unit position
                ' does not change it here.
                target.Limit = GetCMN_Limit_H2()

            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                ret = True
                target.Limit = GetCMN_Limit_H5(True)

            Case SystemCheckKeys.HWM混在_HWM間落差
                ret = True
                target.Limit = GetCMN_Limit_H4(target)

        End Select

        If (ret = True) Then
            SetErrorList(target)
        End If
        Return ret

    End Function

    ' サイドブロー用
    Private Function SystemCheckByKey_SideBlow_ForHWM(ByRef target As SystemCheckList.CheckItem, _
                                                 ByVal itemKey As SystemCheckKeys) As Boolean
        Dim ret As Boolean
        Const INIT_RET As Boolean = False
        ' 取り敢えず失敗で初期化
        ret = INIT_RET

        '---------------------------------------------
        ' 対象外
        '---------------------------------------------
        If (Me.IsHWMTargetRegion() = False) Then
            Return ret
        End If
        If (Me._tubingSystem.IsExistHWM = False) Then
            Return ret
        End If

        Dim region As GlobalModule.FirstRegionKeys = GlobalModule.FirstRegionKeys.Other
        region = GetBuildRegionKey()

        If (region <> GlobalModule.FirstRegionKeys.China) Then
            Return ret
        End If
        '---------------------------------------------
        ' 個別チェック処理
        '---------------------------------------------
        Select Case itemKey
            ' Same gating as the SMMS-si version, but only the H2-related keys are handled; every
            ' other key returns False.
            Case SystemCheckKeys.Iu間落差_H2
                ret = True      ' HWMの有り無しに分かれない

            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                ret = True
                target.Limit = GetCMN_Limit_H2()


        End Select

        If (ret = True) Then
            SetErrorList(target)
        End If
        Return ret

    End Function

#End Region

    Private Function ErrChk_HWMonCoolingOnly() As Boolean
        ' Returns True unconditionally, with no check performed.
        Return True
    End Function

#Region "HWM機についてのエラーチェック記述"
    Private Sub ErrorCheck_MixedHotWaterModule()
        ' Nothing is checked unless the system has an HWM unit and lies in an HWM target region.
        If _tubingSystem.IsExistHWM() = False Then Return
        If (Me.IsHWMTargetRegion() = False) Then Return

        Dim _IuHWM As IndoorUnit = Nothing
        ' The loop keeps overwriting _IuHWM, so the last HWM unit in IndoorUnits order becomes the
        ' point that the errors below are attached to.
        For Each _idu As IndoorUnit In _tubingSystem.IndoorUnits
            If (_idu.MasterDivision Is Nothing = False) Then
                If (_idu.MasterDivision.TypeEnum = GlobalModule.IndoorunitTypes.HotWaterModule) Then
                    _IuHWM = _idu
                End If
            End If
        Next
        If (_IuHWM Is Nothing = True) Then Return

        Dim _Ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        Dim _SystemDiv As FixedSystemDivision = _tubingSystem.SystemDivision

        Dim OuCap As Integer
        If (_Ou Is Nothing) Then
            OuCap = 0
        Else
            OuCap = Convert.ToInt32(_Ou.CapacityCode)
        End If
        Dim bSMMSmini As Boolean = False
        ' A Nothing SystemDivision falls into the empty branch and keeps bSMMSmini False.
        If (_SystemDiv Is Nothing) Then
        ElseIf (_SystemDiv.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMSu OrElse _SystemDiv.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMSe) _
                AndAlso _Ou IsNot Nothing _
                AndAlso {36, 37, 38, 39}.Contains(_Ou.Key) Then  'SMMSNext :(P-46) = JJ-SiNext_1ph, JJ-SiNext_3ph, HSHRM-i_1ph, HSHRM-i_3ph
            bSMMSmini = True
        End If
        '単体接続可能室外機リストに入ってない場合はエラーが発生する.
        '※SMMS-iSで室内機直結時にはここでは判定しない.
        If (bSMMSmini) Then
            ' For these outdoor models the check stops after one Critical entry, so the count,
            ' capacity and FS checks below are skipped.
            Me._descStr = _langUty.GetString("D0063M0271")
            Me._advStr = _langUty.GetString("D0063M0272")
            Me._tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _
                                            Me._descStr, ErrorLevelKeys.Critical, _IuHWM).SubMessage = Me._advStr
            Return
        End If
        '⇒設備した後，接続代表を２台分岐に拡張する処理を行う場合，そこで，初めてエラーチェックを行えるため，RSVの機種をチェックしても無駄

        ' HWM不可制限値を超えていた場合のエラー

        ' まず、戸数合わせ
        Dim nHwm20 As Integer = 0
        Dim nHwm26 As Integer = 0

        Const GETCODE_J20 As Integer = 20
        Const GETCODE_J26 As Integer = 26

        ' 個数取得.
        nHwm20 = _tubingSystem.GetHWMCount(GETCODE_J20)
        ' The two counts feed GetHWMCombination, whose combination state drives the allowed-number
        ' and connection-capacity checks.
        nHwm26 = _tubingSystem.GetHWMCount(GETCODE_J26)

        Dim _HWMsetField As Integer = 0
        Dim _HWMsetType As GlobalModule.HWMCombinationState = _tubingSystem.GetHWMCombination(nHwm20, nHwm26, _HWMsetField)

        Dim CapSumHWM As Decimal = 0
        Dim CapCodeSumIdu As Decimal = 0
        ' The connection-capacity check runs only when ErrChk_HWM_AllowedNumber returns False.
        If (ErrChk_HWM_AllowedNumber(_IuHWM, _HWMsetType, nHwm26, nHwm20) = False) Then
            ErrChk_HWM_ConnectionCapacity(_IuHWM, _HWMsetType, CapSumHWM)
        End If

        ErrChk_HWM_IDUCapacityRatioWithoutHWM(_IuHWM, CapCodeSumIdu)

        ' A zero on either side skips the comparison. Example: CapSumHWM 10 against CapCodeSumIdu
        ' 8 raises the D0063M0068 alert, while 8 against 10 raises nothing.
        If (CapSumHWM = 0 OrElse CapCodeSumIdu = 0) Then
            ' 何もしない(エラー出さない)
        Else
            If (CapSumHWM > CapCodeSumIdu) Then
                ' 合計容量コードHWM > 室内機(代表室外機接続可能)の容量コード合計
                ' 例外：HWM不使用の室内機が室外機に接続されている場合は代表室外機導出が不可なので、続行不可.
                SetHWMErrorMessage("", ErrorListTypeKeys.SystemError, ErrorLevelKeys.Alert, _IuHWM, _
                                      "D0063M0068", "D0063M0399", "", "", "")
            End If
        End If

        ' The upstream FS check runs only when ErrChk_HWM_FSConnect returns False.
        If Not ErrChk_HWM_FSConnect() Then
            ErrChk_IsExistFS_Upstream()
        End If

    End Sub

    ''' <summary>RSV接続不可判定を実施する[MiNi-SMMS-e対象]</summary>
    ''' <remarks>[MiNi-SMMS-eと一部のRSVは直結不可を便宜上Error表示する]</remarks>
    Private Sub Errorcheck_RSV_UnconnectableOutdoorunit_SMMSe()
        If Me._tubingSystem.OutdoorUnits.FirstOrDefault Is Nothing Then Return
        Dim ouModel As FixedOutdoorUnit = Me._tubingSystem.OutdoorUnits.First.Master

        ' A set model takes precedence over the first outdoor unit's Master when picking the model
        ' to test.
        If (Me._tubingSystem.SetOutdoorUnit IsNot Nothing) Then
            ouModel = Me._tubingSystem.SetOutdoorUnit
        End If

        If (ouModel Is Nothing) Then Return
        ' Both the MINISMMSe division and the RefrigerantSave sub-category are required; any other
        ' combination returns without an entry.
        If (ouModel.DivisionKey <> GlobalModule.OutdoorUnitTypes.MINISMMSe) Then Return '対象：MiNi-SMMS-e
        If (Me._tubingSystem.SystemDivision.SystemSubCategoryKey <> GlobalModule.SystemSubCategoryKeys.RefrigerantSave) Then Return '対象：省冷媒

        Dim rsv_RegionAllows As List(Of Integer) = Nothing
        Dim rsv_MiniSmmseDenyErrs As List(Of Integer) = Nothing
        Dim bu As GlobalModule.FirstRegionKeys = GetBuildRegionKey()

        '1.地域
        Select Case bu
            ' Only Europe and Africa have allow and deny lists; any other region returns, and an
            ' outdoor key missing from the region's allow list exits before any indoor unit is
            ' examined.
            Case GlobalModule.FirstRegionKeys.Europe
                rsv_RegionAllows = New List(Of Integer) From {222, 223, 224, 257, 258, 259} '許可RSV:欧州
                rsv_MiniSmmseDenyErrs = New List(Of Integer) From {1, 2, 3, 4, 6, 7, 10}
            Case GlobalModule.FirstRegionKeys.Africa
                rsv_RegionAllows = New List(Of Integer) From {127, 128, 129} '許可RSV:中東
                rsv_MiniSmmseDenyErrs = New List(Of Integer) From {1, 2, 3, 4, 6, 7, 10, 13}
            Case Else
                Return
        End Select

        '2.RSV
        If Not rsv_RegionAllows.Contains(ouModel.Key) Then Exit Sub

        '3.エラーメッセージ出力
        Dim deny_RSVs As List(Of IndoorUnit) = (From _row As IndoorUnit In Me._tubingSystem.IndoorUnits
                                                    Where _row.Master IsNot Nothing AndAlso rsv_MiniSmmseDenyErrs.Contains(_row.Master.Key)
                                                    Select _row).ToList()
        ' Several conflicting units still produce one alert, attached to the unit with the lowest
        ' Order.
        If (deny_RSVs IsNot Nothing AndAlso deny_RSVs.Count <> 0) Then
            Const ErrDesc As String = "省冷媒SMMS-e単体モデルとの接続不可チェック"
            SetHWMErrorMessage(ErrDesc, ErrorListTypeKeys.SystemError, ErrorLevelKeys.Alert, deny_RSVs.OrderBy(Function(x) x.Order).FirstOrDefault(), _
                               "D0063M0271", "D0063M0272", "", "", "")
        End If
        Return

    End Sub

    ''' <summary>省冷媒接続型式チェック[HWM]</summary><remarks>HWMを省冷媒対応型式として扱うエラー対象[MSMMS-e]</remarks>
    Private Sub Errorcheck_HWM_ConfrictIuTypes_SMMSe()
        If (IsHWMTargetRegion() = False) Then Return 'HWM対象地域のみ
        If (_tubingSystem.IsExistHWM() = False) Then Return 'HWM有り
        If (_tubingSystem.SystemDivision.SystemSubCategoryKey <> GlobalModule.SystemSubCategoryKeys.RefrigerantSave) Then Return ' 省冷媒

        'HWM有り
        '省冷媒対象型式：MSMMS-e, MiNi-SMMS-e
        Dim ou As OutdoorUnit = _tubingSystem.OutdoorUnits.FirstOrDefault()
        ' The capacity code comes from SetOutdoorUnit when present, otherwise from the first
        ' outdoor unit's Master; codes of 14 or above end the check, so for example 12 continues
        ' and 14 returns.
        If (ou Is Nothing) Then Return
        Dim OuCapcode As Decimal
        If (_tubingSystem.SetOutdoorUnit IsNot Nothing) Then
            OuCapcode = _tubingSystem.SetOutdoorUnit.CapacityCode
        Else
            OuCapcode = ou.Master.CapacityCode
        End If
        If (OuCapcode >= 14) Then Return
        '室外機容量コードが「14」未満

        '室内機：全室内機に対し「MiNi-SMMS-e」「省冷媒」で使用できない型式が使われているか？
        Dim dicConflict_Iu As New Dictionary(Of Integer, String) From {
                        {1, "Fresh Air Intake"},
                        {2, "Air  to Air  with DX-Coil"},
                        {3, "DX Coil Interface(TA/RA)"},
                        {4, "DX Coli InterFace (0-10V / DDC)"},
                        {5, "Hot Water Module"}
                        }

        Dim strConflictName_Iu As New List(Of String)
        Dim bConflictIu_Exists = False
        ' Units lacking a Master or MasterDivision are skipped; a TypeEnum found among the
        ' dictionary keys marks a conflict and adds its name once.
        For Each _idu As IndoorUnit In Me._tubingSystem.IndoorUnits
            If _idu.Master Is Nothing Then Continue For
            If _idu.MasterDivision Is Nothing Then Continue For
            Dim i As Integer = _idu.MasterDivision.TypeEnum
            If (dicConflict_Iu.ContainsKey(i)) Then
                Dim _str As String = dicConflict_Iu(i)
                If Not strConflictName_Iu.Contains(_str) Then
                    strConflictName_Iu.Add(dicConflict_Iu.Item(i))
                End If
                bConflictIu_Exists = True
            End If
        Next
        '存在する場合、エラーポイント。
        If (bConflictIu_Exists) Then
            ' The error point is picked by Master.DivisionKey rather than by the TypeEnum used in
            ' the loop above, and it is the unit with the lowest Order.
            Dim _RefrPoints As IEnumerable(Of IndoorUnit) = _
                Me._tubingSystem.IndoorUnits.Where(Function(row)
                                                       If (row.Master Is Nothing) Then
                                                           Return False
                                                       End If
                                                       Return dicConflict_Iu.ContainsKey(row.Master.DivisionKey)
                                                   End Function)
            ' FirstOrDefault yields Nothing when no unit's DivisionKey is a dictionary key, and
            ' that Nothing is what SetHWMErrorMessage then receives.
            Dim firstHwm As IndoorUnit = _RefrPoints.OrderBy(Function(row) row.Order).FirstOrDefault
            SetHWMErrorMessage("HWM組み合わせ不可の室内機", ErrorListTypeKeys.SystemError, ErrorLevelKeys.Critical, firstHwm, _
                               "D0063M0252", "D0063M0253", "", "", "")
        End If
    End Sub


#End Region

End Class
