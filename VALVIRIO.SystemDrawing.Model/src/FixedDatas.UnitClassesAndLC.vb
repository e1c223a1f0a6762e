' Answers selection questions over the module's fixed data tables: which system divisions can be
' shown, which unit class keys fit a branching form, which outdoor units can be chosen, and which
' detail row matches a tubing system. Several methods branch on GlobalModule.GetBuildRegionKey().
' The Japanese build reads LCDetails_JP and every other build reads LC_Details, so only the table
' for the running build needs to be loaded. GetUnitClassKeys picks one of the unit class arrays.
' The phase-aware GetLCUsableOutdoorUnit overload calls the integer-cycle overload first and then
' narrows the result by phase.
Imports VALVIRIO.GlobalModule.Security.Utility

Partial Public Module FixedDatas

#Region "Public Variable"

#End Region

#Region "Public functions"
    ''' <summary>
    ''' Returns List of FixedSystemDivision of SystemModelKey.
    ''' </summary>
    ''' <param name="secRegionKeys">GlobalModule.SecondRegionKeys (only for Pro Mode).</param>
    ''' <param name="sysModelKey">GlobalModule.SystemModelKey (E1~E4).</param>
    ''' <param name="frequencyKey">GlobalModule.FrequencyKeys (50Hz or 60Hz).</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' （共通性選択）
    ''' 共通性は考慮せず、システム区分名のレコードセットを返却します。
    ''' 画面表示用です。
    ''' </remarks>
    Public Function GetUsableSysDivList(ByVal secRegionKeys As GlobalModule.SecondRegionKeys, ByVal sysModelKey As GlobalModule.ProductEnum, ByVal frequencyKey As GlobalModule.FrequencyKeys) As List(Of FixedSystemDivision)
        ' Holds divisions in the order the grouped join yields them, each at most once.
        Dim sysDivs As New List(Of FixedSystemDivision)

        ' Outdoor units enabled for the given second region and frequency, with empty strings for
        ' the last two EnableOu arguments, sorted by division key and then by Order so the join
        ' below sees each division's units in display order.
        Dim QryUsableOdus = From fxOdu In OutdoorUnits.Where(Function(fxOdu) fxOdu.EnableOu(CStr(secRegionKeys), CStr(frequencyKey), "", "")) _
                            Order By fxOdu.DivisionKey, fxOdu.Order _
                            Select fxOdu.DivisionKey, fxOdu.Key, Name = fxOdu.ModelName, fxOdu.Order

        ' Because the flag is nonzero, promode-only divisions are removed whenever
        ' RootConstants.IsProMode is false; in pro mode every division passes this step.
        Dim isPromodeFilter As Integer = 1
        Dim QrySysDivs As IEnumerable(Of FixedSystemDivision) = From fxSysDiv In SystemDivisions _
                                                               Select fxSysDiv
        If isPromodeFilter <> 0 AndAlso Not RootConstants.IsProMode Then
            QrySysDivs = From fxSysDiv In QrySysDivs _
                         Where Not fxSysDiv.PromodeOnly
        End If

        ' Hidden divisions are dropped before the join, so a hidden division never appears even if
        ' it has enabled outdoor units.
        Dim QryDivs = From fxDiv In QrySysDivs _
                      Where Not fxDiv.HideFlag _
                      Order By fxDiv.Order _
                      Select DivisionKey = fxDiv.Key, Name = fxDiv.DivisionName, fxDiv.Order

        ' The inner join keeps only divisions that have at least one enabled outdoor unit. Group
        ' By then collapses the rows to one per division key. For example, a division with units A
        ' and B gives two join rows, and First keeps only the first of them. Groups come out in
        ' first-appearance order, which follows the preceding Order By.
        Dim QryUsableSysDiv = From fxDiv In QryDivs.AsEnumerable _
                              Join fxOdu In QryUsableOdus.AsEnumerable _
                                   On fxDiv.DivisionKey Equals fxOdu.DivisionKey _
                              Select fxDiv.DivisionKey, DivisionName = fxDiv.Name, OutdoorunitKey = fxOdu.Key, OutdoorunitName = fxOdu.Name, fxDiv.Order _
                              Order By [Order] _
                              Group By DivisionKey _
                                  Into First()


        For Each DiVision In QryUsableSysDiv
            ' Maps the anonymous row back to the FixedSystemDivision instance; if several
            ' divisions share a key, the first one wins.
            Dim fxSysDiv As FixedSystemDivision = SystemDivisions.Where(Function(sysDiv) sysDiv.Key = DiVision.DivisionKey).FirstOrDefault
            ' The Contains check means the list never holds the same division twice.
            If fxSysDiv IsNot Nothing AndAlso sysDivs.Contains(fxSysDiv) = False Then
                sysDivs.Add(fxSysDiv)
            End If
        Next

        Return sysDivs
    End Function
    ''' <summary>
    ''' 中温取得キー
    ''' </summary>
    Public ReadOnly Property GetMidTempSingleKeys As UnitClassKeys()
        Get
            Dim MidTempUnitClass As UnitClassKeys()
            ' Distinct unit classes of the Japanese detail rows under division key 10502, sorted
            ' ascending and cast to UnitClassKeys. Distinct keeps the first occurrence, so the
            ' sorted order survives.
            Dim QryResult As IEnumerable(Of UnitClassKeys) = From data In LCDetails_JP
                                                             Where data.DivisionKey = 10502
                                                             Order By data.UnitClass
                                                             Select CType(data.UnitClass, UnitClassKeys)
                                                             Distinct

            ' If no row matches, including when the table is empty, a fixed list of six HP keys is
            ' returned instead, so callers always get a non-empty array.
            If QryResult.Any Then
                MidTempUnitClass = QryResult.ToArray()
            Else
                'データが取れない場合、中温の値を設定する(性能テーブルより)
                MidTempUnitClass = New UnitClassKeys() {UnitClassKeys.HP2, _
                                                        UnitClassKeys.HP3, _
                                                        UnitClassKeys.HP4, _
                                                        UnitClassKeys.HP5, _
                                                        UnitClassKeys.HP8, _
                                                        UnitClassKeys.HP10}

            End If

            Return MidTempUnitClass
        End Get
    End Property

    ''' <summary>
    ''' 単一取得キー
    ''' </summary>
    Public ReadOnly Property GetUClsSingleKeys() As UnitClassKeys()
        Get
            ' A new array is built on every call, so a caller that changes the returned array does
            ' not affect later calls.
            Return New UnitClassKeys() {UnitClassKeys.P40, _
                                        UnitClassKeys.P45, _
                                        UnitClassKeys.P50, _
                                        UnitClassKeys.P56, _
                                        UnitClassKeys.P63, _
                                        UnitClassKeys.P80, _
                                        UnitClassKeys.P112, _
                                        UnitClassKeys.P140, _
                                        UnitClassKeys.P160, _
                                        UnitClassKeys.P224, _
                                        UnitClassKeys.P280}
        End Get
    End Property

    ''' <summary>
    ''' ツインの取得キー
    ''' </summary>
    Public ReadOnly Property GetUClsTWinKeys() As UnitClassKeys()
        Get
            ' Twin starts at P80, the same as the tail of the single list from P80 up.
            Return New UnitClassKeys() {UnitClassKeys.P80, _
                                        UnitClassKeys.P112, _
                                        UnitClassKeys.P140, _
                                        UnitClassKeys.P160, _
                                        UnitClassKeys.P224, _
                                        UnitClassKeys.P280}
        End Get
    End Property



    ''' <summary>
    ''' トリプル取得キー
    ''' </summary>
    Public ReadOnly Property GetUClsTripleKeys() As UnitClassKeys()
        Get
            ' Triple allows only P160 and P224.
            Return New UnitClassKeys() {UnitClassKeys.P160, _
                                        UnitClassKeys.P224}
        End Get
    End Property


    ''' <summary>
    ''' ダブルツイン取得キー
    ''' </summary>
    Private ReadOnly Property GetUClsDoubleTwinKeys() As UnitClassKeys()
        Get
            ' Private; reached only through the SplitDoubleTwin case of GetUnitClassKeys.
            Return {UnitClassKeys.P224, UnitClassKeys.P280}
        End Get
    End Property

    ''' <summary>
    ''' ユニット区分キーを返す
    ''' </summary>
    ''' <param name="splitType">冷媒自動分岐の形態</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnitClassKeys(ByVal splitType As GlobalModule.LCType, ByVal isMidTemp As Boolean) As UnitClassKeys()

        Dim resultNames As UnitClassKeys()

        ' When isMidTemp is true, splitType is ignored entirely and the mid-temperature keys are
        ' returned.
        If isMidTemp = True Then
            resultNames = GetMidTempSingleKeys
        Else

            Select Case splitType

                Case GlobalModule.LCType.SplitSingle
                    resultNames = GetUClsSingleKeys

                Case GlobalModule.LCType.SplitTwin
                    resultNames = GetUClsTWinKeys

                Case GlobalModule.LCType.SplitTriple
                    resultNames = GetUClsTripleKeys

                Case GlobalModule.LCType.SplitDoubleTwin
                    resultNames = GetUClsDoubleTwinKeys

                ' Any other LCType value falls back to the single list.
                Case Else
                    resultNames = GetUClsSingleKeys

            End Select
        End If

        Return resultNames

    End Function

    ''' <summary>
    ''' 冷媒管の詳細一覧から選択するアイテムを取得する
    ''' </summary>
    ''' <param name="ts"> Tubing System </param>
    ''' <param name="ouKey"> 室外機キー </param>
    ''' <param name="iuKey"> 室内機キー </param>
    ''' <returns> </returns>
    ''' <remarks></remarks>
    Public Function GetLCDetailItem(ByVal ts As TubingSystem, ByVal ouKey As Integer, ByVal iuKey As Integer) As FixedDatas.LCDetailData
        ' Nothing is returned when the tubing system, its division or its document is missing, or
        ' when no detail row is found.
        Dim restult As FixedDatas.LCDetailData = Nothing

        If ts Is Nothing Then
            Return restult
        End If

        If ts.SystemDivision Is Nothing Then
            Return restult
        End If


        Dim doc As Document = ts.Document
        Dim sdkey As Integer = ts.SystemDivisionKey
        Dim lcType As GlobalModule.LCType = ts.LcType   'TubingSystem内だけであれば、AirconTypeより

        If doc Is Nothing Then
            Return restult
        End If

        ' The phase value is reinterpreted as a cycle key; only the Japanese lookup uses it.
        Dim cycle As CycleKeys = CType(ts.PhazeType, CycleKeys)

        Dim srcList As New List(Of Object)
        Dim [getType] As Type = Nothing
        Dim srcType As Type = GetType(FixedDatas.LCDetailData)

        ' The source table and the row type depend on the build region, and [getType] records the
        ' row type for the conversion step.
        Select Case GlobalModule.GetBuildRegionKey()
            Case GlobalModule.FirstRegionKeys.Japanese

                Dim fxLCDetailJP As FixedLCDetail_JP = Nothing
                ' A detail row already cached on the tubing system takes precedence, and the table
                ' is searched only when none is set. The non-Japanese branch always searches.
                If IsNothing(ts.LCDetailsJP) Then
                    fxLCDetailJP = LCDetails_JP.GetItem(sdkey, CInt(cycle), lcType, ouKey, iuKey)
                Else
                    fxLCDetailJP = ts.LCDetailsJP
                End If

                srcList.Clear()
                If Not fxLCDetailJP Is Nothing Then
                    srcList.Add(fxLCDetailJP)
                End If

                [getType] = GetType(FixedLCDetail_JP)

            Case Else
                Dim fxLCDetail As FixedLC_Detail = Nothing
                fxLCDetail = LC_Details.GetItem(sdkey, lcType, ouKey, iuKey)

                srcList.Clear()
                If Not fxLCDetail Is Nothing Then
                    srcList.Add(fxLCDetail)
                End If

                [getType] = GetType(FixedLC_Detail)

        End Select


        ' srcList is never Nothing here; it holds zero or one row.
        If Not srcList Is Nothing Then


            ' SetLCDetailDatas receives the collected rows together with their runtime type and
            ' the target type LCDetailData. Only the first value it yields becomes the result, and
            ' the Any check leaves the result as Nothing when it yields none.
            Dim values = SetLCDetailDatas(srcList, [getType], srcType)

            If values.Any Then
                restult = values.FirstOrDefault
            End If
        End If


        Return restult
    End Function

    ''' <summary>
    ''' 選択可能な室外機のリストを取得する（標準防露仕様）
    ''' </summary>
    ''' <param name="sysDiv">システム区分(FixedSysyemDivision)。</param>
    ''' <param name="rgn2nd">国(FixedRegion)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUsableLCOutdoorUnits(sysDiv As FixedSystemDivision, rgn2nd As GlobalModule.SecondRegionKeys, cycle As CycleKeys, phase As GlobalModule.PhaseKeys, stdAnti As Boolean, hvyAnti As Boolean) As List(Of FixedOutdoorUnit)
        ' The returned list is never Nothing. It is empty when sysDiv is Nothing or the build's
        ' table is not loaded.
        Dim res As New List(Of FixedOutdoorUnit)
        res.Clear()


        If Not sysDiv Is Nothing Then

            Dim result As List(Of FixedOutdoorUnit) = Nothing

            Select Case GlobalModule.GetBuildRegionKey()
                Case GlobalModule.FirstRegionKeys.Japanese
                    If LCDetails_JP Is Nothing = False Then
                        ' The Japanese table is queried by division key, while the other table
                        ' receives the whole division object.
                        result = LCDetails_JP.GetUsableOutdoorUnits(sysDiv.Key, rgn2nd, cycle, phase, stdAnti, hvyAnti)
                    End If
                Case Else
                    If LC_Details Is Nothing = False Then
                        result = LC_Details.GetUsableOutdoorUnits(sysDiv, rgn2nd, cycle, phase, stdAnti, hvyAnti)
                    End If
            End Select


            ' Copying into res means the caller never holds the list returned by the table.
            If result Is Nothing = False AndAlso result.Any Then
                res.AddRange(result)
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' 選択可能な室外機のリストを取得する（重防食仕様）
    ''' </summary>
    ''' <param name="sysDiv"></param>
    ''' <param name="rgn2nd"></param>
    ''' <param name="cycle"></param>
    ''' <param name="phase"></param>
    ''' <param name="stdAnti"></param>
    ''' <param name="hvyAnti"></param>
    ''' <param name="unitType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUsableLCOutdoorUnits(sysDiv As FixedSystemDivision, rgn2nd As GlobalModule.SecondRegionKeys,
                                            cycle As CycleKeys, phase As GlobalModule.PhaseKeys,
                                            stdAnti As Boolean, hvyAnti As Boolean,
                                            unitType As UnitTypeKeys, splittype As GlobalModule.LCType,
                                            Optional wireless As Boolean = False, Optional differCombi As Boolean = False) As SortedList(Of Integer, FixedOutdoorUnit)

        ' Units are keyed by IndexOf, so the result is ordered by that index. SortedList.Add
        ' throws on a duplicate key, so every unit's IndexOf must be unique within one call.
        Dim res As New SortedList(Of Integer, FixedOutdoorUnit)
        res.Clear()
        If Not sysDiv Is Nothing Then

            Select Case GlobalModule.GetBuildRegionKey()
                Case GlobalModule.FirstRegionKeys.Japanese
                    If LCDetails_JP Is Nothing = False Then
                        Dim result As List(Of FixedOutdoorUnit) = LCDetails_JP.GetUsableOutdoorUnits(sysDiv.Key, rgn2nd, cycle, phase, stdAnti, hvyAnti, unitType, splittype, wireless, differCombi)

                        If result.Any Then
                            For Each item In result
                                res.Add(item.IndexOf, item)
                            Next
                        End If
                    End If
                Case Else
                    If LC_Details Is Nothing = False Then
                        Dim result2 As SortedList(Of Integer, FixedOutdoorUnit) = Nothing
                        ' The wireless and differCombi options are passed only to the Japanese
                        ' table and are not given to this one.
                        result2 = LC_Details.GetUsableOutdoorUnits(sysDiv, rgn2nd, cycle, phase, stdAnti, hvyAnti, unitType, splittype)

                        If result2.Any Then
                            For Each kv In result2
                                res.Add(kv.Key, kv.Value)
                            Next
                        End If
                    End If
            End Select

        End If
        Return res
    End Function

    ''' <summary>
    ''' 選択可能な室外機のリストを取得する
    ''' </summary>
    ''' <param name="sysDivKey"></param>
    ''' <param name="rgn2ndkey"></param>
    ''' <param name="cycleKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLCUsableOutdoorUnit(sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                                         cycleKey As Integer, isCustom As Boolean) As List(Of FixedOutdoorUnit)

        Dim res As New List(Of FixedOutdoorUnit)
        res.Clear()

        ' Units enabled for the region, cycle and division keys, passed as strings. This query is
        ' deferred and runs again on each enumeration.
        Dim QryUsableOdus As IEnumerable(Of FixedOutdoorUnit) = OutdoorUnits.Where(Function(fxOdu) fxOdu.EnableOu(CStr(rgn2ndkey), CStr(cycleKey), CStr(sysDivKey), ""))

        '' 冷媒自動分岐管の性能表での指定がある場合
        If isCustom AndAlso QryUsableOdus.Any Then

            ' The filter applies only when isCustom is set and some unit is enabled. Grouping
            ' reduces the usable detail rows for the cycle to distinct (OutdoorKey, Phase) pairs.
            Dim QryOduAndPhase = From lcDetail In LCDetails_JP.Where(Function(detail) detail.IsUsable(cycleKey))
                                 Group By lcDetail.OutdoorKey, lcDetail.Phase
                                     Into Group
                                 Select Group.First.OutdoorKey, Group.First.Phase

            ' If no pair exists, the filter is skipped and every enabled unit is kept. Otherwise a
            ' unit survives only when both its key and its phase match a pair. Since the pairs are
            ' distinct, a unit matches at most one pair and is never duplicated.
            If QryOduAndPhase.Any Then
                '' 使用可能な室外かつ、冷媒自動分岐管を使用可能な室外機を取得
                QryUsableOdus = From odu In QryUsableOdus _
                                From lcDetail In QryOduAndPhase _
                                Where odu.Key = lcDetail.OutdoorKey _
                                      AndAlso odu.Phase = lcDetail.Phase _
                                Select odu
            End If
        End If

        ' Any and AddRange each enumerate the deferred query, so the table is scanned again for
        ' the copy.
        If QryUsableOdus.Any Then
            res.AddRange(QryUsableOdus)
        End If

        Return res
    End Function

    ''' <summary>
    ''' 選択可能な室外機のリストを取得する
    ''' </summary>
    ''' <param name="sysDivKey"></param>
    ''' <param name="rgn2ndkey"></param>
    ''' <param name="cycleKey"></param>
    ''' <param name="phaseKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLCUsableOutdoorUnit(sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                                         cycleKey As CycleKeys, phaseKey As GlobalModule.PhaseKeys, Optional isCustom As Boolean = False) As List(Of FixedOutdoorUnit)

        Dim res As New List(Of FixedOutdoorUnit)
        ' Delegates to the integer-cycle overload, casting the cycle key to Integer, so the
        ' isCustom narrowing happens before the phase filter.
        Dim QryUsableOdus As IEnumerable(Of FixedOutdoorUnit) = GetLCUsableOutdoorUnit(sysDivKey, rgn2ndkey, CInt(cycleKey), isCustom).Select(Function(odu) odu)


        If QryUsableOdus.Any Then
            ' Keeps only units whose IsPhazeUsable accepts the requested phase. The result is
            ' empty when none qualify.
            QryUsableOdus = From odu In QryUsableOdus _
                            Where odu.IsPhazeUsable(phaseKey)
        End If

        If QryUsableOdus.Any Then
            res.AddRange(QryUsableOdus)
        End If

        Return res
    End Function

#End Region

End Module
