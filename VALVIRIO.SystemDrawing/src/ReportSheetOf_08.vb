' Builds one worksheet per tubing system listing its outdoor units and their combinations, indoor
' units, floor and room tables, SEER/SCOP figures, and, for R32 VRF systems, safety-equipment
' tables with room charts. Each pass first copies the model into the _values structure through
' getValues. The update routines then fill the sections top to bottom, asking offset helpers for
' row offsets that allow for rows inserted, deleted or moved to a new page by earlier sections.
' GetPageCnt runs the pass in PageCnt mode, which lays out rows without writing values, and caches
' the result. UpdateSheet merges cells, writes headings and runs the pass in Output mode.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' All row placement here relies on members inherited from ReportSheet: the running OffsetRow,
''' LastBreakRow, PageRowCnt, PageCnt, Mode, and the row helpers CopyRow, DeleteRow, AddNewPage,
''' GetDetailOffsets and GetFixedOffsets.
''' </summary>
Public Class ReportSheetOf_08
    Inherits ReportSheet

#Region " Constants or ReadOnly "
    ''' <summary>
    ''' Written into heating cells when the system is CoolOnly or HeatPump_HeatOnly, or when a
    ''' single indoor unit is cooling-only. getSafetyInfo also uses it as the starting
    ''' safety-measure text when no flow selector, shutoff valve or pump-down applies.
    ''' </summary>
    Private Const _CoolOnlyHeatStr As String = "n/a"
    ''' <summary>
    ''' Page height and header height passed to InitializeSheet. The page-break tests further down
    ''' compare rows against LastBreakRow + (PageRowCnt - 1) - 1.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62
    Private Const _HeadRowCnt As Integer = 5
#End Region

#Region "Excel Title Cell Key"
    ''' <summary>
    ''' Keys of the heading cells. exSheet resolves each key to a template row and column, and
    ''' setSheetTitle writes localized text into them. setLayout also merges several of them, and
    ''' some are used only as column locators (Title102 in updateRoomDetails).
    ''' </summary>
    Private Enum TitleCkey As Integer
        Title001 = 1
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
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title015 = 15
        Title016 = 16
        Title041 = 41
        Title042 = 42
        Title043 = 43
        Title051 = 51
        Title052 = 52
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
        Title063 = 63
        Title064 = 64
        Title065 = 65
        Title066 = 66
        Title071 = 71
        Title072 = 72
        Title073 = 73
        Title074 = 74
        Title075 = 75
        Title076 = 76
        Title077 = 77
        Title078 = 78
        Title079 = 79
        Title080 = 80
        Title081 = 81
        Title082 = 82
        Title083 = 83
        Title091 = 91
        Title092 = 92
        Title093 = 93
        Title094 = 94
        Title095 = 95
        Title096 = 96
        Title097 = 97
        Title098 = 98
        Title099 = 99
        Title100 = 100
        Title101 = 101
        Title102 = 102
        Title111 = 111
        Title112 = 112
        Title113 = 113
        Title114 = 114
        Title115 = 115
        Title116 = 116
        Title117 = 117
        Title118 = 118
        Title119 = 119
        Title120 = 120
        Title121 = 121
        Title122 = 122
        Title123 = 123
        Title124 = 124
        Title125 = 125
        Title126 = 126
        Title127 = 127
        Title131 = 131
        Title132 = 132
        Title141 = 141
        Title142 = 142
        Title151 = 151
        Title152 = 152
        Title153 = 153
        Title154 = 154
        Title155 = 155
        Title156 = 156
        Title157 = 157
        Title158 = 158
        Title159 = 159
        Title160 = 160
        Title161 = 161
        Title162 = 162
        Title163 = 163
        Title164 = 164
        Title171 = 171
        Title172 = 172
        Title173 = 173
        Title174 = 174
        Title175 = 175
        Title181 = 181
        Title182 = 182
        Title183 = 183
        Title184 = 184
        Title185 = 185
        Title186 = 186
        ''' <summary>
        ''' Written only in simple mode when the processing mode is Excel output.
        ''' </summary>
        Title10001 = 10001
    End Enum
#End Region

#Region "Excel Cell Key"
    ''' <summary>
    ''' Keys of the data cells. GetRow/GetCol give a key's template position, and each SetValue call
    ''' adds a row offset, so one key serves every repeated detail row. Pairs such as
    ''' LChartUpperLeft/LChartLowerRight mark the two corners of one image block.
    ''' </summary>
    Private Enum Ckey As Integer
        System = &H3E9
        OutdoorUnitModelName = &H4B1
        OutdoorUnitCoolingRated = &H4B2
        OutdoorUnitCoolingCorrected = &H4B3
        OutdoorUnitHeatingRated = &H4B4
        OutdoorUnitHeatingCorrected = &H4B5
        OutdoorUnitDivercitySystem = &H4B6
        OutdoorUnitDivercityBuilding = &H4B7
        OutdoorUnitCombinationHeader = &H44D
        OutdoorUnitCombinationFollower1 = &H44E
        OutdoorUnitCombinationFollower2 = &H44F
        OutdoorUnitCombinationFollower3 = &H450
        OutdoorUnitCombinationFollower4 = &H451
        OutdoorUnitPowerInputModelName = &H4E3
        OutdoorUnitPowerInputCooling = &H4E4
        OutdoorUnitPowerInputHeating = &H4E5
        IndoorUnitsModelName = &H515
        IndoorUnitsUnitName = &H516
        IndoorUnitsCapacityCode = &H517
        IndoorUnitsFanSpeed = &H518
        IndoorUnitsCoolingRated = &H519
        IndoorUnitsCoolingCorrected = &H51A
        IndoorUnitsCoolingRequired = &H51B
        IndoorUnitsRoom = &H520
        IndoorUnitsAirflow = &H522
        IndoorUnitsHeatingRated = &H523
        IndoorUnitsHeatingCorrected = &H524
        IndoorUnitsHeatingRequired = &H525
        IndoorUnitsCoolingCapability = &H529
        IndoorUnitsHeatingCapability = &H52A
        FloorInformationFloor = &H579
        FloorInformationRoomName = &H57A
        FloorInformationIndoorUnitsName = &H57B
        FloorInformationIndoorUnitsModel = &H57C
        FloorInformationCoolingDB = &H57D
        FloorInformationCoolingWB = &H57E
        FloorInformationCoolingRH = &H57F
        FloorInformationHeatingDB = &H587
        RoomDetailsRoom = &H709
        RoomDetailsIndoorUnitsName = &H70A
        RoomDetailsIndoorUnitsModel = &H70B
        RoomDetailsCoolingDB = &H70C
        RoomDetailsCoolingWB = &H70D
        RoomDetailsCoolingRH = &H70E
        RoomDetailsHeatingDB = &H716
        RoomInformationRoomName = &H5DD
        RoomInformationArea = &H5DE
        RoomInformationVolume = &H5DF
        RoomInformationLimitDencity = &H5E0
        RoomInformationLimitDencityCheck = &H5E1
        RoomInformationRuleOfThumbApplied = &H5E2
        RoomInformationCoolingRuleOfThumb = &H5E3
        RoomInformationCoolingTotal = &H5E4
        RoomInformationCoolingRequired = &H5E5
        RoomInformationHeatingRuleOfThumb = &H5ED
        RoomInformationHeatingTotal = &H5EE
        RoomInformationHeatingRequired = &H5EF
        Seer = &H641
        SeerMode = &H642
        SeerMajoritySystemType = &H643
        Scop = &H6A5
        ScopMode = &H6A6
        ScopMajoritySystemType = &H6A7
        SE_Room = &H76D
        SE_Area = &H76E
        SE_Volume = &H76F
        SE_BelowGround = &H770
        SE_Areaa = &H771
        SE_Areab = &H772
        SE_Areac = &H773
        SE2_Room = &H79F
        SE2_GraphArea = &H7A0
        SE2_SafetyEquipment = &H7A1
        SE2_SafetyMeasurement = &H7A2
        SE3_Room = &H7D1
        SE3_IDUType = &H7D2
        SE3_LeakDetector = &H7D3
        SE3_SafetyShutoffValve = &H7D4
        SE3_BatteryKit = &H7D5
        SE3_MaxPipingLength = &H7D6
        LRoomName = &H835
        LChartUpperLeft = &H836
        LChartLowerRight = &H837
        RRoomName = &H83F
        RChartUpperLeft = &H840
        RChartLowerRight = &H841
    End Enum
#End Region

#Region "Excel Output Structure"
    ''' <summary>
    ''' Everything the sheet prints, rebuilt by getValues at the start of each pass. The nested
    ''' lists are Dictionary objects, which are reference types, so copying one of these structures
    ''' copies only the reference and the copies share the same dictionaries.
    ''' </summary>
    Public Structure OutputValues
        Public SystemName As String
        Public OutOfSpec As Boolean

        ''' <summary>
        ''' Keyed by outdoor model name. For a Large PAC with several systems, suffixed copies
        ''' ("_2", "_3", ...) are added so each system gets its own row.
        ''' </summary>
        Public OuList As Dictionary(Of String, OuListValue)
        ''' <summary>
        ''' Keyed by the combination's header name, with the same Large PAC suffixing as OuList.
        ''' </summary>
        Public OucList As Dictionary(Of String, OucListValue)
        Public Oupi As OupiValue
        ''' <summary>
        ''' Keyed by a running index (0, 1, 2, ...) taken from the count at insertion time, so every
        ''' unit gets a distinct key even when names repeat.
        ''' </summary>
        Public IuList As Dictionary(Of Integer, IuListValue)
        ''' <summary>
        ''' Keyed by floor key. Only indoor units whose room has a floor are collected here, grouped
        ''' by room.
        ''' </summary>
        Public FiList As Dictionary(Of Integer, FiListValue)
        ''' <summary>
        ''' One entry per room of the system, keyed by room key. Its IuList collects only units in
        ''' rooms that have no floor, and those are what the Room Details table prints.
        ''' </summary>
        Public RiList As Dictionary(Of Integer, RiListValue)
        ''' <summary>
        ''' Rows the SE-3 table needs: one for each indoor unit placed in a listed room, plus one
        ''' for each listed room that has no such unit.
        ''' </summary>
        Public SeIduCount As Integer

        ''' <summary>
        ''' Stays False when no outdoor unit was found or SEER_SCOP_Data.GetData returned Nothing.
        ''' updateESEER and updateSCOP then print nothing.
        ''' </summary>
        Public ExistSeerScopData As Boolean
        Public SEER As Decimal
        Public SEERMode As String
        Public SEERMajoritySystemType As String
        Public SCOP As Decimal
        Public SCOPMode As String
        Public SCOPMajoritySystemType As String
    End Structure
    Public Structure OuListValue
        Public ModelName As String
        Public CoolingRated As String
        Public CoolingCorrected As String
        Public HeatingRated As String
        Public HeatingCorrected As String
        Public CapacityRatio As String
        Public DivercityBuilding As String
    End Structure
    Public Structure OucListValue
        Public Header As String
        Public Follower1 As String
        Public Follower2 As String
        Public Follower3 As String
        Public Follower4 As String
    End Structure
    Public Structure OupiValue
        Public ModelName As String
        Public CoolingPower As String
        Public HeatingPower As String
    End Structure
    ''' <summary>
    ''' IsCoolingOnly is the unit's own flag. updateIndoorUnits combines it with the system unit
    ''' type to decide whether heating cells get the placeholder. Cooling texts are "total/sensible"
    ''' pairs, except the IMS rated value, which is a total only.
    ''' </summary>
    Public Structure IuListValue
        Public IsCoolingOnly As Boolean
        Public ModelName As String
        Public UnitName As String
        Public Room As String
        Public CapacityCode As String
        Public FanSpeed As String
        Public Airflow As String
        Public CoolingRated As String
        Public CoolingCorrected As String
        Public CoolingRequired As String
        Public CoolingCapability As String
        Public HeatingRated As String
        Public HeatingCorrected As String
        Public HeatingRequired As String
        Public HeatingCapability As String
    End Structure
    Public Structure FiListValue
        Public Floor As String
        Public RoomList As Dictionary(Of Integer, FiRoomListValue)
    End Structure
    ''' <summary>
    ''' Created once per room the first time one of its units is met. Later units are added to its
    ''' IuList, which is reachable from the floor entry because the dictionary is shared.
    ''' </summary>
    Public Structure FiRoomListValue
        Public RoomName As String
        Public IuList As Dictionary(Of Integer, FiIuListValue)
        Public CoolingDB As String
        Public CoolingWB As String
        Public CoolingRH As String
        Public HeatingDB As String
    End Structure
    Public Structure FiIuListValue
        Public IndoorUnitsName As String
        Public IndoorUnitsModel As String
    End Structure
    ''' <summary>
    ''' Room-level texts shared by several tables. The three Corrected totals are summed from the
    ''' room's indoor units in getValues and only formatted in updateRoomInformation. The safety
    ''' fields, SeList and R32Graph are set only in Output mode when isOutputSafetyEquipment is
    ''' True; otherwise they keep their defaults.
    ''' </summary>
    Public Structure RiListValue
        Public RoomName As String
        Public Area As String
        Public Volume As String
        Public LimitDencity As String
        Public LimitDencityCheck As String
        Public RuleOfThumbApplied As String
        Public CoolingRuleOfThumb As String
        Public CoolingTotal As String
        Public CoolingRequired As String
        Public HeatingRuleOfThumb As String
        Public HeatingTotal As String
        Public HeatingRequired As String
        Public CorrectedCooling As Decimal
        Public CorrectedSensible As Decimal
        Public CorrectedHeating As Decimal
        Public IuList As Dictionary(Of Integer, FiIuListValue)
        Public CoolingDB As String
        Public CoolingWB As String
        Public CoolingRH As String
        Public HeatingDB As String
        Public BelowGround As String
        Public Areaa As String
        Public Areab As String
        Public Areac As String
        Public LimitLen As Decimal
        Public GraphArea As String
        Public SafetyEquipment As String
        Public SafetyMeasurement As String
        Public LeakDetector As String
        Public BatteryKit As String
        Public SeList As Dictionary(Of String, SeListValue)
        Public R32Graph As Chart
    End Structure
    ''' <summary>
    ''' One group of a room's indoor units that share the same upstream flow selector, the same
    ''' shutoff valve, or neither. IDUTypeList maps each indoor unit key to its division text.
    ''' </summary>
    Public Structure SeListValue
        Public SafetyShutoffValve As String
        Public MaxPipingLength As Decimal
        Public IDUTypeList As Dictionary(Of Integer, String)
    End Structure
#End Region

#Region " Form input field "
    ''' <summary>
    ''' IsRoomInfo, IsSEER and IsSCOP switch their sections on. ShowSafetyEquipment is one condition
    ''' of isOutputSafetyEquipment. ExcludeR32Graph removes only the chart grid, not the SE tables.
    ''' </summary>
    Public Property IsRoomInfo() As Boolean
    Public Property IsSEER() As Boolean
    Public Property IsSCOP() As Boolean
    Public Property ShowSafetyEquipment() As Boolean
    Public Property ExcludeR32Graph() As Boolean
#End Region

#Region " Member variables "
    ''' <summary>
    ''' Replaced by getValues on every pass. The two NoCopyRow fields hold 2 when the first detail
    ''' block of Floor Information or Room Details was written onto the template's own rows rather
    ''' than a copy. The caller then subtracts them from OffsetRow.
    ''' </summary>
    Private _values As OutputValues
    Private _floorInfoNoCopyRow As Integer = 0
    Private _roomDetailsNoCopyRow As Integer = 0
