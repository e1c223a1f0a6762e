' Derives system-level check data for one tubing system. It classifies the connected equipment by
' age number for the mixed-link check, builds the per-key message and unit table for the system
' checks, and resolves the H2 and H4 elevation limits for systems that contain HWM units. The
' shared instance state is `_tubingSystem`, the `_sysInfoDic` table that `MakeSysDic` rebuilds
' from `_langUty` strings, and limits and aggregates read through `GetLimitValue`,
' `GetAggregateValue` and the check items' `LimitItem`. `CheckMixedLinkFactor` is Shared and works
' only from the lists it is given.
Option Strict On

Imports System.Runtime.CompilerServices
Imports Belnedex.Design
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystemErrorCheck

#Region " System Base Information Attributes "

    ''' <summary>
    ''' Walks the indoor units, their tubing systems, remote controllers and attached central
    ''' controllers, then the ventilators, and records which element kinds were flagged. It also
    ''' records whether the system as a whole is mixed, new-only or old-only. `iuList` is iterated
    ''' without a null check, so callers must pass a list, even an empty one. The `document`
    ''' argument is not read here.
    ''' </summary>
    Public Shared Function CheckMixedLinkFactor(document As Document, iuList As List(Of IndoorUnit), vnList As List(Of Ventilator)) As Dictionary(Of MixedLinkElement, Boolean)

        ' Each flag is raised by any component. A component whose age number differs from
        ' `TypeOld_1` raises its element flag and `oldAgeOK`. One equal to `TypeOld_1` raises
        ' `newAgeOK` only. Both flags start False so that empty input yields no classification.
        Dim newAgeOK As Boolean = False
        Dim oldAgeOK As Boolean = False

        Dim ret As New Dictionary(Of MixedLinkElement, Boolean)
        ' Seeds every enum value from 0 through `Ventilator`'s numeric value with False, so
        ' callers can read those keys without a `KeyNotFoundException`. Later assignments only
        ' ever set True, so a flag once raised stays raised.
        For idx = 0 To CInt(MixedLinkElement.Ventilator)
            ret.Add(CType(idx, MixedLinkElement), False)
        Next

        ' Components in the same tubing system are revisited once per indoor unit in that system.
        ' This is harmless because every step only sets flags to True.
        For Each iu As IndoorUnit In iuList
            '内機の場合
            If iu.Master(False).AgeNumber <> AgeNumber.TypeOld_1 Then
                ret(MixedLinkElement.IndoorUnit) = True
                oldAgeOK = True
            Else
                newAgeOK = True
            End If
            ' Any old-type indoor unit anywhere in the unit's tubing system flags the indoor-unit
            ' element, even when this unit itself is `TypeOld_1`.
            If GetOldTypeIndoorUnitCountInTubingSystem(iu.TubingSystem) >= 1 Then
                ret(MixedLinkElement.IndoorUnit) = True
                oldAgeOK = True
            Else
                newAgeOK = True
            End If

            ' Every outdoor unit of the tubing system is tested with the same age rule.
            For Each ou As OutdoorUnit In iu.TubingSystem.OutdoorUnits
                If ou.Master.AgeNumber <> AgeNumber.TypeOld_1 Then
                    ret(MixedLinkElement.OutdoorUnit) = True
                    oldAgeOK = True
                Else
                    newAgeOK = True
                End If
            Next

            ' Remote controllers are checked twice: once on this unit, then again on every indoor
            ' unit of the same tubing system. Controllers on sibling units not in `iuList` are
            ' still counted.
            For Each rc As FixedRemoteController In iu.RemoteControllers
                If rc.AgeNumber <> AgeNumber.TypeOld_1 Then
                    ret(MixedLinkElement.RemoteController) = True
                    oldAgeOK = True
                Else
                    newAgeOK = True
                End If
            Next
            For Each siu As IndoorUnit In iu.TubingSystem.IndoorUnits
                For Each rc As FixedRemoteController In siu.RemoteControllers
                    If rc.AgeNumber <> AgeNumber.TypeOld_1 Then
                        ret(MixedLinkElement.RemoteController) = True
                        oldAgeOK = True
                    Else
                        newAgeOK = True
                    End If
                Next
            Next

            ' Central controllers attached to this tubing system's key are checked. Unlike the
            ' other components, they use the master's `IsOldAgeNumber` and `IsNewAgeNumber` tests.
            ' A controller that is neither, or has no master, changes nothing.
            Dim ccilist As List(Of CentralControllerImage) = CentralControl.GetCentralControllerListAttachedTubingSystem(iu.TubingSystem.Key, True)
            For Each cci As CentralControllerImage In ccilist
                If cci.Master IsNot Nothing Then
                    If cci.Master.IsOldAgeNumber Then
                        ret(MixedLinkElement.CentralController) = True
                        oldAgeOK = True
                    ElseIf cci.Master.IsNewAgeNumber Then
                        newAgeOK = True
                    End If
                End If
            Next

            'スケジュールタイマー
            'スケジュールタイマーがIUに含まれているため不要

        Next

        ' Ventilators are optional, and a Nothing list simply skips this block.
        If vnList IsNot Nothing Then
            For Each vn As Ventilator In vnList
                If vn.Master.AgeNumber <> AgeNumber.TypeOld_1 Then
                    ret(MixedLinkElement.Ventilator) = True
                    oldAgeOK = True
                Else
                    newAgeOK = True
                End If
                ' Ventilator remote controllers feed the same `RemoteController` flag as the
                ' indoor-unit controllers.
                For Each rc As FixedRemoteController In vn.RemoteControllers
                    If rc.AgeNumber <> AgeNumber.TypeOld_1 Then
                        ret(MixedLinkElement.RemoteController) = True
                        oldAgeOK = True
                    Else
                        newAgeOK = True
                    End If
                Next
                ' A ventilator without a schedule timer contributes nothing for that element.
                If vn.ScheduleTimer IsNot Nothing Then
                    If vn.ScheduleTimer.AgeNumber <> AgeNumber.TypeOld_1 Then
                        ret(MixedLinkElement.ScheduleTimer) = True
                        oldAgeOK = True
                    Else
                        newAgeOK = True
                    End If
                End If
            Next
        End If

        ' For example, take one indoor unit whose master is `TypeOld_1` and whose system has no
        ' old-type units, with one `TypeOld_1` outdoor unit. Only `newAgeOK` is raised, so
        ' `CheckEnable` and `NewOnly` become True. If the system held one old-type unit,
        ' `oldAgeOK` would rise too, giving `Mixed`. With both lists empty, all entries stay
        ' False.
        If newAgeOK OrElse oldAgeOK Then
            ret(MixedLinkElement.CheckEnable) = True
            If newAgeOK AndAlso oldAgeOK Then
                ret(MixedLinkElement.Mixed) = True
            ElseIf newAgeOK Then
                ret(MixedLinkElement.NewOnly) = True
            Else
                ret(MixedLinkElement.OldOnly) = True
            End If
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Rebuilds the message table that maps each system check key to its description and advice
    ''' texts and its physical unit. A new dictionary is created on each call, so calling it again
    ''' replaces the old table instead of failing on duplicate `Add`.
    ''' </summary>
    Private Sub MakeSysDic()
        _sysInfoDic = New Dictionary(Of SystemCheckKeys, SysInfoErrText)

        ' Goes through every value `Enum.GetValues` returns for `SystemCheckKeys`, so a newly
        ' added key is covered automatically.
        For Each ekey As SystemCheckKeys In [Enum].GetValues(GetType(SystemCheckKeys))

            Dim add_data As Boolean = True

            ' Length is the default unit. Only ratio, count and concentration keys override it
            ' below. A key with no matching Case keeps Length and empty texts but is still added.
            Dim aSysInfoErrText As New SysInfoErrText With {.Unit = PhysicalUnitType.Length}
            Select Case ekey
                ' Keys that set `add_data` to False are totals, counts, capacity sums, refrigerant
                ' amounts and outdoor-unit elevation extremes. They get no table entry at all, so
                ' lookups for them must tolerate a missing key.
                Case SystemCheckKeys.トータル
                    add_data = False
                ' `Des2` and `Adv2` hold a second message pair for checks that can fail in two
                ' ways, such as an upper and a lower bound.
                Case SystemCheckKeys.Iu_接続台数
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0086")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0087")
                    aSysInfoErrText.Des2 = _langUty.GetString("D0063M0524")
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0525")
                    aSysInfoErrText.Unit = PhysicalUnitType.none
                Case SystemCheckKeys.Ou_台数
                    add_data = False
                Case SystemCheckKeys.Ou_馬力合計
                    add_data = False
                Case SystemCheckKeys.Ou_冷房合計_kW
                    add_data = False
                Case SystemCheckKeys.Ou_暖房合計_kW
                    add_data = False
                Case SystemCheckKeys.Iu_冷房定格合計_kW
                    add_data = False
                Case SystemCheckKeys.Iu_冷房補正合計_kW
                    add_data = False
                Case SystemCheckKeys.Iu_暖房定格合計_kW
                    add_data = False
                Case SystemCheckKeys.Iu_暖房補正合計_kW
                    add_data = False
                Case SystemCheckKeys.Iu_容量コード合計
                    add_data = False
                Case SystemCheckKeys.Ou_容量コード合計
                    add_data = False
                Case SystemCheckKeys.室内外容量比
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0106")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0107")
                    aSysInfoErrText.Des2 = _langUty.GetString("D0063M0196")
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0197")
                    aSysInfoErrText.Unit = PhysicalUnitType.none
                ' The `$1` placeholder in the shared template is filled with a label string. The
                ' HP and Rank variants below thereby reuse one description template and differ
                ' only in that label and their advice texts.
                Case SystemCheckKeys.CapacityRatio_HP_日本用
                    Dim strg As String = _langUty.GetString("D0063M0451")
                    strg = strg.Replace("$1", _langUty.GetString("D0001F1451"))
                    aSysInfoErrText.Des = strg
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0453")
                    strg = _langUty.GetString("D0063M0452")
                    strg = strg.Replace("$1", _langUty.GetString("D0001F1451"))
                    aSysInfoErrText.Des2 = strg
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0454")
                    aSysInfoErrText.Unit = PhysicalUnitType.none
                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    Dim strg As String = _langUty.GetString("D0063M0451")
                    strg = strg.Replace("$1", _langUty.GetString("D0001F1452"))
                    aSysInfoErrText.Des = strg
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0455")
                    strg = _langUty.GetString("D0063M0452")
                    strg = strg.Replace("$1", _langUty.GetString("D0001F1452"))
                    aSysInfoErrText.Des2 = strg
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0456")
                    aSysInfoErrText.Unit = PhysicalUnitType.none
                Case SystemCheckKeys.液管総延長_実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0108")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0109")
                Case SystemCheckKeys.最遠配管長_実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0112")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0113")
                ' The upper and lower limit variants repeat the plain total-length description for
                ' both bounds, and only the advice text differs.
                Case SystemCheckKeys.液管総延長_実長_上下限制限
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0108")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0517")
                    aSysInfoErrText.Des2 = _langUty.GetString("D0063M0108")
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0518")
                Case SystemCheckKeys.最遠配管長_実長_上下限制限
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0112")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0519")
                    aSysInfoErrText.Des2 = _langUty.GetString("D0063M0112")
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0520")
                Case SystemCheckKeys.最遠配管長_相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0110")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0111")
                Case SystemCheckKeys.第一分岐後の最遠実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0114")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0115")
                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0116")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0117")
                Case SystemCheckKeys.室外機間の最遠相当長LO
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0118")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0119")
                Case SystemCheckKeys.メイン配管最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0122")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0123")
                Case SystemCheckKeys.メイン配管最大相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0120")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0121")
                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0124")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0125")
                Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0126")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0127")
                Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0128")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0129")
                Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0130")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0131")
                Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0132")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0133")
                Case SystemCheckKeys.FSユニットUシリーズ_Iu間の最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0413")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0414")
                ' The total-length and per-unit total-length keys for the same port count share
                ' identical texts.
                Case SystemCheckKeys.MFS配下の総配管長_4port, SystemCheckKeys.MFS_1台配下の総配管実長_4port
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0431")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0433")
                Case SystemCheckKeys.MFS配下の総配管長_8_12port, SystemCheckKeys.MFS_1台配下の総配管実長_8_12port
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0432")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0433")
                Case SystemCheckKeys.MFS配下の最短配管長, SystemCheckKeys.MFS_1portあたりの最小配管実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0434")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0435")
                Case SystemCheckKeys.マルチポートFS_Iu最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0134")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0135")
                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0136")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0137")
                Case SystemCheckKeys.分岐部間の最大相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0138")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0139")
                Case SystemCheckKeys.Ou_落差最大値
                    add_data = False
                Case SystemCheckKeys.Ou_落差最小値
                    add_data = False
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0144")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0145")
                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0146")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0147")
                Case SystemCheckKeys.Ou_Iu間落差_H1
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0148")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0149")
                Case SystemCheckKeys.Iu間落差_H2
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0150") 'エレベ－ション
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0151")
                Case SystemCheckKeys.Ou間落差_H3
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0152")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0153")
                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0154")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0155")
                Case SystemCheckKeys.FSユニット_室内機間最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0496")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0497")
                Case SystemCheckKeys.室外機間落差_H4
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0495")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0153")
                Case SystemCheckKeys.FS配下分岐の室内機間落差_H3
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0494")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0155")
                ' The concentration check is the only key reported in the `Dencity` unit.
                Case SystemCheckKeys.限界濃度
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0156")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0157")
                    aSysInfoErrText.Unit = PhysicalUnitType.Dencity
                Case SystemCheckKeys.追加冷媒量
                    add_data = False
                Case SystemCheckKeys.冷媒量合計
                    add_data = False
                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0162")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0163")
                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0164")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0165")
                Case SystemCheckKeys.PMV_Iu最大実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0166")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0167")
                Case SystemCheckKeys.PMV_Iu最小実長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0168")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0169")
                Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                    add_data = False
                Case SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0174")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0175")
                Case SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                    add_data = False
                Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
                    add_data = False
                Case SystemCheckKeys.マルチFS後の室内間落差H5
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0178")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0179")
                ' This key reuses the texts of the multi-FS H5 key above.
                Case SystemCheckKeys.シングルFS4シリーズ後の室内間落差H6
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0178")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0179")
                Case SystemCheckKeys.Iu_PMV間最大落差
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0180")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0181")
                Case SystemCheckKeys.FSユニットグループ最大相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0182")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0183")
                Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0184")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0185")
                    aSysInfoErrText.Unit = PhysicalUnitType.none
                ' The "outdoor unit above" and "outdoor unit below" H2 variants share one message
                ' pair. The position only matters to the limit selection in `GetCMN_H2_Position`.
                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0220")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0221")
                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0220")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0221")
                Case SystemCheckKeys.HWM混在_HWM間落差
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0228")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0229")
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0222")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0223")
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0222")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0223")
                Case SystemCheckKeys.HWM間落差_SHRMu
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0228")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0229")
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0222")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0223")
                Case SystemCheckKeys.ALL外調室内機間落差
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0070")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0071")
                Case SystemCheckKeys.MiNi7用_液管総延実長_最大
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0244")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0245")
                Case SystemCheckKeys.MiNi7用_液管総延実長_最小
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0246")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0247")
                Case SystemCheckKeys.分岐管間差の最大長_LC用
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0264")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0265")
                Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0262")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0263")
                ' The advice text swaps the substring "Maximum" for "Minimun". This has an effect
                ' only when the localized string contains that English word; otherwise it equals
                ' the farthest-length advice text.
                Case SystemCheckKeys.ユニットごとの最短配管長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0124")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0125").Replace("Maximum", "Minimun")
                Case SystemCheckKeys.ユニットごとの最遠配管長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0124")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0125")
                Case SystemCheckKeys.総配管長の最大値
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0108")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0109")
                Case SystemCheckKeys.液管総延長_相当長
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0289")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0290")
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0393")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0394")
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0395")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0396")
                Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0397")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0398")
                ' Both message pairs share the same advice text, and only the descriptions differ.
                Case SystemCheckKeys.外気処理ユニット室外機間落差
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0521")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0523")
                    aSysInfoErrText.Des2 = _langUty.GetString("D0063M0522")
                    aSysInfoErrText.Adv2 = _langUty.GetString("D0063M0523")
                Case SystemCheckKeys.最遠配管_最短配管_差分
                    aSysInfoErrText.Des = _langUty.GetString("D0063M0526")
                    aSysInfoErrText.Adv = _langUty.GetString("D0063M0527")
            End Select

            ' `Add` throws if a key is already present, which cannot happen here because the
            ' dictionary is new for this call.
            If add_data Then
                _sysInfoDic.Add(ekey, aSysInfoErrText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The aggregate value is passed through Decimal before being returned as Double. `CDec` throws
    ''' an `OverflowException` if the value is outside Decimal's range.
    ''' </summary>
    Private ReadOnly Property ElvH2 As Double
        Get
            Dim decVal As Decimal = CDec(GetAggregateValue(SystemCheckKeys.Iu間落差_H2))
            Return CDbl(decVal)
        End Get
    End Property

    Private ReadOnly Property ElvH4 As Double
        Get
            Dim decVal As Decimal = CDec(GetAggregateValue(SystemCheckKeys.HWM混在_HWM間落差))
            Return CDbl(decVal)
        End Get
    End Property

    Private ReadOnly Property ElvH5 As Double
        Get
            Dim decVal As Decimal = CDec(GetAggregateValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5))
            Return CDbl(decVal)
        End Get
    End Property

    ''' <summary>
    ''' True only when the H2, H4 and H5 aggregates are all exactly 0.0. `AndAlso` stops reading the
    ''' aggregates at the first non-zero one.
    ''' </summary>
    Private ReadOnly Property IsAllElevationZero As Boolean
        Get
            Return ElvH2 = 0.0 AndAlso ElvH4 = 0.0 AndAlso ElvH5 = 0.0
        End Get
    End Property

    ''' <summary>
    ''' Delegates directly to the tubing system's mixed DX-interface flag.
    ''' </summary>
    Private ReadOnly Property UseDxCoilInterface As Boolean
        Get
            Return _tubingSystem.IsMixedDxInterFace
        End Get
    End Property

    ''' <summary>
    ''' Returns the H2 elevation limit chosen for the outdoor unit's position. It returns 0 when the
    ''' region is not an HWM target, the system has no HWM, or the position resolves to none.
    ''' </summary>
    Private Function GetCMN_Limit_H2() As Decimal
        ' A Decimal created with `New` is 0, which is the result for every early exit.
        Dim ret As New Decimal
        If IsHWMTargetRegion() = False Then
            Return ret
        End If

        'common項目
        If _tubingSystem.IsExistHWM = False Then Return ret
        ' A missing limit entry leaves its side at 0. `CInt` rounds a fractional limit
        ' half-to-even, so 10.5 becomes 10.
        Dim ouTopLimit As Integer = 0
        Dim ouBottomLimit As Integer = 0
        Dim limitValue As FixedLimitValue = Nothing
        limitValue = GetLimitValue(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上)
        If limitValue IsNot Nothing Then
            'H2,H4で室外機が上
            ouTopLimit = CInt(limitValue.Limit1)
        End If

        limitValue = GetLimitValue(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下)
        If limitValue IsNot Nothing Then
            'H2,H4で室外機が下
            ouBottomLimit = CInt(limitValue.Limit1)
        End If

        ' `GetCMN_H2_Position` applies the same region and HWM checks again, so here it only
        ' decides between the two limits read above.
        Select Case GetCMN_H2_Position()
            Case OuPositions.Upper
                ret = ouTopLimit
            Case OuPositions.Lower
                ret = ouBottomLimit
            Case Else
                ret = 0
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' Decides which outdoor-unit position governs H2. It defaults to Upper when the region or HWM
    ''' preconditions fail. The limits are read only to break ties when the position is Mixed.
    ''' </summary>
    Private Function GetCMN_H2_Position() As OuPositions
        Dim ouPosition As OuPositions = OuPositions.Upper
        If IsHWMTargetRegion() = False Then
            Return ouPosition
        End If

        'common項目
        If _tubingSystem.IsExistHWM = False Then Return ouPosition
        Dim ouTopLimit As Integer = 0
        Dim ouBottomLimit As Integer = 0
        Dim limitValue As FixedLimitValue = Nothing
        limitValue = GetLimitValue(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上)
        If limitValue IsNot Nothing Then
            'H2,H4で室外機が上
            ouTopLimit = CInt(limitValue.Limit1)
            limitValue = Nothing
        End If

        limitValue = GetLimitValue(SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下)
        If limitValue IsNot Nothing Then
            'H2,H4で室外機が下
            ouBottomLimit = CInt(limitValue.Limit1)
            limitValue = Nothing
        End If

        ' With exactly one non-HWM indoor unit, the position is forced to Upper without consulting
        ' the tubing system's outdoor-unit position.
        If _tubingSystem.IndoorUnits.Where(Function(row) row.IsHotWaterModule = False).Count = 1 Then
            'メインの室内機が1台だけの場合
            Return OuPositions.Upper
        End If

        ' Any position other than Mixed, Upper or Lower maps to none, and `GetCMN_Limit_H2` then
        ' returns 0.
        Select Case _tubingSystem.OutdoorunitPosition(True)
            Case OuPositions.Mixed
                ' In a mixed layout, the side with the smaller, stricter limit wins. For example,
                ' top 15 and bottom 10 give Lower, so the H2 limit is 10. Equal limits give Upper.
                If ouTopLimit > ouBottomLimit Then
                    ouPosition = OuPositions.Lower
                Else
                    ouPosition = OuPositions.Upper
                End If
            Case OuPositions.Upper
                ouPosition = OuPositions.Upper
            Case OuPositions.Lower
                ouPosition = OuPositions.Lower
            Case Else
                ouPosition = OuPositions.none
        End Select

        Return ouPosition

    End Function

    ''' <summary>
    ''' Returns the H4 elevation limit from the check item's own limits, picked by
    ''' `GetCMN_H4_Position`. It returns 0 when the region or HWM preconditions fail or the position
    ''' is neither Upper nor Lower.
    ''' </summary>
    Private Function GetCMN_Limit_H4(ByRef target As SystemCheckList.CheckItem) As Decimal
        Dim ret As New Decimal
        If IsHWMTargetRegion() = False Then
            Return ret
        End If

        'common項目
        If _tubingSystem.IsExistHWM = False Then Return ret

        ' `Limit1` is the limit when the outdoor unit is above and `Limit2` when it is below. Both
        ' are read before the position is known, so `target.LimitItem` must be set once the
        ' preconditions pass.
        Dim ouTopLimit As Integer
        Dim ouBottomLimit As Integer
        ouTopLimit = CInt(target.LimitItem.Limit1)
        ouBottomLimit = CInt(target.LimitItem.Limit2)

        ' The position comes from the item passed in, not from the tubing-system-level H2 limits.
        Select Case GetCMN_H4_Position(target)
            Case OuPositions.Upper
                ret = ouTopLimit
            Case OuPositions.Lower
                ret = ouBottomLimit
            Case Else
                ret = 0
        End Select

        Return ret

    End Function

#End Region


End Class
