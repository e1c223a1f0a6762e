' Fills a worksheet template with one row per indoor unit of every tubing system that checkTS
' accepts. Each row carries capacity, piping, sound, room, electrical, accessory, duct and
' dimension figures, and the sheet also gets localized column titles and a footer. UpdateSheet
' drives everything: it writes the titles, walks the systems and their units in key order, copies
' the template row for each unit, fills its cells, and finally deletes the leftover row. Rated
' capacities and sound levels come from one of three sources chosen per system: LC detail data
' when GetLCDetailData succeeds, otherwise IMS tables, otherwise the unit master and fixed
' property tables. When correction values are not output, SetJapaneseLayout strips the corrected,
' required and rule-of-thumb columns after all rows are written.
Option Explicit On
Option Strict On
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas

''' <summary>
''' Report sheet whose base sheet is GetSheetName(22). It overrides UpdateSheet to fill one row per
''' indoor unit and GetPageCnt to report a single page.
''' </summary>
Public Class ReportSheetOf_22
    Inherits ReportSheet


#Region "const"
    ''' <summary>Cool only model</summary>
    Private Const _CoolOnlyHeatStr As String = "n/a"

    ''' <summary>Fresh air sensible</summary>
    Private Const _FreshAirSensibleStr As String = "n/a"

#End Region 'const

#Region "Columns"

    ''' <summary>
    ''' Columns
    ''' </summary>
    Private Enum Ckey
        ''' <summary>
        ''' Keys passed to GetRow, GetCol and SetValue. Numbering starts at 101, so the members run
        ''' from 101 (No) to 168 (WeightCeilingPanel); SystemName, for example, is 102. Inserting or
        ''' reordering a member shifts every later value, so each later key would then address a
        ''' different cell of the sheet.
        ''' </summary>
        No = 101
        SystemName
        IndoorUnitType
        CapacityCode
        IndoorModel
        Name
        FanSpeed
        AirFlow
        TotalRated
        TotalCorrected
        TotalRequired
        SensibleRated
        SensibleCorrected
        SensibleRequired
        HeatingRated
        HeatingCorrected
        HeatingRequired
        RealPipeLengthFromOutdoor
        RealPipeLengthFromLastBranch
        HeightToOutdoor
        PMVKit
        FlowSelector
        SoundPressure
        SoundPower
        Floor
        Room
        Area
        Volume
        RefrigerantConcentration
        RuleofThumbCooling
        RuleofThumbSensible
        RuleofThumbHeating
        CoolingRoomTotalActual
        CoolingRoomTotalRequired
        CoolingRoomSensibleActual
        CoolingRoomSensibleRequired
        HeatingRoomTotalActual
        HeatingRoomTotalRequired
        CoolingDB
        CoolingWB
        CoolingRH
        HeatingDB
        VPhiHz
        TotalMOCP
        TotalMCA
        ProtectionDevicesize
        ElectricalCablesize
        Designaitflow
        ESPSetting
        Accessory1
        Accessory2
        Accessory3
        Accessory4
        Accessory5
        ApplicableNotes
        RequiredStaticPressure
        RequiredAirVolue
        FanSpeed_forDuct
        StaticPressureSetting
        DNcodeSetting
        JumperSetting
        AdditionalStaticPressure
        noAdditionalStaticPressure
        DimensionDepth
        DimensionWidth
        DimensionHeight
        WeightMainUnit
        WeightCeilingPanel
    End Enum

#End Region

#Region "title cell"

    ''' <summary>
    ''' Keys of the header cells written by setSheetTitle, in three blocks: 1–68 for the main
    ''' headers, 1000–1015 for the duct, dimension and weight headers, and 10001 for a cell filled
    ''' only in simple-mode Excel output. The explicit starts keep the blocks apart from each other
    ''' and from Ckey's 101–168.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title002
        Title003
        Title004
        Title005
        Title006
        Title007
        Title008
        Title009
        Title010
        Title011
        Title012
        Title013
        Title014
        Title015
        Title016
        Title017
        Title018
        Title019
        Title020
        Title021
        Title022
        Title023
        Title024
        Title025
        Title026
        Title027
        Title028
        Title029
        Title030
        Title031
        Title032
        Title033
        Title034
        Title035
        Title036
        Title037
        Title038
        Title039
        Title040
        Title041
        Title042
        Title043
        Title044
        Title045
        Title046
        Title047
        Title048
        Title049
        Title050
        Title051
        Title052
        Title053
        Title054
        Title055
        Title056
        Title057
        Title058
        Title059
        Title060
        Title061
        Title062
        Title063
        Title064
        Title065
        Title066
        Title067
        Title068
        Title1000 = 1000
        Title1001
        Title1002
        Title1003
        Title1004
        Title1005
        Title1006
        Title1007
        Title1008
        Title1009
        Title1010
        Title1011
        Title1012
        Title1013
        Title1014
        Title1015
        Title10001 = 10001
    End Enum

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ 
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="pageNumber"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Model.Document, ByVal pageNumber As PageNumber)
        ' After the base constructor, the index name is taken from resource D0053F0024 with
        ' surrounding spaces trimmed and the base sheet is GetSheetName(22). The new sheet is
        ' placed after that base sheet, and _sheetName is set to the index name rather than to an
        ' input sheet's name.
        MyBase.New(document, pageNumber)
        ' インデックスのシート名設定
        IndexName = GetString("D0053F0024").Trim

        ' ベースのシート名を設定
        BaseSheetName = GetSheetName(22)

        ' Insert参照シート
        InsertAfterSheetName = BaseSheetName

        ' 入力シート関連では無い
        _sheetName = IndexName
    End Sub
#End Region

