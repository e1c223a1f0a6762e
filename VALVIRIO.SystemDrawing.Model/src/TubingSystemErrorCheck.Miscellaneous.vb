' Collects helpers for the tubing-system error check. They work out how many indoor units the
' system's outdoor unit may take, drop flow-selector checks that have no matching selectors, and
' walk the pipe graph downstream or upstream to find headers, multi-port selectors or the selector
' that feeds an indoor unit. They also turn failed check items into entries in the system's error
' list. Every helper reads the shared _tubingSystem. Entries removed from _results by the skip
' helper are no longer seen by DisplaySystemInformation, which also fills the shared _descStr and
' _advStr. CheckCoolOnly must reset _loopCheckerGetConnectFS before GetConnectFS runs, because
' that list decides which items the walk refuses to revisit.
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck.SystemCheckList.CheckItem
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck.SystemCheckList

Partial Public Class TubingSystemErrorCheck

#Region "未分類"

    ''' <summary>
    '''   最大室内機接続台数の取得
    ''' </summary>
    ''' <returns></returns>
    Private Function getMaxIndoorCount(Optional isNorthAmericaSpl As Boolean = False, Optional h2Value As Decimal = 0) As Integer
        ' Starts at 0, so a system without an outdoor master gets a limit of 0 indoor units.
        Dim result As Integer = 0

        ' All later limits come from this outdoor master, apart from the fixed all-fresh and
        ' DX-kit values.
        Dim ou = _tubingSystem.GetSystemOuMaster
        If ou Is Nothing Then

        Else
            ' In this branch only the control board count matters: for example, 5 boards give 0
            ' and 3 boards give 4.
            If _tubingSystem.ApplyUTypeAFA_NewLogic Then
                ' Uタイプだけど、All Fresh の場合
                ' FS使用可能個数 最大4ユニット
                ' かつ、FS 使用機の場合は使用不可
                If _tubingSystem.ControlBoardCount(False) > 4 Then
                    result = 0
                Else
                    result = 4
                End If
            Else
                ' The all-fresh variants get a fixed limit of 4 without consulting the master
                ' table.
                If _tubingSystem.isUtypeAllFresh OrElse _tubingSystem.isAPtypeAllFresh OrElse _tubingSystem.isUtypeAllFresh_SMMSinfinity Then
                    'FSなし
                    result = 4

                ElseIf _tubingSystem.isUtypeDxKit0to10 Then
                    'Uタイプ Dxキットのときは1台までの接続

                    result = 1
                Else
                    ' HWM制限を求める
                    If GetMaxIndoorCount_ForHWM(result, ou) = False Then

                        'HWM制限なし
                        'ソース側マスタから
                        result = ou.MaxIndoorunits

                    End If

                    ' 2015/11/4 add
                    ' マルチだけど台数制限されていた場合に見直し
                    If ou.MaxIndoorunits2 > 0 AndAlso _tubingSystem.IndoorUnits.Count > ou.MaxIndoorunits Then
                        ' Tiered limits apply once the drawn indoor count already exceeds the
                        ' first tier, and they replace the HWM value too. For example, with limits
                        ' of 48 and 64 and 50 units drawn, the result becomes 64. The third tier
                        ' is used only when the count also exceeds the second.
                        result = ou.MaxIndoorunits2
                        If ou.MaxIndoorunits3 > 0 AndAlso _tubingSystem.IndoorUnits.Count > ou.MaxIndoorunits2 Then
                            result = ou.MaxIndoorunits3
                        End If
                    End If

                    ' The only case is North American with H2 above 49, so the default h2Value of
                    ' 0 never enters it. Capacity codes missing from the inner list keep the limit
                    ' worked out above.
                    Select Case True
                        Case isNorthAmericaSpl AndAlso h2Value > 49
                            '対象の機種は 1ユニットの最大容量制限台数をH2に応じて変動、
                            '容量別に台数の係数は下記
                            '72 : 10
                            '96 : 13
                            '120 : 16
                            '144 : 19
                            '168 : 23
                            '192 : 26
                            '216 : 29
                            '240 : 32
                            '264 : 36
                            '288 : 39
                            '312 : 43
                            '336 : 47
                            '360 : 49
                            '384 : 52
                            '408 : 55
                            '432 : 59
                            '456 : 63
                            '上記以外はソース機の台数係数とする
                            Select Case ou.CapacityCode
                                Case 72
                                    result = 10
                                Case 96
                                    result = 13
                                Case 120
                                    result = 16
                                Case 144
                                    result = 19
                                Case 168
                                    result = 23
                                Case 192
                                    result = 26
                                Case 216
                                    result = 29
                                Case 240
                                    result = 32
                                Case 264
                                    result = 36
                                Case 288
                                    result = 39
                                Case 312
                                    result = 43
                                Case 336
                                    result = 47
                                Case 360
                                    result = 49
                                Case 384
                                    ' Unlike its neighbours, code 384 takes the shared
                                    ' MaxOuCapa_SMMSinfinitAFA value instead of a literal count.
                                    result = MaxOuCapa_SMMSinfinitAFA
                                Case 408
                                    result = 55
                                Case 432
                                    result = 59
                                Case 456
                                    result = 63
                            End Select
                    End Select


                    ' Ver1.1 追加ロジック
                    '   異機種ミックスの新旧混在なの場合、一律、制限を加える
                    '   ただし、
                    '   新機種 ⇒ 全て新機種の仕様はそのまま
                    '   旧機種 ⇒ 室外機は旧機種なんだけど、室内機が新機種のみの場合、旧機種制限をかける
                    Dim b_NewOU As Boolean = _tubingSystem.OutdoorUnits.Any(Function(unit As OutdoorUnit) unit.Master IsNot Nothing AndAlso unit.Master.AgeNumber = GlobalModule.AgeNumber.TypeNew)
                    ' Both flags can be true when old and new outdoor units are mixed; units
                    ' without a master set neither flag.
                    Dim b_OldOU As Boolean = _tubingSystem.OutdoorUnits.Any(Function(unit As OutdoorUnit) unit.Master IsNot Nothing AndAlso unit.Master.AgeNumber <> GlobalModule.AgeNumber.TypeNew)
                    Dim b_NewIU, b_NewSlave, b_OldIU, b_OldSlave As Boolean
                    b_NewIU = False : b_OldIU = False : b_NewSlave = False : b_OldSlave = False
                    ' Each indoor unit sets the IU flags from its master, and the slave flags from
                    ' its remote controllers, schedule timer and wireless sender.
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        If iu.Master(False) IsNot Nothing Then
                            If iu.Master(False).AgeNumber = GlobalModule.AgeNumber.TypeNew Then
                                b_NewIU = True
                            Else
                                b_OldIU = True
                            End If
                        End If
                        If iu.RemoteControllers.Any(Function(rm As FixedRemoteController) rm.AgeNumber = GlobalModule.AgeNumber.TypeNew) Then b_NewSlave = True
                        If iu.RemoteControllers.Any(Function(rm As FixedRemoteController) rm.AgeNumber <> GlobalModule.AgeNumber.TypeNew) Then b_OldSlave = True
                        If iu.ScheduleTimer IsNot Nothing Then
                            Select Case iu.ScheduleTimer.AgeNumber
                                Case GlobalModule.AgeNumber.TypeNew
                                    b_NewSlave = True
                                Case Else
                                    b_OldSlave = True
                            End Select
                        End If
                        If iu.WirelessSender IsNot Nothing Then
                            Select Case iu.WirelessSender.AgeNumber
                                Case GlobalModule.AgeNumber.TypeNew
                                    b_NewSlave = True
                                Case Else
                                    b_OldSlave = True
                            End Select
                        End If

                        ' Scanning stops once both kinds of peripheral are seen, so indoor units
                        ' after that point no longer update b_NewIU or b_OldIU.
                        If b_NewSlave AndAlso b_OldSlave Then Exit For
                    Next

                    ' This flag is always True, so the two comparisons below just test whether
                    ' their bracketed conditions hold.
                    Dim b_ou_iu_All_new As Boolean = True
                    ' All-new needs new outdoor and indoor units and nothing old anywhere; new
                    ' peripherals are not required.
                    If b_ou_iu_All_new = (b_NewOU AndAlso b_NewIU AndAlso Not (b_OldOU OrElse b_OldIU OrElse b_OldSlave)) Then
                        ' 新ユニット仕様 継続
                    Else
                        ' All-old mirrors the all-new test with the flags swapped.
                        If b_ou_iu_All_new = (b_OldOU AndAlso b_OldIU AndAlso Not (b_NewOU OrElse b_NewIU OrElse b_NewSlave)) Then
                            ' 旧ユニット仕様 継続
                        Else
                            ' Any mixture reaches this point and is capped by default value 134
                            ' when it is defined. For example, a limit of 64 and a value of 40
                            ' give 40. If the key is absent, the limit is unchanged.
                            If FixedDatas.DefaultValues.ContainsKey(134) Then
                                Dim temp As Decimal = FixedDatas.DefaultValues(134).Value
                                result = Math.Min(result, temp)
                            End If
                        End If
                    End If

                End If

            End If

        End If

        Return result
    End Function
    ''' <summary>
    '''   オブジェクトに判定されない（空欄）ものが含まれているとき 真
    ''' </summary>
    ''' <param name="objArgs"></param>
    ''' <returns></returns>
    Private Function IsIncludeNothing(ParamArray objArgs() As Object) As Integer

        ' Stops at the first Nothing; an empty argument list gives False.
        Dim result As Boolean = False
        For Each temp As Object In objArgs
            If temp Is Nothing Then
                result = True
                Exit For
            End If
        Next

        ' The Boolean goes out through the Integer return type, so a found Nothing yields -1 and
        ' none yields 0.
        Return result
    End Function

    ''' <summary>
    ''' Counts the flow selectors that the given check item applies to. When none exist, it removes
    ''' the item from _results under its LimitItem.Order key and returns True. Selectors without a
    ''' master are never counted.
    ''' </summary>
    Private Function GetValueSystemCheck_FSInfoHiddenSetting(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys) As Boolean

        Dim isSkipped As Boolean = False
        Dim count As Integer = Integer.MaxValue
        Select Case itemKey
            ' These keys count single (non-multi) selectors of series 3, 1 or 5.
            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長,
                SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長,
                SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4, SystemCheckKeys.FSユニットUシリーズ_Iu間の最大実長,
                SystemCheckKeys.FSユニット_室内機間最大実長
                '対象のFSUが混在の場合は無視するべき
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso Not x.Master.IsMulti AndAlso
                                                               (x.Master.SeriesKey = 3 OrElse x.Master.SeriesKey = 1 OrElse x.Master.SeriesKey = 5)).Count


            ' These keys count only single selectors of series 4.
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長, SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso Not x.Master.IsMulti AndAlso
                                                               x.Master.SeriesKey = 4).Count

            ' This key counts multi selectors with 4 branches, whatever their series.
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti AndAlso
                                                                  x.Master.BranchCount = 4).Count

            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti AndAlso
                                                                  x.Master.BranchCount = 6).Count

            ' Any multi selector keeps the H5 and multi-port length checks alive, even if single
            ' selectors are also present.
            Case SystemCheckKeys.マルチポートFS_Iu最大実長, SystemCheckKeys.マルチFS後の室内間落差H5
                'マルチFSが含まれない場合（H5, マルチポートFS_Iu最大実長 は無視する）
                'FTV-Sと混在する場合があると思われるが、その場合はH5制限は無効化しない
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti).Count
            ' The U-series multi checks need both the branch count and series 1 or 5 to match.
            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti AndAlso
                                                                   x.Master.BranchCount = 4 AndAlso (x.Master.SeriesKey = 1 OrElse x.Master.SeriesKey = 5)).Count

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti AndAlso
                                                                   x.Master.BranchCount = 8 AndAlso (x.Master.SeriesKey = 1 OrElse x.Master.SeriesKey = 5)).Count

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート
                count = _tubingSystem.FlowSelectors.Where(Function(x) x.Master IsNot Nothing AndAlso x.Master.IsMulti AndAlso
                                                                   x.Master.BranchCount = 12 AndAlso (x.Master.SeriesKey = 1 OrElse x.Master.SeriesKey = 5)).Count

            ' Unlisted keys keep Integer.MaxValue, so they are never skipped.
            Case Else
                count = Integer.MaxValue
        End Select
        ' Only an exact count of zero removes the item; one matching selector keeps the check.
        If count = 0 Then
            _results.Remove(target.LimitItem.Order)
            isSkipped = True
        End If

        Return isSkipped
    End Function

    ''' <summary>
    ''' Walks downstream through OutItems depth-first and returns True on reaching a header or a
    ''' multi-port selector, which is then placed in errObj. The checkedList is shared by every
    ''' recursive call so that loops in the graph end.
    ''' </summary>
    Private Function FindDownMFSorHeader(startObj As Object, ByRef errObj As Object, Optional checkedList As List(Of Object) = Nothing) As Boolean
        If checkedList Is Nothing Then checkedList = New List(Of Object)
        Dim result As Boolean = False
        ' An object already visited yields False, which also keeps a shared descendant from being
        ' checked twice.
        If checkedList.Contains(startObj) Then
            Return result
        Else
            checkedList.Add(startObj)
        End If

        Select Case GlobalModule.GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim target As Tube = CType(startObj, Tube)
                ' For tubes each child overwrites result, so only the last child's outcome is
                ' returned, although errObj may still hold a find from an earlier child.
                For Each obj In target.OutItems
                    result = FindDownMFSorHeader(obj, errObj, checkedList)
                Next

            Case ObjectTypeKeys.分岐菅
                Dim target As Branch = CType(startObj, Branch)
                For Each obj In target.OutItems
                    ' Branches OR their children, so a find under any outlet makes the branch
                    ' return True.
                    If FindDownMFSorHeader(obj, errObj, checkedList) Then result = True
                Next

            Case ObjectTypeKeys.シャットオフバルブ
                Dim target As ShutoffValve = CType(startObj, ShutoffValve)
                For Each obj In target.OutItems
                    ' Shutoff valves behave like tubes here: the last outlet's outcome wins.
                    result = FindDownMFSorHeader(obj, errObj, checkedList)
                Next

            Case ObjectTypeKeys.ヘッダー
                ' Any header ends the walk as a find.
                result = True
                errObj = CType(startObj, HeaderJoint)
            Case ObjectTypeKeys.電磁弁
                Dim target As FlowSelector = CType(startObj, FlowSelector)
                ' A single selector ends the walk with False and its outlets are not searched.
                If target.Master.IsMulti = True Then
                    errObj = target
                    result = True
                End If

            ' Triples are not followed and return False.
            Case ObjectTypeKeys.トリプル
                '対象の分岐の出側に3台接続する、もしくはさらにTを含む場合 3分岐の可能性あり

        End Select


        Return result
    End Function

    ''' <summary>
    '''     COOLONLY 機種で吸入配管接続なしのシステムかを判定する
    ''' </summary>
    ''' <returns></returns>
    Private Function CheckCoolOnly(Optional iu As IndoorUnit = Nothing) As Boolean
        ' The system's unit type is checked first; the per-unit path below runs only when it is
        ' not a cool-only type.
        Dim result As Boolean = False
        '親機マスタで判定
        If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
            result = True
        End If

        'H4 、H5長の対応として
        '3分岐接続の室内機IUはCoolOnlyとして扱う（FSに接続されていないIUに対する対策）
        If result = False AndAlso
            iu IsNot Nothing AndAlso
            _tubingSystem.SystemDivision IsNot Nothing AndAlso
            _tubingSystem.SystemDivision.Is3way = True Then

            ' The visit list is cleared first, because GetConnectFS returns Nothing for anything
            ' already listed. A stale list from an earlier unit would make every unit look unfed.
            _loopCheckerGetConnectFS = New List(Of Object)
            ' In a 3-way division, an indoor unit with no selector upstream is treated as
            ' cool-only.
            If GetConnectFS(iu) Is Nothing Then
                result = True
            End If

        End If

        Return result
    End Function
    ''' <summary>
    '''    指定オブジェクトについてFSがあるか調べる
    ''' </summary>
    ''' <param name="item">調べるオブジェクト</param>
    ''' <returns></returns>
    Private Function GetConnectFS(item As Object) As FlowSelector
        ' Items seen earlier in this search give Nothing, so loops in the graph end.
        If _loopCheckerGetConnectFS.Contains(item) Then Return Nothing  '無限ループ防止


        ' The item is recorded before the Nothing test, so one Nothing entry can sit in the list.
        _loopCheckerGetConnectFS.Add(item)

        Dim result As FlowSelector = Nothing
        If item Is Nothing Then
            Return result

        Else
            Select Case GlobalModule.GetObjectType(item)
                Case ObjectTypeKeys.室内機
                    Dim targetIU As IndoorUnit = CType(item, IndoorUnit)
                    ' Only an indoor unit with exactly one inlet is followed upstream.
                    If targetIU.InItems.Count = 1 Then
                        result = GetConnectFS(targetIU.InItems(0))
                    End If
                Case ObjectTypeKeys.電磁弁
                    ' Reaching any flow selector ends the search with it, whether single or multi.
                    result = CType(item, FlowSelector)
                Case ObjectTypeKeys.配管
                    Dim targetTube As Tube = CType(item, Tube)
                    ' A main tube ends the search with Nothing, as does a tube with no inlet or
                    ' several inlets.
                    If Not targetTube.IsMainTube AndAlso targetTube.InItems.Count = 1 Then
                        result = GetConnectFS(targetTube.InItems(0))
                    End If

                Case ObjectTypeKeys.分岐菅

                    Dim targetBr As Branch = CType(item, Branch)

                    ' Each inlet overwrites result, so the last inlet's answer is the one
                    ' returned. Headers and shutoff valves below work the same way.
                    For Each branchItem In targetBr.InItems
                        result = GetConnectFS(branchItem)
                    Next


                Case ObjectTypeKeys.ヘッダー
                    Dim targetHeader As HeaderJoint = CType(item, HeaderJoint)

                    For Each headerInItem In targetHeader.InItems
                        result = GetConnectFS(headerInItem)
                    Next

                Case ObjectTypeKeys.シャットオフバルブ
                    Dim targetSOV As ShutoffValve = CType(item, ShutoffValve)

                    For Each sovInItem In targetSOV.InItems
                        result = GetConnectFS(sovInItem)
                    Next

                ' Heat-exchange units, ice-storage units and triples are not searched, so they
                ' return Nothing.
                Case ObjectTypeKeys.全熱交換ユニット
                Case ObjectTypeKeys.氷蓄熱ユニット
                Case ObjectTypeKeys.トリプル
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    '''     例外設定のある室外機容量コードの取得
    ''' </summary>
    ''' <returns></returns>
    Private Function GetOutdoorCapacityCode() As Decimal
        ' Returns the master's capacity code, or 0 when no outdoor master exists.
        Dim result As Decimal
        Dim ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        If ou Is Nothing Then Return 0

        result = ou.CapacityCode

        Return result
    End Function

#End Region '未分類

#Region "ツール"

    ''' <summary>
    ''' Passes orgValue through only while PipingRuleCheck is on. For example, 12.5 stays 12.5 with
    ''' the rule check and becomes 0 without it.
    ''' </summary>
    Private Function GetValueWithRule(orgValue As Decimal) As Decimal
        Dim result As Decimal = 0

        If PipingRuleCheck Then
            result = orgValue
        Else

        End If

        Return result
    End Function


    ''' <summary>
    ''' Adds one System Information entry to the error list for each failed check item that has text
    ''' in _sysInfoDic. The severity, the identifier object and the choice of text depend on the
    ''' item key.
    ''' </summary>
    Private Sub DisplaySystemInformation()
        'OSコレクター内にある制限値を超えてる値をエラーリストに追加
        Dim tempLevel As ErrorLevelKeys = ErrorLevelKeys.Critical
        ' Items without a _sysInfoDic entry are ignored, so every lookup below finds its key.
        For Each chkItem In (From ci As SystemCheckList.CheckItem In _results.Values Where ci.IsError = True AndAlso _sysInfoDic.ContainsKey(CType(ci.ItemKey, SystemCheckKeys)))

            ' Keys above 10000 are never shown here.
            If chkItem.ItemKey > 10000 Then
                Continue For
            End If

            ' The level is reset for each item, because a Warning set for the previous item would
            ' otherwise carry over.
            tempLevel = ErrorLevelKeys.Critical

            Dim tempIdentifier As Object = Nothing
            Dim isGreaterMode As Boolean = False

            Select Case chkItem.ItemKey
                Case 1045, 1047 'シングルFS 分岐後総配管長実長（冷・暖）
                    ' These two keys are not shown when SystemDivisionKey is 701.
                    If _tubingSystem.SystemDivisionKey = 701 Then Continue For

                Case 1043, 1044 'PMV長 早暖房・通常 
                    ' The error is tied to the first PMV-connected indoor unit whose PMV length
                    ' equals the reported value; if none matches, the identifier stays Nothing.
                    For Each tempIU In _tubingSystem.IndoorUnits
                        If tempIU.PMVConnect AndAlso tempIU.PMVtoIULength = chkItem.Value Then
                            tempIdentifier = tempIU
                            Exit For
                        End If
                    Next

                Case 1077, 1083
                    ' These keys are reported as warnings instead of critical errors.
                    tempLevel = ErrorLevelKeys.Warning


                Case 1013, 1078, 1079
                    '　2015/1/20 add ----------
                    '　TFフェーズⅠでは上記コードはいずれもLimit以下のケースに対応した条件となります
                    '　H系統の判定が仕変されれば、また条件は逆になる可能性有り
                    If chkItem.IsGreater = False Then
                        ' For these keys a below-limit result selects the second text set.
                        isGreaterMode = True
                    End If
                    ' -------------------------------

                Case 1003
                    If chkItem.IsGreater = True Then


                        ' For this key the second text set is used only when the value is above
                        ' the limit.
                        isGreaterMode = True
                    End If

                Case 1089, 1090
                    If chkItem.IsGreater = True Then
                        isGreaterMode = True
                    End If
                Case 1088

                    ' The second text set is used when the limit applied was the item's second
                    ' limit.
                    If chkItem.Limit = chkItem.LimitItem.Limit2 Then isGreaterMode = True

                ' The error is tied to the indoor unit with the largest pressure loss; ties keep
                ' the first unit, and if no loss is above zero the identifier is Nothing.
                Case 1080
                    tempIdentifier = Nothing
                    Dim pl As Decimal = 0.0
                    For Each iu In _tubingSystem.IndoorUnits
                        If iu.PressureLoss > pl Then
                            tempIdentifier = iu
                            pl = iu.PressureLoss
                        End If
                    Next
                Case 1038

                    '　2016/7/11　add
                    'ガス管配管を仮定したエラーは冷媒がR32タイプの場合は表示をしない
                    If _tubingSystem.isR32VRF Then Continue For

            End Select

            ' Des2 and Adv2 hold the alternate wording; otherwise Des and Adv are used.
            If isGreaterMode = True Then
                _descStr = _sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Des2
                _advStr = _sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Adv2
            Else
                _descStr = _sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Des
                _advStr = _sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Adv
            End If

            ' Without a physical unit these plain ToString values are shown as they are.
            Dim tempValueText As String = chkItem.Value.ToString
            Dim tempLimitText As String = chkItem.Limit.ToString
            ' Values are stored in base units and get converted with unit text. Items whose unit
            ' is none show the raw number.
            If _sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Unit <> PhysicalUnitType.none Then
                tempValueText = _unitSet.BaseUnitToUnitWithUnitText(_sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Unit, chkItem.Value, False, False)
                tempLimitText = _unitSet.BaseUnitToUnitWithUnitText(_sysInfoDic(CType(chkItem.ItemKey, SystemCheckKeys)).Unit, chkItem.Limit, False, False)
            End If

            Dim tempTextStr As String = ""
            ' Only this key supplies the item's own text for the $3 placeholder and its own
            ' identifier.
            If chkItem.ItemKey = 1052 Then
                tempTextStr = chkItem.ItemText
                tempIdentifier = chkItem.Identifier
            End If

            ' In the advice text, $1 becomes the value and $2 the limit; for item 1052 only, $3
            ' becomes the item text.
            _advStr = ReplaceErrorText(_advStr, tempValueText, tempLimitText, tempTextStr)

            ' The description becomes the main message and the filled advice its sub-message.
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemInforMation, _descStr, tempLevel, tempIdentifier).SubMessage = _advStr

        Next
    End Sub


    ''' <summary>
    '''    エラーテキスト文字列の置換え
    ''' </summary>
    ''' <param name="Base"></param>
    ''' <param name="fact1"></param>
    ''' <param name="fact2"></param>
    ''' <param name="fact3"></param>
    ''' <returns></returns>
    Public Function ReplaceErrorText(Base As String, fact1 As String, Optional fact2 As String = "", Optional fact3 As String = "") As String
        ' A Nothing or empty Base is returned unchanged.
        Dim result As String = Base
        If Base IsNot Nothing AndAlso Base.Length > 0 Then
            ' A factor replaces its placeholder only when it is non-empty, so an empty fact2
            ' leaves "$2" in the text. For example, "Max $2, now $1" with "80 m" and "60 m" gives
            ' "Max 60 m, now 80 m".
            If fact1.Length > 0 Then
                result = result.Replace("$1", fact1)
            End If
            If fact2.Length > 0 Then
                result = result.Replace("$2", fact2)
            End If
            If fact3.Length > 0 Then
                ' $1 and $2 are replaced first, so a placeholder contained in an earlier factor's
                ' text is replaced as well.
                result = result.Replace("$3", fact3)
            End If
        End If
        Return result
    End Function


#End Region 'ツール

End Class
