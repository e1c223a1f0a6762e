' Fills an equipment-specification worksheet with one row per outdoor unit or unit combination for
' the document's tubing systems. UpdateSheet writes the header texts and footer, then walks the
' systems that pass checkTS. For each output row it copies the detail row downward and fills the
' row through UpdateTubingSystemData for system totals, UpdateFixedOutdoorUnitData for the unit
' record's values, and UpdateAccessoryData for option boards. The existSeerScopData flag is
' cleared at the start, set while rows are filled, and read after the loop to decide whether the
' SEER..SCOP columns are removed. Column and row deletions run only after every row has been
' written.
Option Strict Off
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.ExBook.EC

Public Class ReportSheetOf_21
    Inherits ReportSheet

    ' ===================================================================================
    ' 定义
    ' ===================================================================================
#Region "定数"
    ''' <summary>
    ''' Keys of the detail-row cells, passed to GetRow, GetCol and SetValue to find where each value
    ''' goes. The numbers are not contiguous (SEER 122, SCOP 131), and UpdateSheet deletes every
    ''' column from GetCol(SEER) through GetCol(SCOP) inclusive, so any cell placed between those
    ''' two columns is deleted with them.
    ''' </summary>
    Private Enum Ckey As Integer
        No = 101
        SystemName = 102
        OutdoorunitType = 103
        ModelName = 104
        CapacityCode = 105
        OutdoorCombinationHeader = 106
        OutdoorCombinationFollowers = 107
        OutdoorCombinationName = 108
        RatedCooling = 109
        CorrectedCooling = 110
        RequiredCooling = 111

        RatedHeating = 112
        CorrectedHeating = 113
        RequiredHeating = 114
        SystemDiversity = 115

        MaximumBuildingDiversity = 116
        NumberofIndoorUnits = 117
        CoolingSoundPressure = 118
        HeatingSoundPressur = 119
        CoolingSoundPower = 120
        HeatingSoundPower = 121
        SEER = 122
        SCOP = 131
        CoolingDryBulbTemperature = 140
        HeatingWetBulbTemperature = 141
        CoolingPowerInput = 152
        HeatingPowerInput = 153
        VPhiHz = 142
        MOCP = 143
        MCA = 144
        ProtectionDevicesize = 145
        Cablesize = 146

        Accessory1 = 147
        Accessory2 = 148
        Accessory3 = 149
        Accessory4 = 150
        Accessory5 = 151

        DimensionDepth = 154
        DimensionWidth = 155
        DimensionHeight = 156
        WeightHeatPump = 157
        WeightCooling = 158

    End Enum

    ''' <summary>
    ''' Keys of the header cells, written by setSheetTitle without a row offset. Title063 and
    ''' Title064 are declared between Title052 and Title053, which is the order in which they are
    ''' filled. Title10001 is written only in simple mode when output goes to Excel.
    ''' </summary>
    Private Enum TitleCkey As Integer
        Title001 = 1
        Title002 = 2
        Title003 = 3
        Title004 = 4
        Title005 = 5
        Title006 = 6
        Title007 = 7
        Title008 = 8
        Title009 = 9
        Title010 = 10
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title015 = 15
        Title016 = 16
        Title017 = 17
        Title018 = 18
        Title019 = 19
        Title020 = 20
        Title021 = 21
        Title022 = 22
        Title023 = 23
        Title024 = 24
        Title025 = 25
        Title026 = 26
        Title027 = 27
        Title028 = 28
        Title029 = 29
        Title030 = 30
        Title031 = 31
        Title032 = 32
        Title051 = 51
        Title052 = 52
        Title063 = 63
        Title064 = 64
        Title053 = 53
        Title054 = 54
        Title055 = 55
        Title056 = 56
        Title057 = 57
        Title058 = 58
        Title059 = 59
        Title060 = 60
        Title061 = 61
        Title062 = 62
        Title065 = 65
        Title066 = 66
        Title067 = 67
        Title068 = 68
        Title069 = 69
        Title070 = 70
        Title071 = 71
        Title10001 = 10001
    End Enum
#End Region

    ' ===================================================================================
    ' 変数
    ' ===================================================================================
#Region "変数"
    ' 冷房単独運転時の表示文字列
    Private Const _CoolOnlyHeatStr As String = "n/a"

    ' SEER/SCOPデータありフラグ
    Private existSeerScopData As Boolean = False
#End Region

    ' ===================================================================================
    ' コンストラクタ
    ' ===================================================================================
#Region "コンストラクタ"
    ''' <summary>
    ''' Resolves the index name and the base sheet before any output runs, and reuses the index name
    ''' as the Excel sheet name for the case where no sheet name is configured.
    ''' </summary>
    Public Sub New(document As VALVIRIO.SystemDrawing.Model.Document, pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)

        ' シート名
        Me.IndexName = Me.GetString("D0053F0023").Trim()
        ' 基本帳票名
        Me.BaseSheetName = Me.GetSheetName(47)
        ' ひな形内に複数のシートが存在する場合の挿入位置を示すシート名
        Me.InsertAfterSheetName = Me.BaseSheetName
        ' Excelシート名（設定シート名がnullの時に出力対象）
        Me._sheetName = Me.IndexName
    End Sub
#End Region

    ' ===================================================================================
    ' 公開関数
    ' ===================================================================================
#Region "公開関数"
    ''' <summary>
    ''' Always returns True. Exceptions raised by the sheet calls or the model are not caught here
    ''' and pass to the caller. Headers are written first, then rows, and the SEER/SCOP, spare-row
    ''' and layout deletions come last.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        Me.Mode = ReportSheet.Modes.Output
        ' --------------------------------------------------
        '　■見出し
        ' --------------------------------------------------
        Me.existSeerScopData = False

        ' Header texts and footer go in before the detail rows are copied, so each copied row
        ' starts from the detail row as it stands in the sheet.
        Me.setSheetTitle(exSheet)

        Me.SetFooter(exSheet)
        ' --------------------------------------------------
        ' 行に対する明細設定
        ' --------------------------------------------------

        Dim currentRow As Integer = 0
        ' Serial number shown in the No column. It is incremented together with currentRow, so it
        ' always equals currentRow + 1. For example, the third written row has currentRow 2 and No
        ' 3.
        Dim No As Integer = 1
        With exSheet

            ' Row of the No key in the detail row. Each output row is addressed as this row plus
            ' currentRow.
            Dim baseRowIdx As Integer = .GetRow(Ckey.No)
            Dim baseColIdx As Integer = 1

            ' Systems rejected by checkTS produce no row and leave both counters unchanged.
            For Each ts As TubingSystem In _document.TubingSystems
                If checkTS(ts, False) Then

                    ' Large systems hold up to three positions, each with its own unit list. Each
                    ' position is handled like a separate system: either one combined row or one
                    ' row per unit.
                    If ts.isLargePAC Then

                        For syspos As GlobalModule.LargePACSysPos = 0 To 2
                            ' A position with no units produces no row. This check also guarantees
                            ' that the Exit For loop below and the First() call in
                            ' UpdateTubingSystemData have at least one unit to read.
                            If ts.LargePACUnits(syspos).Units.Any = True Then
                                If Not ts.LargePACUnits(syspos).SetUnit Is Nothing Then

                                    ' Copies the row being filled to the row below before filling
                                    ' it, so a fresh copy of the detail row always sits under the
                                    ' last written row. With two rows starting at row R, the first
                                    ' pass copies R to R+1 and fills R, the second copies R+1 to
                                    ' R+2 and fills R+1, and the spare row R+2 is deleted after
                                    ' the loop.
                                    .CopyRow(baseRowIdx + currentRow, baseColIdx, baseRowIdx + currentRow + 1, True)
                                    .SetValue(Ckey.No, currentRow, 0, CDec(No))

                                    ' sysPos is passed so that the combination name is read from
                                    ' this position's first unit, not from the system's general
                                    ' unit list.
                                    UpdateTubingSystemData(exSheet, ts, currentRow, syspos)

                                    UpdateFixedOutdoorUnitData(exSheet, ts, ts.LargePACUnits(syspos).SetUnit, currentRow)
                                    ' Only the first unit's option boards are written for a
                                    ' combined row, because Exit For leaves after one pass.
                                    For Each outdoorunit As OutdoorUnit In ts.LargePACUnits(syspos).Units
                                        UpdateAccessoryData(exSheet, outdoorunit, currentRow)
                                        Exit For
                                    Next
                                    currentRow += 1
                                    No += 1
                                Else

                                    ' No combined unit exists for this position, so each unit gets
                                    ' its own row, and the unit's own Master supplies the unit
                                    ' values.
                                    For Each outdoorunit As OutdoorUnit In ts.LargePACUnits(syspos).Units

                                        .CopyRow(baseRowIdx + currentRow, baseColIdx, baseRowIdx + currentRow + 1, True)
                                        .SetValue(Ckey.No, currentRow, 0, CDec(No))

                                        UpdateTubingSystemData(exSheet, ts, currentRow, syspos)

                                        UpdateFixedOutdoorUnitData(exSheet, ts, outdoorunit.Master, currentRow)
                                        UpdateAccessoryData(exSheet, outdoorunit, currentRow)

                                        currentRow += 1
                                        No += 1
                                    Next
                                End If
                            End If
                        Next
                    Else

                        'M-ACの場合
                        If Not ts.SetOutdoorUnit Is Nothing Then
                            ' 従来通り
                            .CopyRow(baseRowIdx + currentRow, baseColIdx, baseRowIdx + currentRow + 1, True)
                            .SetValue(Ckey.No, currentRow, 0, CDec(No))

                            ' A system-level combined unit exists, so the whole system is written
                            ' as one row with that unit's values.
                            UpdateTubingSystemData(exSheet, ts, currentRow)

                            UpdateFixedOutdoorUnitData(exSheet, ts, ts.SetOutdoorUnit, currentRow)
                            ' As for large systems, only the first outdoor unit's option boards
                            ' fill the combined row. If the system has no outdoor units this loop
                            ' writes nothing, and the accessory cells keep whatever the copied row
                            ' held.
                            For Each outdoorunit As OutdoorUnit In ts.OutdoorUnits
                                UpdateAccessoryData(exSheet, outdoorunit, currentRow)
                                Exit For
                            Next
                            currentRow += 1
                            No += 1

                        Else
                            'Multiの場合

                            For Each outdoorunit As OutdoorUnit In ts.OutdoorUnits

                                ' Multi systems get one row per outdoor unit. The system-level
                                ' values written by UpdateTubingSystemData repeat on each of these
                                ' rows.
                                .CopyRow(baseRowIdx + currentRow, baseColIdx, baseRowIdx + currentRow + 1, True)
                                .SetValue(Ckey.No, currentRow, 0, CDec(No))

                                UpdateTubingSystemData(exSheet, ts, currentRow)

                                UpdateFixedOutdoorUnitData(exSheet, ts, outdoorunit.Master, currentRow)
                                UpdateAccessoryData(exSheet, outdoorunit, currentRow)

                                currentRow += 1
                                No += 1
                            Next
                        End If
                    End If
                End If

            Next

            ' The flag stays False only when no written row found SEER/SCOP data. The deletion has
            ' to wait until every row is filled so that the flag reflects all of them. For
            ' example, with SEER in column 20 and SCOP in column 21, Count is 21 - 20 + 1 = 2.
            If Me.existSeerScopData = False Then
                Dim startCol As Integer
                Dim Count As Integer

                'SEER/SCOP関係ない場合は消し込む
                startCol = exSheet.GetCol(Ckey.SEER)
                Count = exSheet.GetCol(Ckey.SCOP) - startCol + 1
                exSheet.DeleteColumn(startCol, Count)
            End If
            ' Removes the spare copy left under the last filled row. When no system produced a
            ' row, currentRow is 0, so the detail row itself is deleted and only the headings
            ' remain.
            exSheet.DeleteRow(baseRowIdx + currentRow, baseColIdx)

        End With

        ' When correction values are not output, the corrected, required and maximum-diversity
        ' columns are removed. This runs after all values and the other deletions are done.
        If _document.IsOutputCorrectionValue = False Then
            Me.SetJapaneseLayout(exSheet)
        End If

        Return True

    End Function
#End Region

    ' ===================================================================================
    ' 内部処理定義
    ' ===================================================================================
#Region "内部処理定義"
    ''' <summary>
    ''' Writes values that depend on the whole system, not on a single unit. sysPos keeps its
    ''' default of -1 only on the non-large path. Large systems must pass a position from 0 to 2,
    ''' because it indexes LargePACUnits.
    ''' </summary>
    Private Sub UpdateTubingSystemData(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal ts As TubingSystem, ByVal offsetRow As Integer, Optional sysPos As GlobalModule.LargePACSysPos = -1)
        With exSheet
            ' 室外機名
            .SetValue(Ckey.SystemName, offsetRow, 0, ts.Text)
            If ts.isLargePAC Then
                ' The combination name is the DrawingNumber of the first unit in the position, or
                ' in the system for non-large systems.
                .SetValue(Ckey.OutdoorCombinationName, offsetRow, 0, ts.LargePACUnits(sysPos).Units.First().DrawingNumber)
            Else
                .SetValue(Ckey.OutdoorCombinationName, offsetRow, 0, ts.OutdoorUnits.First().DrawingNumber)
            End If

            ' The same cooling-only test is repeated in UpdateFixedOutdoorUnitData, so both must
            ' change together or the heating cells will disagree on one row.
            Dim isCoolingOnly As Boolean = False
            ' CoolOnly_with_HighEfficiency systems are treated as cooling-only, so their heating cells show "n/a".
            If ts.UnitType = UnitTypeKeys.CoolOnly OrElse ts.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                isCoolingOnly = True
            End If

            ' 容量（必要）
            Dim ratedCooling As Decimal = 0
            ' Despite their names, these totals add up the indoor units' required capacities and
            ' are written to the Required columns, not the Rated ones.
            Dim ratedHeating As Decimal = 0

            'インドアユニットの部屋名が同じ場合、最初の一つだけ必要容量などを計算に含める
            '2018/4/18追加
            Dim existIUroomnames As New List(Of String)
            ' Indoor units that have a Room are counted once per RoomName, and units without a
            ' Room are always counted. For example, two units in room "A" needing 2.0 each plus
            ' one unit with no room needing 1.5 give a cooling total of 3.5. The name match uses
            ' the list's default string equality, which is case-sensitive.
            For Each indoor As IndoorUnit In ts.IndoorUnits.GetIndoorUnits()
                If Not indoor.Room Is Nothing Then
                    If existIUroomnames.Contains(indoor.RoomName) Then
                        Continue For
                    Else
                        existIUroomnames.Add(indoor.RoomName)
                    End If
                End If

                ' The deduplication affects only these totals. The indoor-unit count written below
                ' still counts every indoor unit.
                ratedCooling += indoor.RequiredCooling
                ratedHeating += indoor.RequiredHeating
            Next

            ' 必要能力
            .SetValue(Ckey.RequiredCooling, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ratedCooling, False, False))
            ' Cooling-only systems show the n/a text in place of a required heating value. The
            ' cooling value is still written.
            If isCoolingOnly Then
                .SetValue(Ckey.RequiredHeating, offsetRow, 0, _CoolOnlyHeatStr)
            Else
                .SetValue(Ckey.RequiredHeating, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ratedHeating, False, False))
            End If

            ' 系統負荷率
            .SetValue(Ckey.SystemDiversity, offsetRow, 0, ConvertValue.Round(ts.CapacityRatio(GlobalModule.CoolHeatKeys.Cool) * 100, 1).ToString & "%")
            '
            ' 最大集合データ
            Dim dval As Decimal = ts.MaximumBuildingDiversity
            ' The system diversity written just above is the cooling capacity ratio times 100,
            ' rounded to one place, for example 0.8734 becomes "87.3%". The maximum building
            ' diversity is written unrounded. Both are text formatted by ToString, so the decimal
            ' separator follows the current culture.
            .SetValue(Ckey.MaximumBuildingDiversity, offsetRow, 0, dval.ToString & "%")
            ' インドアユニット台数
            .SetValue(Ckey.NumberofIndoorUnits, offsetRow, 0, CDec(ts.IndoorUnits.GetIndoorUnits.Count))

            ' 基本条件(外気冷房時の乾球温度)
            .SetValue(Ckey.CoolingDryBulbTemperature, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Temperature, ts.OuterDesignCondition.DB.Cooling, False, False))
            ' 基本条件(外気暖房時の湿球温度)
            .SetValue(Ckey.HeatingWetBulbTemperature, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Temperature, ts.OuterDesignCondition.WB.Heating, False, False))

            ' The power inputs are derived from the corrected capacities, calling GetOutdoorUnitPI
            ' with False for the cooling figure and True for the heating figure. The heating power
            ' is written even for cooling-only systems.
            Dim pi_cool As Decimal = ts.GetOutdoorUnitPI(ts.CorrectedOUCapacityCool, False, 0D)
            Dim pi_heat As Decimal = ts.GetOutdoorUnitPI(ts.CorrectedOUCapacityHeat, True, 0D)
            ' 消費電力（冷房時、暖房時）
            .SetValue(Ckey.CoolingPowerInput, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, pi_cool, False, False))
            .SetValue(Ckey.HeatingPowerInput, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, pi_heat, False, False))

            ' 室外機保護装置容量
            .SetValue(Ckey.ProtectionDevicesize, offsetRow, 0, ts.OutdoorUnits_ProtectionDevicesSize)
            ' 室外機電線太さ
            .SetValue(Ckey.Cablesize, offsetRow, 0, ts.OutdoorUnits_Wirecablesize_AWG)

        End With
    End Sub

    ''' <summary>
    ''' 計算シートとは異なり、Masterの情報を正とします。
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <param name="ts"></param>
    ''' <param name="master"></param>
    ''' <param name="offsetRow"></param>
    Private Sub UpdateFixedOutdoorUnitData(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal ts As TubingSystem, ByVal master As FixedOutdoorUnit, ByVal offsetRow As Integer)
        ' Writes the values taken from the fixed unit record, which is either a combined set unit
        ' or a single unit's Master, depending on how UpdateSheet grouped the row. It is also the
        ' only place that sets existSeerScopData, which UpdateSheet reads after the loop.
        Dim masterx As FixedOutdoorUnit = master

        With exSheet
            .SetValue(Ckey.OutdoorunitType, offsetRow, 0, masterx.Division.DivisionName)
            'EX_RBLQ74AAY1+BBLQ420AAY1×2台モデル名
            Dim modelName As String = String.Empty
            ' The model name depends on the system's anti-corrosion setting, so one record can
            ' print different names in different systems.
            modelName = masterx.ModelName(ts.AntiCorrosion)
            .SetValue(Ckey.ModelName, offsetRow, 0, modelName)

            'EX-RAは容量コードないので空欄とする。
            '2019/3/17
            If masterx.IsRAC = False AndAlso masterx.IsIMS = False Then
                ' RAC and IMS units leave the capacity code cell untouched. LC units write
                ' CapacityinHP only when it parses as a Decimal under the current culture, so "10"
                ' writes 10 and an empty text writes nothing. All other units write CapacityCode
                ' as it stands.
                If masterx.IsLC = True Then
                    'IMCも値次第で出力可
                    '2020/3/11
                    Dim capavalue As Decimal = 0
                    If Decimal.TryParse(masterx.CapacityinHP, capavalue) Then
                        .SetValue(Ckey.CapacityCode, offsetRow, 0, capavalue)
                    End If
                Else
                    .SetValue(Ckey.CapacityCode, offsetRow, 0, masterx.CapacityCode)
                End If
            End If

            '2014.04.07 室外機組み合わせ名修正
            If masterx.SetFlag = False Then
                ' Units that are not a set still get both combination cells cleared, so no text
                ' from the copied row remains.
                .SetValue(Ckey.OutdoorCombinationHeader, offsetRow, 0, "")
                .SetValue(Ckey.OutdoorCombinationFollowers, offsetRow, 0, "")
            Else
                ' The header comes from SetUnit1, and the followers from SetUnit2 to SetUnit5
                ' joined by commas. Missing units and blank names are skipped, so SetUnit2 "X", no
                ' SetUnit3 and SetUnit4 "Y" give "X,Y".
                Dim mhead As String = String.Empty
                Dim mf1 As String = String.Empty
                Dim mf2 As String = String.Empty
                Dim mf3 As String = String.Empty
                Dim mf4 As String = String.Empty
                Dim mf5 As String = String.Empty
                '2015/08/11  アンチコロージョン関連変更
                ''EX_R_410A_美'
                modelName = masterx.ModelName(ts.AntiCorrosion)
                ''EX_RMxxx'
                mhead = If(masterx.SetUnit1 IsNot Nothing, masterx.SetUnit1.ModelName(ts.AntiCorrosion), String.Empty)
                mf1 = If(masterx.SetUnit2 IsNot Nothing, masterx.SetUnit2.ModelName(ts.AntiCorrosion), String.Empty) 'サブユニット情報 
                mf2 = If(masterx.SetUnit3 IsNot Nothing, masterx.SetUnit3.ModelName(ts.AntiCorrosion), String.Empty) 'サブユニット情報 
                mf3 = If(masterx.SetUnit4 IsNot Nothing, masterx.SetUnit4.ModelName(ts.AntiCorrosion), String.Empty) 'サブユニット情報 
                mf4 = If(masterx.SetUnit5 IsNot Nothing, masterx.SetUnit5.ModelName(ts.AntiCorrosion), String.Empty) 'サブユニット情報 
                .SetValue(Ckey.OutdoorCombinationHeader, offsetRow, 0, mhead)
                Dim multistr As String = ""
                ' The first follower found is added without a comma. Each later one adds a comma
                ' only when text already exists, so gaps between set units never leave empty
                ' fields or a leading comma.
                If masterx.SetUnit2 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(mf1) Then multistr = multistr & mf1
                If masterx.SetUnit3 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(mf2) Then
                    If multistr <> "" Then multistr = multistr & ","
                    multistr = multistr & mf2
                End If
                If masterx.SetUnit4 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(mf3) Then
                    If multistr <> "" Then multistr = multistr & ","
                    multistr = multistr & mf3
                End If
                If masterx.SetUnit5 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(mf4) Then
                    If multistr <> "" Then multistr = multistr & ","
                    multistr = multistr & mf4
                End If
                .SetValue(Ckey.OutdoorCombinationFollowers, offsetRow, 0, multistr)
            End If

            '冷房単独の場合は暖房定格を出力しない
            Dim isCoolingOnly As Boolean = False
            If ts.UnitType = UnitTypeKeys.CoolOnly OrElse ts.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                isCoolingOnly = True
            End If

            ' 定格容量
            '20160202 LCデータ追加 
            Dim dt As FixedDatas.LCDetailData = Nothing
            ' GetLCDetailData fills dt through its ByRef parameter and reports whether data
            ' exists. dt is read only in branches where lcflag is True.
            Dim lcflag As Boolean = ts.GetLCDetailData(dt, -1, -1)

            ' Rated cooling source, in order of priority: the LC detail, then the large-system
            ' detail, then the unit record's cooling capacity. Rated heating follows the same
            ' order below.
            If lcflag Then

                .SetValue(Ckey.RatedCooling, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, dt.CoolRated, False, False))
            ElseIf ts.isLargePAC Then
                'M-AC500HPの場合冷房単独かどうか、SECパターンは関係なしで運用設定の冷房が正解!
                .SetValue(Ckey.RatedCooling, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ts.LargePACDetail.CoolRated, False, False))

            Else
                .SetValue(Ckey.RatedCooling, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, masterx.CoolCapacity, False, False))

            End If

            ' 定格容量（補正）
            .SetValue(Ckey.CorrectedCooling, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ts.CorrectedOUCapacityCool, False, False))

            ' Cooling-only systems write the n/a text into both heating capacity cells. The
            ' corrected cooling value written above is unaffected.
            If isCoolingOnly Then
                .SetValue(Ckey.RatedHeating, offsetRow, 0, _CoolOnlyHeatStr)
                .SetValue(Ckey.CorrectedHeating, offsetRow, 0, _CoolOnlyHeatStr)

            Else
                If lcflag Then
                    .SetValue(Ckey.RatedHeating, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, dt.HeatRated, False, False))
                ElseIf ts.isLargePAC Then
                    'M-AC500HPのデフォルト取得の場合、SECパターンとLCがあるので、冷房と同じ処理とする
                    .SetValue(Ckey.RatedHeating, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ts.LargePACDetail.HeatRated, False, False))

                Else
                    ' The record's heating capacity depends on the system's UseHeatMax setting.
                    .SetValue(Ckey.RatedHeating, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, masterx.HeatCapacity(ts.UseHeatMax), False, False))
                End If
                ' Corrected heating is written only for systems that are not cooling-only, from
                ' the same corrected capacity that fed the heating power input.
                .SetValue(Ckey.CorrectedHeating, offsetRow, 0, _document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ts.CorrectedOUCapacityHeat, False, False))
            End If

            '2018/7/30
            If lcflag Then
                ' The LC sound levels are text. Decimal.TryParse leaves 0 in the variable when
                ' parsing fails, so an unreadable value prints as 0 rather than leaving the cell
                ' blank.
                Dim valstr As Decimal = 0
                Decimal.TryParse(dt.SoundPressureOuCool, valstr)
                '' 騒音レベル（冷房時)
                .SetValue(Ckey.CoolingSoundPressure, offsetRow, 0, valstr)
                '' 騒音レベル（暖房時）
                If isCoolingOnly Then
                    .SetValue(Ckey.HeatingSoundPressur, offsetRow, 0, _CoolOnlyHeatStr)
                Else
                    ' Resetting to 0 before each parse keeps every cell independent of the
                    ' previous value.
                    valstr = 0
                    Decimal.TryParse(dt.SoundPressureOuHeat, valstr)
                    .SetValue(Ckey.HeatingSoundPressur, offsetRow, 0, valstr)
                End If

                '' 騒音パワーレベル冷房時
                valstr = 0
                Decimal.TryParse(dt.SoundPowerOuCool, valstr)
                .SetValue(Ckey.CoolingSoundPower, offsetRow, 0, valstr)
                '' 騒音パワーレベル暖房時
                If isCoolingOnly Then
                    .SetValue(Ckey.HeatingSoundPower, offsetRow, 0, _CoolOnlyHeatStr)
                Else
                    valstr = 0
                    Decimal.TryParse(dt.SoundPowerOuHeat, valstr)
                    .SetValue(Ckey.HeatingSoundPower, offsetRow, 0, valstr)
                End If
            Else
                '' 騒音レベル（冷房時)
                .SetValue(Ckey.CoolingSoundPressure, offsetRow, 0, masterx.SoundPressureC)
                '' 騒音レベル（暖房時）
                If isCoolingOnly Then
                    .SetValue(Ckey.HeatingSoundPressur, offsetRow, 0, _CoolOnlyHeatStr)
                Else
                    ' Without LC detail, the sound values come from the record as they stand, with
                    ' no parsing.
                    .SetValue(Ckey.HeatingSoundPressur, offsetRow, 0, masterx.SoundPressureH)
                End If

                '' 騒音パワーレベル冷房時
                .SetValue(Ckey.CoolingSoundPower, offsetRow, 0, masterx.SoundPowerC)
                '' 騒音パワーレベル暖房時
                If isCoolingOnly Then
                    .SetValue(Ckey.HeatingSoundPower, offsetRow, 0, _CoolOnlyHeatStr)
                Else
                    .SetValue(Ckey.HeatingSoundPower, offsetRow, 0, masterx.SoundPowerH)
                End If
            End If


            'EX-RA用に追加2019/7/12
            Dim seer_scop As FixedSEER_SCOP_Data = FixedDatas.SEER_SCOP_Data.GetData(ts)

            ' Finding data is enough to keep the SEER/SCOP columns, even if the values chosen
            ' below turn out to be zero.
            If Not seer_scop Is Nothing Then
                Me.existSeerScopData = True
                '適用COP
                Dim seer As Decimal = 0
                Dim scop As Decimal = 0
                ' A SEER mode other than the three listed leaves both values at 0, so neither cell
                ' is written.
                Select Case ts.SEERMode
                    Case GlobalModule.SEERModes.Standard
                        seer = seer_scop.SEER_A
                        scop = seer_scop.SCOP_A
                    Case GlobalModule.SEERModes.Control
                        seer = seer_scop.SEER_C
                        scop = seer_scop.SCOP_C
                    Case GlobalModule.SEERModes.WARMBOOST
                        seer = seer_scop.SEER_H
                        scop = seer_scop.SCOP_W
                End Select
                ' Zero values are skipped, so the cell keeps whatever the copied row held.
                If seer <> 0 Then
                    .SetValue(Ckey.SEER, offsetRow, 0, seer)
                End If
                If scop <> 0 Then
                    .SetValue(Ckey.SCOP, offsetRow, 0, scop)
                End If
            End If
            '室外機用 電源'
            .SetValue(Ckey.VPhiHz, offsetRow, 0, masterx.ErectricalCaptionOU2)
            '室外機推奨電源容量 (MOCP)'
            .SetValue(Ckey.MOCP, offsetRow, 0, masterx.MOCAP)
            '室外機最小回路容量 (MCA)'
            .SetValue(Ckey.MCA, offsetRow, 0, masterx.MCA)

            ' The first property record whose OutdoorUnitKey matches this unit supplies the
            ' dimensions and weights. With no match, none of those cells are written.
            Dim prop_ As FixedOutdoorUnitProperty2 = _
            FixedDatas.OutdoorUnitProperties2.FirstOrDefault(Function(p) p.OutdoorUnitKey = masterx.Key)
            If Not prop_ Is Nothing Then
                ' Each dimension is converted to the display distance unit and rounded to one
                ' place using Math.Round's default round-half-to-even rule, so 1.25 becomes 1.2.
                ' It is written as text, and only values above zero are written.
                Dim depth As Decimal = Math.Round(_document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Distance, prop_.UnitDepth), 1)
                If depth > 0 Then
                    .SetValue(Ckey.DimensionDepth, offsetRow, 0, depth.ToString())
                End If
                Dim width As Decimal = Math.Round(_document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Distance, prop_.UnitWidth), 1)
                If width > 0 Then
                    .SetValue(Ckey.DimensionWidth, offsetRow, 0, width.ToString())
                End If
                Dim height As Decimal = Math.Round(_document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Distance, prop_.UnitHeight), 1)
                If height > 0 Then
                    .SetValue(Ckey.DimensionHeight, offsetRow, 0, height.ToString())
                End If
                ' The weights are converted to the display weight unit and follow the same
                ' rounding and zero rule as the dimensions.
                Dim heawe As Decimal = Math.Round(_document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, prop_.WeightUnitHeatPump), 1)
                If heawe > 0 Then
                    .SetValue(Ckey.WeightHeatPump, offsetRow, 0, heawe.ToString())
                End If
                Dim coowe As Decimal = Math.Round(_document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, prop_.WeightUnitCooling), 1)
                If coowe > 0 Then
                    .SetValue(Ckey.WeightCooling, offsetRow, 0, coowe.ToString())
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' 計算シートとは異なり、Indoorの情報を正とします。
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <param name="ou"></param>
    ''' <param name="offsetRow"></param>
    Private Sub UpdateAccessoryData(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal ou As OutdoorUnit, ByVal offsetRow As Integer)
        ' ボード
        'ボードはもう当てはまるものがないため、5つ分を空欄で出力する。
        '2017/4/28 デフォルトで防露処理ボードは付くと考えられているが帳票には出力しないように修正
        '2020/8/26
        Dim accessorystr(4) As String

        ' All five accessory slots start empty, so units without boards clear the five cells.
        accessorystr(0) = ""  '防露処理ボード
        accessorystr(1) = ""  '機種名
        accessorystr(2) = ""  '機種名
        accessorystr(3) = ""  '機種名
        accessorystr(4) = ""  '機種名

        ' Board entries are looked up by keys 0 to 4 only. Each entry found becomes its model
        ' number and name separated by a space, and entries under any other key are ignored.
        If ou.OptionBords IsNot Nothing Then
            If ou.OptionBords.ContainsKey(0) Then accessorystr(0) = ou.OptionBords(0).ModelNumber & " " & ou.OptionBords(0).Name
            If ou.OptionBords.ContainsKey(1) Then accessorystr(1) = ou.OptionBords(1).ModelNumber & " " & ou.OptionBords(1).Name
            If ou.OptionBords.ContainsKey(2) Then accessorystr(2) = ou.OptionBords(2).ModelNumber & " " & ou.OptionBords(2).Name
            If ou.OptionBords.ContainsKey(3) Then accessorystr(3) = ou.OptionBords(3).ModelNumber & " " & ou.OptionBords(3).Name
            If ou.OptionBords.ContainsKey(4) Then accessorystr(4) = ou.OptionBords(4).ModelNumber & " " & ou.OptionBords(4).Name
        End If
        ' All five cells are written every time, even when empty, so nothing from the copied row
        ' remains.
        exSheet.SetValue(Ckey.Accessory1, offsetRow, 0, accessorystr(0))
        exSheet.SetValue(Ckey.Accessory2, offsetRow, 0, accessorystr(1))
        exSheet.SetValue(Ckey.Accessory3, offsetRow, 0, accessorystr(2))
        exSheet.SetValue(Ckey.Accessory4, offsetRow, 0, accessorystr(3))
        exSheet.SetValue(Ckey.Accessory5, offsetRow, 0, accessorystr(4))
    End Sub


    ''' <summary>
    ''' Removes the corrected and required capacity columns for both modes, plus the maximum
    ''' building diversity column.
    ''' </summary>
    Private Sub SetJapaneseLayout(exSheet As ExSheet)
        '2019/07/25 一時的にここの列非表示対応
        Dim colindexes(4) As Integer
        colindexes(0) = exSheet.GetCol(ReportSheetOf_21.Ckey.CorrectedCooling)
        colindexes(1) = exSheet.GetCol(ReportSheetOf_21.Ckey.RequiredCooling)
        colindexes(2) = exSheet.GetCol(ReportSheetOf_21.Ckey.CorrectedHeating)
        colindexes(3) = exSheet.GetCol(ReportSheetOf_21.Ckey.RequiredHeating)
        colindexes(4) = exSheet.GetCol(ReportSheetOf_21.Ckey.MaximumBuildingDiversity)

        ' Deleting from the rightmost column first keeps the remaining indexes valid. With columns
        ' 8 and 12, deleting 8 first would shift 12 to 11, and the wrong column would then be
        ' removed.
        Array.Sort(colindexes)
        Array.Reverse(colindexes)
        'インデックス降順にならべて削除
        For Each ci In colindexes
            exSheet.DeleteColumn(ci, 1)
        Next
    End Sub


    ''' <summary>
    ''' ページ数を取得する
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer
        ' Always reports a single page and sets both counters to 1. isReacquire and the sheet have
        ' no effect on the result.
        Me.PrePageCnt = 1
        Me.PageCnt = 1
        Return Me.PrePageCnt
    End Function

    ''' <summary>
    ''' シートタイトル設定
    ''' </summary>
    ''' <param name="exSheet"></param>
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        '単位設定の取得
        Dim l1 As String = _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
        Dim l2 As String = _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)


        ' サブタイトル
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0039F0013"))

        ' 機器スペック
        exSheet.SetValue(TitleCkey.Title002, Me.GetString("D0103F0000"))
        ' The capacity unit text is passed as the format argument to these two headings.
        exSheet.SetValue(TitleCkey.Title003, String.Format(Me.GetString("D0103F0001"), l1))
        exSheet.SetValue(TitleCkey.Title004, String.Format(Me.GetString("D0103F0002"), l1))

        exSheet.SetValue(TitleCkey.Title005, Me.GetString("D0001F0398"))
        exSheet.SetValue(TitleCkey.Title006, Me.GetString("D0001F0400"))
        exSheet.SetValue(TitleCkey.Title007, Me.GetString("D0001F1002"))
        exSheet.SetValue(TitleCkey.Title008, Me.GetString("D0001F1005"))

        exSheet.SetValue(TitleCkey.Title009, Me.GetString("D0103F0003"))
        exSheet.SetValue(TitleCkey.Title010, Me.GetString("D0019F0047"))
        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0020F0044"))
        exSheet.SetValue(TitleCkey.Title012, Me.GetString("D0067F0006"))
        exSheet.SetValue(TitleCkey.Title013, Me.GetString("D0004F0024"))

        exSheet.SetValue(TitleCkey.Title014, Me.GetString("D0103F0004"))
        exSheet.SetValue(TitleCkey.Title015, Me.GetString("D0097F0002"))
        exSheet.SetValue(TitleCkey.Title016, Me.GetString("D0020F0078"))
        exSheet.SetValue(TitleCkey.Title017, Me.GetString("D0097F0003"))

        exSheet.SetValue(TitleCkey.Title018, Me.GetString("D0103F0005"))
        exSheet.SetValue(TitleCkey.Title019, Me.GetString("D0019F0021"))
        ' The cooling group (Title020 to Title022) and the heating group (Title023 to Title025)
        ' use the same three texts.
        exSheet.SetValue(TitleCkey.Title020, Me.GetString("DO001O0011"))
        exSheet.SetValue(TitleCkey.Title021, Me.GetString("D0039F0039"))
        exSheet.SetValue(TitleCkey.Title022, Me.GetString("D0097F0018"))
        exSheet.SetValue(TitleCkey.Title023, Me.GetString("DO001O0011"))
        exSheet.SetValue(TitleCkey.Title024, Me.GetString("D0039F0039"))
        exSheet.SetValue(TitleCkey.Title025, Me.GetString("D0097F0018"))

        exSheet.SetValue(TitleCkey.Title026, Me.GetString("D0103F0006"))
        exSheet.SetValue(TitleCkey.Title027, Me.GetString("D0005F0055"))

        exSheet.SetValue(TitleCkey.Title028, Me.GetString("D0103F0007"))
        exSheet.SetValue(TitleCkey.Title029, Me.GetString("D0103F0008"))
        exSheet.SetValue(TitleCkey.Title030, Me.GetString("D0103F0009"))
        exSheet.SetValue(TitleCkey.Title031, Me.GetString("D0103F0008"))
        exSheet.SetValue(TitleCkey.Title032, Me.GetString("D0103F0009"))

        exSheet.SetValue(TitleCkey.Title051, Me.GetString("D0103F0020"))
        exSheet.SetValue(TitleCkey.Title052, Me.GetString("D0103F0021"))

        Dim s1 As String = Me.GetString("D0047F0007")
        Dim s2 As String = _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)

        ' The "$1" placeholder is replaced with the capacity unit text, and the result is appended
        ' to both Title063 and Title064.
        s1 = s1.Replace("$1", s2)
        exSheet.SetValue(TitleCkey.Title063, Me.GetString("D0122F0004") & " " & s1)
        exSheet.SetValue(TitleCkey.Title064, Me.GetString("D0122F0005") & " " & s1)

        exSheet.SetValue(TitleCkey.Title053, Me.GetString("D0103F0022"))
        exSheet.SetValue(TitleCkey.Title054, Me.GetString("D0103F0023"))
        exSheet.SetValue(TitleCkey.Title055, Me.GetString("D0103F0024"))
        exSheet.SetValue(TitleCkey.Title056, Me.GetString("D0103F0025"))
        exSheet.SetValue(TitleCkey.Title057, Me.GetString("D0103F0026"))
        exSheet.SetValue(TitleCkey.Title058, Me.GetString("D0103F0027"))
        exSheet.SetValue(TitleCkey.Title059, Me.GetString("D0103F0028"))
        exSheet.SetValue(TitleCkey.Title060, Me.GetString("D0103F0029"))
        exSheet.SetValue(TitleCkey.Title061, Me.GetString("D0103F0030"))
        exSheet.SetValue(TitleCkey.Title062, Me.GetString("D0103F0031"))

        ' s2 is reused: here it holds the distance unit in brackets for Title065, and further down
        ' it holds the weight unit for Title069. Titles 066 to 068 and 070 get no unit.
        s2 = " (" & _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Distance, False) & ")"
        exSheet.SetValue(TitleCkey.Title065, Me.GetString("D0104F0067") & s2)

        exSheet.SetValue(TitleCkey.Title066, Me.GetString("D0001F0356"))
        exSheet.SetValue(TitleCkey.Title067, Me.GetString("D0001F0357"))
        exSheet.SetValue(TitleCkey.Title068, Me.GetString("D0001F0358"))

        s2 = " (" & _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Weight, False) & ")"
        exSheet.SetValue(TitleCkey.Title069, Me.GetString("D0104F0069") & s2)
        exSheet.SetValue(TitleCkey.Title070, Me.GetString("D0001F0360"))

        exSheet.SetValue(TitleCkey.Title071, Me.GetString("D0045F0026"))

        'EXCEL出力時、簡易版タイトルは名称を書き換える
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = ReportSheet.OutputMode.Excel Then
            ' Only this title is replaced in simple-mode Excel output. In every other case the
            ' cell keeps its existing text.
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If
    End Sub
#End Region
End Class
