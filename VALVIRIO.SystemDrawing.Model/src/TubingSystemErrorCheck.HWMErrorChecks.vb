' Error checks on a tubing system's hot-water-module indoor units, all reading the shared
' _tubingSystem. Each check reports problems by adding ErrorListItem entries, either directly
' through _tubingSystem.ErrorLists.Add or through SetHWMErrorMessage, with text looked up through
' _langUty and staged in the shared _descStr and _advStr fields. The checks cover units whose
' masters forbid combination with other unit types, branches below flow selectors that feed both
' hot-water modules and other units, hot-water modules with no flow selector above them, single
' flow selectors of SeriesKey 3, hot-water module counts, and the ratio of hot-water capacity to
' outdoor capacity. The Boolean checks return True once they have recorded an error.
' ErrChk_HWM_ConnectionCapacity instead passes the summed capacity back through a ByRef argument.
' Three filter predicates split hot-water modules by master division key for the counting check.
Imports System.Runtime.CompilerServices

Partial Public Class TubingSystemErrorCheck

#Region "Declarations"

#End Region

#Region "HWM-Errorchecks"
    ''' <summary>
    ''' Builds conflict groups, each keyed by a head unit and holding the units that conflict with
    ''' it, then raises one critical system error per head listing the conflicting type names. A
    ''' unit already listed as the target of an earlier group is skipped both as a head and as a
    ''' target. As a result, each conflicting pair is reported once, from whichever unit comes first
    ''' in IndoorUnits order.
    ''' </summary>
    Private Sub Errorcheck_HWM_ConfrictIuTypes()

        ' Maps a head unit's Key to the Keys of its conflicting targets; only the Values are
        ' scanned for membership.
        Dim confrictTable As New SortedList(Of Integer, List(Of Integer))

        ' Holds, for each head unit, the distinct MasterDivision.TypeName values of its targets;
        ' the lists are joined into the sub-message later.
        Dim Errdic As New Dictionary(Of IndoorUnit, List(Of String))

        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits

            Dim idx As Integer = iu.Master(False).DivisionKey

            If iu.Master(False) Is Nothing Then
                Continue For
            End If
            If iu.MasterDivision Is Nothing Then
                Continue For
            End If
            ' Units whose master lists no forbidden types cannot head a group, even hot-water
            ' modules, which are matched by division key below.
            If iu.Master(False).NotCombinedTypes.Count <= 0 Then
                Continue For
            End If

            '同じグループ内に既に別のIUが入っていれば何もしない
            Dim validate As Boolean = False
            ' Linear scan over every group's target list, so the reverse of an already recorded
            ' pair never produces a second error.
            For Each reg As List(Of Integer) In confrictTable.Values
                ' Key is reached by casting to the SpgDocumentCountKeyObjectItemBase base type;
                ' every Key access below uses the same cast.
                If reg.Contains(CType(iu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key) = True Then
                    validate = True
                    Exit For
                End If
            Next
            If validate = True Then
                Continue For
            End If

            For Each target As IndoorUnit In _tubingSystem.IndoorUnits
                '自分自身の場合は何もしない
                If (CType(target, Object) Is CType(iu, Object)) = True Then
                    Continue For
                End If
                If target.Master(False) Is Nothing Then
                    Continue For
                End If
                If target.MasterDivision Is Nothing Then
                    Continue For
                End If

                '自分の組み合わせ不可種別に合致した場合にフラグをtrueにする
                Dim targetBoolean As Boolean = False

                ' Hot-water heads ignore NotCombinedTypes. In an SMMS_e system, a head of division
                ' key 20 conflicts only with targets of division key 26 (e.g. target 26 sets the
                ' flag, target 20 does not). In any other category a hot-water head conflicts with
                ' nothing.
                If iu.IsHotWaterModule = True Then
                    Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                        Case GlobalModule.SystemTypeKeys.SMMS_e
                            If idx = 20 Then
                                targetBoolean = (target.Master(False).DivisionKey = 26)
                            End If
                    End Select
                Else
                    ' An ordinary head conflicts with a target when the target's
                    ' MasterDivision.TypeEnum, cast to IndoorunitTypes, appears in the head's
                    ' NotCombinedTypes.
                    targetBoolean = iu.Master(False).NotCombinedTypes.Contains(CType(target.MasterDivision.TypeEnum, GlobalModule.IndoorunitTypes))
                End If

                If targetBoolean = False Then
                    Continue For
                End If

                'サブグループ分け
                Dim validateSub As Boolean = False
                ' A target already held in any group is skipped, so a unit sits in at most one
                ' target list.
                For Each reg As List(Of Integer) In confrictTable.Values
                    If reg.Contains(CType(target, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key) = True Then
                        validateSub = True
                        Exit For
                    End If
                Next
                If validateSub = True Then
                    Continue For
                End If

                ' The group and its error entry are created only when the first target is
                ' accepted, so heads without conflicts produce no error.
                If confrictTable.ContainsKey(CType(iu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key) = False Then
                    confrictTable.Add(CType(iu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key, New List(Of Integer))
                    Errdic.Add(iu, New List(Of String))
                End If

                '両方から追加
                If (confrictTable(CType(iu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key).Contains(CType(target, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key)) = False Then
                    ' Only the head side records the pair; being listed here also keeps the target
                    ' from heading a group of its own later.
                    confrictTable(CType(iu, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key).Add(CType(target, SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)).Key)
                End If
                ' Type names are de-duplicated, so three targets sharing one type name yield a
                ' single entry.
                If (Errdic(iu).Contains(target.MasterDivision.TypeName)) = False Then
                    Errdic(iu).Add(target.MasterDivision.TypeName)  '後でJoinして使う
                End If

            Next

        Next

        ' Each error is attached to the head unit itself (the dictionary key).
        For Each errItem In Errdic

            If errItem.Value.Any = True Then

                _descStr = _langUty.GetString("D0063M0190")
                Dim eListItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, errItem.Key)

                ' 許可しない種類
                _advStr = errItem.Key.MasterDivision.TypeName & " " &
                    _langUty.GetString("D0063M0191") & " "  '許可しない種類
                ' The sub-message is the head's type name, the D0063M0191 text, then the
                ' conflicting names joined by comma and space with a closing period; e.g. names P
                ' and Q end the message with "P, Q.".
                _advStr &= String.Join(", ", errItem.Value.ToArray) & "."
                ' Line breaks carried in the localized text are removed so the sub-message stays
                ' on one line.
                _advStr = _advStr.Replace(System.Environment.NewLine, "")
                eListItem.SubMessage = _advStr

            End If

        Next


    End Sub

    ''' <summary>
    ''' Returns True and records one critical error when the first branch below some flow-selector
    ''' output is a branch pipe or header feeding both hot-water modules and other indoor units. The
    ''' scan stops at the first such output. Only SHRM_e and the two SHRM_Advance categories are
    ''' checked; every other category returns False immediately.
    ''' </summary>
    Private Function ErrChk_HWM_FSConnect() As Boolean
        Dim Validate As Boolean = False

        ' Receives the first hot-water module under the offending branch; the error is attached to
        ' it.
        Dim lowerIu As IndoorUnit = Nothing
        Dim hotItem As String = String.Empty

        Dim lowerIuCount As Integer = 0

        'HWMを選択できるのはSMMS-eシステムのみ (2015/07/31)
        Select Case _tubingSystem.SystemDivision.SystemCategoryKey
            ' The listed categories have no statements and fall through to the check; Case Else
            ' returns before any work.
            Case GlobalModule.SystemTypeKeys.SHRM_e,
                GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe,
                GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe
            Case Else
                Return False
        End Select

        ' FS下流にヘッダー、分岐管があるかチェックする対象の種別
        Dim targetTypeList As New List(Of ObjectTypeKeys)({ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー})

        ' FS(1,2,L,M)が一つ以上接続された場合エラー
        For Each ms As FlowSelector In _tubingSystem.FlowSelectors.Where(Function(mltFS) mltFS.Master.IsMulti = True).Concat(
                            _tubingSystem.FlowSelectors.Where(Function(snglFS) snglFS.Master.IsMulti = False _
                                                                AndAlso snglFS.Master.SeriesKey <> 3 _
                                                                AndAlso snglFS.Master.SeriesKey <> 1 _
                                                                AndAlso snglFS.Master.SeriesKey <> 5))
            ' Multi flow selectors are visited first, then single ones whose SeriesKey is not 1, 3
            ' or 5; single units with those series keys are not examined here. Each output of a
            ' selector is tested separately.
            For Each fsOutObj In ms.OutItems

                ' FS下流の最初の分岐を取得
                Dim so = _tubingSystem.Connection.FindLowerFirstBranch(fsOutObj, Nothing)

                ' An output with no branch below it is skipped.
                If so Is Nothing Then Continue For

                Dim typeKey As ObjectTypeKeys = GetObjectType(so)

                ' Only a branch pipe or a header as the first branch triggers the check; any other
                ' object type moves on to the next output.
                If targetTypeList.Contains(typeKey) = False Then Continue For

                ' HWM配下が1ユニット以上接続されている場合チェック対象とする
                Dim buIuLists As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(so, Nothing)
                If buIuLists Is Nothing Then Continue For

                ' HWM配下のIU台数をカウント
                Dim lowerIuCountHowWater = buIuLists.Where(Function(x) x.IsHotWaterModule = True).Count()
                ' Both counts come from the same list. For example, two hot-water modules and one
                ' ordinary unit give 2 and 1, which trips the error; two modules and no ordinary
                ' unit do not.
                lowerIuCount = buIuLists.Where(Function(x) x.IsHotWaterModule = False).Count()

                ' 両方接続されていればエラーチェック対象に設定
                If lowerIuCountHowWater > 0 AndAlso
                   lowerIuCount > 0 Then
                    lowerIu = buIuLists.Where(Function(x) x.IsHotWaterModule = True).FirstOrDefault()
                    Select Case typeKey
                        Case ObjectTypeKeys.分岐菅
                            hotItem = CType(so, Branch).Master.ModelName
                        Case ObjectTypeKeys.ヘッダー
                            hotItem = CType(so, HeaderJoint).Master.ModelName
                    End Select
                    Validate = True
                    Exit For
                End If
            Next
            ' The Exit For above leaves only the output loop; this test leaves the selector loop
            ' as well, so at most one error is recorded per call.
            If Validate = True Then Exit For
        Next

        ' 上記で対象が存在した場合のみエラー設定
        If Validate = True Then
            ' The first argument is a fixed description label, and lowerIu is the unit the error
            ' points to.
            SetHWMErrorMessage("FSユニット_標準機ＨＷＭ混在接続チェック",
                       ErrorListTypeKeys.SystemError,
                       ErrorLevelKeys.Critical,
                       lowerIu,
                       "D0063M0250",
                       "D0063M0251",
                       "", "", "")

        End If

        Return Validate
    End Function

    ''' <summary>
    ''' FS接続台数チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ErrChk_IsExistFS_Upstream() As Boolean
        ' Returns True after recording one critical error for the first hot-water module, in
        ' IndoorUnits order, above which FindUpperFSUnit finds no flow selector. The check runs
        ' only when IsHWMTargetRegion holds, a hot-water module exists, at least one outdoor unit
        ' is set, and the category is SHRM_e or SHRM_Advance_3pipe.
        Dim Validate As Boolean = False

        '0.適用地域：中国以外の国の場合、チェックは行わない
        If IsHWMTargetRegion() = False Then Return Validate

        'HWMが存在しない場合はチェックは行わない
        If _tubingSystem.IsExistHWM() = False Then Return Validate
        '室外機が設定されていない場合はチェックは行わない
        If _tubingSystem.OutdoorUnits Is Nothing OrElse
           _tubingSystem.OutdoorUnits.Count = 0 Then Return Validate

        '1.システムカテゴリ：SHRM-e・SHRM-Advance_3pipeの場合のみ、チェックを行う
        Dim enumerateIUs As IEnumerable(Of IndoorUnit) = Nothing
        Select Case _tubingSystem.SystemDivision.SystemCategoryKey
            Case GlobalModule.SystemTypeKeys.SHRM_e,
                 GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe
                ' This is a deferred Where query, so units are read when the loop below enumerates
                ' it.
                enumerateIUs = _tubingSystem.IndoorUnits.Where(
                    Function(ts As IndoorUnit)
                        Return ts.IsHotWaterModule = True
                    End Function)
            Case Else
                Return Validate
        End Select
        '2.ユニット情報にHWMが存在し、分岐管、ヘッダーを経由せず、直上にFS(1, 2, L, M)が接続されていない場合、
        '  エラーとする。チェック対象は全てのIUのHWM(ユニット数が1でも考慮)
        Dim errorIU As IndoorUnit = Nothing
        For Each iu In enumerateIUs
            ' A Nothing result means no flow selector sits above the module; the first such module
            ' ends the search.
            If _tubingSystem.Connection.FindUpperFSUnit(iu, Nothing) Is Nothing Then
                errorIU = iu
                Exit For
            End If
        Next
        If errorIU IsNot Nothing Then
            Validate = True
            Dim fmtStr As String = ""
            ' Without a unit name the model name stands alone; with one, the name follows in
            ' parentheses, e.g. model M and name N give M(N).
            If String.IsNullOrEmpty(errorIU.UnitName) = True Then
                fmtStr = "{0}{1}"
            Else
                fmtStr = "{0}({1})"
            End If

            'エラー設定
            SetHWMErrorMessage("",
                               ErrorListTypeKeys.SystemError,
                               ErrorLevelKeys.Critical,
                               errorIU,
                               "D0063M0250",
                               "D0001M0168",
                               String.Format(fmtStr, errorIU.Master(False).ModelName, errorIU.UnitName),
                               "", "")

        End If
        Return Validate
    End Function


    ''' <summary>
    ''' Records one critical system error, attached to the first single (non-multi) flow selector
    ''' with SeriesKey 3. It runs only when IsHWMTargetRegion holds, a hot-water module exists and
    ''' outdoor units are set; the system category is not tested here.
    ''' </summary>
    Private Sub Errorcheck_SHRMe_FS_ForHWM()
        Dim chkFs As FlowSelector = Nothing

        '適用地域：中国以外の国の場合、チェックは行わない
        If IsHWMTargetRegion() = False Then
            Exit Sub
        End If

        ' HWMが存在しない場合は終了
        If _tubingSystem.IsExistHWM() = False Then
            Exit Sub
        End If
        If _tubingSystem.OutdoorUnits Is Nothing OrElse
            _tubingSystem.OutdoorUnits.Count = 0 Then
            Exit Sub
        End If

        chkFs = Nothing
        For Each fs As FlowSelector In _tubingSystem.FlowSelectors
            ' Selectors without a master are skipped before IsMulti and SeriesKey are read.
            If fs.Master Is Nothing Then Continue For
            If fs.Master.IsMulti Then
                Continue For
            End If
            If fs.Master.SeriesKey <> 3 Then
                Continue For
            End If

            '中継型で見つかったらそれをチェック候補に設定してScanをストップする
            chkFs = fs
            Exit For
        Next

        '中継型が見つかった場合：エラーを表示
        If chkFs IsNot Nothing Then
            _descStr = _langUty.GetString("D0063M0258")     '中継型FSユニットは使用できません。
            ' The error is attached to the flow selector itself rather than to an indoor unit.
            Dim fsErr As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, chkFs)
            _advStr = _langUty.GetString("D0063M0259")    'SHRMeシステムでは中継型FSユニットは選択できません。
            fsErr.SubMessage = _advStr
        End If
    End Sub

    ''' <summary>
    ''' HWMの許容台数に関するエラーチェック
    ''' </summary>
    ''' <param name="errIu"></param>
    ''' <param name="hmCombinations"></param>
    ''' <param name="hmCount_H"></param>
    ''' <param name="hmCount_M"></param>
    ''' <returns></returns>
    Private Function ErrChk_HWM_AllowedNumber(errIu As IndoorUnit, hmCombinations As GlobalModule.HWMCombinationState, hmCount_H As Integer, hmCount_M As Integer) As Boolean
        ' Limits depend on system category, build region, GetOduSetFlag and the outdoor capacity
        ' code. Mini categories, and China-region categories, compare the count of division-26
        ' modules with capacity tables and return at the first failure. Otherwise, check items are
        ' collected and handed to ErrChk_HWM_Execution together with hmCount_H plus hmCount_M; the
        ' SHRM_Advance categories then fall back to a cap of six on other hot-water divisions. The
        ' method returns False when no outdoor master exists.
        If _tubingSystem.GetSystemOuMaster() Is Nothing Then Return False

        Dim validate As Boolean = False

        Const ChkSysType_SMMS_e As GlobalModule.SystemTypeKeys = GlobalModule.SystemTypeKeys.SMMS_e
        Const ChkSysType_SHRM_e As GlobalModule.SystemTypeKeys = GlobalModule.SystemTypeKeys.SHRM_e
        Const ChkSysType_SMMS_i As GlobalModule.SystemTypeKeys = GlobalModule.SystemTypeKeys.SMMS_i

        Const ChkHmCombin_M As GlobalModule.HWMCombinationState = GlobalModule.HWMCombinationState.MiddleOnly
        Const ChkHmCombin_H As GlobalModule.HWMCombinationState = GlobalModule.HWMCombinationState.HighOnly
        Const ChkHmCombin_Mixed As GlobalModule.HWMCombinationState = GlobalModule.HWMCombinationState.Mixed

        'この変数をErrChk_HWM_Executionの引数とする
        Dim retResult As New SystemCheckList.CheckItem
        retResult = Nothing

        'この変数にチェックでチェックするべきCheckItemのリストを作成する
        Dim validationList As New List(Of SystemCheckList.CheckItem)

        'ユニット名(XXXX)を引数とする例(システムエラー)
        Const DescriptionName As String = "●ＨＷＭ許容台数のチェック"

        ' システムチェックリストを作成する
        ' ●対象システム毎
        ' ・全体最大使用台数
        ' ・接続最大台数
        ' ●室外機の容量計算機種によって
        '標準機HWM+アドバンスHWM台数
        Dim normalHWMcount As Integer = Me._tubingSystem.IndoorUnits.Where(AddressOf FilterNormalHWM).Count
        ' FilterNormalHWM and FilterAdvHWM count hot-water modules with master division keys 20
        ' and 26; only advHWMcount drives the capacity tables below.
        Dim advHWMcount As Integer = Me._tubingSystem.IndoorUnits.Where(AddressOf FilterAdvHWM).Count
        Dim hwmcount As Decimal = normalHWMcount + advHWMcount

        ' The first two items are MiddleOnly items built with bounds 0 and 2 for SMMS_e and 0 and
        ' 14 for SHRM_e. The non-China branch below reads its bounds from them.
        Dim scl_M As SystemCheckList.CheckItem = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_M, ChkSysType_SMMS_e, 0, 2)
        validationList.Add(scl_M)
        Dim scl_H As SystemCheckList.CheckItem = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_M, ChkSysType_SHRM_e, 0, 14)
        validationList.Add(scl_H)

        Select Case _tubingSystem.SystemDivision.SystemCategoryKey
            Case GlobalModule.SystemTypeKeys.MiNi_SMMS,
                GlobalModule.SystemTypeKeys.XCT_Mini1FAN,
                GlobalModule.SystemTypeKeys.XCT_Mini2FAN_3ph,
                GlobalModule.SystemTypeKeys.MiNi_SMMS_e_08_10HP,
                GlobalModule.SystemTypeKeys.Side_blow_VRF

                '接続最小台数はminiシステムの場合は1台。
                Dim lowerLimit As Decimal = 1
                ' A higherLimit of -1 marks a capacity code with no limit, and the count check is
                ' then skipped.
                Dim higherLimit As Decimal = -1
                Dim OUCap As Decimal = _tubingSystem.GetSystemOuMaster.CapacityCode

                ' For example, capacity code 8 falls in 7 to 9, giving a limit of 3, so four
                ' division-26 modules fail IsBetween against 1 and 3. Codes above 12 leave -1 and
                ' skip the check.
                If OUCap = 4 Then
                    higherLimit = 1
                ElseIf OUCap >= 5 AndAlso OUCap <= 6 Then
                    higherLimit = 2
                ElseIf OUCap >= 7 AndAlso OUCap <= 9 Then
                    higherLimit = 3
                ElseIf OUCap >= 10 AndAlso OUCap <= 12 Then
                    higherLimit = 4
                Else
                    higherLimit = -1
                End If
                If higherLimit <> -1 AndAlso
                    IsBetween(advHWMcount, lowerLimit, higherLimit) = False Then
                    SetHWMErrorMessage("",
                                ErrorListTypeKeys.SystemError,
                                ErrorLevelKeys.Critical,
                                errIu,
                                "D0063M0256", "D0063M0257",
                                higherLimit.ToString, advHWMcount.ToString, "")
                    validate = True
                    ' Returning here skips the check-item evaluation below, so each call records
                    ' at most one count error.
                    Return validate
                End If

            Case GlobalModule.SystemTypeKeys.XCT_HeatPump,
                GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory,
                GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory,
                GlobalModule.SystemTypeKeys.SHRM_u

                ' In the China build region these categories use fixed limits: 1 to 2 when
                ' GetOduSetFlag is True, otherwise a table keyed by outdoor capacity code.
                If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.China Then
                    Dim lowerLimit As Decimal = 1
                    Dim higherLimit As Decimal = -1
                    If GetOduSetFlag() = True Then
                        lowerLimit = 1
                        higherLimit = 2
                    Else
                        Dim odu As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
                        Dim midAP_Exist As Boolean = _tubingSystem.SMMSu_ExistMidAP_HWM
                        Select Case odu.CapacityCode
                            Case 8
                                higherLimit = 3
                            Case 10 To 12
                                higherLimit = 4
                            Case 14
                                higherLimit = 5
                            Case 16
                                higherLimit = 6
                            Case 18
                                ' Codes 18 and 20 to 24 lose their limit (-1, no check) when
                                ' SMMSu_ExistMidAP_HWM is True; e.g. code 22 without that flag
                                ' allows up to 8.
                                higherLimit = If(midAP_Exist, -1, 7)
                            Case 20 To 24
                                higherLimit = If(midAP_Exist, -1, 8)
                            Case Else
                                higherLimit = -1
                        End Select
                    End If
                    If higherLimit <> -1 AndAlso
                        IsBetween(advHWMcount, lowerLimit, higherLimit) = False Then
                        SetHWMErrorMessage("",
                                    ErrorListTypeKeys.SystemError,
                                    ErrorLevelKeys.Critical,
                                    errIu,
                                    "D0063M0256", "D0063M0257",
                                    higherLimit.ToString, advHWMcount.ToString, "")
                        validate = True
                        Return validate
                    End If
                Else
                    Dim lowerLimit As Decimal = 1
                    Dim higherLimit As Decimal = -1
                    '中国専用が中国地域以外＝「日本地域(＝日本台湾タイ地域)」「それ以外の地域」は大幅に緩和された運用
                    Dim midAP_Exist As Boolean = _tubingSystem.SMMSu_ExistMidAP_HWM
                    ' Outside China the bounds come from the two items built above. The SMMS_e
                    ' item is used when SMMSu_ExistMidAP_HWM is True, and the SHRM_e item
                    ' otherwise. There is no -1 escape, so this comparison runs on every call that
                    ' reaches it.
                    lowerLimit = If(midAP_Exist = True, scl_M.LowerLimit, scl_H.LowerLimit)
                    higherLimit = If(midAP_Exist = True, scl_M.UpperLimit, scl_H.UpperLimit)
                    If IsBetween(advHWMcount, lowerLimit, higherLimit) = False Then
                        SetHWMErrorMessage("",
                                    ErrorListTypeKeys.SystemError,
                                    ErrorLevelKeys.Critical,
                                    errIu,
                                    "D0063M0256", "D0063M0257",
                                    higherLimit.ToString, advHWMcount.ToString, "")
                        validate = True
                        Return validate
                    End If
                End If

            Case GlobalModule.SystemTypeKeys.SMMS_i
                ' SMMS_i outside the China region adds nothing here and goes straight to the
                ' check-item evaluation.
                If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.China Then
                    ' 中国地域
                    If GetOduSetFlag() = True Then
                        '併設の場合：SMMS-eに準ずる
                        '中：1-2台, 高：1台
                        scl_M = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_M, ChkSysType_SMMS_i, 0, 2)
                        ' This SMMS_i item (bounds 0 and 2) is not tested here; it is evaluated
                        ' later by ErrChk_HWM_Execution.
                        validationList.Add(scl_M)
                    Else
                        '単独の場合は個別に対応(ODU_Modelが混在ならばLargeのチェック)
                        Dim lowerLimit As Decimal = 1
                        Dim higherLimit As Decimal = -1
                        Dim OUCap As Decimal = _tubingSystem.GetSystemOuMaster.CapacityCode
                        ' Same table shape as the mini branch but starting at code 8; e.g. code 14
                        ' allows 5, and codes such as 18 skip the check.
                        If OUCap = 8 Then
                            higherLimit = 3
                        ElseIf OUCap >= 10 AndAlso OUCap <= 12 Then
                            higherLimit = 4
                        ElseIf OUCap = 14 Then
                            higherLimit = 5
                        ElseIf OUCap = 16 Then
                            higherLimit = 6
                        Else
                            higherLimit = -1
                        End If
                        If higherLimit <> -1 AndAlso
                                    IsBetween(advHWMcount, lowerLimit, higherLimit) = False Then
                            SetHWMErrorMessage("",
                                        ErrorListTypeKeys.SystemError,
                                        ErrorLevelKeys.Critical,
                                        errIu,
                                        "D0063M0256", "D0063M0257",
                                        higherLimit.ToString, advHWMcount.ToString, "")
                            validate = True
                            Return validate
                        End If
                    End If
                End If

        End Select

        'SMMS-e,イノセナジ
        scl_M = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_H, ChkSysType_SMMS_e, 0, 0)
        ' HighOnly and Mixed items are appended for every category that reaches this point. For
        ' SMMS_e both are built with bounds 0 and 0; for SHRM_e, HighOnly uses 0 and 12 and Mixed
        ' uses 0 and 14. All are passed with the category and hmCombinations.
        validationList.Add(scl_M)
        'SHRM-e
        scl_H = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_H, ChkSysType_SHRM_e, 0, 12)
        validationList.Add(scl_H)


        'SMMS-e,イノセナジ
        scl_M = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_Mixed, ChkSysType_SMMS_e, 0, 0)
        validationList.Add(scl_M)
        'SHRM-e
        scl_H = GetHWMSystemCheckListCheckItem(DescriptionName, ChkHmCombin_Mixed, ChkSysType_SHRM_e, 0, 14)
        validationList.Add(scl_H)

        'もし、システムチェックリストにIU台数が存在しない場合は次のように展開する
        'IU台数の条件から最大台数を決定して、スケールによっては割合の計算も必要とする
        '台数が存在しない場合の最大台数計算方法(HMからLMへのユニット台数を減らす際、L3,L4はE3,E4で交換する前提)

        'PRFHWM台数
        Dim prfHWMcount As Integer = Me._tubingSystem.IndoorUnits.Where(AddressOf FilterPrfHWM).Count

        ' Cap on hot-water modules outside divisions 20 and 26. It applies only to the
        ' SHRM_Advance categories, and only when ErrChk_HWM_Execution reports no violation.
        Dim allowedCount_PRFHWM As Integer = 6
        ' The check items are evaluated against the caller's high and middle counts, not the
        ' division counts above; e.g. 3 high and 2 middle give 5.
        Dim HMcount As Integer = hmCount_H + hmCount_M


        ' On True, retResult's Name and UpperLimit fill the error text, with HMcount as the actual
        ' count.
        If ErrChk_HWM_Execution(validationList, _tubingSystem.SystemDivision.SystemCategoryKey, hmCombinations, HMcount, retResult) = True Then

            'ユニット名(XXXX)を引数とする例(システムエラー)
            SetHWMErrorMessage(retResult.Name,
                ErrorListTypeKeys.SystemError,
                ErrorLevelKeys.Critical,
                errIu,
                "D0063M0256",
                "D0063M0257", retResult.UpperLimit.ToString, HMcount.ToString, "")
            validate = True

        ElseIf _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe OrElse _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe Then
            ' For example, seven other-division modules exceed the cap and are reported as 6
            ' allowed against 7 present.
            If prfHWMcount > allowedCount_PRFHWM Then
                SetHWMErrorMessage(retResult.Name,
                    ErrorListTypeKeys.SystemError,
                    ErrorLevelKeys.Critical,
                    errIu,
                    "D0063M0256",
                    "D0063M0257", allowedCount_PRFHWM.ToString, prfHWMcount.ToString, "")
                validate = True
            End If
        End If

        Return validate
    End Function

    ''' <summary>
    ''' HWMのシステム接続容量（Pe, Pc1, Pc2）によるエラーチェック
    ''' </summary>
    ''' <param name="errIu"></param>
    ''' <param name="hmCombinations"></param>
    ''' <param name="capaHWM"></param>
    Private Sub ErrChk_HWM_ConnectionCapacity(errIu As IndoorUnit, hmCombinations As GlobalModule.HWMCombinationState, ByRef capaHWM As Decimal)

        '接続合計容量(FS接続時はIU台数で判定、HWM総台数＜FS容量＜＝FS容量の時は、FS容量以内であること 暫定2015.12.2)
        Dim hwmFilter As New UnitFilters()
        ' Raises an Alert when summed hot-water capacity exceeds a percentage of the outdoor
        ' capacity code. capaHWM receives the sum only when the ratio is within the limit; it is
        ' left unchanged when either capacity is not positive or the limit is exceeded.
        Dim hwmIus As IEnumerable(Of IndoorUnit) = _tubingSystem.IndoorUnits.Where(AddressOf hwmFilter.IsHotWaterModuleWithPiping2)
        ' Capacity is the capacity code summed over every hot-water module with a master.
        Dim sumConnectedCapa As Decimal = hwmIus.Select(AddressOf hwmFilter.GetCapacityCode).Sum

        Dim outdooCapa As Decimal = GetOutdoorCapacityCode()

        ' Requiring both values to be positive avoids dividing by zero and means a system with no
        ' hot-water capacity is never reported.
        If outdooCapa > 0 AndAlso sumConnectedCapa > 0 Then

            ' The percentage is rounded to two decimals with halves away from zero; e.g. a sum of
            ' 5 over an outdoor code of 8 gives 62.5.
            Dim rate As Decimal = Math.Round(sumConnectedCapa / outdooCapa * 100, 2, MidpointRounding.AwayFromZero)

            ' The default limit is 50. SHRM categories allow 67.5 for MiddleOnly and 100
            ' otherwise, and the listed mini categories allow 100. So the 62.5 example fails the
            ' default but passes an SHRM MiddleOnly system.
            Dim upperRate As Decimal = 50
            If _tubingSystem.SystemDivision IsNot Nothing Then
                Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                    Case GlobalModule.SystemTypeKeys.SHRM_e,
                         GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe,
                         GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe
                        If hmCombinations = GlobalModule.HWMCombinationState.MiddleOnly Then
                            upperRate = 67.5D
                        Else
                            upperRate = 100
                        End If
                    Case GlobalModule.SystemTypeKeys.MiNi_SMMS_R32_2series,
                         GlobalModule.SystemTypeKeys.XCT_Mini1FAN,
                         GlobalModule.SystemTypeKeys.XCT_Mini2FAN_3ph,
                         GlobalModule.SystemTypeKeys.MiNi_SMMS_e_08_10HP,
                         GlobalModule.SystemTypeKeys.Side_blow_VRF
                        upperRate = 100
                End Select
            End If

            If rate > upperRate Then

                ' The error points to the first unit the filter yields, and rate and upperRate
                ' fill the message parameters.
                SetHWMErrorMessage("●ＨＷＭ接続容量のチェック",
                           ErrorListTypeKeys.SystemError,
                           ErrorLevelKeys.Alert,
                           hwmIus.FirstOrDefault,
                           "D0063M0188", "D0063M0189", rate.ToString, upperRate.ToString, "")
            Else
                capaHWM = sumConnectedCapa
            End If
        End If

    End Sub

    ''' <summary>Standard hot water modules: the middle-temperature division (key 20).</summary>
    Private Function FilterNormalHWM(ByVal iu As IndoorUnit) As Boolean
        ' The Nothing test guards the DivisionKey read, so units without a master fall outside
        ' this filter and the next one.
        Return iu.IsHotWaterModule AndAlso iu.Master IsNot Nothing AndAlso iu.Master.DivisionKey = 20
    End Function

    ''' <summary>Advanced hot water modules: the high-temperature division (key 26).</summary>
    Private Function FilterAdvHWM(ByVal iu As IndoorUnit) As Boolean
        Return iu.IsHotWaterModule AndAlso iu.Master IsNot Nothing AndAlso iu.Master.DivisionKey = 26
    End Function

    ''' <summary>Every other hot water module division.</summary>
    Private Function FilterPrfHWM(ByVal iu As IndoorUnit) As Boolean
        ' A hot-water module without a master fails both other filters and therefore counts here,
        ' adding to the cap of six checked in ErrChk_HWM_AllowedNumber.
        Return iu.IsHotWaterModule AndAlso Not FilterNormalHWM(iu) AndAlso Not FilterAdvHWM(iu)
    End Function

#End Region


End Class
