' Sets limits and error flags on design check items and records design problems in the tubing
' system's error list, working on the shared fields `_tubingSystem`, `_results`, `_langUty`,
' `_unitSet`, `_descStr` and `_advStr` of the partial class. One routine takes a single check item
' for the Japanese mini system type. It picks that item's limit and comparison direction from the
' item key, reads other items from `_results`, compares the value against the limit, and stores
' the item back under its order key. The other routines each examine one aspect of the drawing,
' such as pipe sizes, valve capacity, unit mixes, controller pairing or design temperature. Where
' a problem is found they add an entry to `_tubingSystem.ErrorLists`, with a localized main
' message in `_descStr` and a detail text in `_advStr` that is copied to the entry's `SubMessage`.
' Each routine assigns `_descStr` and `_advStr` right before using them, so a routine never reads
' text left over from an earlier check.
Imports VALVIRIO.GlobalModule
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck

Partial Public Class TubingSystemErrorCheck
#Region "独自チェック"
    ''' <summary>
    ''' Fills in `Limit`, `IsGreater` and `IsError` of the `ByRef` item according to `itemKey`, then
    ''' writes it back into `_results`. Some limits depend on other items already in `_results`, so
    ''' those items must be evaluated before this call for the limits to be meaningful.
    ''' </summary>
    Private Sub SystemCheckByKey_MiniR32_1FAN_JP(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim capacityRatio As Decimal = 0
        Dim capokw As SystemCheckList.CheckItem = Nothing
        'capokwコントロール追加
        _results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_kW_InOut, capokw)
        'capokwコントロール追加
        capokw = Nothing
        ' `capacityRatio` is the value of the indoor/outdoor capacity ratio item, or 0 if
        ' `_results` has no such item; it feeds the maximum-ratio lookup and the rank limit check
        ' below.
        If _results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_InOut, capokw) Then
            capacityRatio = capokw.Value
        End If
        ' When the system has no outdoor unit model, nothing is evaluated and the item is not
        ' written back, so it keeps whatever state it arrived with.
        Dim ouMaster = _tubingSystem.GetSystemOuMaster
        If ouMaster IsNot Nothing Then
            Dim _ouCapaKey As Integer = ouMaster.CapacityCode
            Dim isPMV As Boolean = False
            Dim pmvDistance As Decimal = 0
            ' `isPMV` becomes True as soon as any indoor unit is PMV-connected; the two PMV length
            ' limits are only assigned in that case.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                If iu.PMVConnect Then
                    isPMV = True
                    pmvDistance += iu.PMVtoIULength
                End If
            Next
            '共通部分も含めて
            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数
                    target.Limit = getMaxIndoorCount(False, 0D)
                    target.Unit = "Unit"
                ' The value is first tested against the minimum ratio: below it, the minimum
                ' becomes the limit with `IsGreater` set, so the comparison further down flags the
                ' item. Otherwise the maximum becomes the limit. Example: minimum 50, value 45
                ' gives limit 50 and an error; value 120 with maximum 130 gives limit 130 and no
                ' error.
                Case SystemCheckKeys.CapacityRatio_HP_日本用
                    Dim lim As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                    If target.Value < lim Then
                        target.Limit = lim
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, capacityRatio, False)
                    End If
                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    ' `IsError` forced here can still be overwritten by the generic comparison
                    ' further down whenever `target.Limit` is non-zero at that point.
                    If GetCapacityRankRatioLimt(target, ouMaster, capacityRatio) = False Then
                        target.IsError = True
                    End If

                Case SystemCheckKeys.液管総延長_実長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.最遠配管長_実長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.最遠配管長_相当長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.メイン配管最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    target.Limit = target.LimitItem.Limit1
                ' When the outdoor unit sits lower than the indoor units, the second limit from
                ' the limit table applies; every other position uses the first limit.
                Case SystemCheckKeys.Ou_Iu間落差_H1
                    '室外機が下の場合
                    Select Case _tubingSystem.OutdoorunitPosition(False)
                        Case GlobalModule.OuPositions.DownLU, GlobalModule.OuPositions.DownRU
                            target.Limit = target.LimitItem.Limit2
                        Case Else
                            target.Limit = target.LimitItem.Limit1
                    End Select

                Case SystemCheckKeys.Iu間落差_H2
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.限界濃度
                    ' The refrigerant concentration limit comes from the document properties for
                    ' the current refrigerant type, not from the item's limit table.
                    target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
                Case SystemCheckKeys.冷媒量合計
                    target.Limit = ouMaster.LimitRefregarant
                Case SystemCheckKeys.PMV_Iu最大実長
                    If isPMV Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    End If
                Case SystemCheckKeys.PMV_Iu最小実長
                    If isPMV Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        target.IsGreater = True
                    End If
                ' This key and the keys below it have no branch body, so their `Limit` and
                ' `IsGreater` stay as they were on entry, and the comparison below uses that
                ' carried-over limit.
                Case SystemCheckKeys.Ou_馬力合計
                Case SystemCheckKeys.Ou_冷房合計_kW
                Case SystemCheckKeys.Ou_暖房合計_kW
                Case SystemCheckKeys.Iu_冷房定格合計_kW
                Case SystemCheckKeys.Iu_冷房補正合計_kW
                Case SystemCheckKeys.Iu_暖房定格合計_kW
                Case SystemCheckKeys.Iu_暖房補正合計_kW
                Case SystemCheckKeys.Iu_容量コード合計
                Case SystemCheckKeys.Ou_容量コード合計
                Case SystemCheckKeys.室内外容量比
                Case SystemCheckKeys.第一分岐後の最遠実長
                Case SystemCheckKeys.室外機間の最遠相当長LO
                Case SystemCheckKeys.メイン配管最大実長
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

            End Select
            ' A limit of zero means no comparison: `IsError` stays as set earlier. With
            ' `IsLimitMinus`, limit 40 becomes -40 and a value of -45 is an error. With
            ' `IsGreater`, the limit is a minimum. Otherwise it is a maximum: for example, limit
            ' 100 with value 120 is an error.
            If target.Limit <> 0 Then
                Dim lim As Decimal = target.Limit
                If target.IsLimitMinus Then
                    lim = Decimal.Negate(lim)
                    target.IsError = target.Value < lim
                ElseIf target.IsGreater Then
                    target.IsError = target.Value < lim
                Else
                    target.IsError = target.Value > lim
                End If
            End If
            ' The item is only replaced when its order key is already present; an item whose key
            ' is missing is never added here.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results.Item(target.LimitItem.Order) = target
            End If
        End If
    End Sub
#End Region
#Region "ErrorCheck"

    Private Sub Errorcheck_OuPowerWire()
    End Sub
#Region "室内個別系統"
    Private Sub ErrorCheck_FlexAir()
        '機能製御方式がAHU Inter Lockに指定されているIUがある場合、
        '機能製御方式をAHU Inter  Lock以外に指定した場合
        'Ductの場合、Inductの場合にエラー
        'AutoOpen未使用はOK
        If _tubingSystem.isFlexAir Then
            ' The check only runs for flex-air systems that contain at least one indoor unit whose
            ' model has the interlock special action key held in `ahuInterLockKey`.
            Dim ahuInterLockKey As Integer = 9
            If _tubingSystem.IndoorUnits.Where(Function(x) x.Master(False) IsNot Nothing AndAlso x.Master(False).SpecialActionKey = ahuInterLockKey).Any Then
                Dim isError As Boolean = False
                ' A unit without the interlock action whose division key is in `keys` makes the
                ' whole system fail; this hard error takes precedence over the capacity share
                ' check below.
                Dim keys As Integer() = {18, 19, 20, 21}
                Dim iuKeys As Integer() = {24, 25, 26, 27, 28, 29, 30, 31}
                ' A single unit whose division key is in `exKeys` clears `allAutoOpenFlg` and
                ' turns off the capacity share check for the whole system.
                Dim exKeys As Integer() = {214, 215, 216}
                Dim allAutoOpenFlg As Boolean = True
                Dim autoCap As Decimal = 0
                Dim allCap As Decimal = 0
                '強制制御併用でIauto具備の場合、顕熱考慮で25%以上でエラー
                '強制制御併用でIauto非具備の場合の場合、顕熱考慮で5.6%以上でエラー
                For Each _iu As IndoorUnit In _tubingSystem.IndoorUnits
                    ' allCap sums the capacity code of every indoor unit with a model, including
                    ' the interlocked ones, so autoCap/allCap is a share of the whole system.
                    If _iu.Master(False) IsNot Nothing Then allCap += _iu.Master(False).CapacityCode

                    ' `allCap` counts every unit that has a model, but `autoCap` below also needs
                    ' a division, so a unit with a model and no division lowers the share.
                    If _iu.MasterDivision IsNot Nothing AndAlso exKeys.Contains(_iu.MasterDivision.Key) Then
                        allAutoOpenFlg = False
                    End If

                    If _iu.Master(False) IsNot Nothing AndAlso _iu.MasterDivision IsNot Nothing Then
                        If _iu.Master(False).SpecialActionKey = ahuInterLockKey Then
                            autoCap += _iu.Master(False).CapacityCode
                        Else
                            If keys.Contains(_iu.MasterDivision.Key) Then
                                isError = True
                            End If

                            If iuKeys.Contains(_iu.MasterDivision.Key) Then
                                '不要処理
                            End If
                        End If
                    End If
                Next
                ' Both results produce one Critical system entry with no target object; only one
                ' of the two can be added per call.
                If isError Then
                    _descStr = _langUty.GetString("D0063M0372")
                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                    _advStr = _langUty.GetString("D0063M0373")
                    _item.SubMessage = _advStr
                Else
                    '強制制御併用のAuto具備
                    If allAutoOpenFlg AndAlso allCap <> 0 Then
                        ' The share is a percentage rounded to two decimals away from zero.
                        ' Example: `autoCap` 80 and `allCap` 224 give 35.71, which exceeds 30, and
                        ' that number is substituted into the detail text.
                        Dim ratio As Decimal = Math.Round(((autoCap / allCap) * 100), 2, MidpointRounding.AwayFromZero)
                        If ratio > 30 Then
                            _descStr = _langUty.GetString("D0063M0374")
                            Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                            _advStr = _langUty.GetString("D0063M0375")
                            _item.SubMessage = ReplaceErrorText(_advStr, ratio.ToString, "", "")
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "新設/リニューアル"
    ''' <summary>
    ''' リニューアル時の管径チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ErrorCheck_RenewalPipe()
        ' The pipe size check applies only to Japanese builds whose system is marked as renewal,
        ' either by its division or by `RenewalMode`, and which have a main tube to compare
        ' against.
        If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
            If (_tubingSystem.SystemDivision IsNot Nothing AndAlso _tubingSystem.SystemDivision.IsRenewal) OrElse _tubingSystem.RenewalMode Then
                '配管接続のコレクション
                If _tubingSystem.MainTube IsNot Nothing Then

                    '既設本管でチェック
                    Dim myMainSize As Tube.PipeSize = _tubingSystem.MainTube.GetPipeSize
                    Dim errorCollectionTube As New List(Of Object)
                    Dim errorCollectionRiser As New List(Of Object)
                    Dim errorCollectionMainTube As New List(Of Object)
                    Dim errorCollectRiserTube As New List(Of Object)
                    ' Every other tube is compared with the main tube's sizes, so the main tube is
                    ' the reference and is never reported itself.
                    For Each tu As Tube In _tubingSystem.Tubes
                        If tu IsNot _tubingSystem.MainTube Then
                            Dim pipeSize As Tube.PipeSize = tu.GetPipeSize
                            ' Each of the gas, discharge and liquid sizes is compared on its own;
                            ' exceeding the main tube in any one of them is enough to report the
                            ' tube.
                            If pipeSize.Gaz > myMainSize.Gaz OrElse _
                                pipeSize.Discharge > myMainSize.Discharge OrElse _
                                pipeSize.Liquid > myMainSize.Liquid Then
                                errorCollectionTube.Add(tu)
                            End If
                        End If
                    Next
                    ' A riser's tube is tested in the same way and also gets `IsDiameterError`
                    ' set. The riser object itself is put into the same list as the plain tubes,
                    ' so one count covers both.
                    For Each ri As Riser In _tubingSystem.Risers
                        If ri.Tube IsNot Nothing Then
                            Dim pipeSize As Tube.PipeSize = ri.Tube.GetPipeSize
                            If pipeSize.Gaz > myMainSize.Gaz OrElse _
                                pipeSize.Discharge > myMainSize.Discharge OrElse _
                                pipeSize.Liquid > myMainSize.Liquid Then
                                ri.Tube.IsDiameterError = True
                                errorCollectionTube.Add(ri)
                            End If
                        End If
                    Next
                    _advStr = _langUty.GetString("D0063M0488")

                    ' A single Critical entry reports the number of offending objects and points
                    ' at the first one. Example: three tubes and one riser give a count of 4.
                    If errorCollectionTube.Any Then
                        _descStr = _langUty.GetString("D0063M0487")
                        _descStr = ReplaceErrorText(_descStr, errorCollectionTube.Count.ToString, "", "")
                        Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeDiameterForRenewal, _descStr, ErrorLevelKeys.Critical, errorCollectionTube.First)
                        _item.SubMessage = _advStr
                    End If

                End If
            End If

        End If

    End Sub

#End Region

#Region "日本ミニシステム"
    Private Sub ErrorCheck_JapanMini()
        If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
            If _tubingSystem.SystemDivision IsNot Nothing Then
                ' Only the two mini R32 outdoor categories are checked here.
                Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                    Case SystemTypeKeys.MiniR32OU小容量_MINI, SystemTypeKeys.MiniR32OU大容量_MINI
                        'kw、hpで判定差異があればinformation　20150605
                        Dim capaCheckHpStableRatio_InOut As New SystemCheckList.CheckItem
                        Dim CapacityRatio_kW_InOut As New SystemCheckList.CheckItem
                        ' Both stable-ratio items must exist in `_results`; if either is missing,
                        ' the comparison is skipped silently.
                        If _results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_HpStable_InOut, capaCheckHpStableRatio_InOut) Then
                            If _results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_kWStable_InOut, CapacityRatio_kW_InOut) Then
                                Dim kwOrHp As Boolean = False

                                ' The flag becomes True only when exactly one of the horsepower
                                ' and kW ratio checks failed. Agreement, whether both pass or both
                                ' fail, adds nothing, and a disagreement is reported as
                                ' Information, not as an error.
                                If True = (capaCheckHpStableRatio_InOut.IsError = False AndAlso CapacityRatio_kW_InOut.IsError = True) Then
                                    kwOrHp = True
                                ElseIf True = (capaCheckHpStableRatio_InOut.IsError = True AndAlso CapacityRatio_kW_InOut.IsError = False) Then
                                    kwOrHp = True
                                End If
                                If kwOrHp Then
                                    _descStr = _langUty.GetString("D0063M0490")
                                    _advStr = _langUty.GetString("D0063M0491")
                                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Information, Nothing)
                                    _item.SubMessage = _advStr
                                End If
                            End If
                        End If

                        ' This entry is independent of the ratio comparison above and is added
                        ' whenever the renewal type is `OtherRef`, even if no ratio items exist.
                        If _tubingSystem.JPMini_RenewalType = GlobalModule.JPMini_RenewalType.OtherRef Then
                            _descStr = _langUty.GetString("D0063M0492")
                            _advStr = _langUty.GetString("D0063M0493")

                            Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Information, Nothing)
                            _item.SubMessage = _advStr

                        End If


                End Select
            End If
        End If
    End Sub

#End Region

#Region "大換気"
    ''' <summary>
    ''' LargeFreshAirの混在でエラー
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ErrorCheck_LargeFreshAir()
        Dim largeFreshAir As IndoorUnit = Nothing
        ' `LargeFreshAirState` returns the mix state and hands back one offending unit through its
        ' `ByRef` argument; without a unit the entry is not created, because the entry points at
        ' that unit.
        If _tubingSystem.LargeFreshAirState(largeFreshAir) = GlobalModule.FreshAirMixState.Mixed AndAlso largeFreshAir IsNot Nothing Then
            _descStr = _langUty.GetString("D0063M0190")
            Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, largeFreshAir)

            'では以下の内容をエラーリストから参照できるようにして下さい：
            '●●●　FresuAToD　他に混在している機種名 （改行）FType-B　●●●
            _advStr = largeFreshAir.MasterDivision.TypeName.Replace(vbCrLf, "") & " " & _langUty.GetString("D0063M0191") & " "
            ' `String.Join` over a one-element array returns that element unchanged, so the detail
            ' text is the unit's type name with line breaks removed, a localized joining text, and
            ' one localized model name.
            _advStr &= String.Join(", ", {_langUty.GetString("D0104F0007")})
            _item.SubMessage = _advStr
        End If
    End Sub
#End Region

#Region "元弁の能力チェック"
    ''' <summary>
    ''' 配下の室内ユニットの能力がを元弁の能力を超えた場合エラー表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ErrorCheck_ShutoffValve()
        ' Valves whose downstream capacity exceeds their rating are mapped to that downstream
        ' total, which is later shown in the detail text.
        Dim errorcollection As New Dictionary(Of ShutoffValve, Decimal)
        Dim errorInSingleBranch As New List(Of ShutoffValve)
        Dim bundleName As String = _langUty.GetString("D0116F0019")
        '計算前にチェックするよう
        For Each value As ShutoffValve In _tubingSystem.ShutoffValves
            Dim tb As Tube = Nothing
            ' Only a valve whose first outgoing item is a `Tube` is examined; a valve with no
            ' outputs or a non-tube first output is skipped entirely.
            If value.OutItems.Count > 0 Then
                tb = TryCast(value.OutItems.Item(0), Tube)

            End If
            If tb IsNot Nothing Then
                If value.Master IsNot Nothing Then
                    ' The valve's rating is in horsepower unless its model is kW-based, in which
                    ' case its cooling capacity is compared against the cooling-mode kW total of
                    ' the indoor units below the tube. Example: a 10 HP valve feeding 12 HP of
                    ' units is recorded with 12.
                    Dim designkey As CapacityKinds = GlobalModule.CapacityKinds.ByHorsePower
                    Dim designValue As Decimal = value.Master.CapacityHP
                    If value.Master.IskW Then
                        designkey = GlobalModule.CapacityKinds.BykW
                        designValue = value.Master.CoolCapacity
                    End If
                    Dim total As Decimal = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(tb, designkey, CoolHeatKeys.冷房, Nothing)
                    If total > designValue Then
                        errorcollection.Add(value, total)

                    End If
                End If

                ' In three-way systems, a valve whose tube is not a three-way type and leads to
                ' exactly one item is reported if any indoor unit below it is not cooling-only.
                If _tubingSystem.is3way AndAlso tb.Type <> TubeTypes._3Way AndAlso tb.OutItems.Count = 1 Then
                    'Auto以外に存在すればエラー
                    If _tubingSystem.Connection.GetBottomConnectedIndoorUnits(tb, Nothing).Where(Function(iu) iu.IsCoolingOnly = False).Any Then
                        errorInSingleBranch.Add(value)
                    End If
                End If

            End If
        Next
        ' Only one entry is created no matter how many valves failed; it points at the first
        ' recorded valve and shows that valve's total and rating.
        If errorcollection.Any Then
            _descStr = ReplaceErrorText(_langUty.GetString("D0063M0401"), bundleName, "", "")
            Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, errorcollection.Keys.First)
            ' The rating and total are plain numbers followed by the unit text, for example
            ' "12HP", or the capacity unit text from `_unitSet` for kW models.
            Dim capacityBase As String = errorcollection.Keys.First.Master.CapacityHP.ToString
            Dim typeName As String = "HP"
            If errorcollection.Keys.First.Master.IskW Then
                capacityBase = errorcollection.Keys.First.Master.CoolCapacity.ToString
                typeName = _unitSet.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)

            End If

            capacityBase &= typeName
            Dim total As String = errorcollection.First.Value.ToString & typeName
            _advStr = _langUty.GetString("D0063M0400")
            _advStr = ReplaceErrorText(_advStr, bundleName, total, capacityBase)
            _item.SubMessage = _advStr

        End If
        If errorInSingleBranch.Any Then
            Dim limtypeName As String = _langUty.GetString("D0001F0504")

            _descStr = ReplaceErrorText(_langUty.GetString("D0063M0402"), bundleName, limtypeName, "")
            Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, errorInSingleBranch.First)

            _advStr = String.Format(_langUty.GetString("D0063M0311"), bundleName, limtypeName)
            _item.SubMessage = _advStr
        End If

    End Sub

#End Region

#Region "FLEXゾーンモード"
    '「フレキシブルゾーン モード」に指定された室内ユニットが存在しない場合（Optional Models　19～21, 25～31, 218～220のいずれか1台以上が混在している）
    '「フレキシブルゾーン モード」に指定されている室内ユニット が3ゲート切換システムに1 COMBO以上接続されている場合（Model 22～24のいずれか1台以上が混在している）
    Private Sub ErrorCheck_FlexZoneIU()
        'エラー判別
        Dim flexZoneKey As Integer = 0
        If flexZoneKey <> 0 Then
            If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TF OrElse _tubingSystem.ZoningTemperatureControl = ZoningTempControls.DDC_TF Then
                Dim list = _tubingSystem.IndoorUnits.Where(Function(x) x.Master(False) IsNot Nothing AndAlso x.Master(False).SpecialActionKey = flexZoneKey)
                If list.Any AndAlso list.Count <> _tubingSystem.IndoorUnits.Count Then
                    _descStr = _langUty.GetString("D0063M0190")
                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, Me._descStr, ErrorLevelKeys.Critical, Nothing)

                    Dim typestr = _langUty.GetString("D0063M0405")
                    _advStr = String.Format(_langUty.GetString("D0063M0311"), list.First.MasterDivision.TypeName, typestr)
                    _item.SubMessage = _advStr
                End If
            Else
                '既設値込みの値を取得、フレキゾーンは既設込み
                Dim _allValue As Decimal = 0
                Dim _flexValue As Decimal = 0
                For Each _iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If _iu.Master(False) IsNot Nothing Then
                        _allValue += _iu.Master(False).CapacityCode
                        If _iu.Master(False).SpecialActionKey = flexZoneKey Then
                            _flexValue += _iu.Master(False).CapacityCode
                        End If
                    End If
                Next
                If _allValue <> 0 AndAlso _flexValue <> 0 Then
                    Dim dataRatio As Decimal = Math.Round(((_flexValue / _allValue) * 100), 2, MidpointRounding.AwayFromZero)
                    '必要処理は70%未満なら警告
                    If dataRatio < 70 Then
                        Dim diff As String = (100D - dataRatio).ToString
                        _descStr = _langUty.GetString("D0063M0374")
                        Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                        _advStr = _langUty.GetString("D0063M0375")
                        _item.SubMessage = ReplaceErrorText(_advStr, diff, "", "")
                    End If
                End If
            End If
        End If
    End Sub

    '「３ゲート切換ユニット」は１つのBranch Controllerに複数接続するこ とができません。
    Private Sub ErrorCheck_SmartCasseteCount()
        Dim count As Integer = 0
        '２登録
        If _tubingSystem.IsAnySmartCassette_MiNi2Fan(count) Then
            ' `IsAnySmartCassette_MiNi2Fan` returns the unit count through its `ByRef` argument;
            ' up to two units pass, and from three on the count is placed into the detail text.
            If count > 2 Then
                '3ゲート切換が 1台で使用しています
                _descStr = _langUty.GetString("D0063M0403")
                Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                _advStr = _langUty.GetString("D0063M0404")
                _item.SubMessage = ReplaceErrorText(_advStr, count, "", "")
            End If
        End If
    End Sub
#End Region
    Private Sub ErrorCheck_MainPipe_forCarrierME()

    End Sub


    Private Sub ErrorCheck_TevaValue()

        ' The check needs performance data and a one-to-one AHU connection.
        If PerformanceData.Any AndAlso _tubingSystem IsNot Nothing Then
            'AHU判定あり
            If _tubingSystem.IsAHU1on1Connect Then
                ' Both temperature bounds are read from `DefaultValues` under fixed keys; if
                ' either key is absent, no check is made.
                Dim _key As Integer = 94          '温度コードtevaminをとりあえず取得しておく
                Dim _key2 As Integer = 95          '温度コードtevamaxをとりあえず取得しておく
                If DefaultValues.ContainsKey(_key) AndAlso DefaultValues.ContainsKey(_key2) Then
                    Dim _mintemp As Decimal = DefaultValues(_key).Value
                    Dim _maxtemp As Decimal = DefaultValues(_key2).Value

                    ' The bounds and the AHU temperature are all converted from base units to
                    ' display units, so the comparison and the message use the same units.
                    _mintemp = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, _mintemp)
                    _maxtemp = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, _maxtemp)

                    Dim temp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, _tubingSystem.AhuTevaTemperature)

                    If temp < _mintemp OrElse temp > _maxtemp Then
                        _descStr = _langUty.GetString("D0063M0023")
                        Dim unit As String = _unitSet.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
                        Dim _item = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.DesignCondition, _descStr, ErrorLevelKeys.Critical, Nothing)
                        ' The bounds are shown with at most one decimal, for example "5" or
                        ' "27.5", each followed by the temperature unit text.
                        _advStr = _langUty.GetString("D0063M0459")
                        '最小-最大の間
                        _advStr = ReplaceErrorText(_advStr, _mintemp.ToString("0.#") & unit, _maxtemp.ToString("0.#") & unit, "")
                        _item.SubMessage = _advStr


                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' VRF用外気条件チェックリストの無いリージョンではVRFのみとする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckOutdoorCorrect()

        If _tubingSystem.IsVRF Then
            Dim isError As Boolean = False
            Dim regionKey As GlobalModule.FirstRegionKeys = GetBuildRegionKey()
            'チェックリストのリージョンは中国、インドのみ HA0001-V02_外気温度条件設定_チェックリスト.xlsx
            '       "目標外気温度C"	1	32	33.0
            'No.	定数	Region	選択可能連番	中国	インド
            '1	C	Global	32	33
            ' c-India
            '2	C	Global	31	32
            '目標外気温度H"	1	12	5.0	7.0
            'No.	定数	Region	選択可能連番	中国	インド
            '1	C	Global	12	5	7

            If isError Then

                Dim totalCool As Decimal = 0
                Dim totalHeat As Decimal = 0
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.Room Is Nothing Then
                        totalCool += iu.RequiredCooling
                        totalHeat += iu.RequiredHeating
                    Else
                        totalCool += iu.Room.LoadCooling
                        totalHeat += iu.Room.LoadHeating
                    End If
                Next
                If _tubingSystem.IsAHU1on1Connect Then
                    totalCool = _tubingSystem.AhuRequireCooling
                End If
                totalCool = CType(totalCool * (_tubingSystem.OperationalLoad / 100.0D), Decimal)
                totalHeat = CType(totalHeat * (_tubingSystem.OperationalLoad / 100.0D), Decimal)

                Dim targetOu As OutdoorUnit = _tubingSystem.OutdoorUnits.Typical
                If _tubingSystem.CorrectedOUCapacityCool < totalCool Then
                    Dim caUu As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Capacity, _tubingSystem.CorrectedOUCapacityCool, False, False)
                    Dim tlUu As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Capacity, totalCool, False, False)
                    _descStr = _langUty.GetString("D0063M0460")
                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.RequireCool, _descStr, ErrorLevelKeys.Critical, targetOu)
                    _advStr = _langUty.GetString("D0063M0461")
                    _advStr = ReplaceErrorText(_advStr, caUu, tlUu, "")
                    _item.SubMessage = _advStr
                End If

                If _tubingSystem.CorrectedOUCapacityHeat < totalHeat Then
                    Dim caUu As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Capacity, _tubingSystem.CorrectedOUCapacityHeat, False, False)
                    Dim tlUu As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Capacity, totalHeat, False, False)
                    _descStr = _langUty.GetString("D0063M0462")
                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.RequireHeat, _descStr, ErrorLevelKeys.Critical, targetOu)
                    _advStr = _langUty.GetString("D0063M0463")
                    _advStr = ReplaceErrorText(_advStr, caUu, tlUu, "")
                    _item.SubMessage = _advStr
                End If

            End If
        End If
    End Sub

    Private Sub CheckNotHeaderRemocon()
        Dim _reKey As Integer = 0
        ' Each listed region has its own controller key; regions without a key leave `_reKey` at
        ' 0, and for them no check is made.
        Select Case GlobalModule.GetBuildRegionKey
            Case GlobalModule.FirstRegionKeys.Europe
                _reKey = 163
            Case GlobalModule.FirstRegionKeys.Global
                _reKey = 172
            Case GlobalModule.FirstRegionKeys.MiddleEast
                _reKey = 164
            Case GlobalModule.FirstRegionKeys.China
            Case GlobalModule.FirstRegionKeys.Japanese
            Case GlobalModule.FirstRegionKeys.India
            Case GlobalModule.FirstRegionKeys.Africa
        End Select
        If _reKey <> 0 Then
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                ' A unit is flagged only when it has exactly two remote controllers and the first
                ' one has the region's key; that controller's model number goes into the detail
                ' text.
                If iu.RemoteControllers.Count = 2 AndAlso iu.RemoteControllers.Item(0).Key = _reKey Then
                    _descStr = _langUty.GetString("D0063M0226")
                    Dim _item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iu)
                    _advStr = _langUty.GetString("D0063M0472")
                    _advStr = ReplaceErrorText(_advStr, iu.RemoteControllers.Item(0).ModelNumber, "", "")
                    _item.SubMessage = _advStr
                    ' Leaving the loop after the first match means at most one entry per call,
                    ' even if several units are affected.
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region


End Class