#End Region

#Region " Property "
    Private _secondRegionKey As [GlobalModule].SecondRegionKeys = Nothing
    Private _isSmmsInfinity As Boolean = False
    ''' <summary>
    ''' When set, the outdoor unit's diversity cell shows TubingSystem.OperationalLoad instead of
    ''' building diversity, and Title031 uses a different heading.
    ''' </summary>
    Private _opLoad_forMe As Boolean = False
    ''' <summary>
    ''' Selects the widest merge layout and enables the indoor-unit capability columns and the
    ''' Title066 heading. Each of these also needs correction-value output to be on.
    ''' </summary>
    Private _isCarrierGlobal As Boolean = False
#End Region

#Region " Constructor "
    ''' <summary>
    ''' The sheet name joins the trimmed system name and a resource suffix with "_". The index name
    ''' uses a space instead. Like the other per-system sheets it is anchored at sheet 14, so it keeps its place in page order.
    ''' </summary>
    Public Sub New(ByVal document As Document,
                   ByVal ts As TubingSystem,
                   ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)

        MyBase.New(document, pageNumber)

        _tsList.Add(ts)
        BaseSheetName = GetSheetName(49)
        InsertAfterSheetName = GetSheetName(14)
        IndexName = TubingSystem.SystemName.Trim
        SubIndexName = TubingSystem.SystemName.Trim & " " & GetString("D0059F0001").Trim
        _sheetName = TubingSystem.SystemName.Trim & "_" & GetString("D0059F0001").Trim
    End Sub
#End Region

#Region ""
    ''' <summary>
    ''' Mode must be Output before setLayout and setSheetTitle run, because setSheetTitle writes
    ''' only in Output mode and every write in updateExcelSheet checks Mode. Cells are merged before
    ''' any value is placed in them.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Me.Mode = Modes.Output
        setLayout(exSheet)
        setSheetTitle(exSheet)
        Return updateExcelSheet(exSheet)
    End Function

    ''' <summary>
    ''' PrePageCnt = -1 means no count is cached. A fresh count runs the whole pass in PageCnt mode,
    ''' where offsets, copied rows and page breaks are worked out but no values are written, and
    ''' keeps the PageCnt that pass leaves. isReacquire forces a recount, for example after the
    ''' model changes.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If isReacquire OrElse PrePageCnt = -1 Then
            Mode = Modes.PageCnt
            If updateExcelSheet(exSheet) = True Then
                PrePageCnt = PageCnt
                Return PrePageCnt
            Else
                ' A pass rejected by checkTS clears the cache, so the next call counts again
                ' instead of reusing a stale value, and reports 0 pages.
                PrePageCnt = -1
                Return 0
            End If
        Else
            Return PrePageCnt
        End If
    End Function

    ''' <summary>
    ''' Returns False only when checkTS rejects the system; otherwise it runs to the end. Sections
    ''' are handled in sheet order because each offset helper reads and moves the shared OffsetRow.
    ''' Reordering the calls would place later sections on the wrong rows or pages.
    ''' </summary>
    Private Function updateExcelSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        'Check TSDraw TubingSystem
        If Not checkTS(TubingSystem, False) Then
            Return False
        End If

        'Initialize Values
        getValues()
        'Sheet initalization
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
        'System
        If Mode = Modes.Output Then
            ' The system name sits in a fixed cell above every detail section, so it needs no
            ' offset.
            exSheet.SetValue(Ckey.System, _values.SystemName)
        End If
        'Outdoor Unit
        updateOutdoorUnit(exSheet)
        'Outdoor Unit (Combination)
        updateOutdoorUnitCombination(exSheet)
        'Outdoor Unit (Power Input)
        updateOutdoorUnitPowerInput(exSheet)
        'Indoor Units
        updateIndoorUnits(exSheet)
        'Floor Information
        updateFloorInformation(exSheet)
        'Room Details
        updateRoomDetails(exSheet)
        'Room Information
        updateRoomInformation(exSheet)

        'SEER
        updateESEER(exSheet)
        'SCOP
        updateSCOP(exSheet)
        'Safety Equipment Information
        updateSafetyEquipment(exSheet)

        'OUT OF SPEC
        setOutOfSpec(exSheet)

        'Sheet finalization
        FinalizeSheet(exSheet)
        ' setOutOfSpec and FinalizeSheet have run by now, and setOutOfSpec stamps every page
        ' counted in PageCnt.
        Return True
    End Function
#End Region

