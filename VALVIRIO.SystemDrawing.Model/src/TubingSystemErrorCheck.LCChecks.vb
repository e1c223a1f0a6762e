' Builds the measured values and the allowed limits for system check items on LC and RAC tubing
' systems. GetValueSystemCheck_ForLC fills target.Value from the units, tubes and connections of
' _tubingSystem. SystemCheckByKey_LC_Common fills target.Limit from the outdoor unit's fixed data,
' the item's check table, the LC set type and the build region.
' SystemCheckByKey_LC_DigitalInverter runs the common limit step, overrides some limits by rated
' cooling and region, and then calls SetLcErrorJudgment, so the limit is final before the judgment
' runs. Items that do not apply to a split single set are taken out of _results by their
' LimitItem.Order.
Option Explicit On

Imports Belnedex.Win.Drawing

Partial Public Class TubingSystemErrorCheck

#Region "LC用チェック"
    ''' <summary>
    ''' Returns True when itemKey is handled here, even if no value could be computed, and leaves
    ''' target.Value as it was whenever the data it needs is absent.
    ''' </summary>
    Private Function GetValueSystemCheck_ForLC(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys) As Boolean
        ' Systems that are neither LC nor RAC are left to other checks by returning False at once.
        If Not _tubingSystem.IsLC AndAlso Not _tubingSystem.IsRAC Then
            Return False
        End If
        Dim isProcessed As Boolean = False
        Dim idf As Boolean = False
        Dim dataLc As FixedDatas.LCDetailData = Nothing
        If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
            ' The LC detail row is keyed by the typical outdoor unit's master key and the first
            ' indoor unit's Master(False) key; idf stays False when either list is empty or the
            ' lookup fails.
            If _tubingSystem.OutdoorUnits.Any AndAlso _tubingSystem.IndoorUnits.Any Then
                idf = _tubingSystem.GetLCDetailData(dataLc, _tubingSystem.OutdoorUnits.Typical.Master.Key,
                                                    _tubingSystem.IndoorUnits.First().Master(False).Key)
            End If
        End If
        Select Case itemKey
            Case SystemCheckKeys.Ou_冷房合計_kW
                ' When the detail row is missing, the item is still reported as processed, but its
                ' value is not set.
                If idf Then
                    target.Value = dataLc.CoolRated
                End If
                isProcessed = True
            Case SystemCheckKeys.Ou_暖房合計_kW
                If idf Then
                    target.Value = dataLc.HeatRated
                End If
                isProcessed = True
                'LCでは通常ならないデータ
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                If idf Then
                    target.Value = dataLc.CoolRated
                End If
                isProcessed = True
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                ' The corrected capacity is taken from the first indoor unit only, not summed over
                ' all units.
                If _tubingSystem.IndoorUnits.Count > 0 Then
                    target.Value = _tubingSystem.IndoorUnits.ItemAt(0).CorrectedCooling
                End If
                isProcessed = True
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                If idf Then
                    target.Value = dataLc.HeatRated
                End If
                isProcessed = True
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                If _tubingSystem.IndoorUnits.Count > 0 Then
                    target.Value = _tubingSystem.IndoorUnits.ItemAt(0).CorrectedHeating
                End If
                isProcessed = True
            ' The value is the spread between the longest and shortest branch tubes, and the
            ' branches that are read depend on LcType.
            Case SystemCheckKeys.分岐管間差の最大長_LC用
                isProcessed = True
                Dim val As Decimal = Decimal.Zero
                ' Without a typical outdoor unit with a master, val stays zero and the value is
                ' not written.
                If _tubingSystem.OutdoorUnits.Count > 0 AndAlso
                    _tubingSystem.OutdoorUnits.Typical IsNot Nothing AndAlso
                    _tubingSystem.OutdoorUnits.Typical.Master IsNot Nothing Then
                    Select Case _tubingSystem.LcType
                        Case GlobalModule.LCType.SplitTwin,
                             GlobalModule.LCType.SplitTriple
                            Dim tub As Tube
                            Dim listTube As New List(Of Decimal)
                            Dim errorHasNotPMV As Boolean = False
                            ' For twin and triple sets, each indoor unit's own connecting tube is
                            ' collected, but main tubes are skipped.
                            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                                tub = iu.GetConnectTube
                                If tub IsNot Nothing Then
                                    If tub.IsMainTube = False Then
                                        listTube.Add(tub.Length)
                                    End If
                                Else
                                    errorHasNotPMV = True
                                    Exit For
                                End If

                            Next
                            If errorHasNotPMV = False Then
                                ' The number of branch tubes must match the set exactly, 2 for
                                ' twin and 3 for triple; any other count is treated like a missing
                                ' tube.
                                Select Case _tubingSystem.LcType
                                    Case GlobalModule.LCType.SplitTwin
                                        If listTube.Count = 2 Then
                                        Else
                                            errorHasNotPMV = True
                                        End If
                                    Case GlobalModule.LCType.SplitTriple
                                        If listTube.Count = 3 Then
                                        Else
                                            errorHasNotPMV = True
                                        End If
                                End Select
                            End If
                            If errorHasNotPMV = False Then
                                ' Example: twin branch lengths 12.5 and 8.0 give 12.5 - 8.0 = 4.5.
                                val = listTube.Max - listTube.Min
                            Else
                                val = Decimal.Zero
                            End If
                        ' Double twin measures from each indoor unit up to the main tube through
                        ' the connection graph, and it needs exactly four lengths.
                        Case GlobalModule.LCType.SplitDoubleTwin
                            Dim listTube As New List(Of Decimal)
                            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                                listTube.Add(_tubingSystem.Connection.GetTopConnectedTubeLength(iu, _tubingSystem.MainTube, False, Nothing))
                            Next
                            If listTube.Count = 4 Then
                                val = listTube.Max - listTube.Min
                            Else
                                val = Decimal.Zero
                            End If
                    End Select
                End If
                ' A zero spread, which is also the result of every failure path above, is not
                ' written, so equal branch lengths leave the previous value in place.
                If val <> Decimal.Zero Then
                    target.Value = val
                End If
            ' The shortest connected length from the first outdoor unit to any indoor unit.
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                isProcessed = True
                If _tubingSystem.OutdoorUnits.Any Then
                    Dim ou As OutdoorUnit = _tubingSystem.OutdoorUnits.First
                    ' Starting at Decimal.MaxValue makes the first length always win; with no
                    ' indoor units, Decimal.MaxValue itself is written.
                    Dim len As Decimal = Decimal.MaxValue
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        len = Math.Min(len, _tubingSystem.Connection.GetTopConnectedTubeLength(iu, ou, False, Nothing))
                    Next
                    target.Value = len
                    ' Pairs with the MinRealLength limit that SystemCheckByKey_LC_Common sets for
                    ' this key.
                    target.IsGreater = True
                End If
            ' Highest indoor height: each unit's Elevation, plus its PMVElevation when a PMV is
            ' connected and that offset is positive.
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                isProcessed = True
                Dim lev As Decimal = Decimal.MinValue
                ' Example: Elevation 3.0 with PMV offset 1.5 gives 4.5, but with offset -1.0 it
                ' stays 3.0; with no indoor units, Decimal.MinValue is written.
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    Dim levIu As Decimal = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation > Decimal.Zero Then
                            levIu += iu.PMVElevation
                        End If
                    End If
                    lev = Math.Max(lev, levIu)
                Next
                target.Value = lev
            ' Lowest indoor height, the mirror of the case above: only negative PMV offsets are
            ' added, so Elevation -2.0 with offset -1.0 gives -3.0.
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                isProcessed = True
                Dim lev As Decimal = Decimal.MaxValue
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    Dim levIU As Decimal = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation < Decimal.Zero Then
                            levIU += iu.PMVElevation
                        End If
                    End If
                    lev = Math.Min(lev, levIU)
                Next
                target.Value = lev
                ' Marks the limit of this item as one that applies on the negative side, matching
                ' a value that is normally below zero.
                target.IsLimitMinus = True
            ' The longest real length from the last branch to an indoor unit, over the indoor
            ' units that pass the filters below.
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                isProcessed = True
                Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
                ' Unlike the other cases, this returns False when the fixed outdoor unit is
                ' missing, although isProcessed was already set.
                If ou Is Nothing Then
                    Return False
                End If
                Dim chTable As SysCheckTableKeys = CType(target.LimitItem.SystemCheckTableKey, SysCheckTableKeys)
                Dim is1 As Boolean = IsConnect_LCSetType(ou, GlobalModule.LCType.SplitSingle)
                ' A split single set has no end branch, so its result row is dropped from _results
                ' and nothing is measured.
                If is1 Then
                    _results.Remove(target.LimitItem.Order)
                    Return isProcessed
                End If
                If _tubingSystem.IndoorUnits.Count = 1 Then
                    '1台だけならチェックは行わない
                    Return isProcessed
                End If
                ''全てのBSUから下流に分岐やOUへ繋がるIUを検索し、どの位置にもないものを検索する
                Dim listBsu As New List(Of IndoorUnit)
                ' Indoor units below any flow selector whose master SeriesKey is 4 go into
                ' listBsu, and those units are left out of the maximum.
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing AndAlso
                        fs.Master.SeriesKey = 4 Then
                        listBsu.AddRange(_tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing))
                    End If
                Next
                Dim maxHeight As Decimal = Decimal.Zero
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If listBsu.Contains(iu) = False Then
                        'BSUでないIU
                        Dim dicTypeList As New Dictionary(Of ObjectTypeKeys, List(Of Integer))
                        ' The dictionary passed in is read afterwards for 電磁弁 entries, which hold
                        ' flow selector indexes on the path up to the branch.
                        Dim len1 As Decimal = _tubingSystem.Connection.GetUpUntilBranchLength(iu, False, dicTypeList)
                        Dim isTargetIu As Boolean = False
                        ' When the path holds 電磁弁 entries, the unit counts only if one of those
                        ' flow selectors has master SeriesKey 1, 3 or 5.
                        If dicTypeList.ContainsKey(ObjectTypeKeys.電磁弁) Then
                            For Each idx As Integer In dicTypeList(ObjectTypeKeys.電磁弁)
                                If _tubingSystem.FlowSelectors.Contains(idx) AndAlso
                                    _tubingSystem.FlowSelectors(idx).Master IsNot Nothing Then
                                    If _tubingSystem.FlowSelectors(idx).Master.SeriesKey = 3 OrElse
                                        _tubingSystem.FlowSelectors(idx).Master.SeriesKey = 1 OrElse
                                        _tubingSystem.FlowSelectors(idx).Master.SeriesKey = 5 Then
                                        isTargetIu = True
                                    End If
                                End If
                            Next
                        Else
                            ' A path with no 電磁弁 entry always counts.
                            isTargetIu = True
                        End If
                        If isTargetIu Then
                            ' maxHeight starts at zero, so the written value is never negative and
                            ' is zero when no unit qualifies.
                            maxHeight = Math.Max(maxHeight, len1)
                        End If
                    End If
                Next
                target.Value = maxHeight
        End Select
        Return isProcessed
    End Function

    ''' <summary>
    ''' Sets target.Limit for one LC check item and returns whether itemKey belongs to the LC set.
    ''' Many keys only return True here, so their limit stays as the caller left it.
    ''' </summary>
    Private Function SystemCheckByKey_LC_Common(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys) As Boolean
        Dim isProcessed As Boolean = False
        ' Both ou and ouf come from GetLC_FixedOutdoorUnit, and a missing unit makes every key
        ' unprocessed.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If ou Is Nothing Then
            Return isProcessed
        End If
        Dim ouf As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If ouf Is Nothing Then
            Return isProcessed
        End If
        Dim chTable As SysCheckTableKeys = CType(target.LimitItem.SystemCheckTableKey, SysCheckTableKeys)
        ' Each flag tells whether the fixed outdoor unit is connected as that LC set type. Later
        ' Select Case True blocks test them in a fixed order, so is1 takes priority over isChk,
        ' and isChk over is2db.
        Dim is1 As Boolean = IsConnect_LCSetType(ouf, GlobalModule.LCType.SplitSingle)
        Dim is2 As Boolean = IsConnect_LCSetType(ouf, GlobalModule.LCType.SplitTwin)
        Dim is3 As Boolean = IsConnect_LCSetType(ouf, GlobalModule.LCType.SplitTriple)
        Dim is2db As Boolean = IsConnect_LCSetType(ouf, GlobalModule.LCType.SplitDoubleTwin)
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                isProcessed = True
            Case SystemCheckKeys.Iu_接続台数
                ' A count limit is set only for the listed check tables; for other tables the key
                ' is still processed but target.Limit is untouched.
                Select Case chTable
                    Case SysCheckTableKeys.LC_DigitalInverter,
                         SysCheckTableKeys.LC_SDI_orSMMS_uAFA,
                         SysCheckTableKeys.LC_DigitalInverterBIG,
                         SysCheckTableKeys.LC_DigitalInverter_R32,
                         SysCheckTableKeys.LC_SuperDigitalInverter_R32
                        target.Limit = getMaxIndoorCount(False, Decimal.Zero)
                        target.Unit = "Unit"
                    Case Else
                        'do nothing
                End Select
                isProcessed = True
            Case SystemCheckKeys.Ou_冷房合計_kW
                '記憶域
                isProcessed = True
            Case SystemCheckKeys.Ou_暖房合計_kW
                '記憶域
                isProcessed = True
                'LCでは通常ならないデータ
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                '記憶域
                isProcessed = True
                'LCでは通常ならないデータ
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                '記憶域
                isProcessed = True
            Case SystemCheckKeys.最遠配管長_実長
                ' The real-length limit comes straight from the fixed outdoor unit; the
                ' DigitalInverter path may overwrite it afterwards by region and rated cooling.
                target.Limit = ou.MaxRealLength
                isProcessed = True
            Case SystemCheckKeys.第一分岐後の最遠実長
                ' Only a double twin has a first branch followed by further branches. For every
                ' other set, the row is removed and the limit is zeroed.
                If is2db Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    _results.Remove(target.LimitItem.Order)
                    target.Limit = Decimal.Zero
                End If
                isProcessed = True
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' isChk is True for twin or triple sets.
                Dim isChk As Boolean = False
                If is2 Then
                    isChk = True
                End If
                If is3 Then
                    isChk = True
                End If
                isProcessed = True
                ' Each check table repeats the same two-stage pattern: a region filter whose
                ' listed regions fall through to the set-type choice, then Limit1 or Limit2 by set
                ' type.
                Select Case chTable
                    Case SysCheckTableKeys.LC_DigitalInverter
                        ' The empty region branches act only as a pass filter; both listed pairs
                        ' reach the Select Case True below.
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                ' Any other region jumps to OTHER at the end of the outer Select,
                                ' which leaves target.Limit unchanged while isProcessed is already
                                ' True.
                                GoTo OTHER
                        End Select
                        ' Select Case True runs the first branch whose flag is True, so a split
                        ' single is removed even if another flag is also set.
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SDI_orSMMS_uAFA
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    ' The BIG and StablePowerInverter tables also allow double twin sets, with
                    ' their own limit taken from Limit2.
                    Case SysCheckTableKeys.LC_DigitalInverterBIG
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case is2db
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    ' The R32 tables pass a different region set, which includes Africa, unlike
                    ' the tables above.
                    Case SysCheckTableKeys.LC_DigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SuperDigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_StablePowerInverter
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case is2db
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case Else
                        target.Limit = Decimal.Zero
                End Select
            Case SystemCheckKeys.Ou_Iu間落差_H1
                '記憶域
                isProcessed = True
            Case SystemCheckKeys.Iu間落差_H2
                isProcessed = True
                ' Same pattern as the end-branch length, but twin and triple sets share Limit1
                ' directly.
                Select Case chTable
                    Case SysCheckTableKeys.LC_DigitalInverter
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case is2,
                                 is3
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SDI_orSMMS_uAFA
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case is2,
                                 is3
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_DigitalInverterBIG
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            ' For the BIG table, double twin uses Limit1 here, not Limit2 as it
                            ' does for the length checks.
                            Case is2,
                                 is3,
                                 is2db
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_DigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case is2,
                                 is3
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SuperDigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case is2,
                                 is3
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_StablePowerInverter
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            ' Every multi-unit set type gets Limit1 under this table.
                            Case is2
                                target.Limit = target.LimitItem.Limit1
                            Case is3
                                target.Limit = target.LimitItem.Limit1
                            Case is2db
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    ' Fixed-speed sets have no height limit between indoor units, so the limit is
                    ' zeroed with no region filter.
                    Case SysCheckTableKeys.LC_FixedSpeed
                        target.Limit = Decimal.Zero
                        isProcessed = True
                    Case Else
                        'do nothing
                End Select
            Case SystemCheckKeys.限界濃度
                ' The limit density depends on the document's properties and on the refrigerant
                ' type held in _refrigerantType.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
                isProcessed = True
                'LCでは通常のエラーチェックを行わない
            Case SystemCheckKeys.追加冷媒量
                isProcessed = True
            Case SystemCheckKeys.冷媒量合計
                isProcessed = True
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                ' The minimum length applies only while the document's piping rule check is on;
                ' otherwise zero is written.
                If _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked = True Then
                    target.Limit = ouf.MinRealLength
                Else
                    target.Limit = Decimal.Zero
                End If
                isProcessed = True
            Case SystemCheckKeys.分岐管間差の最大長_LC用
                ' The limit choice here copies the end-branch block, with Limit1 for twin or
                ' triple and Limit2 for double twin where the table allows it.
                Dim isChk As Boolean = False
                If is2 Then
                    isChk = True
                End If
                If is3 Then
                    isChk = True
                End If
                isProcessed = True
                Select Case chTable
                    Case SysCheckTableKeys.LC_DigitalInverter
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SDI_orSMMS_uAFA
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_DigitalInverterBIG
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global
                            Case GlobalModule.FirstRegionKeys.China,
                                 GlobalModule.FirstRegionKeys.Japanese
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case is2db
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_DigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_SuperDigitalInverter_R32
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Global,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case SysCheckTableKeys.LC_StablePowerInverter
                        Select Case GlobalModule.GetBuildRegionKey()
                            Case GlobalModule.FirstRegionKeys.Europe,
                                 GlobalModule.FirstRegionKeys.Africa
                            Case Else
                                GoTo OTHER
                        End Select
                        Select Case True
                            Case is1
                                target.Limit = Decimal.Zero
                                _results.Remove(target.LimitItem.Order)
                            Case isChk
                                target.Limit = target.LimitItem.Limit1
                            Case is2db
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = Decimal.Zero
                        End Select
                    Case Else
                        target.Limit = Decimal.Zero
                End Select
