' Loads Japanese LC configuration detail rows from an XML data set and answers queries about which
' outdoor units, indoor units and detail rows may be combined for a system division, region,
' refrigeration cycle and phase. The constructor fills this collection once, sorted by division
' and order. The query methods read the shared FixedDatas.LCDetails_JP, FixedDatas.OutdoorUnits
' and FixedDatas.IndoorUnits lists, not this instance's items, so they give results only once
' those shared lists are populated. The detail queries share one path: build sets of distinct
' usable outdoor and indoor keys, take the detail rows for the division and phase, and keep rows
' whose outdoor and indoor keys are both in those sets. Outdoor-unit overloads then collapse the
' surviving rows into distinct, sorted units, and the indoor-unit overload collapses them into a
' SortedList.
Option Explicit On

Imports System.Data

Public Class FixedLCDetails_JP
    Inherits DataFixedKeyCollectionBase(Of FixedLCDetails_JP, Integer, FixedLCDetail_JP)

    ''' <summary>
    ''' The data set name is compared case-insensitively in the constructor, so "01_outdoorunit"
    ''' would also match; the table name is matched as Contains on the Tables collection does it.
    ''' </summary>
    Private Const _xmlDataSetName As String = "01_OutdoorUnit"
    Private Const _xmlTableName As String = "LCDetails_JP"

    Public Sub New(ByVal xmlDataSets As List(Of DataSet))

        ' Find returns the first data set whose name matches, or Nothing; with Nothing, or with no
        ' matching table, the collection stays empty and no error is raised.
        Dim xmlDataSet As DataSet = xmlDataSets.Find(
            Function(x)
                Return (x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
            End Function)

        'XMLの読み込みを行う
        If (xmlDataSet IsNot Nothing) Then

            If (xmlDataSet.Tables.Contains(_xmlTableName)) Then

                Dim lcDtlDtTbl As DataTable = xmlDataSet.Tables(_xmlTableName)

                ' DivisionKey and Order are held as text in the XML, so sorting them directly
                ' would be by string and put "10" before "2"; these computed Integer columns make
                ' the sort numeric. Adding a column that already exists throws, so one DataTable
                ' must not be passed to this constructor twice.
                lcDtlDtTbl.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
                lcDtlDtTbl.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

                ' An empty filter selects every row; the sort string orders by the numeric columns
                ' added above, so items are added by division first and order second.
                Dim rows As DataRow() = lcDtlDtTbl.Select("", "IDivisionKey ASC,IOrder ASC")
                For Each row As DataRow In rows

                    ' Each row's "Key" becomes the item key, and the item returned by Add then
                    ' reads its own fields from the same row; a null or non-numeric Key makes CInt
                    ' throw.
                    Add(CInt(row("Key"))).ReadFieldXML(lcDtlDtTbl, row)

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Supplies a FixedLCDetail_JP bound to this collection for the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedLCDetail_JP(Me, key)
    End Function

    ''' <summary>
    ''' Narrows the detail rows for the division and phase (hidden rows included by the default
    ''' useHide) to those with the given split type, outdoor key and indoor key. For example divKey
    ''' 3, outdoor key 20 and indoor key 7 returns the first matching row in FixedDatas.LCDetails_JP
    ''' order, or Nothing when no row matches.
    ''' </summary>
    Public Function GetItem(divKey As Integer, phase As Integer,
                            type As GlobalModule.LCType, ouKey As Integer, iuKey As Integer) As Object

        Dim ret As FixedLCDetail_JP = Nothing

        Dim usableLCdetail As IEnumerable(Of FixedLCDetail_JP) =
            GetUsableLCDetails(divKey, CType(phase, GlobalModule.PhaseKeys)).Where(
                Function(fxLcDt)
                    Return fxLcDt.SplitType = type AndAlso
                               fxLcDt.OutdoorKey = ouKey AndAlso
                               fxLcDt.IndoorKey = iuKey
                End Function)

        ' Any followed by FirstOrDefault runs the lazy query twice; the result is the same as
        ' FirstOrDefault alone, which already yields Nothing when empty.
        If usableLCdetail.Any() Then
            ret = usableLCdetail.FirstOrDefault
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能な室外機マスタの一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUsableOutdoorUnits(
                        ByVal sysDivKey As Integer, ByVal rgn2ndkey As GlobalModule.SecondRegionKeys,
                        ByVal cycleKey As CycleKeys, ByVal phasekey As GlobalModule.PhaseKeys) As List(Of FixedOutdoorUnit)

        Dim ret As New List(Of FixedOutdoorUnit)

        ret.Clear()

        ' Starts from every detail row for the division and phase, hidden ones included, before
        ' the unit key sets are built.
        Dim usableDetail As List(Of FixedLCDetail_JP) = GetUsableLCDetails(sysDivKey, phasekey)

        If Not usableDetail.Any() Then
            Return ret
        End If

        ' Grouping by Key and taking each group's first key produces distinct outdoor keys, so
        ' duplicate entries in the source list do not matter for the Contains test below.
        Dim outdoorKey = (From odu In
                    FixedDatas.GetLCUsableOutdoorUnit(sysDivKey, rgn2ndkey, cycleKey, phasekey, True)
                          Group By odu.Key Into Group
                          Select Group.First.Key)

        If Not outdoorKey.Any() Then
            Return ret
        End If

        ' Indoor keys come from the region and cycle filter only; phase and corrosion options do
        ' not apply to indoor units here.
        Dim indoorKey = (From idu In GetUsableIndoorUnits(sysDivKey, rgn2ndkey, cycleKey)
                         Group By idu.Key Into Group
                         Select Group.First.Key)

        If Not indoorKey.Any() Then
            Return ret
        End If

        '-------------------------------------------

        Dim odus = (From detail In usableDetail
                    Where outdoorKey.Contains(detail.OutdoorKey) AndAlso
                          indoorKey.Contains(detail.IndoorKey)
                    Select detail.OutdoorUnit)

        ' One unit is added per surviving detail row, so an outdoor unit that pairs with three
        ' usable indoor units appears three times in the returned list.
        If odus.Any() Then
            ret.AddRange(odus)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能な室外機マスタの一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUsableOutdoorUnits(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                        cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                        isStdAnti As Boolean, isHvyAnti As Boolean) As List(Of FixedOutdoorUnit)

        Dim ret As New List(Of FixedOutdoorUnit)

        ret.Clear()

        ' Select with an identity function only turns the list into a sequence so the Where
        ' filters below can be chained onto it.
        Dim odus =
            GetUsableOutdoorUnits(
                sysDivKey, rgn2ndkey, cycleKey, phasekey).Select(Function(odu) odu)

        If odus.Any Then

            ' Standard anti-corrosion takes precedence: when both flags are True only
            ' IsAntiCorrosion is tested, and when both are False no corrosion filter applies.
            If isStdAnti Then
                odus = odus.Where(Function(odu) odu.IsAntiCorrosion)
            ElseIf isHvyAnti Then
                odus = odus.Where(Function(odu) odu.IsHeavyAntiCorrosion)
            End If

            ret.AddRange(odus)

        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能な室外機マスタの一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetUsableOutdoorUnits(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                        cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                        isStdAnti As Boolean, isHvyAnti As Boolean, untTypeKey As UnitTypeKeys) As List(Of FixedOutdoorUnit)

        Dim ret As New List(Of FixedOutdoorUnit)

        ret.Clear()

        ' Unlike the other outdoor overloads this one ignores detail rows and filters
        ' FixedDatas.OutdoorUnits directly; the Division IsNot Nothing test precedes
        ' Division.HideFlag, and AndAlso short-circuits, so units without a division are skipped
        ' instead of failing.
        Dim odus =
                (From odu In FixedDatas.OutdoorUnits
                 Where odu.DivisionKey = sysDivKey AndAlso
                         odu.RegionKeys.Contains(rgn2ndkey) AndAlso
                         odu.Cycle.Contains(cycleKey) AndAlso
                         odu.Phase = phasekey AndAlso
                         odu.IsLC AndAlso
                         Not odu.HideFlag AndAlso
                         odu.Division IsNot Nothing AndAlso
                         Not odu.Division.HideFlag)

        If odus.Any Then

            If isStdAnti Then
                odus = odus.Where(Function(odu) odu.IsAntiCorrosion)
            ElseIf isHvyAnti Then
                odus = odus.Where(Function(odu) odu.IsHeavyAntiCorrosion)
            End If

            If odus.Any Then

                Dim isCooloy As Boolean = False

                ' Only the two cool-only unit types restrict the list; every other type key leaves
                ' isCooloy False, which lets all units through the next filter.
                Select Case untTypeKey
                    Case UnitTypeKeys.CoolOnly,
                            UnitTypeKeys.CoolOnly_with_HighEfficiency
                        isCooloy = True
                    Case Else
                        isCooloy = False
                End Select

                ' With isCooloy True only units with IsCoolingOnly remain; with isCooloy False the
                ' OrElse branch is always True, so nothing is removed.
                odus = odus.Where(Function(odu) (isCooloy AndAlso odu.IsCoolingOnly) _
                                                    OrElse Not isCooloy)

            End If

            If odus.Any Then
                ret.AddRange(odus)
            End If

        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能な室外機マスタの一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUsableOutdoorUnits(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                        cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                        isStdAnti As Boolean, isHvyAnti As Boolean, unitTypeKey As UnitTypeKeys,
                        splittype As GlobalModule.LCType, isWireless As Boolean,
                        isDifferCombi As Boolean) As List(Of FixedOutdoorUnit)

        Dim ret As New List(Of FixedOutdoorUnit)

        ret.Clear()

        ' Passing nine arguments binds to the GetUsableLCDetails overload with the optional
        ' useHide, which defaults to True, so remote-controller and suffix rules already apply to
        ' these rows.
        Dim usableDetails = GetUsableLCDetails(sysDivKey, rgn2ndkey, cycleKey, phasekey,
                                               isStdAnti, isHvyAnti, unitTypeKey, isWireless, isDifferCombi)

        If usableDetails.Any Then
            '搜索いたしております☆

            Dim hogehoge As New List(Of FixedOutdoorUnit)

            ' Rows are kept when their outdoor unit supports the requested split type, then
            ' grouped by that unit so each one appears once however many indoor units it pairs
            ' with.
            Dim odus As IEnumerable(Of FixedOutdoorUnit) =
            usableDetails.Where(
                Function(detail)
                    ' detail.OutdoorUnit IsNot Nothing は sub で排除されている。
                    Return detail.OutdoorUnit IsNot Nothing AndAlso
                               detail.OutdoorUnit.IsUsableLCType(splittype)
                End Function).GroupBy(
                    Function(detail)
                        Return detail.OutdoorUnit
                    End Function,
                    Function(OutdoorUnit, Group)
                        Return New With {OutdoorUnit, Group}
                    End Function).Select(
                        Function(x)
                            Return x.Group.First.OutdoorUnit
                        End Function)

            ' The query is lazy; hogehoge only serves as a non-empty check, and the sorted result
            ' below enumerates odus again from the detail rows.
            If odus.Any Then
                hogehoge.AddRange(odus)
            End If

            If hogehoge.Any Then
                ' Units are returned ordered by TypeEnum, then Order, then Key; for example two
                ' units of the same type with Order 1 and 2 come out Order 1 first.
                ret.AddRange(odus.OrderBy(Function(odu) odu.TypeEnum).ThenBy(Function(odu) odu.Order).ThenBy(Function(odu) odu.Key))
            End If

        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能な室外機マスタの一覧を取得する!
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUsableOutdoorUnits(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                        cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                        isStdAnti As Boolean, isHvyAnti As Boolean, unitTypeKey As UnitTypeKeys, splittype As GlobalModule.LCType,
                        isWireless As Boolean, isDifferCombi As Boolean,
                        unitClasskey As FixedDatas.UnitClassKeys) As List(Of FixedOutdoorUnit)

        Dim ret As New List(Of FixedOutdoorUnit)

        ret.Clear()

        Dim usableDetails As List(Of FixedLCDetail_JP) = GetUsableLCDetails(sysDivKey, rgn2ndkey, cycleKey, phasekey, _
                                                                            isStdAnti, isHvyAnti, unitTypeKey, isWireless, isDifferCombi)

        If usableDetails.Any Then
            '搜索いたしております☆

            Dim hogehoge As New List(Of FixedOutdoorUnit)

            ' Same path as the previous overload, with each row's UnitClass also required to equal
            ' unitClasskey before grouping by outdoor unit.
            Dim odus As IEnumerable(Of FixedOutdoorUnit) =
            usableDetails.Where(
                Function(detail)
                    ' detail.OutdoorUnit IsNot Nothing は sub で排除されている。
                    Return detail.OutdoorUnit IsNot Nothing AndAlso
                           detail.OutdoorUnit.IsUsableLCType(splittype) AndAlso
                           detail.UnitClass = unitClasskey
                End Function).GroupBy(
                    Function(detail)
                        Return detail.OutdoorUnit
                    End Function,
                    Function(OutdoorUnit, Group)
                        Return New With {OutdoorUnit, Group}
                    End Function).Select(
                        Function(x)
                            Return x.Group.First.OutdoorUnit
                        End Function)

            If odus.Any Then
                hogehoge.AddRange(odus)
            End If

            If hogehoge.Any Then
                ret.AddRange(odus.OrderBy(Function(odu) odu.TypeEnum).ThenBy(Function(odu) odu.Order).ThenBy(Function(odu) odu.Key))
            End If

        End If

        Return ret

    End Function

    ''' <summary>
    ''' SL対象の内部リストから、システムフェーズに使用可能なLC構成詳細の一覧を取得する。
    ''' </summary>
    ''' <param name="sysDivKey">システム区分キー</param>
    ''' <param name="phasekey">フェーズキー</param>
    ''' <returns></returns>
    Private Function GetUsableLCDetails(ByVal sysDivKey As Integer, ByVal phasekey As GlobalModule.PhaseKeys,
                                        Optional useHide As Boolean = True) As List(Of FixedLCDetail_JP)

        Dim ret As New List(Of FixedLCDetail_JP)
        ret.Clear()

        ' useHide True (the default) makes the OrElse term always True, so hidden rows are
        ' returned too; only useHide False drops rows whose HideFlag is set.
        Dim lcDetails As IEnumerable(Of FixedLCDetail_JP) =
            FixedDatas.LCDetails_JP.Where(
                Function(detail)
                    Return detail.DivisionKey = sysDivKey AndAlso
                           detail.Phase = phasekey AndAlso
                           (Not detail.HideFlag() OrElse useHide)
                End Function)

        If lcDetails.Any Then
            ret.AddRange(lcDetails)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 指定された内容に合致する使用可能なLC構成詳細の一覧を取得する。
    ''' </summary>
    ''' <param name="sysDivKey">システム区分キー</param>
    ''' <param name="rgn2ndkey">仕向地区分キー</param>
    ''' <param name="cycleKey">冷凍サイクルキー</param>
    ''' <param name="phasekey">フェーズキー</param>
    ''' <param name="unitTypeKey">機種タイプ</param>
    ''' <param name="isDifferCombi">異なる種類の室内機の組み合わせ可能</param>
    ''' <returns></returns>
    Public Function GetUsableLCDetails(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys,
                        cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                        isStdAnti As Boolean, isHvyAnti As Boolean, unitTypeKey As UnitTypeKeys,
                        isDifferCombi As Boolean) As List(Of FixedLCDetail_JP)

        Dim ret As New List(Of FixedLCDetail_JP)

        ret.Clear()

        ' Outdoor keys come from the corrosion-filtered overload, so anti-corrosion options narrow
        ' which detail rows can match.
        Dim usableOKeys = GetUsableOutdoorUnits(
                sysDivKey, rgn2ndkey, cycleKey, phasekey,
                isStdAnti, isHvyAnti).
                GroupBy(
                    Function(odu) odu.Key,
                    Function(Key, Group) New With {.Key = Key, .Group = Group}).
                Select(
                    Function(arg)
                        Return arg.Group.First.Key
                    End Function)

        ' Each early return hands back the empty list, so callers always get a list, never
        ' Nothing.
        If Not usableOKeys.Any Then
            Return ret
        End If

        ' Indoor units are filtered by division, region and cycle; their distinct keys become the
        ' second membership set.
        Dim usableIKeys = GetUsableIndoorUnits(
                sysDivKey, rgn2ndkey, cycleKey).
                GroupBy(
                    Function(idu) idu.Key,
                    Function(Key, Group) New With {.Key = Key, .Group = Group}).
                Select(
                    Function(arg)
                        Return arg.Group.First.Key
                    End Function)

        If Not usableIKeys.Any Then
            Return ret
        End If

        '---------------------------------------------------------------------

        Dim lcDetails = GetUsableLCDetails(sysDivKey, phasekey)

        If Not lcDetails.Any Then
            Return ret
        End If

        ' A row survives only when both its outdoor key and its indoor key are in the usable sets,
        ' so a row whose indoor unit is hidden drops out even if its outdoor unit is usable.
        Dim hideOK = (From detail In lcDetails
                      Where usableOKeys.Contains(detail.OutdoorKey) AndAlso
                                usableIKeys.Contains(detail.IndoorKey)
                      Select detail)

        If hideOK.Any Then
            ret.AddRange(hideOK)
        End If

        Return ret

    End Function

    ''' -----------------------------------------------------------------------------------------
    ''' <summary>
    ''' SL対象の内部リストから、指定された内容に一致するLC構成詳細情報を取得する。
    ''' </summary>
    ''' <param name="sysDivKey">システム区分キー</param>
    ''' <param name="rgn2ndkey">第2リージョン区分キー</param>
    ''' <param name="cycleKey">冷凍サイクル区分キー</param>
    ''' <param name="unitTypeKey">機器タイプキー</param>
    ''' <param name="isStdAnti">標準耐重塩対応か否か</param>
    ''' <param name="isHvyAnti">強耐重塩対応か否か</param>
    ''' <param name="phasekey">フェーズキー</param>
    '''<param name="isWireless">ワイアレスか否か</param>
    ''' <returns>情報の一覧</returns>
    ''' -----------------------------------------------------------------------------------------
    Public Function GetUsableLCDetails(
                        sysDivKey As Integer, rgn2ndkey As GlobalModule.SecondRegionKeys, cycleKey As CycleKeys, phasekey As GlobalModule.PhaseKeys,
                              isStdAnti As Boolean, isHvyAnti As Boolean, unitTypeKey As UnitTypeKeys, isWireless As Boolean, isDifferCombi As Boolean,
                              Optional useHide As Boolean = True) _
                                                  As List(Of FixedLCDetail_JP)

        Dim ret As New List(Of FixedLCDetail_JP)

        ret.Clear()

        ' Distinct keys of outdoor units usable for the division, region, cycle, phase and
        ' corrosion options, built the same way as in the eight-argument overload.
        Dim usableOKeys = GetUsableOutdoorUnits(
                    sysDivKey, rgn2ndkey, cycleKey, phasekey, isStdAnti, isHvyAnti).
                    GroupBy(
                        Function(odu) odu.Key,
                        Function(Key, Group) New With {.Key = Key, .Group = Group}).
                    Select(
                        Function(arg)
                            Return arg.Group.First.Key
                        End Function)

        If Not usableOKeys.Any Then
            Return ret
        End If

        '--------------------------------------------
        Dim whichever As FixedIndoorUnit.RMCUsableTypes = FixedIndoorUnit.RMCUsableTypes.none
        ' The required remote-controller type follows isWireless; indoor units reporting Both
        ' always qualify. For example with isWireless True, units reporting Both or WireLessOnly
        ' are kept and those reporting WiredOnly or none are dropped.
        If isWireless Then
            whichever = FixedIndoorUnit.RMCUsableTypes.WireLessOnly
        Else
            whichever = FixedIndoorUnit.RMCUsableTypes.WiredOnly
        End If

        '--------------------------------------------

        Dim usableHKeys = (From idu In GetUsableIndoorUnits(sysDivKey, rgn2ndkey, cycleKey)
                           Where idu.RMCUsableType(sysDivKey) = FixedIndoorUnit.RMCUsableTypes.Both OrElse
                                 idu.RMCUsableType(sysDivKey) = whichever). _
                                GroupBy(
                                    Function(idu) idu.Key,
                                    Function(Key, Group) New With {.Key = Key, .Group = Group}).
                                Select(
                                    Function(arg)
                                        Return arg.Group.First.Key
                                    End Function)

        ' With no indoor unit matching the remote-controller rule no detail row can qualify, so
        ' the empty list is returned before the detail rows are read.
        If Not usableHKeys.Any Then
            Return ret
        End If

        ' システムフェーズでチェック
        Dim lcDetails = GetUsableLCDetails(sysDivKey, phasekey, useHide)

        ' useHide is passed through here, so this is the one query that can make
        ' GetUsableLCDetails exclude hidden rows.
        If Not lcDetails.Any Then
            Return ret
        End If
        '--------------------------------------------
        Dim hideOK =
                    (From detail In lcDetails
                     Where usableOKeys.Contains(detail.OutdoorKey) AndAlso
                          usableHKeys.Contains(detail.IndoorKey) AndAlso
                          Not detail(isWireless) Select detail)

        ' Beyond the key checks, a row must carry a model suffix for the chosen controller kind.
        If hideOK.Any Then
            If isWireless Then
                ' Wireless requires a non-empty SuffixWireless on every division.
                hideOK = hideOK.Where(Function(detail) detail.SuffixWireless.Length > 0)
            Else
                ' For division key 10502 wired rows are kept without checking SuffixWired; every
                ' other division needs a non-empty SuffixWired.
                If sysDivKey <> 10502 Then
                    hideOK = hideOK.Where(Function(detail) detail.SuffixWired.Length > 0)
                End If
            End If
        End If

        If hideOK.Any Then
            ret.AddRange(hideOK)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' SL対象の内部リストから、指定された内容に一致する使用可能な室内機の一覧を取得する。
    ''' </summary>
    ''' <param name="sysDivKey">システム区分キー</param>
    ''' <param name="rgn2ndkey">第2リージョン区分キー</param>
    ''' <param name="cycleKey">冷凍サイクル区分キー</param>
    ''' <returns></returns>
    Public Function GetUsableIndoorUnits(ByVal sysDivKey As Integer, ByVal rgn2ndkey As GlobalModule.SecondRegionKeys, ByVal cycleKey As CycleKeys) As List(Of FixedIndoorUnit)

        Dim ret As New List(Of FixedIndoorUnit)

        ret.Clear()

        ' Indoor units are matched when their SystemDivisions contains the division key, so one
        ' unit can serve several divisions; hidden units and units whose division is missing or
        ' hidden are excluded.
        Dim usableIus As IEnumerable(Of FixedIndoorUnit) =
            FixedDatas.IndoorUnits.Where(
                Function(idu)
                    Return idu.SystemDivisions.ContainsKey(sysDivKey) AndAlso
                               idu.RegionKeys.Contains(rgn2ndkey) AndAlso
                                idu.Cycle.Contains(cycleKey) AndAlso
                               idu.isLC AndAlso
                               Not idu.HideFlag AndAlso
                               idu.Division IsNot Nothing AndAlso
                               Not idu.Division.HideFlag
                End Function)

        If usableIus.Any Then
            ret.AddRange(usableIus)
        End If

        Return ret

    End Function


    ''' <summary>
    ''' SL対象の内部リストから、指定された内容に一致する使用可能な室内機の一覧を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUsableIndoorUnits(
                        ByVal sysDivKey As Integer, ByVal rgn2ndkey As GlobalModule.SecondRegionKeys,
                        ByVal cycleKey As CycleKeys, ByVal phasekey As GlobalModule.PhaseKeys,
                        ByVal isStdAnti As Boolean, ByVal isHvyAnti As Boolean, ByVal unitTypeKey As UnitTypeKeys,
                        ByVal splittype As GlobalModule.LCType,
                        ByVal isWireless As Boolean, ByVal isDifferCombi As Boolean, ByVal oduKey As Integer,
                        ByVal unitClassKey As FixedDatas.UnitClassKeys,
                        Optional ByVal isIuModel As Boolean = False,
                        Optional ByVal ageNum As GlobalModule.AgeNumber = GlobalModule.AgeNumber.Mixed0and1) As SortedList(Of Integer, FixedIndoorUnit)

        Dim ret As New SortedList(Of Integer, FixedIndoorUnit)

        ret.Clear()

        ' Starts from detail rows already filtered for keys, controller type and suffixes, then
        ' keeps those for the chosen outdoor unit, split type and unit class.
        Dim usableLCdetail As IEnumerable(Of FixedLCDetail_JP) =
            GetUsableLCDetails(sysDivKey, rgn2ndkey, cycleKey, phasekey, isStdAnti, isHvyAnti, unitTypeKey,
                               isWireless, isDifferCombi).Where(
                Function(lcDetail)
                    Return lcDetail.OutdoorKey = oduKey AndAlso
                        lcDetail.SplitType = splittype AndAlso
                        lcDetail.UnitClass = CType(unitClassKey, Integer)
                End Function)

        ' Grouping by indoor unit leaves each distinct indoor unit once, even when several detail
        ' rows pair it with the same outdoor unit.
        Dim idus As IEnumerable(Of FixedIndoorUnit) =
                usableLCdetail.GroupBy(
                    Function(lcDetail)
                        Return lcDetail.IndoorUnit
                    End Function,
                    Function(IndoorUnit, Group)
                        Return New With {IndoorUnit, Group}
                    End Function).Select(
                        Function(a)
                            Return a.Group.First.IndoorUnit
                        End Function)

        Dim hoge As List(Of FixedIndoorUnit) = New List(Of FixedIndoorUnit)

        If idus.Any Then

            hoge.AddRange(idus)

            ' The sort decides which unit wins when several share a SortedList key, because only
            ' the first one added for a key is kept.
            For Each row In hoge.OrderBy(Function(x) x.DivisionKey).ThenBy(Function(x) x.Order).ThenBy(Function(x) x.Key)

                ' A unit passes when the requested age number is Mixed0and1 or the unit's own age
                ' number is Mixed0and1; with any other requested value, a unit with a specific age
                ' number does not pass.
                If ageNum = GlobalModule.AgeNumber.Mixed0and1 OrElse
                    row.AgeNumber = GlobalModule.AgeNumber.Mixed0and1 Then

                    '--------------------------------------------------------------------------
                    ' 設置区分を調べる!
                    '--------------------------------------------------------------------------
                    If isWireless AndAlso ( _
                        row.RMCUsableType(sysDivKey) = FixedIndoorUnit.RMCUsableTypes.none OrElse
                        row.RMCUsableType(sysDivKey) = FixedIndoorUnit.RMCUsableTypes.WiredOnly) Then
                        ' Wired requests skip this test because the detail query already required
                        ' indoor units to support wired control or both.
                        Continue For
                    End If

                    ' isIuModel True keys the result by each unit's IndexOf, so every unit with a
                    ' distinct index is listed; otherwise the key is the unit's division key.
                    If isIuModel Then
                        If Not ret.ContainsKey(row.IndexOf) Then
                            ret.Add(row.IndexOf, row)
                        End If
                    Else
                        ' Keying by division keeps one unit per division; for example two units in
                        ' division 5 with Order 1 and Order 2 leave only the Order 1 unit under
                        ' key 5.
                        If Not ret.ContainsKey(row.Division.Key) Then
                            ret.Add(row.Division.Key, row)
                        End If
                    End If

                End If

            Next

        End If

        Return ret

    End Function

End Class