#Region "Layout"
    ''' <summary>
    ''' Merges heading and value cells to match the columns that will hold data. With
    ''' _isCarrierGlobal, corrected and capability columns all appear, so each cell stays narrow.
    ''' With correction values only, the capability columns are absent and neighbours widen
    ''' slightly. Otherwise only rated values appear, so for example Title028 spans 5 extra columns
    ''' instead of 1. The branch must match the corrected and capability writes in updateOutdoorUnit
    ''' and updateIndoorUnits.
    ''' </summary>
    Private Sub setLayout(exSheet As Belnedex.ExBook.EC.ExSheet)
        If _isCarrierGlobal Then
            jointCellKey(exSheet, TitleCkey.Title026, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title027, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title028, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title029, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title030, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title031, 2, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitModelName, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitCoolingRated, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitCoolingCorrected, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitHeatingRated, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitHeatingCorrected, 3, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitDivercitySystem, 3, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitDivercityBuilding, 2, 0)
            jointCellKey(exSheet, TitleCkey.Title061, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title062, 2, 0)
            jointCellKey(exSheet, TitleCkey.Title066, 2, 0)
            jointCellKey(exSheet, TitleCkey.Title063, 1, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingRated, 3, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingCorrected, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingCapability, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingRequired, 1, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingRated, 3, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingCorrected, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingCapability, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingRequired, 1, 0)

        ElseIf _document.IsOutputCorrectionValue Then
            jointCellKey(exSheet, TitleCkey.Title026, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title027, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title028, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title029, 2, 0)
            jointCellKey(exSheet, TitleCkey.Title030, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title031, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitModelName, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitCoolingRated, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitCoolingCorrected, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitHeatingRated, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitHeatingCorrected, 2, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitDivercitySystem, 3, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitDivercityBuilding, 1, 0)
            jointCellKey(exSheet, TitleCkey.Title061, 2, 0)
            jointCellKey(exSheet, TitleCkey.Title062, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title063, 1, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingRated, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingCorrected, 3, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingRequired, 1, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingRated, 2, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingCorrected, 3, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingRequired, 1, 0)

        Else
            jointCellKey(exSheet, TitleCkey.Title026, 3, 0)
            jointCellKey(exSheet, TitleCkey.Title028, 5, 0)
            jointCellKey(exSheet, TitleCkey.Title030, 5, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitModelName, 1, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitCoolingRated, 3, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitHeatingRated, 5, 0)
            jointCellKey(exSheet, Ckey.OutdoorUnitDivercitySystem, 5, 0)
            jointCellKey(exSheet, TitleCkey.Title061, 8, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsCoolingRated, 8, 0)
            jointCellKey(exSheet, Ckey.IndoorUnitsHeatingRated, 8, 0)
        End If
    End Sub

    ''' <summary>
    ''' Merges from the key's template cell to a cell offsetCol columns right and offsetRow rows
    ''' down. For example, a key at column 10, row 20 with (3, 0) merges columns 10 to 13 of row 20.
    ''' Template positions are used, so it must run before rows shift.
    ''' </summary>
    Private Sub jointCellKey(exSheet As Belnedex.ExBook.EC.ExSheet, cellKey As Integer, offsetCol As Integer, offsetRow As Integer)

        Dim frCol As Integer = exSheet.GetCol(cellKey)
        Dim frRow As Integer = exSheet.GetRow(cellKey)
        Dim toCol As Integer = frCol + offsetCol
        Dim toRow As Integer = frRow + offsetRow
        exSheet.JointCell(frCol, frRow, toCol, toRow)
    End Sub

#End Region

#Region " Setting Sheet Title "
    ''' <summary>
    ''' Runs only in Output mode; page counting needs no heading text. Capacity, airflow and
    ''' temperature unit texts are inserted into format strings, so headings follow the project's
    ''' unit setting.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        If Mode = Modes.Output Then

            Dim heatUnitText As String = _document.UnitSetting.GetUnitText([GlobalModule].PhysicalUnitType.Capacity, False)
            Dim flowUnitText As String = _document.UnitSetting.GetUnitText([GlobalModule].PhysicalUnitType.AirFlow, False)
            Dim lcAmd As FixedDatas.LCDetailData = Nothing
            ' When the system has no LC detail data and no IndoorUnitProperties2 table is loaded,
            ' the airflow heading falls back to the m3/h long text. In that case getValues leaves
            ' every Airflow cell empty.
            If Me.TubingSystem.GetLCDetailData(lcAmd, -1, -1) = False Then
                If FixedDatas.IndoorUnitProperties2 Is Nothing OrElse
                   FixedDatas.IndoorUnitProperties2.Count <= 0 Then
                    flowUnitText = UnitSetting.PhysicalUnitLongText([GlobalModule].PhysicalUnit.m3_h)
                End If
            End If

            Dim tempUnitText As String = _document.UnitSetting.GetUnitText([GlobalModule].PhysicalUnitType.Temperature, False)

            'Title
            exSheet.SetValue(TitleCkey.Title001, GetString("D0097F0000"))
            exSheet.SetValue(TitleCkey.Title021, GetString("D0001F0221"))
            exSheet.SetValue(TitleCkey.Title022, String.Format(GetString("D0097F0007"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title023, String.Format(GetString("D0097F0008"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title024, GetString("D0072F0007"))
            exSheet.SetValue(TitleCkey.Title025, GetString("D0067F0007"))
            exSheet.SetValue(TitleCkey.Title026, GetString("DO001O0011"))
            exSheet.SetValue(TitleCkey.Title028, GetString("DO001O0011"))
            exSheet.SetValue(TitleCkey.Title030, GetString("D0001F0235"))

            ' Corrected headings appear only with correction-value output. This matches the
            ' columns setLayout widens and the corrected values updateOutdoorUnit writes.
            If _document.IsOutputCorrectionValue Then
                exSheet.SetValue(TitleCkey.Title027, GetString("D0039F0039"))
                exSheet.SetValue(TitleCkey.Title029, GetString("D0039F0039"))
                ' The same column holds operational load when _opLoad_forMe is set, so its heading
                ' changes with it.
                If _opLoad_forMe Then
                    exSheet.SetValue(TitleCkey.Title031, GetString("D0081F0070"))
                Else
                    exSheet.SetValue(TitleCkey.Title031, GetString("D0097F0009"))
                End If
            End If

            exSheet.SetValue(TitleCkey.Title011, GetString("D0097F0037"))
            exSheet.SetValue(TitleCkey.Title012, GetString("D0097F0003"))
            exSheet.SetValue(TitleCkey.Title013, GetString("D0097F0004"))
            exSheet.SetValue(TitleCkey.Title014, GetString("D0097F0005"))
            exSheet.SetValue(TitleCkey.Title015, GetString("D0097F0006"))
            exSheet.SetValue(TitleCkey.Title016, GetString("D0097F0036"))

            exSheet.SetValue(TitleCkey.Title041, GetString("D0067F0007"))
            exSheet.SetValue(TitleCkey.Title042, String.Format(GetString("D0097F0010"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title043, String.Format(GetString("D0097F0011"), heatUnitText))

            exSheet.SetValue(TitleCkey.Title051, GetString("D0039F0020"))
            exSheet.SetValue(TitleCkey.Title052, GetString("D0097F0012"))
            exSheet.SetValue(TitleCkey.Title053, GetString("D0097F0013"))
            exSheet.SetValue(TitleCkey.Title054, GetString("D0020F0020"))
            exSheet.SetValue(TitleCkey.Title055, String.Format(GetString("D0097F0014"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title056, GetString("D0067F0007"))
            exSheet.SetValue(TitleCkey.Title057, GetString("D0097F0015"))
            exSheet.SetValue(TitleCkey.Title058, GetString("D0097F0016"))
            exSheet.SetValue(TitleCkey.Title059, String.Format(GetString("D0097F0017"), flowUnitText))
            exSheet.SetValue(TitleCkey.Title060, GetString("D0094F0013"))
            exSheet.SetValue(TitleCkey.Title061, GetString("DO001O0011"))
            ' Corrected, required and capability indoor headings follow the same flags as the
            ' values in updateIndoorUnits. Title066 needs _isCarrierGlobal as well.
            If _document.IsOutputCorrectionValue Then
                exSheet.SetValue(TitleCkey.Title062, GetString("D0039F0039"))
                exSheet.SetValue(TitleCkey.Title063, GetString("D0097F0018"))
                If _isCarrierGlobal Then
                    exSheet.SetValue(TitleCkey.Title066, GetString("D0039F0045"))
                End If
            End If

            exSheet.SetValue(TitleCkey.Title064, GetString("D0024F0007"))
            exSheet.SetValue(TitleCkey.Title065, GetString("D0024F0008"))

            exSheet.SetValue(TitleCkey.Title071, GetString("D0097F0019"))
            exSheet.SetValue(TitleCkey.Title072, GetString("D0039F0020"))
            exSheet.SetValue(TitleCkey.Title073, GetString("D0045F0024"))
            exSheet.SetValue(TitleCkey.Title074, GetString("D0005F0038"))
            exSheet.SetValue(TitleCkey.Title075, GetString("D0097F0020"))
            exSheet.SetValue(TitleCkey.Title076, GetString("D0019F0021"))
            exSheet.SetValue(TitleCkey.Title077, GetString("D0001F0219"))
            exSheet.SetValue(TitleCkey.Title078, GetString("D0094F0013"))
            exSheet.SetValue(TitleCkey.Title079, String.Format(GetString("D0097F0021"), tempUnitText))
            exSheet.SetValue(TitleCkey.Title080, String.Format(GetString("D0097F0022"), tempUnitText))
            exSheet.SetValue(TitleCkey.Title081, GetString("D0097F0023"))
            exSheet.SetValue(TitleCkey.Title082, GetString("D0024F0007"))
            exSheet.SetValue(TitleCkey.Title083, GetString("D0024F0008"))

            exSheet.SetValue(TitleCkey.Title091, GetString("D0097F0024"))
            exSheet.SetValue(TitleCkey.Title092, GetString("D0039F0020"))
            exSheet.SetValue(TitleCkey.Title093, GetString("D0045F0024"))
            exSheet.SetValue(TitleCkey.Title094, GetString("D0097F0020"))
            exSheet.SetValue(TitleCkey.Title095, GetString("D0019F0021"))
            exSheet.SetValue(TitleCkey.Title096, GetString("D0001F0219"))
            exSheet.SetValue(TitleCkey.Title097, GetString("D0094F0013"))
            exSheet.SetValue(TitleCkey.Title098, String.Format(GetString("D0097F0021"), tempUnitText))
            exSheet.SetValue(TitleCkey.Title099, String.Format(GetString("D0097F0022"), tempUnitText))
            exSheet.SetValue(TitleCkey.Title100, GetString("D0097F0023"))
            exSheet.SetValue(TitleCkey.Title101, GetString("D0024F0007"))
            exSheet.SetValue(TitleCkey.Title102, GetString("D0024F0008"))

            exSheet.SetValue(TitleCkey.Title111, GetString("D0097F0035"))
            exSheet.SetValue(TitleCkey.Title112, GetString("D0097F0025"))
            exSheet.SetValue(TitleCkey.Title113, GetString("D0045F0045"))
            exSheet.SetValue(TitleCkey.Title114, GetString("D0097F0026"))
            exSheet.SetValue(TitleCkey.Title115, GetString("D0097F0027"))
            exSheet.SetValue(TitleCkey.Title116, GetString("D0097F0020"))
            exSheet.SetValue(TitleCkey.Title117, GetString("D0097F0028"))
            exSheet.SetValue(TitleCkey.Title118, GetString("D0097F0029"))
            exSheet.SetValue(TitleCkey.Title119, GetString("D0097F0030"))
            exSheet.SetValue(TitleCkey.Title120, GetString("D0001F0513"))
            exSheet.SetValue(TitleCkey.Title121, GetString("D0097F0031"))
            exSheet.SetValue(TitleCkey.Title122, GetString("D0097F0032"))
            exSheet.SetValue(TitleCkey.Title123, GetString("D0094F0013"))
            exSheet.SetValue(TitleCkey.Title124, String.Format(GetString("D0097F0033"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title125, String.Format(GetString("D0097F0034"), heatUnitText))
            exSheet.SetValue(TitleCkey.Title126, GetString("D0024F0007"))
            exSheet.SetValue(TitleCkey.Title127, GetString("D0024F0008"))
            'SCOP
            exSheet.SetValue(TitleCkey.Title131, GetString("D0001F1002"))
            ' Title131/132 and Title141/142 each get the same text twice, once per heading cell of
            ' the SEER and SCOP blocks.
            exSheet.SetValue(TitleCkey.Title132, GetString("D0001F1002"))
            exSheet.SetValue(TitleCkey.Title141, GetString("D0001F1005"))
            exSheet.SetValue(TitleCkey.Title142, GetString("D0001F1005"))
            'Safety Equipment Information
            exSheet.SetValue(TitleCkey.Title151, GetString("D0005F0191"))
            ' Headings for the SE-1, SE-2 and SE-3 tables and the chart grid, written even when
            ' those sections end up with no rows.
            exSheet.SetValue(TitleCkey.Title152, GetString("D0005F0152"))
            exSheet.SetValue(TitleCkey.Title153, GetString("D0005F0192"))
            exSheet.SetValue(TitleCkey.Title154, GetString("D0005F0193"))
            exSheet.SetValue(TitleCkey.Title155, GetString("D0005F0145"))
            exSheet.SetValue(TitleCkey.Title156, GetString("D0097F0028"))
            exSheet.SetValue(TitleCkey.Title157, GetString("D0097F0029"))
            exSheet.SetValue(TitleCkey.Title158, GetString("D0005F0194"))
            exSheet.SetValue(TitleCkey.Title159, GetString("D0005F0195"))
            exSheet.SetValue(TitleCkey.Title160, GetString("D0005F0196"))
            exSheet.SetValue(TitleCkey.Title161, GetString("D0005F0197"))
            exSheet.SetValue(TitleCkey.Title162, GetString("D0005F0198"))
            exSheet.SetValue(TitleCkey.Title163, GetString("D0005F0199"))
            exSheet.SetValue(TitleCkey.Title164, GetString("D0005F0200"))
            exSheet.SetValue(TitleCkey.Title171, GetString("D0005F0201"))
            exSheet.SetValue(TitleCkey.Title172, GetString("D0005F0145"))
            exSheet.SetValue(TitleCkey.Title173, GetString("D0005F0202"))
            exSheet.SetValue(TitleCkey.Title174, GetString("D0005F0191"))
            exSheet.SetValue(TitleCkey.Title175, GetString("D0005F0203"))
            exSheet.SetValue(TitleCkey.Title181, GetString("D0005F0145"))
            exSheet.SetValue(TitleCkey.Title182, GetString("D0005F0204"))
            exSheet.SetValue(TitleCkey.Title183, GetString("D0001F1385"))
            exSheet.SetValue(TitleCkey.Title184, GetString("D0005F0205"))
            exSheet.SetValue(TitleCkey.Title185, GetString("D0005F0206"))
            exSheet.SetValue(TitleCkey.Title186, GetString("D0005F0207"))

            If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
                exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
            End If
        End If
    End Sub
#End Region

#Region " Updating Outdoor Unit cell "
    ''' <summary>
    ''' GetDetailOffsets returns one row offset per OuList entry and moves OffsetRow for the rows it
    ''' lays out. Writes happen only in Output mode, and ctr walks the offsets in step with the
    ''' enumeration.
    ''' </summary>
    Private Sub updateOutdoorUnit(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim offsets As List(Of Integer) = GetDetailOffsets(exSheet,
                                                           _values.OuList.Count, 1, 3, Ckey.OutdoorUnitModelName, 1)
        If Mode = Modes.Output Then
            Dim ctr As Integer = 0
            For Each ouListValue As OuListValue In _values.OuList.Values
                exSheet.SetValue(Ckey.OutdoorUnitModelName, offsets(ctr), 0, ouListValue.ModelName)
                exSheet.SetValue(Ckey.OutdoorUnitCoolingRated, offsets(ctr), 0, ouListValue.CoolingRated)
                ' Cool-only and HeatPump_HeatOnly systems show the placeholder instead of a
                ' heating rating, whatever getValues computed.
                If TubingSystem.UnitType <> UnitTypeKeys.CoolOnly AndAlso
                   TubingSystem.UnitType <> UnitTypeKeys.HeatPump_HeatOnly Then
                    exSheet.SetValue(Ckey.OutdoorUnitHeatingRated, offsets(ctr), 0, ouListValue.HeatingRated)
                Else
                    exSheet.SetValue(Ckey.OutdoorUnitHeatingRated, offsets(ctr), 0, _CoolOnlyHeatStr)
                End If
                exSheet.SetValue(Ckey.OutdoorUnitDivercitySystem, offsets(ctr), 0, ouListValue.CapacityRatio)


                ' Corrected capacities and building diversity are written only when correction
                ' values are output, matching the layout branches of setLayout.
                If _document.IsOutputCorrectionValue Then
                    exSheet.SetValue(Ckey.OutdoorUnitCoolingCorrected, offsets(ctr), 0, ouListValue.CoolingCorrected)
                    If TubingSystem.UnitType <> UnitTypeKeys.CoolOnly AndAlso
                       TubingSystem.UnitType <> UnitTypeKeys.HeatPump_HeatOnly Then
                        exSheet.SetValue(Ckey.OutdoorUnitHeatingCorrected, offsets(ctr), 0, ouListValue.HeatingCorrected)
                    Else
                        exSheet.SetValue(Ckey.OutdoorUnitHeatingCorrected, offsets(ctr), 0, _CoolOnlyHeatStr)
                    End If
                    If _opLoad_forMe Then
                        ' Shows the load as a plain number with "%" appended, for example 80
                        ' becomes "80%", in place of the maximum building diversity.
                        Dim opLoad As String = TubingSystem.OperationalLoad.ToString + "%"
                        exSheet.SetValue(Ckey.OutdoorUnitDivercityBuilding, offsets(ctr), 0, opLoad)
                    Else
                        exSheet.SetValue(Ckey.OutdoorUnitDivercityBuilding, offsets(ctr), 0, ouListValue.DivercityBuilding)
                    End If
                End If

                ' JustFit
                Dim cellCol As Integer = exSheet.GetCol(Ckey.OutdoorUnitModelName)
                ' Fit is set on the row's model-name cell: its template row plus the row's offset,
                ' in the key's own column.
                Dim cellRow As Integer = exSheet.GetRow(Ckey.OutdoorUnitModelName) + offsets(ctr)
                With exSheet.XlBook.Pos(cellCol, cellRow).Attr
                    .Fit = True
                End With
                ctr += 1
            Next
        End If
    End Sub
#End Region

#Region " Updating Outdoor Unit (Combination) cell "
    ''' <summary>
    ''' One row per OucList entry. A Large PAC with several systems gets identical rows under
    ''' suffixed keys. Followers that getValues left unset stay Nothing and produce empty cells.
    ''' </summary>
    Private Sub updateOutdoorUnitCombination(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim offsets As List(Of Integer) = GetDetailOffsets(exSheet,
                                                           _values.OucList.Count, 1, 2, Ckey.OutdoorUnitCombinationHeader, 1)
        If Mode = Modes.Output Then
            Dim ctr As Integer = 0
            For Each oucListValue As OucListValue In _values.OucList.Values
                exSheet.SetValue(Ckey.OutdoorUnitCombinationHeader, offsets(ctr), 0, oucListValue.Header)
                exSheet.SetValue(Ckey.OutdoorUnitCombinationFollower1, offsets(ctr), 0, oucListValue.Follower1)
                exSheet.SetValue(Ckey.OutdoorUnitCombinationFollower2, offsets(ctr), 0, oucListValue.Follower2)
                exSheet.SetValue(Ckey.OutdoorUnitCombinationFollower3, offsets(ctr), 0, oucListValue.Follower3)
                exSheet.SetValue(Ckey.OutdoorUnitCombinationFollower4, offsets(ctr), 0, oucListValue.Follower4)
                ctr += 1
            Next
        End If
    End Sub
#End Region

#Region " Update Outdoor Unit (Power Input) cell "
    Private Sub updateOutdoorUnitPowerInput(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim outputCnt As Integer = 0
        Dim offsets As List(Of Integer) = GetDetailOffsets(exSheet, outputCnt, 1, 1, Ckey.OutdoorUnitPowerInputModelName, 1)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then
            exSheet.SetValue(Ckey.OutdoorUnitPowerInputModelName, offsets(0), 0, _values.Oupi.ModelName)
            exSheet.SetValue(Ckey.OutdoorUnitPowerInputCooling, offsets(0), 0, _values.Oupi.CoolingPower)
            exSheet.SetValue(Ckey.OutdoorUnitPowerInputHeating, offsets(0), 0, _values.Oupi.HeatingPower)
        End If
    End Sub
#End Region

#Region " Updating Indoor Unit Cell "
    ''' <summary>
    ''' isCoolingOnlyDisplay is decided once for the whole system. Inside the loop it is combined
    ''' with each unit's own flag, so a cooling-only unit in a heat-pump system still shows the
    ''' placeholder in its heating columns.
    ''' </summary>
    Private Sub updateIndoorUnits(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim offsets As List(Of Integer) = GetDetailOffsets(exSheet,
                                                           _values.IuList.Count, 1, 3, Ckey.IndoorUnitsModelName, 2)
        If Mode = Modes.Output Then
            Dim isCoolingOnlyDisplay As Boolean = False
            If TubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse
               TubingSystem.UnitType = UnitTypeKeys.HeatPump_HeatOnly Then
                isCoolingOnlyDisplay = True
            End If

            Dim ctr As Integer = 0
            For Each iuListValue As IuListValue In _values.IuList.Values
                exSheet.SetValue(Ckey.IndoorUnitsModelName, offsets(ctr), 0, iuListValue.ModelName)
                exSheet.SetValue(Ckey.IndoorUnitsUnitName, offsets(ctr), 0, iuListValue.UnitName)
                exSheet.SetValue(Ckey.IndoorUnitsRoom, offsets(ctr), 0, iuListValue.Room)

                exSheet.SetValue(Ckey.IndoorUnitsCapacityCode, offsets(ctr), 0, iuListValue.CapacityCode)
                exSheet.SetValue(Ckey.IndoorUnitsFanSpeed, offsets(ctr), 0, iuListValue.FanSpeed)
                exSheet.SetValue(Ckey.IndoorUnitsAirflow, offsets(ctr), 0, iuListValue.Airflow)
                exSheet.SetValue(Ckey.IndoorUnitsCoolingRated, offsets(ctr), 0, iuListValue.CoolingRated)

                If Not isCoolingOnlyDisplay AndAlso Not iuListValue.IsCoolingOnly Then
                    exSheet.SetValue(Ckey.IndoorUnitsHeatingRated, offsets(ctr), 0, iuListValue.HeatingRated)
                Else
                    exSheet.SetValue(Ckey.IndoorUnitsHeatingRated, offsets(ctr), 0, _CoolOnlyHeatStr)
                End If

                If _document.IsOutputCorrectionValue Then
                    exSheet.SetValue(Ckey.IndoorUnitsCoolingCorrected, offsets(ctr), 0, iuListValue.CoolingCorrected)
                    exSheet.SetValue(Ckey.IndoorUnitsCoolingRequired, offsets(ctr), 0, iuListValue.CoolingRequired)
                    If Not isCoolingOnlyDisplay AndAlso Not iuListValue.IsCoolingOnly Then
                        exSheet.SetValue(Ckey.IndoorUnitsHeatingCorrected, offsets(ctr), 0, iuListValue.HeatingCorrected)
                        exSheet.SetValue(Ckey.IndoorUnitsHeatingRequired, offsets(ctr), 0, iuListValue.HeatingRequired)
                    Else
                        exSheet.SetValue(Ckey.IndoorUnitsHeatingCorrected, offsets(ctr), 0, _CoolOnlyHeatStr)
                        exSheet.SetValue(Ckey.IndoorUnitsHeatingRequired, offsets(ctr), 0, _CoolOnlyHeatStr)
                    End If

                    ' Capability columns are written only when both correction-value output and
                    ' _isCarrierGlobal are on, the only case in which setLayout makes room for
                    ' them.
                    If _isCarrierGlobal Then
                        exSheet.SetValue(Ckey.IndoorUnitsCoolingCapability, offsets(ctr), 0, iuListValue.CoolingCapability)
                        If Not isCoolingOnlyDisplay AndAlso Not iuListValue.IsCoolingOnly Then
                            exSheet.SetValue(Ckey.IndoorUnitsHeatingCapability, offsets(ctr), 0, iuListValue.HeatingCapability)
                        Else
                            exSheet.SetValue(Ckey.IndoorUnitsHeatingCapability, offsets(ctr), 0, _CoolOnlyHeatStr)
                        End If
                    End If

                End If
                ctr += 1
            Next
        End If
    End Sub
#End Region

#Region " Update Floor Information "
    ''' <summary>
    ''' Prints rooms grouped by floor in the model's floor and room order. FiList is used only for
    ''' lookup. Each room block has at least two rows: the first holds floor, room and design
    ''' conditions, and every row holds one indoor unit. Rooms whose floor is Nothing are skipped;
    ''' they belong to Room Details instead.
    ''' </summary>
    Private Sub updateFloorInformation(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' Only 0 or 1 matters. With 0, GetFloorHedRow deletes the whole table, including header
        ' and template rows, and no detail loop runs.
        Dim outputCnt As Integer = IIf(_values.FiList.Count > 0, 1, 0)
        'Header
        Dim offsetHedRow As Integer = GetFloorHedRow(exSheet, outputCnt)

        'Detail
        Dim dtlSkipCnt As Integer = 3   'Skip between the header and detail
        ' The template's two detail rows sit three rows below the header row that GetFloorHedRow
        ' returns. Later rooms copy them from here.
        Dim srcRowDtl As Integer = offsetHedRow + dtlSkipCnt
        If outputCnt <> 0 Then
            _floorInfoNoCopyRow = 0
            For Each tsFloor As Floor In TubingSystem.Floors
                If _values.FiList.ContainsKey(tsFloor.Key) Then
                    Dim rpFiValue As FiListValue = _values.FiList.Item(tsFloor.Key)
                    Dim outputFloor As Boolean = True


                    ' curRow ends on the last row written for this floor and is used for the
                    ' floor's closing border.
                    Dim curRow As Integer = 0 '見た目の行数チェック用

                    For Each tsRoom As Room In TubingSystem.Rooms
                        If tsRoom.Floor Is Nothing Then Continue For
                        If tsRoom.Floor.Key = tsFloor.Key Then
                            If rpFiValue.RoomList.ContainsKey(tsRoom.Key) Then
                                Dim rpRiValue As FiRoomListValue = rpFiValue.RoomList.Item(tsRoom.Key)
                                Dim outputRoom As Boolean = True

                                ' Returns at least two offsets even for a single unit, because the
                                ' first two rows form the room block. Only the first IuList.Count
                                ' offsets are written.
                                Dim offsets As List(Of Integer) = GetFloorDtlOffsets(exSheet, rpRiValue.IuList.Count,
                                                                                     offsetHedRow, srcRowDtl)
                                If Mode = Modes.Output Then
                                    Dim ctr As Integer = 0
                                    For Each rpFiIuValue As FiIuListValue In rpRiValue.IuList.Values

                                        curRow = exSheet.GetRow(Ckey.FloorInformationFloor) + offsets(ctr)

                                        ' The floor name goes only on the first row of the floor
                                        ' and the room fields only on the first row of the room,
                                        ' so repeated values are not printed again.
                                        If outputFloor Then
                                            exSheet.SetValue(Ckey.FloorInformationFloor, offsets(ctr), 0, rpFiValue.Floor)
                                            outputFloor = False
                                        End If
                                        If outputRoom Then
                                            exSheet.SetValue(Ckey.FloorInformationRoomName, offsets(ctr), 0, rpRiValue.RoomName)
                                            exSheet.SetValue(Ckey.FloorInformationCoolingDB, offsets(ctr), 0, rpRiValue.CoolingDB)
                                            exSheet.SetValue(Ckey.FloorInformationCoolingWB, offsets(ctr), 0, rpRiValue.CoolingWB)
                                            exSheet.SetValue(Ckey.FloorInformationCoolingRH, offsets(ctr), 0, rpRiValue.CoolingRH)
                                            exSheet.SetValue(Ckey.FloorInformationHeatingDB, offsets(ctr), 0, rpRiValue.HeatingDB)

                                            curRow = exSheet.GetRow(Ckey.FloorInformationHeatingDB) + offsets(ctr)

                                            outputRoom = False
                                        End If


                                        exSheet.SetValue(Ckey.FloorInformationIndoorUnitsName, offsets(ctr), 0, rpFiIuValue.IndoorUnitsName)
                                        exSheet.SetValue(Ckey.FloorInformationIndoorUnitsModel, offsets(ctr), 0, rpFiIuValue.IndoorUnitsModel)


                                        ctr += 1

                                    Next
                                End If
                            End If
                        End If
                    Next
                    '罫線：テーブル右をまっすぐに
                    If Mode = Modes.Output Then
                        Dim colFrom As Integer = exSheet.GetCol(Ckey.FloorInformationFloor)
                        Dim colTo As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingRH)
                        ' A thin light-gray bottom border from the Floor column to the CoolingRH
                        ' column closes the floor. GetFloorDtlOffsets starts its last-row border
                        ' at RoomName, leaving the floor column open between rooms.
                        exSheet.XlBook.Pos(colFrom, curRow, colTo, curRow).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)
                    End If
                End If
            Next
            ' Rows written onto the template in place were counted in OffsetRow without being
            ' inserted. For example, a first room with 3 units advances OffsetRow by 3 but inserts
            ' only one copied row, so subtracting 2 leaves 1.
            OffsetRow -= _floorInfoNoCopyRow
        End If
    End Sub
#End Region

#Region " Update Room Details cell "
    ''' <summary>
    ''' Lists only indoor units of rooms without a floor, one room block per RiList entry that has
    ''' such units. Layout and offset handling follow updateFloorInformation.
    ''' </summary>
    Private Sub updateRoomDetails(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        'Indoor Units No
        Dim outputCnt As Integer = 0
        ' The table is kept when at least one room has a floorless unit; otherwise
        ' GetRoomDetailsHedRow deletes it.
        For Each rp2RiValue As RiListValue In _values.RiList.Values
            If rp2RiValue.IuList.Count > 0 Then
                outputCnt = 1
                Exit For
            End If
        Next

        'Header
        Dim offsetHedRow As Integer = GetRoomDetailsHedRow(exSheet, outputCnt)

        'Detail
        Dim dtlSkipCnt As Integer = 3   'Skip between the header and detail
        Dim srcRowDtl As Integer = offsetHedRow + dtlSkipCnt
        If outputCnt <> 0 Then
            _roomDetailsNoCopyRow = 0
            For Each rp2RiValue As RiListValue In _values.RiList.Values
                If rp2RiValue.IuList.Count > 0 Then
                    Dim outputRoom As Boolean = True
                    Dim offsets As List(Of Integer) = GetRoomDtlOffsets(exSheet, rp2RiValue.IuList.Count,
                                                                         offsetHedRow, srcRowDtl)
                    If Mode = Modes.Output Then
                        Dim ctr As Integer = 0
                        For Each rpFiIuValue As FiIuListValue In rp2RiValue.IuList.Values
                            exSheet.SetValue(Ckey.RoomDetailsIndoorUnitsName, offsets(ctr), 0, rpFiIuValue.IndoorUnitsName)
                            exSheet.SetValue(Ckey.RoomDetailsIndoorUnitsModel, offsets(ctr), 0, rpFiIuValue.IndoorUnitsModel)
                            If outputRoom Then
                                exSheet.SetValue(Ckey.RoomDetailsRoom, offsets(ctr), 0, rp2RiValue.RoomName)
                                exSheet.SetValue(Ckey.RoomDetailsCoolingDB, offsets(ctr), 0, rp2RiValue.CoolingDB)
                                exSheet.SetValue(Ckey.RoomDetailsCoolingWB, offsets(ctr), 0, rp2RiValue.CoolingWB)
                                exSheet.SetValue(Ckey.RoomDetailsCoolingRH, offsets(ctr), 0, rp2RiValue.CoolingRH)
                                exSheet.SetValue(Ckey.RoomDetailsHeatingDB, offsets(ctr), 0, rp2RiValue.HeatingDB)
                                outputRoom = False
                            End If

                            ' From the third unit row of a room on, the cells in the Title102
                            ' heading's column and the HeatingDB column are emptied on that row,
                            ' so only the room's first row carries a value there.
                            If ctr > 1 Then
                                Dim cellCol As Integer = exSheet.GetCol(TitleCkey.Title102)
                                Dim cellRow As Integer = exSheet.GetRow(Ckey.RoomDetailsCoolingDB) + offsets(ctr)

                                exSheet.SetValueByAddress(cellRow, cellCol, "")
                                cellCol = exSheet.GetCol(Ckey.RoomDetailsHeatingDB)
                                exSheet.SetValueByAddress(cellRow, cellCol, "")

                            End If

                            ctr += 1
                        Next
                    End If
                End If
            Next
            ' Same correction as in updateFloorInformation: the two template rows used in place
            ' are taken back out of OffsetRow.
            OffsetRow -= _roomDetailsNoCopyRow
        End If
    End Sub
#End Region

#Region " Updating Room Information cell "
    Private Sub updateRoomInformation(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' With IsRoomInfo off, the count is 0 and no rows are laid out or written.
        Dim outputCnt As Integer = IIf(IsRoomInfo, _values.RiList.Count, 0)
        Dim offsets As List(Of Integer) = GetDetailOffsets(exSheet,
                                                           outputCnt, 1, 3, Ckey.RoomInformationRoomName, 2)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then
            Dim ctr As Integer = 0
            For Each rpRiValue As RiListValue In _values.RiList.Values
                exSheet.SetValue(Ckey.RoomInformationRoomName, offsets(ctr), 0, rpRiValue.RoomName)
                exSheet.SetValue(Ckey.RoomInformationArea, offsets(ctr), 0, rpRiValue.Area)
                exSheet.SetValue(Ckey.RoomInformationVolume, offsets(ctr), 0, rpRiValue.Volume)
                exSheet.SetValue(Ckey.RoomInformationLimitDencity, offsets(ctr), 0, rpRiValue.LimitDencity)
                exSheet.SetValue(Ckey.RoomInformationLimitDencityCheck, offsets(ctr), 0, rpRiValue.LimitDencityCheck)
                exSheet.SetValue(Ckey.RoomInformationRuleOfThumbApplied, offsets(ctr), 0, rpRiValue.RuleOfThumbApplied)
                exSheet.SetValue(Ckey.RoomInformationCoolingRuleOfThumb, offsets(ctr), 0, rpRiValue.CoolingRuleOfThumb)
                ' The total text is built here from the sums getValues collected over the room's
                ' units, in the form "cooling/sensible" with each part converted to the capacity
                ' unit.
                rpRiValue.CoolingTotal = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, rpRiValue.CorrectedCooling, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, rpRiValue.CorrectedSensible, False, False)
                exSheet.SetValue(Ckey.RoomInformationCoolingTotal, offsets(ctr), 0, rpRiValue.CoolingTotal)
                exSheet.SetValue(Ckey.RoomInformationCoolingRequired, offsets(ctr), 0, rpRiValue.CoolingRequired)

                exSheet.SetValue(Ckey.RoomInformationHeatingRuleOfThumb, offsets(ctr), 0, rpRiValue.HeatingRuleOfThumb)
                rpRiValue.HeatingTotal = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, rpRiValue.CorrectedHeating, False, False)
                exSheet.SetValue(Ckey.RoomInformationHeatingTotal, offsets(ctr), 0, rpRiValue.HeatingTotal)
                exSheet.SetValue(Ckey.RoomInformationHeatingRequired, offsets(ctr), 0, rpRiValue.HeatingRequired)

                ctr += 1
            Next
        End If
    End Sub
#End Region

#Region " SEER cell "
    Private Sub updateESEER(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' One row is laid out only when SEER output is requested and data was found. Otherwise the
        ' count is 0 and nothing is written.
        Dim outputCnt As Integer = IIf(IsSEER AndAlso _values.ExistSeerScopData, 1, 0)
        Dim offsets As List(Of Integer) = GetFixedOffsets(exSheet,
                                                           outputCnt, 1, 2, Ckey.Seer, 1)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then
            ' A SEER of 0 leaves the value cell empty, while mode and majority type are still
            ' written. This also covers a SEERMode that matched none of the Select cases in
            ' getValues.
            If _values.SEER <> 0 Then
                exSheet.SetValue(Ckey.Seer, offsets(0), 0, _values.SEER.ToString("#0.00"))
            End If
            exSheet.SetValue(Ckey.SeerMode, offsets(0), 0, _values.SEERMode)
            exSheet.SetValue(Ckey.SeerMajoritySystemType, offsets(0), 0, _values.SEERMajoritySystemType)
        End If
    End Sub
#End Region

#Region " SCOP cell "
    Private Sub updateSCOP(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim outputCnt As Integer = IIf(IsSCOP AndAlso _values.ExistSeerScopData, 1, 0)
        Dim offsets As List(Of Integer) = GetFixedOffsets(exSheet,
                                                           outputCnt, 1, 2, Ckey.Scop, 1)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then
            ' As with SEER, a SCOP of 0 leaves only the value cell empty.
            If _values.SCOP <> 0 Then
                exSheet.SetValue(Ckey.Scop, offsets(0), 0, _values.SCOP.ToString("#0.00"))
            End If
            exSheet.SetValue(Ckey.ScopMode, offsets(0), 0, _values.SCOPMode)
            exSheet.SetValue(Ckey.ScopMajoritySystemType, offsets(0), 0, _values.SCOPMajoritySystemType)
        End If
    End Sub
#End Region

#Region " Updating Safety Equipment Information "
    Private Function isOutputSafetyEquipment() As Boolean
        ' True only when the option is on, a system and division exist, the system is VRF and its
        ' refrigerant is R32. getValues and updateSafetyEquipment both call it, so the collected
        ' data and the laid-out rows agree.
        Return Me.ShowSafetyEquipment AndAlso Me.TubingSystem IsNot Nothing AndAlso
               Me.TubingSystem.SystemDivision IsNot Nothing AndAlso
               (Me.TubingSystem.IsVRF AndAlso Me.TubingSystem.SystemDivision.RefrigerantType = RefrigerantTypeKeys.R32)
    End Function

    ''' <summary>
    ''' Lays out three tables and a chart grid. SE-1 and SE-2 have one row per room. SE-3 has one
    ''' row per indoor unit, or one per room without units, as counted in SeIduCount. The charts sit
    ''' two to a row. When the check fails, every count is 0, so every block is laid out with no
    ''' rows.
    ''' </summary>
    Private Sub updateSafetyEquipment(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim bl As Boolean = isOutputSafetyEquipment()
        Dim outputCnt As Integer = IIf(bl, _values.RiList.Count, 0)
        Dim offsets As List(Of Integer)

        '---SE-1
        offsets = GetDetailOffsets(exSheet,
                                             outputCnt, 1, 4, Ckey.SE_Room, 1)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then

            Dim excelCol As Integer = exSheet.GetCol(Ckey.SE_Room)
            Dim excelRow As Integer = exSheet.GetRow(Ckey.SE_Room)
            '行罫線
            Dim ec_endX As Integer = exSheet.GetCol(Ckey.SE_Areac) + 3
            ' Each row gets a thin light-gray bottom border from the SE_Room column to three
            ' columns past SE_Areac.
            Dim ctr As Integer = 0
            For Each rpRiValue As RiListValue In _values.RiList.Values
                exSheet.SetValue(Ckey.SE_Room, offsets(ctr), 0, rpRiValue.RoomName)
                exSheet.SetValue(Ckey.SE_Area, offsets(ctr), 0, rpRiValue.Area)
                exSheet.SetValue(Ckey.SE_Volume, offsets(ctr), 0, rpRiValue.Volume)
                exSheet.SetValue(Ckey.SE_BelowGround, offsets(ctr), 0, rpRiValue.BelowGround)
                exSheet.SetValue(Ckey.SE_Areaa, offsets(ctr), 0, rpRiValue.Areaa)
                exSheet.SetValue(Ckey.SE_Areab, offsets(ctr), 0, rpRiValue.Areab)
                exSheet.SetValue(Ckey.SE_Areac, offsets(ctr), 0, rpRiValue.Areac)

                exSheet.XlBook.Pos(excelCol, excelRow + offsets(ctr), ec_endX, excelRow + offsets(ctr)).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)

                ctr += 1

            Next
        End If
        '---SE-2
        offsets = GetDetailOffsets(exSheet,
                                                 outputCnt, 1, 3, Ckey.SE2_Room, 1)
        If Mode = Modes.Output AndAlso outputCnt > 0 Then

            Dim excelCol As Integer = exSheet.GetCol(Ckey.SE2_Room)
            Dim excelRow As Integer = exSheet.GetRow(Ckey.SE2_Room)
            '行罫線
            Dim ec_endX As Integer = exSheet.GetCol(Ckey.SE2_SafetyMeasurement) + 3

            ' Same row pattern as SE-1, with the border ending three columns past
            ' SE2_SafetyMeasurement.
            Dim ctr As Integer = 0
            For Each rpRiValue As RiListValue In _values.RiList.Values
                exSheet.SetValue(Ckey.SE2_Room, offsets(ctr), 0, rpRiValue.RoomName)
                exSheet.SetValue(Ckey.SE2_GraphArea, offsets(ctr), 0, rpRiValue.GraphArea)
                exSheet.SetValue(Ckey.SE2_SafetyEquipment, offsets(ctr), 0, rpRiValue.SafetyEquipment)
                exSheet.SetValue(Ckey.SE2_SafetyMeasurement, offsets(ctr), 0, rpRiValue.SafetyMeasurement)

                exSheet.XlBook.Pos(excelCol, excelRow + offsets(ctr), ec_endX, excelRow + offsets(ctr)).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)

                ctr += 1
            Next
        End If
        '---SE-3
        Dim seIdu_outputCnt As Integer = IIf(bl, _values.SeIduCount, 0)
        ' SE-3 rows: for each room, one row per indoor unit across its SeList groups. The room
        ' name is printed once per room, and valve and piping length once per group.
        offsets = GetDetailOffsets(exSheet,
                                            seIdu_outputCnt, 1, 2, Ckey.SE3_Room, 1)
        If Mode = Modes.Output AndAlso seIdu_outputCnt > 0 Then
            Dim excelCol As Integer = exSheet.GetCol(Ckey.SE3_Room)
            Dim excelRow As Integer = exSheet.GetRow(Ckey.SE3_Room)
            '行罫線
            Dim ec_endX As Integer = exSheet.GetCol(Ckey.SE3_MaxPipingLength) + 2

            Dim ctr As Integer = 0

            Dim firstYes As Boolean = True
            For Each rpRiValue As RiListValue In _values.RiList.Values
                ' Reset for each room. idu_firstSV is reset for each group, so the shared group
                ' values print on the group's first row.
                firstYes = True
                If rpRiValue.SeList.Any Then
                    Dim idu_firstSV As Boolean = True
                    For Each rpSeValue As KeyValuePair(Of String, SeListValue) In rpRiValue.SeList
                        idu_firstSV = True
                        For Each iduType As String In rpSeValue.Value.IDUTypeList.Values

                            ' A gap larger than 1 between consecutive offsets means a page break
                            ' with a copied header fell in between. For example, offsets 10, 11,
                            ' 15 jump by 4, so room name and group values are printed again at the
                            ' top of the new page.
                            If ctr > 0 Then
                                If offsets(ctr) - offsets(ctr - 1) > 1 Then
                                    firstYes = True
                                    idu_firstSV = True
                                End If
                            End If

                            If firstYes Then
                                exSheet.SetValue(Ckey.SE3_Room, offsets(ctr), 0, rpRiValue.RoomName)
                                firstYes = False
                            End If
                            exSheet.SetValue(Ckey.SE3_IDUType, offsets(ctr), 0, iduType)
                            ' Leak detector and battery kit are room-level, yet printed on every
                            ' unit row.
                            exSheet.SetValue(Ckey.SE3_LeakDetector, offsets(ctr), 0, rpRiValue.LeakDetector)
                            exSheet.SetValue(Ckey.SE3_BatteryKit, offsets(ctr), 0, rpRiValue.BatteryKit)
                            If idu_firstSV Then
                                exSheet.SetValue(Ckey.SE3_SafetyShutoffValve, offsets(ctr), 0, rpSeValue.Value.SafetyShutoffValve)
                                ' A length of 0 leaves the cell empty. Otherwise it is converted
                                ' to the project's length unit with its unit text appended.
                                If rpSeValue.Value.MaxPipingLength <> 0 Then
                                    Dim maxpipingL As String = _document.UnitSetting.BaseUnitToUnitWithUnitText([GlobalModule].PhysicalUnitType.Length, rpSeValue.Value.MaxPipingLength, False, False)
                                    exSheet.SetValue(Ckey.SE3_MaxPipingLength, offsets(ctr), 0, maxpipingL)
                                End If
                                idu_firstSV = False
                            End If
                            ctr += 1
                        Next
                    Next
                Else
                    ' A room with no groups still takes one row with only its name. This is the
                    ' extra row SeIduCount counts for rooms without units.
                    exSheet.SetValue(Ckey.SE3_Room, offsets(ctr), 0, rpRiValue.RoomName)
                    ' After the room's rows, ctr - 1 points at its last row, which gets the bottom
                    ' border.
                    ctr += 1

                End If
                '行罫線
                exSheet.XlBook.Pos(excelCol, excelRow + offsets(ctr - 1), ec_endX, excelRow + offsets(ctr - 1)).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)

            Next
        End If
        'Chart

        Dim lr_outputCnt As Integer = IIf(bl, Math.Ceiling(outputCnt / 2), 0)

        ' Height of one chart row pair, from the room-name cell down to the lower chart corner,
        ' plus one spacing row. For example, rows 100 to 120 give 21 + 1 = 22 rows per step.
        Dim orgRowCnt As Integer = exSheet.GetRow(Ckey.LChartLowerRight) - exSheet.GetRow(Ckey.LRoomName) + 1

        orgRowCnt += 1
        ' With ExcludeR32Graph the grid gets 0 rows, while the SE tables above still print.
        If ExcludeR32Graph Then
            lr_outputCnt = 0
        End If
        offsets = GetDetailOffsets(exSheet,
                                   lr_outputCnt, 1, 0, Ckey.LRoomName, orgRowCnt)
        If Mode = Modes.Output AndAlso lr_outputCnt > 0 Then
            Dim ctr As Integer = 0
            Dim lr_fg As Integer = 0
            For Each rpRiValue As RiListValue In _values.RiList.Values
                ' Rooms without a graph take no slot, so the next room with a graph fills the free
                ' side of the current row.
                If rpRiValue.R32Graph IsNot Nothing Then

                    ' The Bitmap is created from the stream, and GDI+ needs that stream open for
                    ' the Bitmap's lifetime. That is why the Bitmap is used and disposed inside
                    ' the Using block.
                    Using memStream As New MemoryStream
                        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart saves no
                        ' image; a blank picture of the chart's size takes its place.
                        If Not ChartCannotDraw Then rpRiValue.R32Graph.SaveImage(memStream, ChartImageFormat.Bmp)
                        Dim bitmap As System.Drawing.Bitmap = If(ChartCannotDraw, New System.Drawing.Bitmap(rpRiValue.R32Graph.Width, rpRiValue.R32Graph.Height), New System.Drawing.Bitmap(memStream))

                        ' lr_fg = 0 places the chart on the left and 1 on the right. After the
                        ' right side, ctr moves to the next row pair. For example, 3 graphed rooms
                        ' take left and right of row 0, then left of row 1.
                        If lr_fg = 0 Then
                            exSheet.SetValue(Ckey.LRoomName, offsets(ctr), 0, rpRiValue.RoomName)
                            setR32Graph(exSheet, Ckey.LChartUpperLeft, Ckey.LChartLowerRight, offsets(ctr), bitmap)
                        Else
                            exSheet.SetValue(Ckey.RRoomName, offsets(ctr), 0, rpRiValue.RoomName)
                            setR32Graph(exSheet, Ckey.RChartUpperLeft, Ckey.RChartLowerRight, offsets(ctr), bitmap)
                        End If
                        bitmap.Dispose()
                        bitmap = Nothing
                    End Using
                    lr_fg += 1
                    If lr_fg >= 2 Then
                        ctr += 1
                        lr_fg = 0
                    End If
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Places the bitmap over the cells between the two keys, both shifted down by the same row
    ''' offset, at a fixed size of 310 by 240.
    ''' </summary>
    Private Sub setR32Graph(exSheet As Belnedex.ExBook.EC.ExSheet,
                            frCellKey As Ckey, toCellKey As Ckey,
                            offsetRow As Integer,
                            bitmap As System.Drawing.Bitmap)
        Dim frRow As Integer = exSheet.GetRow(frCellKey) + offsetRow
        Dim frCol As Integer = exSheet.GetCol(frCellKey)
        Dim toRow As Integer = exSheet.GetRow(toCellKey) + offsetRow
        Dim toCol As Integer = exSheet.GetCol(toCellKey)
        Dim width As Double = 310
        Dim height As Double = 240
        exSheet.SetImageByAddress(frRow, frCol, toRow, toCol, bitmap, 0, 0, width, height)

    End Sub
#End Region

#Region " Update OutOfSpec cell "
    ''' <summary>
    ''' When the system has report errors, the out-of-spec image is stamped on every page. Each
    ''' stamp sits at the same place relative to its page, stepping down PageRowCnt rows per page.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As Belnedex.ExBook.EC.ExSheet)
        If Mode = Modes.Output AndAlso _values.OutOfSpec Then
            'Pages If contains out of spec.
            Dim offsetRow As Integer = 0
            For page As Integer = 1 To PageCnt
                SetOutOfSpecImage(exSheet, offsetRow + 8, 1, 750, page)
                offsetRow += PageRowCnt
            Next
        End If
    End Sub
#End Region

#Region " Floor Information GetCell "
    ''' <summary>
    ''' Positions relative to the detail template: header rows start three rows above the first
    ''' detail row, with a title line above them. For example, first detail row 40 gives header row
    ''' 37 and title row 36. With no output, rows 36 to 41 are deleted: 40 + 1 - 36 + 1 = 6 rows.
    ''' </summary>
    Private Function GetFloorHedRow(ByVal exSheet As Belnedex.ExBook.EC.ExSheet,
                                    ByVal outputCnt As Integer) As Integer
        '**Header Settings
        Dim offsetHedLine As Integer = 1
        Dim dtlSkipCnt As Integer = 3   'Skip between the header and detail
        Dim dtlRowCnt As Integer = 2
        Dim offsetDtlRow As Integer = exSheet.GetRow(Ckey.FloorInformationFloor)
        Dim absRowDtl As Integer = OffsetRow + offsetDtlRow
        Dim srcRowDtl As Integer = absRowDtl - dtlSkipCnt
        Dim srcRowHed As Integer = srcRowDtl - offsetHedLine    'Title Header
        If outputCnt <= 0 Then
            OffsetRow -= DeleteRow(exSheet, srcRowHed,
                                   absRowDtl + (dtlRowCnt - 1) - srcRowHed + 1)
            Return 0
        End If

        ' Moves the table to a new page when its two detail rows would pass the second-to-last row
        ' of the current page. For example, with LastBreakRow 0 and 62 rows per page the limit is
        ' 60, so details starting at row 60 (ending at 61) break.
        If absRowDtl + (dtlRowCnt - 1) > LastBreakRow + (PageRowCnt - 1) - 1 Then
            OffsetRow -= DeleteRow(exSheet, srcRowHed, offsetHedLine)
            ' OffsetRow drops by the rows deleted and rises by the rows AddNewPage reports, then
            ' the detail position is worked out again from it.
            OffsetRow += AddNewPage(exSheet, srcRowHed, True)
            absRowDtl = OffsetRow + offsetDtlRow
            srcRowDtl = absRowDtl - dtlSkipCnt
        End If
        ' The first of the three header rows. Callers use it as the source when headers are copied
        ' onto continuation pages, and add 3 to find the detail template.
        Return srcRowDtl
    End Function

    ''' <summary>
    ''' Lays out the rows of one room block and returns their offsets. The first iteration places
    ''' the two-row template block (copied, or used in place for the first room), the second adds no
    ''' rows, and each further one copies the template's second row. OffsetRow rises by one per
    ''' iteration, and page breaks are checked row by row.
    ''' </summary>
    Private Function GetFloorDtlOffsets(ByVal exSheet As Belnedex.ExBook.EC.ExSheet,
                                        ByVal outputCnt As Integer, ByVal hedSourceRow As Integer, ByVal dtlSourceRow As Integer) As List(Of Integer)
        '**Detail Settings
        Dim hedSkipCnt As Integer = 3
        Dim offsetDtl As Integer = 1    '1行
        Dim retOffset As New List(Of Integer)
        Dim offsetDtlRow As Integer = exSheet.GetRow(Ckey.FloorInformationFloor)
        Dim absRowDtl As Integer = OffsetRow + offsetDtlRow
        ' The loop runs at least twice, ctr 0 and 1, so a room with one unit still gets its
        ' two-row block and two offsets.
        For ctr As Integer = 0 To Math.Max(outputCnt - 1, 1)
            If ctr = 0 Then
                offsetDtl = 2
                ' After an earlier room the target lies below the template, so the template rows
                ' are copied down. In Output mode the copies' bottom border is removed and their
                ' values are cleared, so no values from earlier rows carry over.
                If dtlSourceRow < absRowDtl Then
                    CopyRow(exSheet, dtlSourceRow, offsetDtl, absRowDtl)
                    If Mode = Modes.Output Then
                        Dim colF As Integer = exSheet.GetCol(Ckey.FloorInformationFloor)
                        Dim colT As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingRH)
                        exSheet.XlBook.Pos(colF, absRowDtl + (offsetDtl - 1), colT, absRowDtl + (offsetDtl - 1)).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineNone, Color.LightGray)
                        Dim mergeCKeys As New List(Of Integer) From {Ckey.FloorInformationFloor,
                                                                     Ckey.FloorInformationRoomName,
                                                                     Ckey.FloorInformationIndoorUnitsName,
                                                                     Ckey.FloorInformationIndoorUnitsModel,
                                                                     Ckey.FloorInformationCoolingDB,
                                                                     Ckey.FloorInformationCoolingWB,
                                                                     Ckey.FloorInformationCoolingRH,
                                                                     Ckey.FloorInformationHeatingDB
        }
                        For Each cKey As Integer In mergeCKeys
                            Dim xCol As Integer = exSheet.GetCol(cKey)
                            exSheet.SetValueByAddress(absRowDtl, xCol, "")
                            exSheet.SetValueByAddress(absRowDtl + 1, xCol, "")
                        Next
                    End If
                Else
                    ' The first room sits on the template itself. Nothing is copied, and the 2
                    ' rows are recorded for the caller to subtract.
                    _floorInfoNoCopyRow = 2
                End If

            ElseIf ctr = 1 Then
                offsetDtl = 1
                If Mode = Modes.Output Then
                    ' Under the block's first row, a thin border is drawn only from two columns
                    ' left of CoolingDB through CoolingRH. The room-level cells above stay
                    ' visually merged across both rows.
                    Dim colF As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingDB) - 2
                    Dim colT As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingRH)
                    exSheet.XlBook.Pos(colF, absRowDtl, colT, absRowDtl).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)

                End If

            ElseIf ctr > 1 Then
                offsetDtl = 1
                ' Third and later unit rows copy the template's second row, then lose their bottom
                ' border and the values of the condition columns.
                CopyRow(exSheet, dtlSourceRow + 1, 1, absRowDtl)

                If Mode = Modes.Output Then

                    Dim colF As Integer = exSheet.GetCol(Ckey.FloorInformationFloor)
                    Dim colT As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingRH)
                    exSheet.XlBook.Pos(colF, absRowDtl, colT, absRowDtl).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineNone, Color.LightGray)

                    Dim mergeCols As New List(Of Integer) From {exSheet.GetCol(Ckey.FloorInformationCoolingDB) - 2,
                                                                exSheet.GetCol(Ckey.FloorInformationCoolingDB),
                                                                exSheet.GetCol(Ckey.FloorInformationCoolingWB),
                                                                exSheet.GetCol(Ckey.FloorInformationCoolingRH)
        }
                    For Each xCol As Integer In mergeCols
                        exSheet.SetValueByAddress(absRowDtl, xCol, "")
                    Next
                End If
            End If
            ' If the row passes the page limit, a new page starts at it and the three header rows
            ' are copied to the top of the new page. OffsetRow is advanced past both.
            If absRowDtl + (offsetDtl - 1) > LastBreakRow + (PageRowCnt - 1) - 1 Then
                OffsetRow += AddNewPage(exSheet, absRowDtl, True)
                OffsetRow += CopyRow(exSheet, hedSourceRow, hedSkipCnt,
                                     OffsetRow + offsetDtlRow)
            End If
            ' Offsets are collected only in Output mode. PageCnt runs receive an empty list, and
            ' every caller indexes it only inside its own Output check.
            If Mode = Modes.Output Then
                retOffset.Add(OffsetRow)
            End If
            OffsetRow += 1
            absRowDtl = OffsetRow + offsetDtlRow
        Next
        ' The block's last row gets a border from RoomName to CoolingRH, closing the room but not
        ' the floor column.
        If Mode = Modes.Output Then
            Dim colF As Integer = exSheet.GetCol(Ckey.FloorInformationRoomName)
            Dim colT As Integer = exSheet.GetCol(Ckey.FloorInformationCoolingRH)
            exSheet.XlBook.Pos(colF, absRowDtl - 1, colT, absRowDtl - 1).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineThin, Color.LightGray)

        End If
        Return retOffset
    End Function
#End Region

#Region " Room Details GetCell "
    ''' <summary>
    ''' Same placement, deletion and page-break rules as GetFloorHedRow, measured from the
    ''' RoomDetailsRoom template row.
    ''' </summary>
    Private Function GetRoomDetailsHedRow(ByVal exSheet As Belnedex.ExBook.EC.ExSheet,
                                          ByVal outputCnt As Integer) As Integer
        '**Header Settings
        Dim offsetHedLine As Integer = 1
        Dim dtlSkipCnt As Integer = 3   'Skip between the header and detail
        Dim dtlRowCnt As Integer = 2
        Dim offsetDtlRow As Integer = exSheet.GetRow(Ckey.RoomDetailsRoom)
        Dim absRowDtl As Integer = OffsetRow + offsetDtlRow
        Dim srcRowDtl As Integer = absRowDtl - dtlSkipCnt
        Dim srcRowHed As Integer = srcRowDtl - offsetHedLine    'Title Header
        If outputCnt <= 0 Then
            OffsetRow -= DeleteRow(exSheet, srcRowHed,
                                   absRowDtl + (dtlRowCnt - 1) - srcRowHed + 1)
            Return 0
        End If

        If absRowDtl + (dtlRowCnt - 1) > LastBreakRow + (PageRowCnt - 1) - 1 Then
            OffsetRow -= DeleteRow(exSheet, srcRowHed, offsetHedLine)
            OffsetRow += AddNewPage(exSheet, srcRowHed, True)
            absRowDtl = OffsetRow + offsetDtlRow
            srcRowDtl = absRowDtl - dtlSkipCnt
        End If
        Return srcRowDtl
    End Function

    ''' <summary>
    ''' Same row pattern as GetFloorDtlOffsets, with these differences: copied rows are cleared in
    ''' every mode, the second row draws no border, and later rows clear four fixed columns and
    ''' remove the border between themselves and the row above.
    ''' </summary>
    Private Function GetRoomDtlOffsets(ByVal exSheet As Belnedex.ExBook.EC.ExSheet,
                                       ByVal outputCnt As Integer, ByVal hedSourceRow As Integer, ByVal dtlSourceRow As Integer) As List(Of Integer)
        '**Detail Settings
        Dim hedSkipCnt As Integer = 3
        Dim offsetDtl As Integer = 1    '1行
        Dim retOffset As New List(Of Integer)
        Dim offsetDtlRow As Integer = exSheet.GetRow(Ckey.RoomDetailsRoom)
        Dim absRowDtl As Integer = OffsetRow + offsetDtlRow
        For ctr As Integer = 0 To Math.Max(outputCnt - 1, 1)

            If ctr = 0 Then
                offsetDtl = 2
                If dtlSourceRow < absRowDtl Then
                    CopyRow(exSheet, dtlSourceRow, offsetDtl, absRowDtl)
                    Dim mergeCKeys As New List(Of Integer) From {Ckey.RoomDetailsRoom,
                                                                     Ckey.RoomDetailsIndoorUnitsName,
                                                                     Ckey.RoomDetailsIndoorUnitsModel,
                                                                     Ckey.RoomDetailsCoolingDB,
                                                                     Ckey.RoomDetailsCoolingWB,
                                                                     Ckey.RoomDetailsCoolingRH,
                                                                     Ckey.RoomDetailsHeatingDB}

                    For Each cKey As Integer In mergeCKeys
                        Dim xCol As Integer = exSheet.GetCol(cKey)
                        exSheet.SetValueByAddress(absRowDtl, xCol, "")
                        exSheet.SetValueByAddress(absRowDtl + 1, xCol, "")
                    Next
                Else
                    _roomDetailsNoCopyRow = 2
                End If

            ElseIf ctr = 1 Then 'Room Name = 2 line
                offsetDtl = 1

            ElseIf ctr > 1 Then
                offsetDtl = 1

                CopyRow(exSheet, dtlSourceRow + 1, 1, absRowDtl)

                Dim ec_startX As Integer = exSheet.GetCol(Ckey.RoomDetailsRoom)
                ' The row below the room block clears borders across a wider span, to three
                ' columns past IndoorUnitsModel. From the fourth row on, the span ends at the
                ' CoolingRH column.
                Dim ec_endX As Integer = exSheet.GetCol(Ckey.RoomDetailsIndoorUnitsModel) + 3
                If ctr > 2 Then
                    ec_endX = exSheet.GetCol(Ckey.RoomDetailsCoolingRH)
                End If
                exSheet.XlBook.Pos(ec_startX, absRowDtl - 1, ec_endX, absRowDtl - 1).Attr.LineBottom(ExcelCreator6.xlBorderStyle.xlLineNone, Color.LightGray)
                exSheet.XlBook.Pos(ec_startX, absRowDtl, ec_endX, absRowDtl).Attr.LineTop(ExcelCreator6.xlBorderStyle.xlLineNone, Color.LightGray)

                exSheet.SetValueByAddress(absRowDtl, 12, "")
                exSheet.SetValueByAddress(absRowDtl, 14, "")
                exSheet.SetValueByAddress(absRowDtl, 17, "")
                exSheet.SetValueByAddress(absRowDtl, 19, "")

            End If
            If absRowDtl + (offsetDtl - 1) > LastBreakRow + (PageRowCnt - 1) - 1 Then
                OffsetRow += AddNewPage(exSheet, absRowDtl, True)
                OffsetRow += CopyRow(exSheet, hedSourceRow, hedSkipCnt,
                                     OffsetRow + offsetDtlRow)
            End If
            If Mode = Modes.Output Then
                retOffset.Add(OffsetRow)
            End If
            OffsetRow += 1

            absRowDtl = OffsetRow + offsetDtlRow
        Next
        Return retOffset
    End Function
#End Region

#Region ""
    ''' <summary>
    ''' Rebuilds _values from the tubing system. In order: outdoor unit and combination rows,
    ''' SEER/SCOP, one RiList entry per room, then one pass over the indoor units that fills IuList,
    ''' the floor grouping, the room totals and the safety groups. Safety data is gathered only in
    ''' Output mode, while SeIduCount is counted in both modes so page counts match.
    ''' </summary>
    Private Sub getValues()

        _values = New OutputValues With {.SystemName = TubingSystem.SystemName,
                                         .OutOfSpec = TubingSystem.ErrorCheckClass.IsReportError
                                        }

        _values.OuList = New Dictionary(Of String, OuListValue)
        _values.OucList = New Dictionary(Of String, OucListValue)
        _values.IuList = New Dictionary(Of Integer, IuListValue)
        _values.FiList = New Dictionary(Of Integer, FiListValue)
        _values.RiList = New Dictionary(Of Integer, RiListValue)

        _values.SeIduCount = 0

        'get OutdoorUnit Info

        Dim outdoorUnit As FixedOutdoorUnit = Nothing

        ' The outdoor unit comes from SetOutdoorUnit, else the master of the first outdoor unit,
        ' else the Large PAC detail. If none is found, OuList and OucList stay empty and
        ' ExistSeerScopData stays False.
        If TubingSystem.SetOutdoorUnit IsNot Nothing Then
            outdoorUnit = TubingSystem.SetOutdoorUnit
        Else
            If (TubingSystem.OutdoorUnits IsNot Nothing) AndAlso
                (0 < TubingSystem.OutdoorUnits.Count) Then
                outdoorUnit = TubingSystem.OutdoorUnits.ItemAt(0).Master
            ElseIf TubingSystem.isLargePAC Then
                outdoorUnit = TubingSystem.LargePACDetail.OutdoorUnit
            End If
        End If

        Dim lcAmd As FixedDatas.LCDetailData = Nothing
        ' re is True when LC detail data exists. Rated capacities and airflow below then come from
        ' lcAmd instead of the unit masters.
        Dim re As Boolean = TubingSystem.GetLCDetailData(lcAmd, -1, -1)
        Dim outputSe_ES As Boolean

        If outdoorUnit IsNot Nothing Then

            Dim sd As FixedSEER_SCOP_Data

            Dim oucListValue As OucListValue = Nothing

            Dim masterUnitName As String = String.Empty
            Dim setUnit1Name As String = String.Empty
            Dim setUnit2Name As String = String.Empty
            Dim setUnit3Name As String = String.Empty
            Dim setUnit4Name As String = String.Empty
            Dim setUnit5Name As String = String.Empty

            Dim anticorrosion As Boolean = TubingSystem.AntiCorrosion
            masterUnitName = outdoorUnit.ModelName(anticorrosion)
            setUnit1Name = If(outdoorUnit.SetUnit1 IsNot Nothing, outdoorUnit.SetUnit1.ModelName(anticorrosion), String.Empty)
            setUnit2Name = If(outdoorUnit.SetUnit2 IsNot Nothing, outdoorUnit.SetUnit2.ModelName(anticorrosion), String.Empty)
            setUnit3Name = If(outdoorUnit.SetUnit3 IsNot Nothing, outdoorUnit.SetUnit3.ModelName(anticorrosion), String.Empty)
            setUnit4Name = If(outdoorUnit.SetUnit4 IsNot Nothing, outdoorUnit.SetUnit4.ModelName(anticorrosion), String.Empty)
            setUnit5Name = If(outdoorUnit.SetUnit5 IsNot Nothing, outdoorUnit.SetUnit5.ModelName(anticorrosion), String.Empty)

            ' For a set unit the combination row lists set units 1 to 5 as header and followers.
            ' Otherwise the master model name alone is the header.
            If outdoorUnit.SetFlag Then

                oucListValue.Header = setUnit1Name
                If outdoorUnit.SetUnit2 IsNot Nothing Then
                    oucListValue.Follower1 = setUnit2Name
                End If

                If outdoorUnit.SetUnit3 IsNot Nothing Then
                    oucListValue.Follower2 = setUnit3Name
                End If

                If outdoorUnit.SetUnit4 IsNot Nothing Then
                    oucListValue.Follower3 = setUnit4Name
                End If

                If outdoorUnit.SetUnit5 IsNot Nothing Then
                    oucListValue.Follower4 = setUnit5Name
                End If

            Else

                oucListValue.Header = masterUnitName

            End If

            _values.OucList.Add(oucListValue.Header, oucListValue)

            ' Repeats the same combination under keys "Header_2" up to "Header_n". For example,
            ' SystemCount 3 gives keys X, X_2 and X_3, so the sheet prints three rows.
            If TubingSystem.isLargePAC AndAlso
           TubingSystem.LargePACDetail.SystemCount > 1 Then
                For i As Integer = 2 To TubingSystem.LargePACDetail.SystemCount
                    _values.OucList.Add(oucListValue.Header & String.Format("_{0}", i), oucListValue)
                Next
            End If

            Dim ouListValue As OuListValue

            Dim ouListKeyName As String = String.Empty

            ouListValue = New OuListValue
            ouListKeyName = outdoorUnit.ModelName(TubingSystem.AntiCorrosion)
            ouListValue.ModelName = ouListKeyName
            ' Rated capacities come from LC data when present, else from the Large PAC detail,
            ' else from the unit itself. Heating uses UseHeatMax to choose the unit's heating
            ' figure.
            If re Then
                ouListValue.CoolingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, lcAmd.CoolRated, False, False)
                ouListValue.HeatingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, lcAmd.HeatRated, False, False)

            Else

                If TubingSystem.isLargePAC Then
                    With TubingSystem.LargePACDetail
                        ouListValue.CoolingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, .CoolRated, False, False)
                        ouListValue.HeatingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, .HeatRated, False, False)
                    End With

                Else
                    ouListValue.CoolingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, outdoorUnit.CoolCapacity, False, False)
                    ouListValue.HeatingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, outdoorUnit.HeatCapacity(TubingSystem.UseHeatMax), False, False)
                End If


            End If
            ouListValue.CoolingCorrected = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, TubingSystem.CorrectedOUCapacityCool, False, False)
            ouListValue.HeatingCorrected = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, TubingSystem.CorrectedOUCapacityHeat, False, False)

            ' The cooling capacity ratio as a percentage rounded to one decimal. For example,
            ' 0.9876 gives 98.76 and then "98.8%".
            ouListValue.CapacityRatio = (ConvertValue.Round(TubingSystem.CapacityRatio(
                                          [GlobalModule].CoolHeatKeys.Cool) * 100, 1)).ToString() + "%"
            ouListValue.DivercityBuilding = (TubingSystem.MaximumBuildingDiversity).ToString + "%"


            _values.OuList.Add(ouListKeyName, ouListValue)

            ' Large PAC rows are duplicated here in the same way as the combination rows, so the
            ' two tables have the same number of rows.
            If TubingSystem.isLargePAC AndAlso
                TubingSystem.LargePACDetail.SystemCount > 1 Then
                For i As Integer = 2 To TubingSystem.LargePACDetail.SystemCount
                    _values.OuList.Add(ouListKeyName & String.Format("_{0}", i), ouListValue)
                Next
            End If

            sd = FixedDatas.SEER_SCOP_Data.GetData(TubingSystem)

            _values.ExistSeerScopData = (sd IsNot Nothing)

            If _values.ExistSeerScopData Then
                ' The mode's enum name is printed as text. SEER and SCOP both pick their figure by
                ' TubingSystem.SEERMode.
                Dim spdSEERMode As [GlobalModule].SEERModes = TubingSystem.SEERMode
                Dim indicateSpd As String = spdSEERMode.ToString
                Dim spdMajorType As String = ""
                ' The majority-type text is a resource prefix plus the type name, and empty when
                ' no majority type is set.
                If FixedDatas.SEER_SCOP_Data.MajorityType IsNot Nothing Then
                    spdMajorType = GetString("D0037F0032") + " " + FixedDatas.SEER_SCOP_Data.MajorityType.TypeName
                End If
                If IsSEER Then
                    Select Case TubingSystem.SEERMode
                        Case [GlobalModule].SEERModes.Average
                            _values.SEER = sd.SEER_A
                        Case [GlobalModule].SEERModes.Cold
                            _values.SEER = sd.SEER_C
                        Case [GlobalModule].SEERModes.Warm
                            _values.SEER = sd.SEER_H
                    End Select
                    _values.SEERMode = indicateSpd
                    _values.SEERMajoritySystemType = spdMajorType

                End If
                If IsSCOP Then
                    Select Case TubingSystem.SEERMode
                        Case [GlobalModule].SEERModes.Average
                            _values.SCOP = sd.SCOP_A
                        Case [GlobalModule].SEERModes.Cold
                            _values.SCOP = sd.SCOP_C
                        Case [GlobalModule].SEERModes.Warm
                            _values.SCOP = sd.SCOP_W
                    End Select
                    _values.SCOPMode = indicateSpd
                    _values.SCOPMajoritySystemType = spdMajorType

                End If
            End If
        End If

        '--- Get SafetyEquipment value
        outputSe_ES = isOutputSafetyEquipment()
        If TubingSystem.Rooms IsNot Nothing Then

            Dim limitDencity As New [SystemCheckList].CheckItem
            ' The limit-density check item is fetched once and passed to checkLimitDensity for
            ' every room.
            TubingSystem.ErrorCheckClass.Results.GetItemByItemKey(
                  TubingSystemErrorCheck.SystemCheckKeys.限界濃度, limitDencity)

            For Each tsRoom As Room In TubingSystem.Rooms
                Dim rpRiValue As New RiListValue
                rpRiValue.RoomName = tsRoom.RoomName
                ' An area converts as a length squared, a volume as a length cubed (ft², ft³ in a project in feet).
                rpRiValue.Area = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Length, _document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.Length, tsRoom.Area), False, False)
                rpRiValue.Volume = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Length, _document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.Length, _document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.Length, tsRoom.Volume)), False, False)

                Dim dencity As String = ""
                Dim check As String = ""
                checkLimitDensity(tsRoom, limitDencity, dencity, check)
                rpRiValue.LimitDencity = dencity
                rpRiValue.LimitDencityCheck = check
                ' These literal "Yes"/"No" texts are not taken from resources.
                rpRiValue.RuleOfThumbApplied = IIf(tsRoom.ROTCheck, "Yes", "No").ToString
                rpRiValue.CoolingRuleOfThumb = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.RuleOfThumb, tsRoom.ROTValue.Cooling, False, False)
                ' Required cooling is printed as "load/sensible", each converted to the capacity
                ' unit. Heating is the load alone.
                rpRiValue.CoolingRequired = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Capacity, tsRoom.LoadCooling, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsRoom.LoadSensible, False, False)
                rpRiValue.HeatingRuleOfThumb = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.RuleOfThumb, tsRoom.ROTValue.Heating, False, False)
                rpRiValue.HeatingRequired = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Capacity, tsRoom.LoadHeating, False, False)

                rpRiValue.IuList = New Dictionary(Of Integer, FiIuListValue)

                rpRiValue.CoolingDB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsRoom.CoolDB, False, False)
                rpRiValue.CoolingWB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsRoom.CoolWB, False, False)
                ' Relative humidity is not unit-converted. It is rounded to two decimals and
                ' always shows two, for example 55.456 becomes "55.46".
                rpRiValue.CoolingRH = ConvertValue.Round(tsRoom.CoolRH, 2).ToString("0.00")
                rpRiValue.HeatingDB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsRoom.HeatDB, False, False)

                ' R32 data is gathered only for the Output pass and only when the safety section
                ' will print. PageCnt passes leave SeList and R32Graph as Nothing.
                If Mode = Modes.Output Then
                    If outputSe_ES Then
                        rpRiValue.BelowGround = GetString("D0005F0208") + If(tsRoom.LowestCheck, "☑", "☐")
                        ' R32Information is refreshed before it is read, so the texts and graph
                        ' match the current model.
                        tsRoom.RefreshR32Info(TubingSystem, False, Nothing)
                        rpRiValue.Areaa = tsRoom.R32Information.AreaText_A
                        rpRiValue.Areab = tsRoom.R32Information.AreaText_B
                        rpRiValue.Areac = tsRoom.R32Information.AreaText_C
                        rpRiValue.LimitLen = tsRoom.R32Information.LimitLength
                        rpRiValue.GraphArea = tsRoom.R32Information.GraphAreaText
                        rpRiValue.SafetyEquipment = tsRoom.R32Information.EquipmentText
                        rpRiValue.SafetyMeasurement = tsRoom.R32Information.MeasurementText

                        rpRiValue.LeakDetector = tsRoom.R32Information.LeakDetectorText
                        ' When the leak-detector text equals this resource text, the battery-kit
                        ' cell repeats it instead of using BatteryKitText.
                        Dim compareText As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0097F0018")
                        If rpRiValue.LeakDetector = compareText Then
                            rpRiValue.BatteryKit = compareText
                        Else
                            rpRiValue.BatteryKit = tsRoom.R32Information.BatteryKitText
                        End If

                        ' Created empty here and filled by getSafetyInfo as each of the room's
                        ' indoor units is met.
                        rpRiValue.SeList = New Dictionary(Of String, SeListValue)
                        'Safety Equipment (Graph)
                        rpRiValue.R32Graph = tsRoom.R32Information.Graph
                    End If
                End If
                _values.RiList.Add(tsRoom.Key, rpRiValue)
            Next
        End If

        ' setRoom collects rooms that received at least one unit, for the SE-3 row count. setOnce
        ' limits the room totals to the first unit in LC and RAC systems.
        Dim setRoom As New List(Of Integer)
        Dim setOnce As Boolean = True
        If TubingSystem.IndoorUnits IsNot Nothing Then
            For Each tsIndoorUnit As IndoorUnit In TubingSystem.IndoorUnits.GetIndoorUnits()

                Dim rpIuValue As New IuListValue
                rpIuValue.IsCoolingOnly = tsIndoorUnit.IsCoolingOnly
                rpIuValue.ModelName = tsIndoorUnit.Master(False).ModelName
                rpIuValue.UnitName = ""
                ' A Nothing or whitespace-only name gives "". Otherwise the name is trimmed.
                If Not String.IsNullOrWhiteSpace(tsIndoorUnit.UnitName) Then rpIuValue.UnitName = tsIndoorUnit.UnitName.Trim
                rpIuValue.Room = ""
                If tsIndoorUnit.Room IsNot Nothing Then
                    rpIuValue.Room = tsIndoorUnit.RoomName
                End If
                ' LC and RAC units show capacity in HP, IMS units show nothing, and every other
                ' unit shows its capacity code.
                If tsIndoorUnit.Master(False).isLC OrElse tsIndoorUnit.Master(False).isRAC Then
                    rpIuValue.CapacityCode = tsIndoorUnit.Master(False).CapacityinHP
                ElseIf tsIndoorUnit.Master(False).isIMS Then
                    rpIuValue.CapacityCode = ""
                Else
                    rpIuValue.CapacityCode = tsIndoorUnit.Master(False).CapacityCode.ToString
                End If

                Dim fanSpeedText As String = GetString(FixedDatas.GetFanSpdNameID(tsIndoorUnit.FanSpeed, 0))
                rpIuValue.FanSpeed = fanSpeedText
                rpIuValue.Airflow = ""
                ' Airflow comes from the LC unit property matching lcAmd.Key, or for other systems
                ' from IndoorUnitProperties2 matching the unit master. A fan speed not listed
                ' below, or a missing property, leaves Airflow empty.
                If re Then  'LC
                    Dim iup As FixedLCunit_Property = FixedDatas.LCunit_Properties.Where(
                                                            Function(prop) prop.LcDetailKey = lcAmd.Key).FirstOrDefault()
                    If iup IsNot Nothing Then
                        Select Case tsIndoorUnit.FanSpeed
                            Case [GlobalModule].FanSpeeds.High
                                rpIuValue.Airflow = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.AirFlow, iup.Iu_AirHigh, False, False)
                            Case [GlobalModule].FanSpeeds.MediumPlus
                                rpIuValue.Airflow = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.AirFlow, iup.Iu_AirMidPlus, False, False)
                            Case [GlobalModule].FanSpeeds.Medium
                                rpIuValue.Airflow = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.AirFlow, iup.Iu_AirMid, False, False)
                            Case [GlobalModule].FanSpeeds.LowPlus
                                rpIuValue.Airflow = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.AirFlow, iup.Iu_AirLowPlus, False, False)
                            Case [GlobalModule].FanSpeeds.Low
                                rpIuValue.Airflow = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.AirFlow, iup.Iu_AirLow, False, False)
                        End Select
                    End If
                Else
                    'LC以外
                    If FixedDatas.IndoorUnitProperties2 IsNot Nothing AndAlso
                        FixedDatas.IndoorUnitProperties2.Count > 0 Then

                        Dim iup2 As FixedIndoorUnitProperty2 = FixedDatas.IndoorUnitProperties2.Where(
                        Function(prop) prop.IndoorUnitKey = tsIndoorUnit.Master(False).Key).FirstOrDefault()

                        If iup2 IsNot Nothing Then
                            Select Case tsIndoorUnit.FanSpeed
                                Case [GlobalModule].FanSpeeds.High
                                    ' Converted to the airflow unit, rounded to a whole number by
                                    ' Math.Round (ties to even, so 12.5 becomes 12), then made
                                    ' text by getNumericValueText, which returns "" for 0 or less.
                                    rpIuValue.Airflow = getNumericValueText(Math.Round(_document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.AirFlow, iup2.AirflowHigh), 0))
                                Case [GlobalModule].FanSpeeds.MediumPlus
                                    rpIuValue.Airflow = getNumericValueText(Math.Round(_document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.AirFlow, iup2.AirflowMediumPlus), 0))
                                Case [GlobalModule].FanSpeeds.Medium
                                    rpIuValue.Airflow = getNumericValueText(Math.Round(_document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.AirFlow, iup2.AirflowMedium), 0))
                                Case [GlobalModule].FanSpeeds.LowPlus
                                    rpIuValue.Airflow = getNumericValueText(Math.Round(_document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.AirFlow, iup2.AirflowLowPlus), 0))
                                Case [GlobalModule].FanSpeeds.Low
                                    rpIuValue.Airflow = getNumericValueText(Math.Round(_document.UnitSetting.BaseUnitToUnit([GlobalModule].PhysicalUnitType.AirFlow, iup2.AirflowLow), 0))
                            End Select
                        End If

                    End If

                End If

                If re Then
                    rpIuValue.CoolingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, lcAmd.CoolRated, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, lcAmd.SensibleRated, False, False)

                Else
                    ' For IMS combinations the rated cooling is looked up by indoor unit key and
                    ' printed as a total without sensible.
                    If Me.TubingSystem.IMSCombination IsNot Nothing Then
                        Dim cool As Decimal = Me.TubingSystem.IMSCombination.IuRatedCools(tsIndoorUnit.Key)

                        Dim coolTxt As String = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, cool, False, False)
                        rpIuValue.CoolingRated = coolTxt

                    Else
                        rpIuValue.CoolingRated = _document.UnitSetting.BaseUnitToUnitText(
                            [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.Master(False).CoolCapacity, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.Master(False).SenesibleCapacity, False, False)

                    End If
                End If


                ' Corrected, required and capability cooling are always "total/sensible" pairs.
                ' Which of them get printed is decided in updateIndoorUnits.
                rpIuValue.CoolingCorrected = _document.UnitSetting.BaseUnitToUnitText(
                                                 [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.CorrectedCooling, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.CorrectedSensible, False, False)
                rpIuValue.CoolingRequired = _document.UnitSetting.BaseUnitToUnitText(
                                                [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.RequiredCooling, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.RequiredSensible, False, False)
                rpIuValue.CoolingCapability = _document.UnitSetting.BaseUnitToUnitText(
                                                [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.CapabilityCooling, False, False) + "/" + _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.CapabilitySensible, False, False)

                If re Then
                    rpIuValue.HeatingRated = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, lcAmd.HeatRated, False, False)

                Else
                    If Me.TubingSystem.IMSCombination IsNot Nothing Then
                        Dim hot As Decimal = Me.TubingSystem.IMSCombination.IuRatedHeats(tsIndoorUnit.Key)

                        Dim hotTxt As String = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, hot, False, False)
                        rpIuValue.HeatingRated = hotTxt

                    Else
                        rpIuValue.HeatingRated = _document.UnitSetting.BaseUnitToUnitText(
                            [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.Master(False).HeatCapacity(
                                                                      TubingSystem.UseHeatMax), False, False)
                    End If
                End If

                rpIuValue.HeatingCorrected = _document.UnitSetting _
                                             .BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity,
                                                                 tsIndoorUnit.CorrectedHeating, False, False)
                rpIuValue.HeatingRequired = _document.UnitSetting.BaseUnitToUnitText(
                                                [GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.RequiredHeating, False, False)
                rpIuValue.HeatingCapability = _document.UnitSetting.BaseUnitToUnitText([GlobalModule].PhysicalUnitType.Capacity, tsIndoorUnit.CapabilityHeating, False, False)

                ' The key is the current count, so the first unit gets 0, the second 1, and so on.
                _values.IuList.Add(_values.IuList.Count, rpIuValue)

                If tsIndoorUnit.Room IsNot Nothing Then
                    If tsIndoorUnit.Room.Floor IsNot Nothing Then
                        ' FiListValue and FiRoomListValue are structures, so these locals are
                        ' copies. The adds below still reach the stored entries because RoomList
                        ' and IuList are shared dictionary references, and a new entry's fields
                        ' are set before it is added.
                        Dim rpFiValue As New FiListValue
                        If _values.FiList.ContainsKey(tsIndoorUnit.Room.Floor.Key) Then
                            rpFiValue = _values.FiList(tsIndoorUnit.Room.Floor.Key)
                        Else
                            rpFiValue.Floor = tsIndoorUnit.FloorName
                            rpFiValue.RoomList = New Dictionary(Of Integer, FiRoomListValue)
                            _values.FiList.Add(tsIndoorUnit.Room.Floor.Key, rpFiValue)
                        End If
                        Dim rpRdValue As New FiRoomListValue
                        If rpFiValue.RoomList.ContainsKey(tsIndoorUnit.Room.Key) Then
                            rpRdValue = rpFiValue.RoomList(tsIndoorUnit.Room.Key)
                        Else
                            rpRdValue.RoomName = tsIndoorUnit.RoomName
                            rpRdValue.CoolingDB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsIndoorUnit.Room.CoolDB, False, False)
                            rpRdValue.CoolingWB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsIndoorUnit.Room.CoolWB, False, False)
                            rpRdValue.CoolingRH = ConvertValue.Round(tsIndoorUnit.Room.CoolRH, 2).ToString("0.00")
                            rpRdValue.HeatingDB = _document.UnitSetting.BaseUnitToUnitText(
                                                    [GlobalModule].PhysicalUnitType.Temperature, tsIndoorUnit.Room.HeatDB, False, False)
                            rpRdValue.IuList = New Dictionary(Of Integer, FiIuListValue)
                            rpFiValue.RoomList.Add(tsIndoorUnit.Room.Key, rpRdValue)
                        End If
                        Dim rpFiIuValue As New FiIuListValue
                        rpFiIuValue.IndoorUnitsName = tsIndoorUnit.UnitName
                        rpFiIuValue.IndoorUnitsModel = tsIndoorUnit.Master(False).ModelName
                        ' Each unit gets one row in its room's floor block, keyed by the running
                        ' count within the room.
                        rpRdValue.IuList.Add(rpRdValue.IuList.Count, rpFiIuValue)
                    End If
                End If

                If tsIndoorUnit.Room IsNot Nothing Then
                    If _values.RiList.ContainsKey(tsIndoorUnit.Room.Key) Then
                        Dim rpRiValue As RiListValue = _values.RiList.Item(tsIndoorUnit.Room.Key)

                        ' While setOnce is True, each unit's corrected values add to its room's
                        ' totals. In LC and RAC systems it becomes False after the first unit, so
                        ' with two units of 5.0 each only 5.0 is counted.
                        If setOnce Then
                            rpRiValue.CorrectedCooling += tsIndoorUnit.CorrectedCooling
                            rpRiValue.CorrectedSensible += tsIndoorUnit.CorrectedSensible
                            rpRiValue.CorrectedHeating += tsIndoorUnit.CorrectedHeating
                        End If

                        ' Units in floorless rooms are also listed under the room for the Room
                        ' Details table.
                        If tsIndoorUnit.Room.Floor Is Nothing Then
                            Dim rpRdValue As FiIuListValue = New FiIuListValue
                            rpRdValue.IndoorUnitsName = tsIndoorUnit.UnitName
                            rpRdValue.IndoorUnitsModel = tsIndoorUnit.Master(False).ModelName
                            rpRiValue.IuList.Add(rpRiValue.IuList.Count, rpRdValue)
                        End If

                        ' Only Output passes build safety groups, but both passes count rows, so
                        ' the SE-3 layout matches in page count and output.
                        If outputSe_ES Then
                            If Mode = Modes.Output Then
                                getSafetyInfo(rpRiValue, tsIndoorUnit)
                            End If
                            If Not setRoom.Contains(tsIndoorUnit.Room.Key) Then
                                setRoom.Add(tsIndoorUnit.Room.Key)
                            End If
                            _values.SeIduCount += 1
                        End If
                        ' rpRiValue is a copy of a structure, so the changed totals are written
                        ' back. Without this, the added sums would be lost.
                        _values.RiList.Item(tsIndoorUnit.Room.Key) = rpRiValue
                    End If
                End If

                If TubingSystem.IsLC OrElse TubingSystem.IsRAC Then
                    setOnce = False
                End If
            Next
        End If

        ' Each room that received no unit adds one row. For example, room A with 2 units and room
        ' B with none give SeIduCount 3.
        If outputSe_ES Then
            For Each c_room As Integer In _values.RiList.Keys
                If Not setRoom.Contains(c_room) Then
                    _values.SeIduCount += 1
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns "" for 0 or negative values, so missing airflow data shows as an empty cell instead
    ''' of 0.
    ''' </summary>
    Private Function getNumericValueText(value As Decimal) As String
        Dim retVal As String = String.Empty
        If value > 0 Then retVal = value.ToString
        Return retVal
    End Function

    ''' <summary>
    ''' Fills density and check through ByRef. Excluded rooms get a resource text and "-". Otherwise
    ''' density is the system's additional charge amount divided by the room volume.
    ''' </summary>
    Private Sub checkLimitDensity(room As Room,
                                  limitDencity As [SystemCheckList].CheckItem,
                                  ByRef density As String, ByRef check As String)

        If room.ExcludeLimitDencity Then
            density = GetString("D0059F0016")
            check = "-"
        Else
            Dim chargeAmount As Double = TubingSystem.AdditionalChargeAmount(True)
            Dim volume As Decimal = room.Volume
            Dim value As Decimal = 0
            Dim unitText As String = " " + _document.UnitSetting.LimitDensityUnit
            Dim calculationError As Boolean = room.Volume = 0

            If volume <> 0 Then
                ' Rounded to 3 decimals away from zero. For example, a charge of 12.5 in a volume
                ' of 50 gives 0.250.
                value = Math.Round(CDec(chargeAmount / Convert.ToDouble(volume)), 3, MidpointRounding.AwayFromZero)
            End If

            ' Metric projects print the value with three decimals. Others convert it with
            ' ConvertValue.DensityKgmeter_to_LbFeet and print four.
            If _document.UnitSetting.IsDensityMetric Then
                density = String.Concat(value.ToString("0.000"), unitText)
            Else
                density = String.Concat(
                ConvertValue.DensityKgmeter_to_LbFeet(value).ToString("0.0000"), unitText)

            End If

            ' A zero volume gets "-" instead of a check. A density at or below the item's Limit
            ' gets the check mark, and anything above it gets the cross.
            If calculationError Then
                check = "-"
            ElseIf limitDencity.Limit >= value Then
                check = "✔" 'u2714(Heavy check mark)
            Else
                check = "✖" 'u2716
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one indoor unit to its room's safety group. The group id is "FS" plus the flow selector
    ''' key, or "SV" plus the shutoff valve key, or "" when neither applies. roomInfo is ByRef so
    ''' the caller's copy is the one that gets its SeList updated.
    ''' </summary>
    Private Sub getSafetyInfo(ByRef roomInfo As RiListValue,
                              ByVal iu As IndoorUnit)
        Dim id As String = ""
        Dim c_measure As String = _CoolOnlyHeatStr

        Dim seValue As SeListValue
        If iu.Room IsNot Nothing Then
            ' The upstream search runs only for Individual or None rooms. The first flow selector
            ' above the unit's tube wins over any shutoff valve.
            If iu.Room.R32Safety = [GlobalModule].R32SafetyMeasurements.Individual OrElse
                 iu.Room.R32Safety = [GlobalModule].R32SafetyMeasurements.None Then
                Dim tube As Tube = iu.GetConnectTube
                If tube IsNot Nothing Then
                    Dim fs As FlowSelector = iu.TubingSystem.Connection.FindUpperFSUnit(tube, Nothing)
                    If fs IsNot Nothing Then
                        id = "FS" & fs.Key
                        c_measure = GetString("D0005F0210")
                    Else
                        Dim sv As ShutoffValve = iu.TubingSystem.Connection.FindUpperShutoffValve(tube, Nothing)
                        If sv IsNot Nothing Then
                            id = "SV" & sv.Key
                            c_measure = GetString("D0116F0019")
                        End If
                    End If
                End If
            ElseIf iu.Room.R32Safety = [GlobalModule].R32SafetyMeasurements.PumpDown Then
                ' Pump-down rooms get their own measure text, and all their units fall under the
                ' "" group.
                c_measure = GetString("D0005F0209")
            End If
        End If
        ' The first unit of a group creates it with the measure text and the room's limit length
        ' as maximum piping length. Later units only add their type.
        If Not roomInfo.SeList.ContainsKey(id) Then
            seValue = New SeListValue
            seValue.SafetyShutoffValve = c_measure
            seValue.MaxPipingLength = roomInfo.LimitLen
            seValue.IDUTypeList = New Dictionary(Of Integer, String)
            roomInfo.SeList.Add(id, seValue)
        End If

        ' MasterDivision?.Text yields Nothing when the unit has no division, and the cell is then
        ' left empty.
        roomInfo.SeList(id).IDUTypeList.Add(iu.Key, iu.MasterDivision?.Text)

    End Sub

    Private Function checkIeerTarget() As Boolean

        Return False

    End Function


#End Region

End Class