' Target of every GoTo OTHER; reaching it ends the item without any more limit changes.
OTHER:
        End Select
        Return isProcessed
    End Function

    ''' <summary>
    ''' Limit step for digital inverter LC sets: it needs both the fixed outdoor unit and its LC
    ''' detail row, and it stops without any judgment when either is missing.
    ''' </summary>
    Private Sub SystemCheckByKey_LC_DigitalInverter(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If ou Is Nothing Then
            Return
        End If
        Dim ret As Boolean
        Dim dataLc As FixedDatas.LCDetailData = Nothing
        ' The detail row is looked up by the outdoor unit key alone, with -1 passed in place of an
        ' indoor key.
        ret = _tubingSystem.GetLCDetailData(dataLc, ou.Key, -1)
        If ret = False Then
            Return
        End If

        ' The common limits are set first, so the region rule below can overwrite them; the
        ' Boolean result is not used here.
        SystemCheckByKey_LC_Common(target, itemKey)
        Select Case itemKey
            ' The equivalent-length item keeps whatever limit the common step left.
            Case SystemCheckKeys.最遠配管長_相当長
            Case SystemCheckKeys.最遠配管長_実長, SystemCheckKeys.Ou_冷房合計_kW
                ' Both keys pick the limit from rated cooling: in Europe, Global and Africa, a
                ' rating below Condi1 gives Limit1, and otherwise Limit2.
                Select Case GlobalModule.GetBuildRegionKey()
                    Case GlobalModule.FirstRegionKeys.Europe,
                         GlobalModule.FirstRegionKeys.Global,
                         GlobalModule.FirstRegionKeys.Africa
                        ' Example: with Condi1 = 10, CoolRated 8 gives Limit1, and CoolRated 10
                        ' gives Limit2, because the test is strictly less than.
                        If dataLc.CoolRated < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    ' India always uses Limit1, and every other region gets a zero limit.
                    Case GlobalModule.FirstRegionKeys.India
                        target.Limit = target.LimitItem.Limit1
                    Case GlobalModule.FirstRegionKeys.China,
                         GlobalModule.FirstRegionKeys.Japanese
                        target.Limit = Decimal.Zero
                    Case Else
                        target.Limit = Decimal.Zero
                End Select
        End Select
        ' The judgment runs for every itemKey, with the limit as set by the steps above.
        SetLcErrorJudgment(target)
    End Sub

#End Region

End Class