#Region "メソッド"

    ''' <summary>
    ''' シートの更新
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <returns>True：成功　／　False：失敗</returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Me.Mode = Modes.Output
        ' Headers are written first; setSheetTitle reads the same unit settings that the row
        ' values are converted with, so titles and values show matching units.
        setSheetTitle(exSheet)


        ' Set footer
        SetFooter(exSheet)

        ' sheetIndex counts the rows written so far and is the row offset given to every SetValue.
        ' no is the printed running number and always equals sheetIndex + 1; for the third unit
        ' written, sheetIndex is 2 and No is 3. Both counters run across all systems, so numbering
        ' does not restart per system.
        Dim sheetIndex = 0
        Dim no As Integer = 1
        With exSheet
            ' tsRow is the row anchored by the No key, and the row copies and the final DeleteRow
            ' are offset from it. After the loops, the row at tsRow + sheetIndex, one past the
            ' last filled row, is deleted. With no qualifying units sheetIndex is still 0, so the
            ' row at tsRow itself is removed.
            Dim tsRow = .GetRow(CInt(Ckey.No))
            Dim baseRowIndex As Integer = 1

            '----------------------------
            ' TubingSystem
            '----------------------------
            For Each ts As TubingSystem In _document.TubingSystems
                ' Systems rejected by checkTS contribute no rows and advance neither sheetIndex
                ' nor the running number.
                If checkTS(ts, False) = False Then
                    Continue For
                End If
                ' cool_only is decided once per system from its unit type (CoolOnly or
                ' CoolingandRecovery). Together with each unit's own IsCoolingOnly, it turns every
                ' heating column of that unit into the n/a text.
                Dim cool_only As Boolean = False  'Cool Only
                If ts.UnitType = UnitTypeKeys.CoolOnly _
                    OrElse ts.UnitType = UnitTypeKeys.CoolingandRecovery Then
                    cool_only = True 'Cool Only
                End If
                ' One connection object per system serves the branch-length and flow-selector
                ' lookups for all of that system's units.
                Dim tf As New TubingSystemConnection(ts)

                Dim lcDetailDt As FixedDatas.LCDetailData = Nothing
                ' rtn records whether LC detail data exists for the system, and lcDetailDt is only
                ' read when rtn is True. Because the data belongs to the system, the LC-based
                ' rated cooling, sensible and heating values are identical on every unit row of
                ' that system.
                Dim rtn As Boolean = ts.GetLCDetailData(lcDetailDt, -1, -1)

                'IndoorUnitをListOrderしアクセス
                For Each iu As IndoorUnit In ts.IndoorUnits.GetIndoorUnits().OrderBy(Function(item As IndoorUnit) item.Key)

                    ' Units arrive sorted by Key, so rows follow key order within a system.
                    ' CopyRow is given the current row (tsRow + sheetIndex) and the next one
                    ' (tsRow + sheetIndex + 1). Any cell this method does not write for a unit
                    ' keeps whatever that row already holds.
                    .CopyRow(tsRow + sheetIndex, baseRowIndex, tsRow + sheetIndex + 1, True)

                    '番号
                    .SetValue(CInt(Ckey.No), sheetIndex, 0, CDec(no))

                    'システム名
                    .SetValue(CInt(Ckey.SystemName), sheetIndex, 0, ts.Text)

                    'Indoor Unit Type
                    .SetValue(CInt(Ckey.IndoorUnitType), sheetIndex, 0, iu.MasterDivision.Text)

                    'Unit Capacity Code
                    If rtn Then
                        ' Capacity code source: CapacityinHP when LC data exists, CapacityCode for
                        ' non-IMS systems, and nothing for IMS systems without LC data, which
                        ' leaves the cell as copied.
                        .SetValue(CInt(Ckey.CapacityCode), sheetIndex, 0, iu.Master(False).CapacityinHP)
                    ElseIf ts.IsIMS = False Then
                        .SetValue(CInt(Ckey.CapacityCode), sheetIndex, 0, iu.Master(False).CapacityCode)
                    End If

                    'Indoor Model
                    .SetValue(CInt(Ckey.IndoorModel), sheetIndex, 0, iu.Master(False).ModelName)

                    'Name
                    .SetValue(CInt(Ckey.Name), sheetIndex, 0, iu.UnitName)

                    'Fan Speed
                    Dim fanstr As String = GetString(FixedDatas.GetFanSpdNameID(iu.FanSpeed, 0))
                    ' fanstr is the localized fan-speed name and is reused later for the duct
                    ' FanSpeed_forDuct column.
                    .SetValue(CInt(Ckey.FanSpeed), sheetIndex, 0, fanstr)

                    'Air Flow
                    Dim airFlow As Decimal = getAirFlowValue(iu.Master(False).Key, iu.FanSpeed)
                    ' getAirFlowValue returns 0 when the unit has no property row or the speed has
                    ' no case, so such units show a converted zero rather than a blank.
                    .SetValue(CInt(Ckey.AirFlow), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.m3_min, airFlow, False, False))

                    'TotalRated
                    If rtn Then
                        ' Rated cooling priority: the system's LC data first, then the IMS
                        ' combination's per-unit rating looked up by unit key, then the master's
                        ' catalog capacity.
                        .SetValue(CInt(Ckey.TotalRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, lcDetailDt.CoolRated, False, False))
                    ElseIf ts.IMSCombination IsNot Nothing Then
                        Dim rtnCool As Decimal = ts.IMSCombination.IuRatedCools(iu.Key)
                        .SetValue(CInt(Ckey.TotalRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, rtnCool, False, False))
                    Else
                        ' This catalog fallback covers non-IMS systems without LC data and also
                        ' any system whose IMSCombination is Nothing.
                        .SetValue(CInt(Ckey.TotalRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.Master(False).CoolCapacity, False, False))
                    End If

                    'TotalCorrected
                    .SetValue(CInt(Ckey.TotalCorrected), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.CorrectedCooling, False, False))

                    'TotalRequired
                    .SetValue(CInt(Ckey.TotalRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.RequiredCooling, False, False))

                    ' IMS and fresh-air systems show the fixed n/a text in all three sensible
                    ' columns. Other systems take sensible rated from LC data or the master, and
                    ' corrected and required values from the unit.
                    If ts.IsIMS OrElse ts.SystemDivision.IsFreshAir Then
                        'SensibleRated
                        .SetValue(CInt(Ckey.SensibleRated), sheetIndex, 0, _FreshAirSensibleStr)
                        'SensibleCorrected
                        .SetValue(CInt(Ckey.SensibleCorrected), sheetIndex, 0, _FreshAirSensibleStr)
                        'SensibleRequired
                        .SetValue(CInt(Ckey.SensibleRequired), sheetIndex, 0, _FreshAirSensibleStr)

                    Else
                        'SensibleRated
                        If rtn Then
                            .SetValue(CInt(Ckey.SensibleRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, lcDetailDt.SensibleRated, False, False))
                        Else
                            ' Without LC data, the sensible rating comes from the master. No IMS
                            ' branch is needed here because IMS systems never reach this Else.
                            .SetValue(CInt(Ckey.SensibleRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.Master(False).SenesibleCapacity, False, False))
                        End If

                        'SensibleCorrected
                        .SetValue(CInt(Ckey.SensibleCorrected), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.CorrectedSensible, False, False))

                        'SensibleRequired
                        .SetValue(CInt(Ckey.SensibleRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.RequiredSensible, False, False))

                    End If

                    '冷房専用
                    If cool_only = True OrElse iu.IsCoolingOnly Then
                        'HeatingRated
                        .SetValue(CInt(Ckey.HeatingRated), sheetIndex, 0, _CoolOnlyHeatStr)
                        'HeatingCorrected
                        .SetValue(CInt(Ckey.HeatingCorrected), sheetIndex, 0, _CoolOnlyHeatStr)
                        'HeatingReuired
                        .SetValue(CInt(Ckey.HeatingRequired), sheetIndex, 0, _CoolOnlyHeatStr)
                    Else
                        'HeatingRated
                        If rtn Then
                            ' Heating rated follows the same three-way priority as cooling. The
                            ' catalog fallback passes the system's UseHeatMax to the master's
                            ' HeatCapacity.
                            .SetValue(CInt(Ckey.HeatingRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, lcDetailDt.HeatRated, False, False))
                        ElseIf ts.IMSCombination IsNot Nothing Then
                            Dim rtnHeat As Decimal = ts.IMSCombination.IuRatedHeats(iu.Key)
                            .SetValue(CInt(Ckey.HeatingRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, rtnHeat, False, False))
                        Else
                            .SetValue(CInt(Ckey.HeatingRated), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.Master(False).HeatCapacity(ts.UseHeatMax), False, False))
                        End If

                        'HeatingCorrected
                        .SetValue(CInt(Ckey.HeatingCorrected), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.CorrectedHeating, False, False))

                        'HeatingRequired
                        .SetValue(CInt(Ckey.HeatingRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(Model.GlobalModule.PhysicalUnitType.kW, iu.RequiredHeating, False, False))

                    End If

                    'リアル配管長　FROM　室外機
                    If ts.TotalElevation IsNot Nothing Then
                        ' The real length from the outdoor unit is filled only when the system has
                        ' an elevation table containing the unit key's string form; otherwise the
                        ' cell gets an empty string. The elevation column below uses the same
                        ' test.
                        If ts.TotalElevation.ContainsKey(iu.Key.ToString) Then
                            Dim rLength As Decimal = ts.GetIndoorUnitFarthestRealLength(iu)
                            .SetValue(CInt(Ckey.RealPipeLengthFromOutdoor), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m, rLength, False, False))
                        Else
                            .SetValue(CInt(Ckey.RealPipeLengthFromOutdoor), sheetIndex, 0, "")
                        End If
                    Else
                        .SetValue(CInt(Ckey.RealPipeLengthFromOutdoor), sheetIndex, 0, "")
                    End If

                    'リアル配管長　FROM　最上位ブランチ
                    .SetValue(CInt(Ckey.RealPipeLengthFromLastBranch), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m, tf.GetUpUntilBranchLength(iu, False, Nothing), False, False))

                    'エレベーション差
                    If ts.TotalElevation IsNot Nothing Then
                        If ts.TotalElevation.ContainsKey(iu.Key.ToString) Then
                            ' The elevation value is the table entry itself, converted from the
                            ' base length unit like the other lengths.
                            .SetValue(CInt(Ckey.HeightToOutdoor), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m, ts.TotalElevation.Item(iu.Key.ToString), False, False))
                        Else
                            .SetValue(CInt(Ckey.HeightToOutdoor), sheetIndex, 0, "")
                        End If
                    Else
                        .SetValue(CInt(Ckey.HeightToOutdoor), sheetIndex, 0, "")
                    End If

                    'PMV
                    Dim pmvKit As String = ""
                    ' Units with PMVConnect get a check mark; the others get an empty string,
                    ' which overwrites any copied content.
                    If iu.PMVConnect = True Then
                        pmvKit = "✔"
                    End If

                    .SetValue(CInt(Ckey.PMVKit), sheetIndex, 0, pmvKit)

                    'FlowSelector
                    Dim flow As FlowSelector = tf.FindUpperFSUnit(iu, Nothing)
                    ' FindUpperFSUnit returns Nothing when no flow selector is found for the unit,
                    ' which gives a blank cell.
                    If flow IsNot Nothing Then
                        .SetValue(CInt(Ckey.FlowSelector), sheetIndex, 0, flow.ModelName)
                    Else
                        .SetValue(CInt(Ckey.FlowSelector), sheetIndex, 0, "")
                    End If

                    'Sound Pressure
                    'Sound Power
                    Dim soundPress As String = ""
                    Dim soundPower As String = ""
                    ' GetSound fills both strings through ByRef. Both sound cells are always
                    ' written, so a unit without sound data shows empty strings.
                    GetSound(rtn, lcDetailDt, ts, iu, soundPress, soundPower)

                    .SetValue(CInt(Ckey.SoundPressure), sheetIndex, 0, soundPress)
                    .SetValue(CInt(Ckey.SoundPower), sheetIndex, 0, soundPower)

                    'RefrigerantConcentration
                    .SetValue(CInt(Ckey.RefrigerantConcentration), sheetIndex, 0, "")

                    'CoolingRoomTotalActual
                    .SetValue(CInt(Ckey.CoolingRoomTotalActual), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.CorrectedCooling, False, False))

                    'FreshAir
                    If ts.SystemDivision.IsFreshAir Then
                        'CoolingRoomSensibleActual
                        .SetValue(CInt(Ckey.CoolingRoomSensibleActual), sheetIndex, 0, _FreshAirSensibleStr)
                    Else
                        'CoolingRoomSensibleActual
                        .SetValue(CInt(Ckey.CoolingRoomSensibleActual), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.CorrectedSensible, False, False))
                    End If

                    '冷房専用
                    If cool_only = True OrElse iu.IsCoolingOnly Then
                        'HeatingRoomTotalActual
                        .SetValue(CInt(Ckey.HeatingRoomTotalActual), sheetIndex, 0, _CoolOnlyHeatStr)
                    Else
                        'HeatingRoomTotalActual
                        .SetValue(CInt(Ckey.HeatingRoomTotalActual), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.CorrectedHeating, False, False))
                    End If

                    'Room
                    If iu.Room IsNot Nothing Then
                        'Floor
                        If iu.Room.Floor IsNot Nothing Then
                            ' The floor name is written only when the room has a floor; otherwise
                            ' the Floor cell keeps its copied content.
                            .SetValue(CInt(Ckey.Floor), sheetIndex, 0, iu.Room.Floor.FloorName)
                        End If

                        'Room
                        .SetValue(CInt(Ckey.Room), sheetIndex, 0, iu.Room.RoomName)

                        ' An area converts as a length squared, a volume as a length cubed (ft², ft³ in a project in feet).
                        'Area
                        .SetValue(CInt(Ckey.Area), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m, _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.m, iu.Room.Area), False, False))

                        'Volume
                        .SetValue(CInt(Ckey.Volume), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m, _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.m, _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.m, iu.Room.Volume)), False, False))

                        'RuleofThumbCooling
                        .SetValue(CInt(Ckey.RuleofThumbCooling), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m2kW, iu.Room.ROTValue.Cooling, False, False))

                        ' For fresh-air systems, the sensible rule-of-thumb and sensible-required
                        ' cells get n/a whether or not the unit has a room; the Else branch of the
                        ' room check repeats this.
                        If ts.SystemDivision.IsFreshAir Then
                            'RuleofThumbSensible
                            .SetValue(CInt(Ckey.RuleofThumbSensible), sheetIndex, 0, _FreshAirSensibleStr)
                        Else
                            'RuleofThumbSensible
                            .SetValue(CInt(Ckey.RuleofThumbSensible), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m2kW, iu.Room.ROTValue.Sensible, False, False))
                        End If

                        '冷房専用
                        If cool_only = True OrElse iu.IsCoolingOnly Then
                            'RuleofThumbHeating
                            .SetValue(CInt(Ckey.RuleofThumbHeating), sheetIndex, 0, _CoolOnlyHeatStr)
                        Else
                            'RuleofThumbHeating
                            .SetValue(CInt(Ckey.RuleofThumbHeating), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.m2kW, iu.Room.ROTValue.Heating, False, False))
                        End If

                        'CoolingRoomTotalRequired
                        .SetValue(CInt(Ckey.CoolingRoomTotalRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.Room.LoadCooling, False, False))

                        If ts.SystemDivision.IsFreshAir Then
                            'CoolingRoomSensibleRequired
                            .SetValue(CInt(Ckey.CoolingRoomSensibleRequired), sheetIndex, 0, _FreshAirSensibleStr)
                        Else
                            'CoolingRoomSensibleRequired
                            .SetValue(CInt(Ckey.CoolingRoomSensibleRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.Room.LoadSensible, False, False))
                        End If

                        '冷房専用
                        If cool_only = True OrElse iu.IsCoolingOnly Then
                            'HeatingRoomTotalRequired
                            .SetValue(CInt(Ckey.HeatingRoomTotalRequired), sheetIndex, 0, _CoolOnlyHeatStr)
                        Else
                            'HeatingRoomTotalRequired
                            .SetValue(CInt(Ckey.HeatingRoomTotalRequired), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.kW, iu.Room.LoadHeating, False, False))
                        End If

                        'CoolingDB
                        .SetValue(CInt(Ckey.CoolingDB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Room.CoolDB, False, False))

                        'CoolingWB
                        .SetValue(CInt(Ckey.CoolingWB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Room.CoolWB, False, False))

                        'CoolingRH
                        .SetValue(CInt(Ckey.CoolingRH), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Room.CoolRH, False, True))

                        '冷房専用
                        If cool_only = True OrElse iu.IsCoolingOnly Then
                            'HeatingDB
                            .SetValue(CInt(Ckey.HeatingDB), sheetIndex, 0, _CoolOnlyHeatStr)
                        Else
                            'HeatingDB
                            .SetValue(CInt(Ckey.HeatingDB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Room.HeatDB, False, False))
                        End If

                    Else
                        ' Units without a room leave several room-derived cells as copied, such as
                        ' Floor, Room, Area, Volume, RuleofThumbCooling and
                        ' CoolingRoomTotalRequired. Their design temperatures come from the unit's
                        ' own Temperature settings instead of the room's.
                        If ts.SystemDivision.IsFreshAir Then
                            'RuleofThumbSensible
                            .SetValue(CInt(Ckey.RuleofThumbSensible), sheetIndex, 0, _FreshAirSensibleStr)

                            'CoolingRoomSensibleRequired
                            .SetValue(CInt(Ckey.CoolingRoomSensibleRequired), sheetIndex, 0, _FreshAirSensibleStr)
                        End If
                        'CoolingDB
                        .SetValue(CInt(Ckey.CoolingDB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Temperature.DB.Cooling, False, False))

                        'CoolingWB
                        .SetValue(CInt(Ckey.CoolingWB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Temperature.WB.Cooling, False, False))

                        'CoolingRH
                        .SetValue(CInt(Ckey.CoolingRH), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Temperature.RH.Cooling, False, True))

                        '冷房専用
                        If cool_only = True OrElse iu.IsCoolingOnly Then
                            'RuleofThumbHeating
                            .SetValue(CInt(Ckey.RuleofThumbHeating), sheetIndex, 0, _CoolOnlyHeatStr)
                            'HeatingRoomTotalRequired
                            .SetValue(CInt(Ckey.HeatingRoomTotalRequired), sheetIndex, 0, _CoolOnlyHeatStr)
                            'HeatingDB
                            .SetValue(CInt(Ckey.HeatingDB), sheetIndex, 0, _CoolOnlyHeatStr)
                            'HeatingDB
                            .SetValue(CInt(Ckey.HeatingDB), sheetIndex, 0, _CoolOnlyHeatStr)
                        Else
                            'HeatingDB
                            .SetValue(CInt(Ckey.HeatingDB), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.c, iu.Temperature.DB.Heating, False, False))
                        End If
                    End If

                    'VPhiHz
                    Dim cycleStr As String = iu.Master(False).GetCycleStr(_document.Properties.Cycle)
                    Dim vphiHz As String = ""
                    ' vphiHz is built only when at least one of the voltage, phase and cycle texts
                    ' is non-blank, and the three are joined with " - ". For example, "230", "1"
                    ' and "50" give "230 - 1 - 50". When all three are blank, the cell gets an
                    ' empty string rather than bare separators.
                    If Not String.IsNullOrWhiteSpace(iu.Master(False).GetVoltageStr(_document.Properties.Cycle)) OrElse _
                       Not String.IsNullOrWhiteSpace(iu.Master(False).PhaseStr) OrElse _
                       Not String.IsNullOrWhiteSpace(cycleStr) Then
                        vphiHz += iu.Master(False).GetVoltageStr(_document.Properties.Cycle)
                        vphiHz += " - " + iu.Master(False).PhaseStr
                        vphiHz += " - " + cycleStr
                    End If
                    .SetValue(CInt(Ckey.VPhiHz), sheetIndex, 0, vphiHz)

                    'TotalMOCP
                    .SetValue(CInt(Ckey.TotalMOCP), sheetIndex, 0, iu.Master(False).GetMOCPValue(_document.Properties.Cycle))

                    'TotalMCA
                    .SetValue(CInt(Ckey.TotalMCA), sheetIndex, 0, iu.Master(False).GetMCAValue(_document.Properties.Cycle))

                    'ProtectionDevicesize
                    .SetValue(CInt(Ckey.ProtectionDevicesize), sheetIndex, 0, ts.IndoorUnits_ProtectionDevicesSize)

                    'ElectricalCablesize
                    .SetValue(CInt(Ckey.ElectricalCablesize), sheetIndex, 0, ts.IndoorUnits_Wirecablesize_AWG)

                    'Designaitflow
                    .SetValue(CInt(Ckey.Designaitflow), sheetIndex, 0, "")

                    'ESPSetting
                    .SetValue(CInt(Ckey.ESPSetting), sheetIndex, 0, "")

                    ' There are five slots, one per Accessory column, all empty by default, and
                    ' only the first five accessories are considered. An accessory that
                    ' IsJpCustomAccPanel flags for this system leaves its slot blank without
                    ' shifting later accessories left. For example, an excluded second accessory
                    ' leaves Accessory2 empty while the third still goes to Accessory3.
                    Dim accStrs As String() = New String() {"", "", "", "", ""}
                    If iu.Accessories IsNot Nothing Then
                        'Accessory1 - 5
                        If iu.Accessories.Count >= 1 AndAlso iu.Accessories(0).IsJpCustomAccPanel(ts) = False Then
                            accStrs(0) = iu.Accessories(0).ModelNumber & " " & iu.Accessories(0).Name
                        End If
                        If iu.Accessories.Count >= 2 AndAlso iu.Accessories(1).IsJpCustomAccPanel(ts) = False Then
                            accStrs(1) = iu.Accessories(1).ModelNumber & " " & iu.Accessories(1).Name
                        End If
                        If iu.Accessories.Count >= 3 AndAlso iu.Accessories(2).IsJpCustomAccPanel(ts) = False Then
                            accStrs(2) = iu.Accessories(2).ModelNumber & " " & iu.Accessories(2).Name
                        End If
                        If iu.Accessories.Count >= 4 AndAlso iu.Accessories(3).IsJpCustomAccPanel(ts) = False Then
                            accStrs(3) = iu.Accessories(3).ModelNumber & " " & iu.Accessories(3).Name
                        End If
                        If iu.Accessories.Count >= 5 AndAlso iu.Accessories(4).IsJpCustomAccPanel(ts) = False Then
                            accStrs(4) = iu.Accessories(4).ModelNumber & " " & iu.Accessories(4).Name
                        End If
                    End If
                    ' Every accessory cell is written, so units with fewer accessories, or none,
                    ' have their unused columns set to empty strings.
                    .SetValue(CInt(Ckey.Accessory1), sheetIndex, 0, accStrs(0))
                    .SetValue(CInt(Ckey.Accessory2), sheetIndex, 0, accStrs(1))
                    .SetValue(CInt(Ckey.Accessory3), sheetIndex, 0, accStrs(2))
                    .SetValue(CInt(Ckey.Accessory4), sheetIndex, 0, accStrs(3))
                    .SetValue(CInt(Ckey.Accessory5), sheetIndex, 0, accStrs(4))


                    'ApplicableNotes
                    .SetValue(CInt(Ckey.ApplicableNotes), sheetIndex, 0, "")

                    'ダクト対応
                    If iu.DuctCalc = True Then
                        'RequiredStaticPressure
                        .SetValue(CInt(Ckey.RequiredStaticPressure), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.kPa, iu.RequireStaticPressure).ToString("0.00"))

                        'RequiredAirVolue
                        .SetValue(CInt(Ckey.RequiredAirVolue), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.m3_min, iu.RequireAirVolume).ToString("0.00"))

                        'FanSpeed_forDuct
                        .SetValue(CInt(Ckey.FanSpeed_forDuct), sheetIndex, 0, fanstr)

                        ' Duct columns are written only for units with DuctCalc. Required pressure
                        ' and air volume are converted and formatted with two decimals, so 0.1234
                        ' becomes "0.12". When DuctResult is Nothing, the setting, DN code, jumper
                        ' and additional columns keep their copied content.
                        If iu.DuctResult IsNot Nothing Then
                            ' With a negative DifferPressure, all five setting columns get n/a. At
                            ' zero or above, they get the pressure setting with its unit text, the
                            ' DN code, the jumper setting, and the pressure and air-volume
                            ' differences to two decimals.
                            If iu.DuctResult.DifferPressure >= 0 Then
                                'StaticPressureSetting
                                .SetValue(CInt(Ckey.StaticPressureSetting), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.kPa, CDec(iu.DuctResult.PressureSetting), True, False))

                                'DNcodeSetting
                                .SetValue(CInt(Ckey.DNcodeSetting), sheetIndex, 0, iu.DuctResult.DNCode)

                                'JumperSetting
                                .SetValue(CInt(Ckey.JumperSetting), sheetIndex, 0, iu.DuctResult.JumperSetting)

                                'AdditionalStaticPressure
                                .SetValue(CInt(Ckey.AdditionalStaticPressure), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.kPa, iu.DuctResult.DifferPressure).ToString("0.00"))

                                'noAdditionalStaticPressure
                                .SetValue(CInt(Ckey.noAdditionalStaticPressure), sheetIndex, 0, _document.UnitSetting.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.m3_min, iu.DuctResult.DifferAirVolume).ToString("0.00"))
                            Else
                                '負の場合、N/A表示とする
                                'StaticPressureSetting
                                .SetValue(CInt(Ckey.StaticPressureSetting), sheetIndex, 0, "n/a")

                                'DNcodeSetting
                                .SetValue(CInt(Ckey.DNcodeSetting), sheetIndex, 0, "n/a")

                                'JumperSetting
                                .SetValue(CInt(Ckey.JumperSetting), sheetIndex, 0, "n/a")

                                'AdditionalStaticPressure
                                .SetValue(CInt(Ckey.AdditionalStaticPressure), sheetIndex, 0, "n/a")

                                'noAdditionalStaticPressure
                                .SetValue(CInt(Ckey.noAdditionalStaticPressure), sheetIndex, 0, "n/a")
                            End If


                        End If




                    End If

                    'IU種別情報を取得
                    Dim ip2 As FixedIndoorUnitProperty2 = Model.FixedDatas.IndoorUnitProperties2.FirstOrDefault(Function(p) (p.IndoorUnitKey = iu.Master(False).Key))
                    ' The fixed property row is matched by the master key, and only the first
                    ' match is used. Without a row, the dimension and weight cells keep their
                    ' copied content.
                    If ip2 IsNot Nothing Then

                        'Dimension Depth
                        Dim depth As Decimal = Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.mm, ip2.Depth), 1)
                        ' Each dimension and weight is converted to the display unit, rounded to
                        ' one decimal, and written only when positive; 1234.56 is written as
                        ' 1234.6. A zero value, or one that rounds to 0.0 such as 0.04, leaves the
                        ' cell untouched.
                        If depth > 0 Then
                            .SetValue(CInt(Ckey.DimensionDepth), sheetIndex, 0, depth.ToString)
                        End If

                        'Dimension Width
                        Dim width As Decimal = Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.mm, ip2.Width), 1)
                        If width > 0 Then
                            .SetValue(CInt(Ckey.DimensionWidth), sheetIndex, 0, width.ToString)
                        End If

                        'Dimension Height
                        Dim height As Decimal = Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.mm, ip2.Height), 1)
                        If height > 0 Then
                            .SetValue(CInt(Ckey.DimensionHeight), sheetIndex, 0, height.ToString)
                        End If

                        'Weight Main Unit
                        Dim wMain As Decimal = Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.kg, ip2.TotalWeightMainUnit), 1)
                        If wMain > 0 Then
                            .SetValue(CInt(Ckey.WeightMainUnit), sheetIndex, 0, wMain.ToString)
                        End If

                        'Weight Ceiling Panel
                        Dim wPanel As Decimal = Round(_document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.kg, ip2.CeilingPanelWeight), 1)
                        If wPanel > 0 Then
                            .SetValue(CInt(Ckey.WeightCeilingPanel), sheetIndex, 0, wPanel.ToString)
                        End If

                    End If

                    ' Both counters advance only after a row is filled, so the next unit's CopyRow
                    ' and SetValue calls target the following row.
                    sheetIndex += 1
                    no += 1
                Next  'iu
            Next  'ts

            '行の削除
            exSheet.DeleteRow((tsRow + sheetIndex), baseRowIndex)
        End With

        '日本語レイアウトにしない場合
        If Not _document.IsOutputCorrectionValue Then
            ' When correction values are not output, the corrected, required, rule-of-thumb and
            ' room-required columns are removed. This happens only after every row is filled, so
            ' all rows are written against the full template.
            SetJapaneseLayout(exSheet)
        End If

        ' No path returns False; any exception thrown while filling propagates to the caller,
        ' since nothing here catches it.
        Return True
    End Function


    ''' <summary>
    ''' Chooses one unit's sound pressure and power strings with the same source priority as the
    ''' rated values. The order is LC unit properties when LC data exists, then the IMS indoor table
    ''' for IMS systems, then the master's high-speed figure combined with the fixed property
    ''' table's lower speeds.
    ''' </summary>
    Private Sub GetSound(ByVal isExistLCData As Boolean,
                         ByVal lcDetailDt As FixedDatas.LCDetailData,
                         ByVal ts As TubingSystem,
                         ByVal iu As IndoorUnit,
                         ByRef soundPressure As String,
                         ByRef soundPower As String)
        ' Outputs are cleared first, so every path that finds no data returns empty strings. This
        ' includes an IMS unit missing from the table and a system with no matching property row.
        soundPressure = ""
        soundPower = ""

        If isExistLCData Then
            ' The LC detail cooling figures remain the result when no LC unit property row matches
            ' the detail key. A matching row replaces them with the per-speed value, even when
            ' that value is empty.
            soundPressure = lcDetailDt.SoundPressureIuCool
            soundPower = lcDetailDt.SoundPowerIuCool

            Dim lcunitKey As Integer = lcDetailDt.Key
            ' The LC unit property row is found by the detail data's Key, and only the first match
            ' is used.
            Dim ip As FixedLCunit_Property = Model.FixedDatas.LCunit_Properties.Where(Function(item) item.LcDetailKey = lcunitKey).FirstOrDefault
            If ip IsNot Nothing Then
                ' Speed levels are stored as one slash-separated string in high, medium-plus,
                ' medium, low-plus, low order. Arrays of four or fewer parts are padded to five
                ' entries with Nothing, which getSoudValue treats as blank. So "50/48/45" yields
                ' values for the top three speeds only, and any parts beyond the fifth are
                ' ignored.
                Dim prs100 As String() = ip.Iu_SoundPressureLevel.Split(CChar("/"))
                Dim pwr100 As String() = ip.Iu_SoundPowerLevel.Split(CChar("/"))
                If prs100.Count <= 4 Then
                    ReDim Preserve prs100(0 To 4)
                End If
                If pwr100.Count <= 4 Then
                    ReDim Preserve pwr100(0 To 4)
                End If
                soundPressure = getSoudValue(iu.FanSpeed, prs100(0), prs100(1), prs100(2), prs100(3), prs100(4))

                soundPower = getSoudValue(iu.FanSpeed, pwr100(0), pwr100(1), pwr100(2), pwr100(3), pwr100(4))
            End If

        ElseIf ts.IsIMS Then
            ' IMS properties are looked up by the master key; a unit absent from the table leaves
            ' both strings empty.
            If Model.FixedDatas.IMS_IuProperties.Contains(iu.Master(False).Key) Then
                Dim ip As FixedIMS_IuProperty = Model.FixedDatas.IMS_IuProperties(iu.Master(False).Key)
                If ip IsNot Nothing Then
                    With ip
                        soundPressure = getSoudValue(iu.FanSpeed, .PressureH, .PressureMH, .PressureM, .PressureML, .PressureL)

                        soundPower = getSoudValue(iu.FanSpeed, .PowerH, .PowerMH, .PowerM, .PowerML, .PowerL)
                    End With
                End If
            End If

        Else
            Dim ip2 As FixedIndoorUnitProperty2 = Model.FixedDatas.IndoorUnitProperties2.FirstOrDefault(Function(item) item.IndoorUnitKey = iu.Master(False).Key)
            If ip2 IsNot Nothing Then
                With ip2
                    ' Here the high-speed figure comes from the unit master (SoundPressyre,
                    ' SoundPower) and the lower speeds come from the fixed property row. Without a
                    ' property row, no value is produced even if the master has one.
                    soundPressure = getSoudValue(iu.FanSpeed, iu.Master(False).SoundPressyre, .PressureMediumPlus, .PressureMedium, .PressureLowPlus, .PressureLow)

                    soundPower = getSoudValue(iu.FanSpeed, iu.Master(False).SoundPower, .PowerMediumPlus, .PowerMedium, .PowerLowPlus, .PowerLow)
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the trimmed sound figure for the given fan speed, falling back to lower speeds when
    ''' that speed's figure is blank.
    ''' </summary>
    Private Function getSoudValue(ByVal fanSpeed As GlobalModule.FanSpeeds, ByVal high As String,
                        ByVal midPlus As String, ByVal mid As String, ByVal lowPlus As String, ByVal low As String) As String
        Dim rtn As String
        ' Walks enum values from the unit's speed down to 1, maps each back to a FanSpeeds member,
        ' and returns the first non-blank matching figure, trimmed. For example, if the set
        ' speed's figure is blank and the next lower-valued speed holds " 45 ", the result is
        ' "45". Values with no matching case are skipped, and a speed whose numeric value is below
        ' 1 never enters the loop.
        For i As Integer = CInt(fanSpeed) To 1 Step -1
            Select Case CType(i, GlobalModule.FanSpeeds)
                Case GlobalModule.FanSpeeds.SpeedHI
                    If Not String.IsNullOrWhiteSpace(high) Then
                        rtn = high.Trim
                        Return rtn
                    End If
                Case GlobalModule.FanSpeeds.SpeedMediumPlus
                    If Not String.IsNullOrWhiteSpace(midPlus) Then
                        rtn = midPlus.Trim
                        Return rtn
                    End If
                Case GlobalModule.FanSpeeds.SpeedMedium
                    If Not String.IsNullOrWhiteSpace(mid) Then
                        rtn = mid.Trim
                        Return rtn
                    End If
                Case GlobalModule.FanSpeeds.SpeedLowPlus
                    If Not String.IsNullOrWhiteSpace(lowPlus) Then
                        rtn = lowPlus.Trim
                        Return rtn
                    End If
                Case GlobalModule.FanSpeeds.SpeedLOW
                    If Not String.IsNullOrWhiteSpace(low) Then
                        rtn = low.Trim
                        Return rtn
                    End If
            End Select
        Next
        ' Returns an empty string when every level at or below the set speed is blank or missing.
        Return ""
    End Function

    ''' <summary>
    ''' Returns the rated airflow for one master key at one fan speed, read from the first matching
    ''' fixed property row.
    ''' </summary>
    Private Function getAirFlowValue(ByVal indoorUnitKey As Integer, ByVal fanSpeed As GlobalModule.FanSpeeds) As Decimal
        Dim ip2s = FixedDatas.IndoorUnitProperties2.Where( _
                   Function(p) (p.IndoorUnitKey = indoorUnitKey))
        ' A Decimal assigned Nothing is 0, so 0 is returned when no row matches or the fan speed
        ' has no case.
        Dim rtn As Decimal = Nothing
        If ip2s.Any Then
            Dim ip2 = ip2s.First
            Select Case fanSpeed
                Case GlobalModule.FanSpeeds.SpeedHI
                    rtn = ip2.AirflowHigh
                Case GlobalModule.FanSpeeds.SpeedMediumPlus
                    rtn = ip2.AirflowMediumPlus
                Case GlobalModule.FanSpeeds.SpeedMedium
                    rtn = ip2.AirflowMedium
                Case GlobalModule.FanSpeeds.SpeedLowPlus
                    rtn = ip2.AirflowLowPlus
                Case GlobalModule.FanSpeeds.SpeedLOW
                    rtn = ip2.AirflowLow
            End Select
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' 日本語仕様でない場合の対応処理
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <remarks></remarks>
    Private Sub SetJapaneseLayout(ByVal exSheet As ExSheet)
        ' 削除対象カラムの挿入（大きい順に抜いていく）
        ' Bug #18296が原因。エラーメッセージが表示されるように削除する仕様に変更する。
        Dim cols() As Integer = {exSheet.GetCol(CInt(Ckey.TotalCorrected)), exSheet.GetCol(CInt(Ckey.TotalRequired)), _
                                 exSheet.GetCol(CInt(Ckey.SensibleCorrected)), exSheet.GetCol(CInt(Ckey.SensibleRequired)), _
                                 exSheet.GetCol(CInt(Ckey.HeatingCorrected)), exSheet.GetCol(CInt(Ckey.HeatingRequired)), _
                                 exSheet.GetCol(CInt(Ckey.RuleofThumbCooling)), exSheet.GetCol(CInt(Ckey.RuleofThumbSensible)), exSheet.GetCol(CInt(Ckey.RuleofThumbHeating)), _
                                 exSheet.GetCol(CInt(Ckey.CoolingRoomTotalRequired)), exSheet.GetCol(CInt(Ckey.CoolingRoomSensibleRequired)), exSheet.GetCol(CInt(Ckey.HeatingRoomTotalRequired))}
        ' All column indexes are gathered before any deletion and then sorted descending. Each
        ' DeleteColumn therefore removes the rightmost remaining target, and the targets still to
        ' be deleted, all to its left, keep their indexes. Deleting left to right would shift
        ' them: with targets 10 and 12, removing 10 first moves the old column 12 to 11.
        Array.Sort(cols)
        Array.Reverse(cols)

        ' 削除対象カラムの削除
        For Each col As Integer In cols
            exSheet.DeleteColumn(col, 1)
        Next
    End Sub

    ''' <summary>
    ''' 反映-ページ数を取得
    ''' </summary>
    ''' <param name="exSheet">操作するシートオブジェクト</param>
    ''' <param name="isReacquire">再取得フラグ</param>
    ''' <returns>ページ数</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer

        ' ページ数設定
        PrePageCnt = 1

        ' Always reports one page, whatever the sheet or the isReacquire flag; PrePageCnt is both
        ' stored and returned.
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' Writes localized header texts into the TitleCkey cells, appending or formatting in unit
    ''' texts from the document's unit settings so the headers match the converted row values.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As ExSheet)
        Dim dist As String = _document.UnitSetting.GetUnitText(PhysicalUnitType.m, True)
        Dim power As String = _document.UnitSetting.GetUnitText(PhysicalUnitType.kW, False)
        Dim temp As String = _document.UnitSetting.GetUnitText(PhysicalUnitType.c, False)
        Dim ratio As String = _document.UnitSetting.GetUnitText(PhysicalUnitType.m2kW, False)
        With exSheet
            .SetValue(TitleCkey.Title001, GetString("D0039F0020"))
            ' addStr holds the power unit in parentheses for the three capacity headers that
            ' follow and is reassigned further down.
            Dim addStr As String = " (" & power & ")"
            .SetValue(TitleCkey.Title002, GetString("D0104F0000") & addStr)
            .SetValue(TitleCkey.Title003, GetString("D0033F0042") & addStr)
            .SetValue(TitleCkey.Title004, GetString("D0020F0012") & addStr)
            .SetValue(TitleCkey.Title005, String.Format(GetString("D0104F0001"), dist))
            .SetValue(TitleCkey.Title006, GetString("D0105F0000"))
            .SetValue(TitleCkey.Title007, String.Format(GetString("D0104F0002"), ratio))
            .SetValue(TitleCkey.Title008, GetString("D0104F0003"))
            .SetValue(TitleCkey.Title009, GetString("D0104F0004"))
            .SetValue(TitleCkey.Title010, GetString("D0104F0005"))
            .SetValue(TitleCkey.Title011, GetString("D0104F0006"))
            .SetValue(TitleCkey.Title012, GetString("D0019F0047"))
            .SetValue(TitleCkey.Title013, GetString("D0020F0044"))
            .SetValue(TitleCkey.Title014, GetString("D0067F0006"))
            .SetValue(TitleCkey.Title015, GetString("D0004F0024"))
            .SetValue(TitleCkey.Title016, GetString("D0104F0007"))
            .SetValue(TitleCkey.Title017, GetString("D0020F0078"))
            .SetValue(TitleCkey.Title018, GetString("D0104F0008"))
            .SetValue(TitleCkey.Title019, GetString("D0019F0021"))
            .SetValue(TitleCkey.Title020, GetString("D0020F0020"))
            ' addStr is reassigned to the airflow unit for Title068. Writing that cell out of key
            ' order changes nothing, since each call targets its own key.
            addStr = " (" & _document.UnitSetting.GetUnitText(PhysicalUnitType.m3_min, False) & ")"
            .SetValue(TitleCkey.Title068, GetString("D0005F0137") & addStr)

            ' The same three resource strings are repeated for three consecutive groups of
            ' headers, Title021 to Title029.
            .SetValue(TitleCkey.Title021, GetString("DO001O0011"))
            .SetValue(TitleCkey.Title022, GetString("D0039F0039"))
            .SetValue(TitleCkey.Title023, GetString("D0097F0018"))
            .SetValue(TitleCkey.Title024, GetString("DO001O0011"))
            .SetValue(TitleCkey.Title025, GetString("D0039F0039"))
            .SetValue(TitleCkey.Title026, GetString("D0097F0018"))
            .SetValue(TitleCkey.Title027, GetString("DO001O0011"))
            .SetValue(TitleCkey.Title028, GetString("D0039F0039"))
            .SetValue(TitleCkey.Title029, GetString("D0097F0018"))

            .SetValue(TitleCkey.Title030, GetString("D0104F0009"))
            .SetValue(TitleCkey.Title031, GetString("D0104F0010"))
            .SetValue(TitleCkey.Title032, String.Format(GetString("D0104F0011"), dist))
            .SetValue(TitleCkey.Title033, GetString("D0020F0089"))
            .SetValue(TitleCkey.Title034, GetString("D0001F0232"))
            .SetValue(TitleCkey.Title035, GetString("D0104F0012"))
            .SetValue(TitleCkey.Title036, GetString("D0104F0013"))
            .SetValue(TitleCkey.Title037, GetString("D0004F0007"))
            .SetValue(TitleCkey.Title038, GetString("D0004F0008"))

            .SetValue(TitleCkey.Title039, GetString("D0097F0028"))
            .SetValue(TitleCkey.Title040, GetString("D0097F0029"))

            .SetValue(TitleCkey.Title041, GetString("D0001F0205"))
            .SetValue(TitleCkey.Title042, GetString("D0005F0075"))
            .SetValue(TitleCkey.Title043, GetString("D0005F0076"))
            .SetValue(TitleCkey.Title044, GetString("D0005F0077"))
            ' Titles 045 to 050 alternate between the same two power-formatted headers, three
            ' times over.
            .SetValue(TitleCkey.Title045, String.Format(GetString("D0104F0014"), power))
            .SetValue(TitleCkey.Title046, String.Format(GetString("D0104F0015"), power))
            .SetValue(TitleCkey.Title047, String.Format(GetString("D0104F0014"), power))
            .SetValue(TitleCkey.Title048, String.Format(GetString("D0104F0015"), power))
            .SetValue(TitleCkey.Title049, String.Format(GetString("D0104F0014"), power))
            .SetValue(TitleCkey.Title050, String.Format(GetString("D0104F0015"), power))
            .SetValue(TitleCkey.Title051, String.Format(GetString("D0104F0016"), temp))
            .SetValue(TitleCkey.Title052, String.Format(GetString("D0104F0017"), temp))
            .SetValue(TitleCkey.Title053, GetString("D0104F0018"))
            .SetValue(TitleCkey.Title054, String.Format(GetString("D0104F0019"), temp))
            .SetValue(TitleCkey.Title055, GetString("D0103F0022"))
            .SetValue(TitleCkey.Title056, GetString("D0104F0023"))
            .SetValue(TitleCkey.Title057, GetString("D0104F0024"))
            .SetValue(TitleCkey.Title058, GetString("D0103F0025"))
            .SetValue(TitleCkey.Title059, GetString("D0103F0026"))
            .SetValue(TitleCkey.Title060, GetString("D0104F0020"))
            .SetValue(TitleCkey.Title061, GetString("D0104F0021"))
            .SetValue(TitleCkey.Title062, GetString("D0103F0027"))
            .SetValue(TitleCkey.Title063, GetString("D0103F0028"))
            .SetValue(TitleCkey.Title064, GetString("D0103F0029"))
            .SetValue(TitleCkey.Title065, GetString("D0103F0030"))
            .SetValue(TitleCkey.Title066, GetString("D0103F0031"))
            .SetValue(TitleCkey.Title067, GetString("D0104F0022"))

            'DUCT
            Dim defaultSPUnit As String = vbCrLf & "[" & _document.UnitSetting.GetUnitText(PhysicalUnitType.kPa, False) & "]"
            ' The duct units are placed in brackets after a line break (vbCrLf), so each unit sits
            ' on its own line within the header cell.
            Dim defaultAirVUnit As String = vbCrLf & "[" & _document.UnitSetting.GetUnitText(PhysicalUnitType.m3_min, False) & "]"
            .SetValue(TitleCkey.Title1000, GetString("D0104F0025"))
            .SetValue(TitleCkey.Title1001, GetString("D0104F0026") & defaultSPUnit)
            .SetValue(TitleCkey.Title1002, GetString("D0104F0027") & defaultAirVUnit)
            .SetValue(TitleCkey.Title1003, GetString("D0020F0020"))
            .SetValue(TitleCkey.Title1004, GetString("D0020F0123"))
            .SetValue(TitleCkey.Title1005, GetString("D0104F0028"))
            .SetValue(TitleCkey.Title1006, GetString("D0104F0029"))
            .SetValue(TitleCkey.Title1007, GetString("D0104F0030") & defaultSPUnit)
            .SetValue(TitleCkey.Title1008, GetString("D0104F0031") & defaultAirVUnit)

            'dimension
            .SetValue(TitleCkey.Title1009, GetString("D0104F0067") & " (" & _document.UnitSetting.GetUnitText(PhysicalUnitType.mm, False) & ")")

            .SetValue(TitleCkey.Title1010, GetString("D0001F0356"))
            .SetValue(TitleCkey.Title1011, GetString("D0001F0357"))
            .SetValue(TitleCkey.Title1012, GetString("D0001F0358"))

            'weight
            .SetValue(TitleCkey.Title1013, GetString("D0104F0069") & " (" & _document.UnitSetting.GetUnitText(PhysicalUnitType.kg, False) & ")")
            .SetValue(TitleCkey.Title1014, GetString("D0001F0425"))
            .SetValue(TitleCkey.Title1015, GetString("D0001F0437"))

            ' Title10001 is written only when simple mode is on and output goes to Excel;
            ' otherwise that cell keeps the template's content.
            If RootConstants.IsSimpleMode = True AndAlso Me.ProcessingMode = ReportSheet.OutputMode.Excel Then
                .SetValue(CInt(TitleCkey.Title10001), GetString("D0059F0022"))
            End If
        End With

    End Sub

#End Region

End Class
