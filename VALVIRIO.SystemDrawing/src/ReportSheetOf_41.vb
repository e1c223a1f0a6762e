' Fills a spreadsheet report sheet with one block of rows per tubing system: an outdoor-unit entry
' whose cells are later merged down across one row per listed indoor unit. UpdateSheet sets the
' order: header captions and footer, then SetSheetDetail, which calls SetSheetOutdoorUnitList and
' then SetSheetIndoorUnitList for each accepted system, and finally DeleteNotOutputColumns. The
' two list methods share the template row (_dtlRow), the running row offset (_offsetRow) and a
' running counter (_no) through fields. Each reads them on entry and stores them back on exit. The
' Show flags are read only in the final column pass, so they must be set before UpdateSheet.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Public Class ReportSheetOf_41
    Inherits ReportSheet

    ''' <summary>
    ''' Text written into the required heating cell when the system type is cooling or fresh air, or
    ''' when the unit itself is cooling only.
    ''' </summary>
    Private Const _CoolOnlyHeatStr As String = "n/a"

    ''' <summary>
    ''' Text written into the three sensible-capacity cells (required, rated and corrected) for IMS
    ''' systems and fresh-air divisions.
    ''' </summary>
    Private Const _FreshAirSensibleStr As String = "n/a"

    ''' <summary>
    ''' Number of rows removed at the end of SetSheetDetail. The listing methods always keep one
    ''' clean copy of the template row below the last written row, and this count removes that
    ''' spare.
    ''' </summary>
    Private Const _dtlRowCnt As Integer = 1

    ''' <summary>
    ''' Highest column index that gets a border in SetSheetDetail and SetSheetOutdoorUnitList. Loops
    ''' run 0 to 53 inclusive, so 54 columns are styled, all before any column is deleted.
    ''' </summary>
    Private Const _dtlColCnt As Integer = 53

    ''' <summary>
    ''' Sheet row of the template detail row, found from the FloorName key. Every data row is
    ''' addressed as this row plus an offset.
    ''' </summary>
    Private _dtlRow As Integer = 0

    ''' <summary>
    ''' Number of data rows written so far across all blocks. Each listing method reads it as the
    ''' start of its block, and the indoor pass stores the advanced value back.
    ''' </summary>
    Private _offsetRow As Integer = 0

    ''' <summary>
    ''' Counter starting at 1 and advanced once per listed indoor unit, so after SetSheetDetail it
    ''' equals the listed-row count plus one. SetSheetPartitionLine derives its border height from
    ''' it.
    ''' </summary>
    Private _no As Integer = 0

    Private Const _HeaderCount As Integer = 6

    ''' <summary>
    ''' Column span of the whole input group: 16, one per CkeyInput member. It is removed from the
    ''' FloorName column when input is hidden, which requires the template to place these columns
    ''' side by side.
    ''' </summary>
    Private ReadOnly _InputCount As Integer = [Enum].GetValues(GetType(CkeyInput)).Length

    ''' <summary>
    ''' Span from DBC to IndoorUnitQty: the 16 input members minus the five that precede DBC, giving
    ''' 11 columns.
    ''' </summary>
    Private ReadOnly _InputAcloadCount As Integer = ([Enum].GetValues(GetType(CkeyInput)).Length - 5)

    ''' <summary>
    ''' Span of the offered indoor-unit output columns (19). It is removed from the IndoorType
    ''' output column when that group is hidden.
    ''' </summary>
    Private ReadOnly _OutputIndoorUnitCount As Integer = [Enum].GetValues(GetType(CkeyOutputIndoorUnit)).Length

    ''' <summary>
    ''' Span of the outdoor-unit output columns (19). It is also added to the indoor span when all
    ''' output is hidden.
    ''' </summary>
    Private ReadOnly _OutputOutdoorUnitCount As Integer = [Enum].GetValues(GetType(CkeyOutputOutdoorUnit)).Length

    ''' <summary>
    ''' VB runs these initializers just after MyBase.New returns, so they read _document as the base
    ''' constructor left it. The unit captions are fixed for the life of the object and feed the
    ''' header labels written in SetSheetTitle.
    ''' </summary>
    Private _temperatureUnit As String = _document.UnitSetting.GetUnitText(VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType.Temp, False)

    Private _capacityUnit As String = _document.UnitSetting.GetUnitText(VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType.Capacity, False)

    Private _airflowUnit As String = _document.UnitSetting.GetUnitText(VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType.AirFlow, False)

    ''' <summary>
    ''' Compared in SetSheetTitle with one resource string; on a match the pressure headers show a
    ''' different resource caption instead of this text.
    ''' </summary>
    Private _pressureUnit As String = _document.UnitSetting.GetUnitText(VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType.Pressure, False)

    ''' <summary>
    ''' The Show flags below default to False and are read only by DeleteNotOutputColumns, after all
    ''' data has been written. If a caller sets none of them, IsShowInput and IsShowOutput are both
    ''' False and every input and output column is deleted.
    ''' </summary>
    Private _isShowInputValue As Boolean

    ''' <summary>
    ''' Master switch for the input columns. When False, the whole 16-column input span from the
    ''' FloorName column is removed, whatever the finer input flags say.
    ''' </summary>
    Public Property IsShowInput() As Boolean
        Get
            Return Me._isShowInputValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowInputValue = value
        End Set
    End Property

    Private _isShowSpecifiedValue As Boolean

    ''' <summary>
    ''' Second gate for the input columns: the per-column input flags are consulted only when this
    ''' and IsShowInput are both True. Otherwise the whole input span is removed.
    ''' </summary>
    Public Property IsShowSpecified() As Boolean
        Get
            Return Me._isShowSpecifiedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowSpecifiedValue = value
        End Set
    End Property

    Private _isShowFloorValue As Boolean

    Public Property IsShowFloor() As Boolean
        Get
            Return Me._isShowFloorValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowFloorValue = value
        End Set
    End Property

    Private _isShowIndoorTagNameValue As Boolean

    Public Property IsShowIndoorTagName() As Boolean
        Get
            Return Me._isShowIndoorTagNameValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowIndoorTagNameValue = value
        End Set
    End Property

    Private _isShowOutdoorTagNameValue As Boolean

    Public Property IsShowOutdoorTagName() As Boolean
        Get
            Return Me._isShowOutdoorTagNameValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorTagNameValue = value
        End Set
    End Property

    Private _isShowRoomNameValue As Boolean

    Public Property IsShowRoomName() As Boolean
        Get
            Return Me._isShowRoomNameValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowRoomNameValue = value
        End Set
    End Property

    Private _isShowIndoorTypeValue As Boolean

    Public Property IsShowIndoorType() As Boolean
        Get
            Return Me._isShowIndoorTypeValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowIndoorTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' When False, all 11 columns from DBC onward are removed in one call. When True, the sub-flags
    ''' below decide column by column, provided at least one of them is set.
    ''' </summary>
    Private _isShowACLoadValue As Boolean

    Public Property IsShowACLoad() As Boolean
        Get
            Return Me._isShowACLoadValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowACLoadValue = value
        End Set
    End Property

    ''' <summary>
    ''' Gates the four on-coil temperature columns (indoor DB/WB, outdoor DB/WB). When False, or
    ''' when neither the indoor nor the outdoor sub-flag is set, all four are removed together.
    ''' </summary>
    Private _isShowOnCoilTempValue As Boolean

    Public Property IsShowOnCoilTemp() As Boolean
        Get
            Return Me._isShowOnCoilTempValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempValue = value
        End Set
    End Property

    Private _isShowOnCoilTempDCBValue As Boolean

    Public Property IsShowOnCoilTempDCB() As Boolean
        Get
            Return Me._isShowOnCoilTempDCBValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempDCBValue = value
        End Set
    End Property

    Private _isShowOnCoilTempWBCValue As Boolean

    Public Property IsShowOnCoilTempWBC() As Boolean
        Get
            Return Me._isShowOnCoilTempWBCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempWBCValue = value
        End Set
    End Property

    ''' <summary>
    ''' With IsShowOnCoilTemp True, False here removes the indoor DB and WB pair and rewrites the
    ''' group captions into the column that moves into their place.
    ''' </summary>
    Private _isShowOnCoilTempIndoorValue As Boolean

    Public Property IsShowOnCoilTempIndoor() As Boolean
        Get
            Return Me._isShowOnCoilTempIndoorValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempIndoorValue = value
        End Set
    End Property


    ''' <summary>
    ''' With IsShowOnCoilTemp True, False here removes the outdoor DB and WB columns as a pair.
    ''' </summary>
    Private _isShowOnCoilTempOutdoorValue As Boolean

    Public Property IsShowOnCoilTempOutdoor() As Boolean
        Get
            Return Me._isShowOnCoilTempOutdoorValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempOutdoorValue = value
        End Set
    End Property

    Private _isShowOnCoilTempOutdoorDBCValue As Boolean

    Public Property IsShowOnCoilTempOutdoorDBC() As Boolean
        Get
            Return Me._isShowOnCoilTempOutdoorDBCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempOutdoorDBCValue = value
        End Set
    End Property

    Private _isShowOnCoilTempOutdoorWBCValue As Boolean

    Public Property IsShowOnCoilTempOutdoorWBC() As Boolean
        Get
            Return Me._isShowOnCoilTempOutdoorWBCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOnCoilTempOutdoorWBCValue = value
        End Set
    End Property


    ''' <summary>
    ''' Governs the required cooling total and sensible columns together; DeleteNotOutputColumns
    ''' removes both as one two-column span.
    ''' </summary>
    Private _isShowCoolingValue As Boolean

    Public Property IsShowCooling() As Boolean
        Get
            Return Me._isShowCoolingValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowCoolingValue = value
        End Set
    End Property

    Private _isShowCoolingTCValue As Boolean

    Public Property IsShowCoolingTC() As Boolean
        Get
            Return Me._isShowCoolingTCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowCoolingTCValue = value
        End Set
    End Property

    Private _isShowCoolingSCValue As Boolean

    Public Property IsShowCoolingSC() As Boolean
        Get
            Return Me._isShowCoolingSCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowCoolingSCValue = value
        End Set
    End Property

    Private _isShowHeatingTCValue As Boolean

    Public Property IsShowHeatingTC() As Boolean
        Get
            Return Me._isShowHeatingTCValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowHeatingTCValue = value
        End Set
    End Property

    Private _isShowInputFanSpeedValue As Boolean

    Public Property IsShowInputFanSpeed() As Boolean
        Get
            Return Me._isShowInputFanSpeedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowInputFanSpeedValue = value
        End Set
    End Property

    Private _isShowAirValue As Boolean

    Public Property IsShowAirFlowRate() As Boolean
        Get
            Return Me._isShowAirValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowAirValue = value
        End Set
    End Property

    Private _isShowESPValue As Boolean

    Public Property IsShowESP() As Boolean
        Get
            Return Me._isShowESPValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowESPValue = value
        End Set
    End Property

    Private _isShowIndoorUnitQtyValue As Boolean

    Public Property IsShowIndoorUnitQty() As Boolean
        Get
            Return Me._isShowIndoorUnitQtyValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowIndoorUnitQtyValue = value
        End Set
    End Property


    ''' <summary>
    ''' Master switch for all output columns. When False, the indoor and outdoor output spans (38
    ''' columns) are removed in one call starting at the indoor IndoorType output column.
    ''' </summary>
    Private _isShowOutputValue As Boolean

    Public Property IsShowOutput() As Boolean
        Get
            Return Me._isShowOutputValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutputValue = value
        End Set
    End Property


    ''' <summary>
    ''' When False, the 19 offered indoor-unit columns are removed as one span and the row-0 caption
    ''' is rewritten into the column that slides into place.
    ''' </summary>
    Private _isShowOfferedIndoorUnitValue As Boolean

    Public Property IsShowOfferedIndoorUnit() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitIndoorTypeValue As Boolean

    Public Property IsShowOfferedIndoorUnitIndoorType() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitIndoorTypeValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitIndoorTypeValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitModelNameValue As Boolean

    Public Property IsShowOfferedIndoorUnitModelName() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitModelNameValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitModelNameValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitCapacityCodeValue As Boolean

    Public Property IsShowOfferedIndoorUnitCapacityCode() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitCapacityCodeValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitCapacityCodeValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitCoolingCapacityRatedValue As Boolean

    Public Property IsShowOfferedIndoorUnitCoolingCapacityRated() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitCoolingCapacityRatedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitCoolingCapacityRatedValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitSensibleCapacityRatedValue As Boolean

    Public Property IsShowOfferedIndoorUnitSensibleCapacityRated() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitSensibleCapacityRatedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitSensibleCapacityRatedValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitCoolingCapacityCorrectedValue As Boolean

    Public Property IsShowOfferedIndoorUnitCoolingCapacityCorrected() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitCoolingCapacityCorrectedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitCoolingCapacityCorrectedValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitSensibleCapacityCorrectedValue As Boolean

    Public Property IsShowOfferedIndoorUnitSensibleCapacityCorrected() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitSensibleCapacityCorrectedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitSensibleCapacityCorrectedValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitFanSpeedValue As Boolean

    Public Property IsShowOfferedIndoorUnitFanSpeed() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitFanSpeedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitFanSpeedValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitAirVolumeValue As Boolean

    Public Property IsShowOfferedIndoorUnitAirVolume() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitAirVolumeValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitAirVolumeValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitESPValue As Boolean

    Public Property IsShowOfferedIndoorUnitESP() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitESPValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitESPValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitDN5dSettingValue As Boolean

    Public Property IsShowOfferedIndoorUnitDN5dSetting() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitDN5dSettingValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitDN5dSettingValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitJumperSettingValue As Boolean

    Public Property IsShowOfferedIndoorUnitJumperSetting() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitJumperSettingValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitJumperSettingValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitAdditionalStaticPressureValue As Boolean

    Public Property IsShowOfferedIndoorUnitAdditionalStaticPressure() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitAdditionalStaticPressureValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitAdditionalStaticPressureValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitAirVolumeWithNoAddtionalValue As Boolean

    Public Property IsShowOfferedIndoorUnitAirVolumeWithNoAddtional() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitAirVolumeWithNoAddtionalValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitAirVolumeWithNoAddtionalValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitSoundLavelValue As Boolean

    Public Property IsShowOfferedIndoorUnitSoundLavel() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitSoundLavelValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitSoundLavelValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitPowerSupplyValue As Boolean

    Public Property IsShowOfferedIndoorUnitPowerSupply() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitPowerSupplyValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitPowerSupplyValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitPowerInputValue As Boolean

    Public Property IsShowOfferedIndoorUnitPowerInput() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitPowerInputValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitPowerInputValue = value
        End Set
    End Property


    Private _isShowOfferedIndoorUnitDemensionValue As Boolean

    Public Property IsShowOfferedIndoorUnitDemension() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitDemensionValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitDemensionValue = value
        End Set
    End Property

    Private _isShowOfferedIndoorUnitWeightValue As Boolean

    Public Property IsShowOfferedIndoorUnitWeight() As Boolean
        Get
            Return Me._isShowOfferedIndoorUnitWeightValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOfferedIndoorUnitWeightValue = value
        End Set
    End Property


    ''' <summary>
    ''' When False, the 19 outdoor output columns are removed as one span. When True, each column or
    ''' column group is kept or removed by its own flag.
    ''' </summary>
    Private _isShowOutdoorUnitValue As Boolean

    Public Property IsShowOutdoorUnit() As Boolean
        Get
            Return Me._isShowOutdoorUnitValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitModelNameValue As Boolean

    Public Property IsShowOutdoorUnitModelName() As Boolean
        Get
            Return Me._isShowOutdoorUnitModelNameValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitModelNameValue = value
        End Set
    End Property

    Private _isShowOutdoorUnitCapacityCodeValue As Boolean

    Public Property IsShowOutdoorUnitCapacityCode() As Boolean
        Get
            Return Me._isShowOutdoorUnitCapacityCodeValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitCapacityCodeValue = value
        End Set
    End Property


    ''' <summary>
    ''' When False, removes the module header and follower columns together as a two-column span.
    ''' </summary>
    Private _isShowOutdoorUnitModulesCombinationValue As Boolean

    Public Property IsShowOutdoorUnitModulesCombination() As Boolean
        Get
            Return Me._isShowOutdoorUnitModulesCombinationValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitModulesCombinationValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitModulesCombinationHeaderValue As Boolean

    Public Property IsShowOutdoorUnitModulesCombinationHeader() As Boolean
        Get
            Return Me._isShowOutdoorUnitModulesCombinationHeaderValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitModulesCombinationHeaderValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitModulesCombinationFollowerValue As Boolean

    Public Property IsShowOutdoorUnitModulesCombinationFollower() As Boolean
        Get
            Return Me._isShowOutdoorUnitModulesCombinationFollowerValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitModulesCombinationFollowerValue = value
        End Set
    End Property


    ''' <summary>
    ''' When False, removes the corrected, rated-T3 and rated-T1 cooling capacity columns together
    ''' as a three-column span.
    ''' </summary>
    Private _isShowOutdoorUnitCoolingCapacityValue As Boolean

    Public Property IsShowOutdoorUnitCoolingCapacity() As Boolean
        Get
            Return Me._isShowOutdoorUnitCoolingCapacityValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitCoolingCapacityValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitCoolingCapacityCorrectedValue As Boolean

    Public Property IsShowOutdoorUnitCoolingCapacityCorrected() As Boolean
        Get
            Return Me._isShowOutdoorUnitCoolingCapacityCorrectedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitCoolingCapacityCorrectedValue = value
        End Set
    End Property

    Private _isShowOutdoorUnitCoolingCapacityRatedT3Value As Boolean

    Public Property IsShowOutdoorUnitCoolingCapacityRatedT3() As Boolean
        Get
            Return Me._isShowOutdoorUnitCoolingCapacityRatedT3Value
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitCoolingCapacityRatedT3Value = value
        End Set
    End Property


    Private _isShowOutdoorUnitCoolingCapacityRatedT1Value As Boolean

    Public Property IsShowOutdoorUnitCoolingCapacityRatedT1() As Boolean
        Get
            Return Me._isShowOutdoorUnitCoolingCapacityRatedT1Value
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitCoolingCapacityRatedT1Value = value
        End Set
    End Property


    ''' <summary>
    ''' When False, removes the corrected, rated-T3 and rated-T1 outdoor power input columns
    ''' together as a three-column span.
    ''' </summary>
    Private _isShowOutdoorUnitPowerInputValue As Boolean

    Public Property IsShowOutdoorUnitPowerInput() As Boolean
        Get
            Return Me._isShowOutdoorUnitPowerInputValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPowerInputValue = value
        End Set
    End Property

    Private _isShowOutdoorUnitPowerInputCorrectedValue As Boolean

    Public Property IsShowOutdoorUnitPowerInputCorrected() As Boolean
        Get
            Return Me._isShowOutdoorUnitPowerInputCorrectedValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPowerInputCorrectedValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitPowerInputRatedT3Value As Boolean

    Public Property IsShowOutdoorUnitPowerInputRatedT3() As Boolean
        Get
            Return Me._isShowOutdoorUnitPowerInputRatedT3Value
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPowerInputRatedT3Value = value
        End Set
    End Property


    Private _isShowOutdoorUnitPowerInputRatedT1Value As Boolean

    Public Property IsShowOutdoorUnitPowerInputRatedT1() As Boolean
        Get
            Return Me._isShowOutdoorUnitPowerInputRatedT1Value
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPowerInputRatedT1Value = value
        End Set
    End Property


    Private _isShowOutdoorUnitPowerSupplyValue As Boolean

    Public Property IsShowOutdoorUnitPowerSupply() As Boolean
        Get
            Return Me._isShowOutdoorUnitPowerSupplyValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPowerSupplyValue = value
        End Set
    End Property


    ''' <summary>
    ''' When False, removes the liquid, gas and balance pipe columns together as a three-column
    ''' span.
    ''' </summary>
    Private _isShowOutdoorUnitPipingConnectionValue As Boolean

    Public Property IsShowOutdoorUnitPipingConnection() As Boolean
        Get
            Return Me._isShowOutdoorUnitPipingConnectionValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPipingConnectionValue = value
        End Set
    End Property

    Private _isShowOutdoorUnitPipingConnectionLiquidValue As Boolean

    Public Property IsShowOutdoorUnitPipingConnectionLiquid() As Boolean
        Get
            Return Me._isShowOutdoorUnitPipingConnectionLiquidValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPipingConnectionLiquidValue = value
        End Set
    End Property

    Private _isShowOutdoorUnitPipingConnectionGasValue As Boolean

    Public Property IsShowOutdoorUnitPipingConnectionGas() As Boolean
        Get
            Return Me._isShowOutdoorUnitPipingConnectionGasValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPipingConnectionGasValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitPipingConnectionBalanceValue As Boolean

    Public Property IsShowOutdoorUnitPipingConnectionBalance() As Boolean
        Get
            Return Me._isShowOutdoorUnitPipingConnectionBalanceValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitPipingConnectionBalanceValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitDimensionValue As Boolean

    Public Property IsShowOutdoorUnitDimension() As Boolean
        Get
            Return Me._isShowOutdoorUnitDimensionValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitDimensionValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitWeightValue As Boolean

    Public Property IsShowOutdoorUnitWeight() As Boolean
        Get
            Return Me._isShowOutdoorUnitWeightValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitWeightValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitSystemCombinationRatioValue As Boolean

    Public Property IsShowOutdoorUnitSystemCombinationRatio() As Boolean
        Get
            Return Me._isShowOutdoorUnitSystemCombinationRatioValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitSystemCombinationRatioValue = value
        End Set
    End Property


    Private _isShowOutdoorUnitVrfSystemQtyValue As Boolean

    Public Property IsShowOutdoorUnitVrfSystemQty() As Boolean
        Get
            Return Me._isShowOutdoorUnitVrfSystemQtyValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowOutdoorUnitVrfSystemQtyValue = value
        End Set
    End Property

    Private _isShowNumberOfIndoorUnitsValue As Boolean

    Public Property IsShowNumberOfIndoorUnits() As Boolean
        Get
            Return Me._isShowNumberOfIndoorUnitsValue
        End Get
        Set(ByVal value As Boolean)
            Me._isShowNumberOfIndoorUnitsValue = value
        End Set
    End Property


    ''' <summary>
    ''' Takes the index name from a trimmed resource string and reuses it as _sheetName. The base
    ''' sheet name comes from GetSheetName(50), and that same name is also set as
    ''' InsertAfterSheetName.
    ''' </summary>
    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        Me.IndexName = Me.GetString("D0104F0080").Trim()
        Me.BaseSheetName = Me.GetSheetName(50)
        Me.InsertAfterSheetName = Me.BaseSheetName
        Me._sheetName = Me.IndexName
    End Sub

    ''' <summary>
    ''' Writes the sheet in a fixed order: output mode, header captions, footer, then data rows and
    ''' column removal. SetSheetTitle must run first, because the column pass deletes some
    ''' caption-bearing columns and rewrites their captions afterwards. The column pass also needs
    ''' _no, which only the data rows set. Always returns True; failures in the called steps are not
    ''' reported through the result.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Me.Mode = ReportSheet.Modes.Output
        Me.SetSheetTitle(exSheet)
        Me.SetFooter(exSheet)

        Me.SetSheetDetail(exSheet)

        Return True
    End Function

    Private Sub SetSheetDetail(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        With exSheet
            ' Data rows are located relative to this template row. _offsetRow and _no restart
            ' here, so a repeated call counts afresh on the sheet as it then stands.
            Me._dtlRow = .GetRow(CkeyInput.FloorName)
            Me._offsetRow = 0
            Me._no = 1

            ' Only systems accepted by checkTS are listed, each as an outdoor pass followed by an
            ' indoor pass. The outdoor pass must come first: it copies the spare row and writes on
            ' the block's first row, which the indoor pass then reuses for its first unit.
            For Each ts As TubingSystem In Me._document.TubingSystems
                If Me.checkTS(ts, False) Then
                    Call Me.SetSheetOutdoorUnitList(exSheet, ts)
                    Call Me.SetSheetIndoorUnitList(exSheet, ts)
                End If
            Next

            ' After the last block, the row at _dtlRow + _offsetRow is the untouched spare
            ' template copy, and removing it leaves only written rows. With no accepted systems,
            ' _offsetRow is 0 and the template row itself is removed.
            exSheet.DeleteRow(Me._dtlRow + Me._offsetRow, Me._dtlRowCnt)

            ' Draws a bottom border under the last written row, which sits one above the spare
            ' just deleted. Example: 7 listed rows leave _offsetRow at 7, so the border goes on
            ' row _dtlRow + 6.
            For ic As Integer = 0 To Me._dtlColCnt
                .SetLineStyle(Me._dtlRow + Me._offsetRow - 1, ic, Belnedex.ExBook.EC.ExSheet.Borders.Bottom,
                            Belnedex.ExBook.EC.ExSheet.BorderStyles.Thin, System.Drawing.Color.Black)
            Next
            ' Column removal comes last so that every value, merge and border is placed while all
            ' keyed columns still exist.
            Me.DeleteNotOutputColumns(exSheet)
        End With
    End Sub

    ''' <summary>
    ''' Writes the outdoor-unit cells for one system on the block's first row. It does not advance
    ''' _offsetRow. SetSheetIndoorUnitList writes its first unit on this same row and then merges
    ''' these outdoor columns down over the rows it adds.
    ''' </summary>
    Private Sub SetSheetOutdoorUnitList(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal ts As TubingSystem)
        ' Working copies of the shared fields. Neither offsetRow nor no is changed in this method,
        ' so the write-back at the end leaves the fields as they were.
        Dim offsetRow As Integer = Me._offsetRow
        Dim no As Integer = Me._no
        Dim dtlRow As Integer = Me._dtlRow
        Dim firstLoop As Boolean = True

        With exSheet


            Dim outdoorUnits As OutdoorUnits = ts.OutdoorUnits
            ' Outdoor master record for the system; its model, capacity, flags and key drive most
            ' of the cells written below.
            Dim antMaster = ts.GetSystemOuMaster()

            ' With no outdoor units or no system master, the outdoor cells of this block are
            ' not written, but the row copy the indoor list relies on is still made.
            If (outdoorUnits Is Nothing) OrElse (antMaster Is Nothing) Then
                .CopyRow(Me._dtlRow + offsetRow, 1, (Me._dtlRow + offsetRow) + 1, True)
                Exit Sub
            End If

            ' The block's first row is still a clean template copy here. Copying it to the row
            ' below keeps a clean spare beneath the row about to be filled.
            .CopyRow(Me._dtlRow + offsetRow, 1, (Me._dtlRow + offsetRow) + 1, True)

            ' firstLoop is set True a few lines above, so a top border is drawn across columns 0
            ' to 53 of every block's first row.
            If firstLoop Then
                For idx As Integer = 0 To Me._dtlColCnt
                    .SetLineStyle(Me._dtlRow + offsetRow, idx, Belnedex.ExBook.EC.ExSheet.Borders.Top,
                                      Belnedex.ExBook.EC.ExSheet.BorderStyles.Thin, System.Drawing.Color.Black)
                Next
                firstLoop = False
            End If

            '◆inputの処理
            If (outdoorUnits.Typical.DrawingNumber IsNot Nothing) Then
                .SetValue(CkeyInput.OutdoorTagName, offsetRow, 0, outdoorUnits.Typical.DrawingNumber)
            End If
            ' Outdoor design temperatures go through the document's unit setting, which converts
            ' from base units to display text before the value is written.
            .SetValue(CkeyInput.OutdoorDBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, ts.OuterDesignCondition.DB.Cooling, False, False))
            .SetValue(CkeyInput.OutdoorWBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, ts.OuterDesignCondition.WB.Heating, False, False))

            '◆outputの処理
            If (antMaster.ModelName(ts.AntiCorrosion) IsNot Nothing) Then
                .SetValue(CkeyOutputOutdoorUnit.ModelName, offsetRow, 0, antMaster.ModelName(ts.AntiCorrosion))
            End If

            ' RAC and IMS systems get no capacity code. LC systems show CapacityinHP parsed as a
            ' decimal (current culture), written only if the parse succeeds: text "10" becomes 10,
            ' and non-numeric text leaves the cell untouched. All other systems show CapacityCode
            ' as given.
            If antMaster.IsRAC OrElse antMaster.IsIMS Then
                'nop
            Else
                If antMaster.IsLC Then
                    Dim capacityHP As Decimal = 0
                    If Decimal.TryParse(antMaster.CapacityinHP, capacityHP) Then
                        .SetValue(CkeyOutputOutdoorUnit.CapacityCode, offsetRow, 0, capacityHP)
                    End If
                Else
                    .SetValue(CkeyOutputOutdoorUnit.CapacityCode, offsetRow, 0, antMaster.CapacityCode)
                End If
            End If

            ' Without SetFlag, both module cells are cleared to empty strings. With it, the header
            ' cell shows the typical unit's master model and the followers cell lists the other
            ' units.
            If Not antMaster.SetFlag Then
                .SetValue(CkeyOutputOutdoorUnit.ModulesCombinationHeader, offsetRow, 0, "")
                .SetValue(CkeyOutputOutdoorUnit.ModulesCombinationFollowers, offsetRow, 0, "")
            Else
                Dim ou1AntiCorrosion As Boolean = ts.AntiCorrosion
                If outdoorUnits.Typical.Master.ModelName(ou1AntiCorrosion) IsNot Nothing Then
                    .SetValue(CkeyOutputOutdoorUnit.ModulesCombinationHeader, offsetRow, 0, outdoorUnits.Typical.Master.ModelName(ou1AntiCorrosion))
                End If

                Dim modelstr As String = ""
                ' Position 0 is skipped. Model names from position 1 onward are joined with
                ' commas, and Nothing or empty names are dropped. Example: names "A", "B", "", "C"
                ' at positions 0 to 3 give "B,C"; a single unit gives an empty string.
                For i As Integer = 0 To outdoorUnits.Count - 1
                    If (i = 0) Then
                        Continue For
                    End If

                    Dim modelName As String = outdoorUnits.ItemAt(i).Master.ModelName(ou1AntiCorrosion)
                    If (modelName IsNot Nothing) AndAlso Not String.IsNullOrEmpty(modelName) Then
                        If (modelstr <> "") Then
                            modelstr = modelstr & ","
                        End If
                        modelstr = modelstr & modelName
                    End If
                Next
                .SetValue(CkeyOutputOutdoorUnit.ModulesCombinationFollowers, offsetRow, 0, modelstr)
            End If

            ' The corrected capacity comes from the system, and the rated T3 capacity from the
            ' outdoor master.
            .SetValue(CkeyOutputOutdoorUnit.CoolingCapacityCorrected, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, ts.CorrectedOUCapacityCool, False, False))
            .SetValue(CkeyOutputOutdoorUnit.CoolingCapacityRatedT3, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, antMaster.CoolCapacityT3, False, False))
            Dim lcDetailData As FixedDatas.LCDetailData = Nothing
            ' When LC detail data is available, rated T1 uses its CoolRated value; otherwise it
            ' uses the outdoor master's CoolCapacity.
            If ts.GetLCDetailData(lcDetailData, -1, -1) Then
                .SetValue(CkeyOutputOutdoorUnit.CoolingCapacityRatedT1, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, lcDetailData.CoolRated, False, False))
            Else
                .SetValue(CkeyOutputOutdoorUnit.CoolingCapacityRatedT1, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, antMaster.CoolCapacity, False, False))
            End If
            Dim PI As Decimal = 0
            ' The system computes the corrected power input from the corrected cooling capacity.
            ' It is rounded to two places with midpoints away from zero, so a Decimal 2.345 is
            ' written as 2.35.
            Dim powerconsumption As Decimal = ts.GetOutdoorUnitPI(ts.CorrectedOUCapacityCool, False, PI)
            powerconsumption = Math.Round(powerconsumption, 2, MidpointRounding.AwayFromZero)
            .SetValue(CkeyOutputOutdoorUnit.PowerInputCorrected, offsetRow, 0, powerconsumption)
            .SetValue(CkeyOutputOutdoorUnit.PowerSupply, offsetRow, 0, antMaster.ErectricalCaptionOU2)
            ' Liquid and gas sizes are written only when the system has a main tube; the balance
            ' size is written either way.
            If ts.MainTube IsNot Nothing Then
                .SetValue(CkeyOutputOutdoorUnit.PipingConnectionLiquid, offsetRow, 0, ts.MainTube.GetPipeSize().Liquid)
                .SetValue(CkeyOutputOutdoorUnit.PipingConnectionGas, offsetRow, 0, ts.MainTube.GetPipeSize().Gaz)
            End If
            .SetValue(CkeyOutputOutdoorUnit.PipingConnectionBalance, offsetRow, 0, ts.BalancePipeSize)
            ' Uses the first FixedDatas.OutdoorUnitProperties2 entry whose key matches the
            ' master's. With no match, the rated power, dimension and weight cells stay as in the
            ' template.
            Dim results = From p In FixedDatas.OutdoorUnitProperties2 Where p.OutdoorUnitKey = antMaster.Key
            If results.Any Then
                Dim fixedOutdoorUnitProperty As FixedOutdoorUnitProperty2 = results.First
                .SetValue(CkeyOutputOutdoorUnit.PowerInputRatedT1, offsetRow, 0, fixedOutdoorUnitProperty.PowerConsumptionCoolingDecimal)
                .SetValue(CkeyOutputOutdoorUnit.PowerInputRatedT3, offsetRow, 0, fixedOutdoorUnitProperty.PI_RatedT3)
                Dim UnitH As String = fixedOutdoorUnitProperty.UnitHeight.ToString()
                Dim UnitW As String = fixedOutdoorUnitProperty.UnitWidth.ToString()
                Dim UnitD As String = fixedOutdoorUnitProperty.UnitDepth.ToString()
                ' Dimension text orders height, width and depth: 1650, 930 and 765 give "1650 x
                ' 930 x 765".
                .SetValue(CkeyOutputOutdoorUnit.Dimension, offsetRow, 0, String.Format("{0} x {1} x {2}", UnitH, UnitW, UnitD))
                .SetValue(CkeyOutputOutdoorUnit.Weight, offsetRow, 0, fixedOutdoorUnitProperty.WeightUnitHeatPump.ToString())
            End If

            ' Cooling capacity ratio as a percentage rounded to one decimal, midpoints away from
            ' zero: a ratio of 0.9876 is written as 98.8.
            .SetValue(CkeyOutputOutdoorUnit.SystemCombinationRatio, offsetRow, 0, Math.Round(ts.CapacityRatio(GlobalModule.CoolHeatKeys.Cool) * 100.0, 1, MidpointRounding.AwayFromZero))
            ' Only VRF systems get a system quantity, and it is 1 per system row. Other systems
            ' leave the cell untouched.
            If ts.IsVRF Then
                .SetValue(CkeyOutputOutdoorUnit.VRFSystemQty, offsetRow, 0, 1D)
            End If
            ' Counts every indoor unit in the system, including those the indoor listing skips for
            ' having no master, so this can exceed the number of listed rows.
            Dim nosIudoorUnit As Integer = ts.IndoorUnits.Count
            .SetValue(CkeyOutputOutdoorUnit.NumberOfIndoorUnits, offsetRow, 0, CDec(nosIudoorUnit))

        End With
        Me._offsetRow = offsetRow
        Me._no = no
    End Sub

    ''' <summary>
    ''' Writes one row per indoor unit of the system, advancing _offsetRow and _no by the number of
    ''' rows written. It then merges the outdoor columns vertically over this block's rows. The
    ''' first listed unit goes on the block's first row, which already holds the outdoor values;
    ''' each later unit first copies the clean spare row below.
    ''' </summary>
    Private Sub SetSheetIndoorUnitList(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal ts As TubingSystem)
        Dim offsetRow As Integer = Me._offsetRow
        Dim no As Integer = Me._no
        Dim dtlRow As Integer = Me._dtlRow
        Dim firstLoop As Boolean = True

        With exSheet
            ' Cooling and fresh-air systems print the n/a text instead of a required heating
            ' capacity for every unit in the system.
            Dim isCoolOnlyHeat As Boolean = False
            If ts.UnitType = UnitTypeKeys.Cooling OrElse
                ts.UnitType = UnitTypeKeys.FreshAir Then
                isCoolOnlyHeat = True
            End If

            Dim connection As TubingSystemConnection = New TubingSystemConnection(ts)

            Dim lcDetailData As FixedDatas.LCDetailData = Nothing
            ' LC detail data is fetched once per system. When it succeeds, every unit's rated
            ' cooling and sensible values come from it, so all rows of the block show the same
            ' rated figures, and the capacity code switches to CapacityinHP.
            Dim isLC = ts.GetLCDetailData(lcDetailData, -1, -1)

            Dim sumSenCap As Decimal = 0
            ' Units are sorted by floor key, then room key, then unit key, so rows stay grouped by
            ' floor and room whatever the collection's order.
            For Each iu As IndoorUnit In ts.IndoorUnits.GetIndoorUnits().OrderBy(Function(item As IndoorUnit) item.FloorKey).ThenBy(Function(item As IndoorUnit) item.RoomKey).ThenBy(Function(item As IndoorUnit) item.Key)
                ' Units without a master are skipped entirely: no row is copied or written, and
                ' the counters do not advance. If the first unit is skipped, firstLoop stays True
                ' and the next unit reuses the outdoor row.
                If (iu.Master(False) Is Nothing) Then
                    Continue For
                End If

                ' A later unit copies the current clean row downward before writing, so a clean
                ' spare always sits below the row being filled.
                If Not firstLoop Then
                    .CopyRow(Me._dtlRow + offsetRow, 1, (Me._dtlRow + offsetRow) + 1, True)

                End If
                firstLoop = False

                '◆inputの処理
                If (iu.FloorName IsNot Nothing) Then
                    .SetValue(CkeyInput.FloorName, offsetRow, 0, iu.FloorName)
                End If
                If (iu.UnitName IsNot Nothing) Then
                    .SetValue(CkeyInput.IndoorTagName, offsetRow, 0, iu.UnitName)
                End If
                If (iu.RoomName IsNot Nothing) Then
                    .SetValue(CkeyInput.RoomName, offsetRow, 0, iu.RoomName)
                End If
                If (iu.MasterDivision.TypeName IsNot Nothing) Then
                    .SetValue(CkeyInput.IndoorType, offsetRow, 0, iu.MasterDivision.TypeName)
                End If
                ' When the unit belongs to a room, the room's cooling design temperatures are
                ' used; otherwise the unit's own cooling DB/WB.
                If (iu.Room IsNot Nothing) Then
                    .SetValue(CkeyInput.DBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, iu.Room.CoolDB, False, False))
                    .SetValue(CkeyInput.WBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, iu.Room.CoolWB, False, False))
                Else
                    .SetValue(CkeyInput.DBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, iu.Temperature.DB.Cooling, False, False))
                    .SetValue(CkeyInput.WBC, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temp, iu.Temperature.WB.Cooling, False, False))
                End If
                ' The required cooling total is written for every system. The sensible figure
                ' below depends on the system kind.
                .SetValue(CkeyInput.CoolingTcKw, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredCooling, False, False))
                ' IMS systems and fresh-air divisions print the n/a text here, and do the same in
                ' both output sensible cells further down.
                If ts.IsIMS OrElse ts.SystemDivision.IsFreshAir() Then
                    .SetValue(CkeyInput.CoolingScKw, offsetRow, 0, _FreshAirSensibleStr)
                Else
                    .SetValue(CkeyInput.CoolingScKw, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredSensible, False, False))
                    sumSenCap = sumSenCap + iu.RequiredSensible
                End If
                ' Heating shows the n/a text either for the whole system (isCoolOnlyHeat) or for
                ' one cooling-only unit.
                If isCoolOnlyHeat OrElse iu.IsCoolingOnly Then
                    .SetValue(CkeyInput.HeatingTcKw, offsetRow, 0, _CoolOnlyHeatStr)
                Else
                    .SetValue(CkeyInput.HeatingTcKw, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.RequiredHeating, False, False))
                End If
                ' The fan speed caption comes from GetFanSpdNameID with 0 as its second argument,
                ' resolved through GetString. The output FanSpeed cell gets the same text.
                .SetValue(CkeyInput.FanSpeed, offsetRow, 0, Me.GetString(GetFanSpdNameID(iu.FanSpeed, 0)))
                ' Only duct-calculated units get required airflow and ESP in the input columns.
                ' These use BaseUnitToUnit rather than the Text variant used elsewhere, so the
                ' converted value is written as that call returns it.
                If iu.DuctCalc Then
                    .SetValue(CkeyInput.AirFlowRate, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, iu.RequireAirVolume))
                    .SetValue(CkeyInput.ESP, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Pressure, iu.RequireStaticPressure))
                End If
                ' Each row stands for exactly one unit, so the quantity is the constant 1.
                .SetValue(CkeyInput.IndoorUnitQty, offsetRow, 0, 1D)

                '◆outputの処理
                If (iu.MasterDivision.TypeName IsNot Nothing) Then
                    ' The output indoor type repeats the input indoor type value, each in its own
                    ' column group.
                    .SetValue(CkeyOutputIndoorUnit.IndoorType, offsetRow, 0, iu.MasterDivision.TypeName)
                End If
                If (iu.Master(False).ModelName IsNot Nothing) Then
                    .SetValue(CkeyOutputIndoorUnit.ModelName, offsetRow, 0, iu.Master(False).ModelName)
                End If

                ' Capacity code: LC systems show the master's CapacityinHP, IMS systems nothing,
                ' and all others the master's CapacityCode.
                If isLC Then
                    .SetValue(CkeyOutputIndoorUnit.CapacityCode, offsetRow, 0, iu.Master(False).CapacityinHP)
                Else
                    If Not ts.IsIMS Then
                        .SetValue(CkeyOutputIndoorUnit.CapacityCode, offsetRow, 0, iu.Master(False).CapacityCode)
                    End If
                End If

                If isLC Then
                    .SetValue(CkeyOutputIndoorUnit.CoolingCapacityRated, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, lcDetailData.CoolRated, False, False))
                Else
                    ' Without LC data, an IMS combination supplies a rated cooling value looked up
                    ' by the unit's key. Otherwise the master's CoolCapacity is used.
                    If ts.IMSCombination IsNot Nothing Then
                        Dim capac As Decimal = ts.IMSCombination.IuRatedCools(iu.Key)
                        .SetValue(CkeyOutputIndoorUnit.CoolingCapacityRated, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, capac, False, False))
                    Else
                        .SetValue(CkeyOutputIndoorUnit.CoolingCapacityRated, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.Master(False).CoolCapacity, False, False))
                    End If
                End If

                If ts.IsIMS OrElse ts.SystemDivision.IsFreshAir() Then
                    .SetValue(CkeyOutputIndoorUnit.SensibleCapacityRated, offsetRow, 0, _FreshAirSensibleStr)
                Else
                    If isLC Then
                        .SetValue(CkeyOutputIndoorUnit.SensibleCapacityRated, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, lcDetailData.SensibleRated, False, False))
                    Else
                        .SetValue(CkeyOutputIndoorUnit.SensibleCapacityRated, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.Master(False).SenesibleCapacity, False, False))
                    End If
                End If
                ' Corrected cooling is taken from the unit for every system kind. Only its
                ' sensible counterpart below is replaced by the n/a text.
                .SetValue(CkeyOutputIndoorUnit.CoolingCapacityCorrected, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.CorrectedCooling, False, False))
                If ts.IsIMS OrElse ts.SystemDivision.IsFreshAir() Then
                    .SetValue(CkeyOutputIndoorUnit.SensibleCapacityCorrected, offsetRow, 0, _FreshAirSensibleStr)
                Else
                    .SetValue(CkeyOutputIndoorUnit.SensibleCapacityCorrected, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, iu.CorrectedSensible, False, False))
                End If
                .SetValue(CkeyOutputIndoorUnit.FanSpeed, offsetRow, 0, Me.GetString(GetFanSpdNameID(iu.FanSpeed, 0)))

                ' Applies only to duct-calculated units that have a duct result. A pressure
                ' difference of zero or more fills the five duct cells, with the two differences
                ' formatted to two places (a converted 1.5 becomes "1.50"). A negative difference,
                ' such as -3, writes the n/a text into all five.
                If (iu.DuctCalc) AndAlso (iu.DuctResult IsNot Nothing) Then
                    If iu.DuctResult.DifferPressure >= 0 Then
                        .SetValue(CkeyOutputIndoorUnit.ESP, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Pressure, iu.DuctResult.PressureSetting, True, False))
                        .SetValue(CkeyOutputIndoorUnit.DN5DSetting, offsetRow, 0, iu.DuctResult.DNCode)
                        .SetValue(CkeyOutputIndoorUnit.JumperSetting, offsetRow, 0, iu.DuctResult.JumperSetting)
                        .SetValue(CkeyOutputIndoorUnit.AdditionalStaticPressure, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Pressure, iu.DuctResult.DifferPressure).ToString("0.00"))
                        .SetValue(CkeyOutputIndoorUnit.AirVolumeWithNoAdditionalStaticP, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.AirFlow, iu.DuctResult.DifferAirVolume).ToString("0.00"))
                    Else
                        .SetValue(CkeyOutputIndoorUnit.ESP, offsetRow, 0, "n/a")
                        .SetValue(CkeyOutputIndoorUnit.DN5DSetting, offsetRow, 0, "n/a")
                        .SetValue(CkeyOutputIndoorUnit.JumperSetting, offsetRow, 0, "n/a")
                        .SetValue(CkeyOutputIndoorUnit.AdditionalStaticPressure, offsetRow, 0, "n/a")
                        .SetValue(CkeyOutputIndoorUnit.AirVolumeWithNoAdditionalStaticP, offsetRow, 0, "n/a")
                    End If
                End If

                ' Uses the first fixed indoor property entry matching the master key. With no
                ' match, the airflow, sound, power input, dimension and weight cells are not
                ' written here.
                Dim indoorProperite = From p In FixedDatas.IndoorUnitProperties2 Where p.IndoorUnitKey = iu.Master(False).Key
                If indoorProperite.Any() Then
                    Dim jndoorUnitProperty As FixedIndoorUnitProperty2 = indoorProperite.First
                    Dim TotalAirF As Decimal = 0
                    Dim TotalAirFStr As String = String.Empty
                    ' The fan speed selects the matching airflow and sound values. High takes its
                    ' sound figure from the master instead of the fixed property. Any other speed
                    ' leaves airflow at 0 and sound empty, so the row shows a converted zero and a
                    ' blank sound cell.
                    Select Case iu.FanSpeed
                        Case GlobalModule.FanSpeeds.High
                            TotalAirF = jndoorUnitProperty.AirflowHigh
                            TotalAirFStr = iu.Master(False).SoundPressyre
                        Case GlobalModule.FanSpeeds.MediumPlus
                            TotalAirF = jndoorUnitProperty.AirflowMediumPlus
                            TotalAirFStr = jndoorUnitProperty.PressureMediumPlus
                        Case GlobalModule.FanSpeeds.Medium
                            TotalAirF = jndoorUnitProperty.AirflowMedium
                            TotalAirFStr = jndoorUnitProperty.PressureMedium
                        Case GlobalModule.FanSpeeds.LowPlus
                            TotalAirF = jndoorUnitProperty.AirflowLowPlus
                            TotalAirFStr = jndoorUnitProperty.PressureLowPlus
                        Case GlobalModule.FanSpeeds.Low
                            TotalAirF = jndoorUnitProperty.AirflowLow
                            TotalAirFStr = jndoorUnitProperty.PressureLow
                        Case Else
                            'nop
                    End Select

                    .SetValue(CkeyOutputIndoorUnit.AirVolume, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.AirFlow, TotalAirF, True, False))
                    .SetValue(CkeyOutputIndoorUnit.SoundLevel, offsetRow, 0, TotalAirFStr)
                    ' Power input is written only when the fixed property holds a value.
                    If (jndoorUnitProperty.PowerConsumption IsNot Nothing) Then
                        .SetValue(CkeyOutputIndoorUnit.PowerInput, offsetRow, 0, jndoorUnitProperty.PowerConsumption)
                    End If
                    Dim UnitH As String = jndoorUnitProperty.Height.ToString()
                    Dim UnitW As String = jndoorUnitProperty.Width.ToString()
                    Dim UnitD As String = jndoorUnitProperty.Depth.ToString()
                    .SetValue(CkeyOutputIndoorUnit.Dimension, offsetRow, 0, String.Format("{0} x {1} x {2}", UnitH, UnitW, UnitD))
                    ' Weight comes from the main-unit total weight and is written as its string
                    ' form.
                    .SetValue(CkeyOutputIndoorUnit.Weight, offsetRow, 0, jndoorUnitProperty.TotalWeightMainUnit.ToString())
                End If

                ' Must stay after the fixed-property block. For duct-calculated units, a non-zero
                ' required airflow or static pressure overwrites the AirVolume and ESP cells
                ' written earlier, including an ESP set from the duct result. A zero leaves the
                ' earlier value in place.
                If iu.DuctCalc Then
                    If (iu.RequireAirVolume <> 0) Then
                        .SetValue(CkeyOutputIndoorUnit.AirVolume, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.AirFlow, iu.RequireAirVolume, True, False))
                    End If
                    If (iu.RequireStaticPressure <> 0) Then
                        .SetValue(CkeyOutputIndoorUnit.ESP, offsetRow, 0, Me._document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Pressure, iu.RequireStaticPressure, True, False))
                    End If
                End If

                ' Joins voltage, phase and cycle with " - " when any of the three is non-blank;
                ' otherwise the cell gets an empty string. Example: blank voltage, phase "P" and
                ' cycle "C" give " - P - C". Voltage and cycle text depend on the document's cycle
                ' property.
                Dim strVoltage As String = ""
                Dim strCycle As String = iu.Master(False).GetCycleStr(Me._document.Properties.Cycle)
                If (Not String.IsNullOrWhiteSpace(iu.Master(False).GetVoltageStr(Me._document.Properties.Cycle))) OrElse (Not String.IsNullOrWhiteSpace(iu.Master(False).PhaseStr)) OrElse (Not String.IsNullOrWhiteSpace(strCycle)) Then
                    strVoltage = strVoltage & iu.Master(False).GetVoltageStr(Me._document.Properties.Cycle)
                    strVoltage = strVoltage & " - " & iu.Master(False).PhaseStr
                    strVoltage = strVoltage & " - " & strCycle
                End If
                .SetValue(CkeyOutputIndoorUnit.PowerSupply, offsetRow, 0, strVoltage)

                ' The row advances only after a unit is written, so offsetRow minus Me._offsetRow
                ' equals the number of listed units.
                offsetRow = offsetRow + 1
                no = no + 1
            Next

            ' Me._offsetRow still holds the block start, because the field is updated only at the
            ' end. Example: a block starting at offset 3 with 4 listed units ends with offsetRow
            ' 7, so rows _dtlRow+3 to _dtlRow+6 are merged.
            Dim top As Integer = Me._dtlRow + Me._offsetRow
            Dim bottom As Integer = (Me._dtlRow + offsetRow) - 1

            ' Merges the outdoor tag, both outdoor temperatures and every outdoor output column,
            ' so the single outdoor entry spans all of its indoor rows.
            .JointCell(.GetCol(CkeyInput.OutdoorTagName), top, .GetCol(CkeyInput.OutdoorTagName), bottom)
            .JointCell(.GetCol(CkeyInput.OutdoorDBC), top, .GetCol(CkeyInput.OutdoorDBC), bottom)
            .JointCell(.GetCol(CkeyInput.OutdoorWBC), top, .GetCol(CkeyInput.OutdoorWBC), bottom)
            For Each type As CkeyOutputOutdoorUnit In GetType(CkeyOutputOutdoorUnit).GetEnumValues()
                .JointCell(.GetCol(type), top, .GetCol(type), bottom)
            Next
        End With

        ' Storing the advanced offset makes the next system's block start on the spare row left
        ' below this one.
        Me._offsetRow = offsetRow
        Me._no = no
    End Sub

    ''' <summary>
    ''' Always reports one page and sets both the previous and current page counts to 1. Neither
    ''' isReacquire nor the sheet contents are consulted.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet,
                                          Optional ByVal isReacquire As Boolean = False) As Integer
        MyBase.PrePageCnt = 1
        MyBase.PageCnt = 1

        Return MyBase.PrePageCnt
    End Function

    ''' <summary>
    ''' Writes the header captions keyed by TitleCkey. Most come from resource strings; the rest are
    ''' unit captions built from the document's unit settings or literal text. Several captions
    ''' repeat across the three key ranges.
    ''' </summary>
    Private Sub SetSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' The temperature headers prefix the document's temperature unit with "DB " or "WB ".
        Dim tempDB As String = "DB " & Me._temperatureUnit
        Dim tempWB As String = "WB " & Me._temperatureUnit
        Dim strPressure As String = ""

        ' The pressure headers show a substitute resource caption when the pressure unit text
        ' equals one specific resource string; otherwise they show the unit text itself.
        If Me._pressureUnit = Me.GetString("D0005F0141") Then
            strPressure = Me.GetString("D0104F0045")
        Else
            strPressure = Me._pressureUnit
        End If

        ' DeleteNotOutputColumns deletes some of the columns holding these captions and rewrites
        ' the same resource strings into the header rows afterwards, so a changed resource id here
        ' must change there too.
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0104F0032"))
        exSheet.SetValue(TitleCkey.Title002, Me.GetString("D0104F0033"))
        exSheet.SetValue(TitleCkey.Title003, Me.GetString("D0004F0007"))
        exSheet.SetValue(TitleCkey.Title004, Me.GetString("D0005F0089"))
        exSheet.SetValue(TitleCkey.Title005, Me.GetString("D0104F0034"))
        exSheet.SetValue(TitleCkey.Title006, Me.GetString("D0005F0088"))
        exSheet.SetValue(TitleCkey.Title007, Me.GetString("D0104F0034"))
        exSheet.SetValue(TitleCkey.Title008, Me.GetString("D0004F0008"))
        exSheet.SetValue(TitleCkey.Title009, Me.GetString("D0104F0035"))
        exSheet.SetValue(TitleCkey.Title010, Me.GetString("D0005F0089"))
        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0014F0039"))
        exSheet.SetValue(TitleCkey.Title012, Me.GetString("D0104F0036"))
        exSheet.SetValue(TitleCkey.Title013, Me.GetString("D0104F0037"))
        exSheet.SetValue(TitleCkey.Title014, tempDB)
        exSheet.SetValue(TitleCkey.Title015, tempWB)
        exSheet.SetValue(TitleCkey.Title016, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title017, Me.GetString("D0122F0002"))
        exSheet.SetValue(TitleCkey.Title018, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title019, Me.GetString("D0104F0078"))
        exSheet.SetValue(TitleCkey.Title020, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title021, Me.GetString("D0024F0008"))
        exSheet.SetValue(TitleCkey.Title022, Me.GetString("D0122F0002"))
        exSheet.SetValue(TitleCkey.Title023, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title024, Me.GetString("D0104F0048"))
        exSheet.SetValue(TitleCkey.Title025, Me.GetString("D0104F0049"))
        exSheet.SetValue(TitleCkey.Title026, Me.GetString("D0104F0040"))
        exSheet.SetValue(TitleCkey.Title027, Me.GetString("D0104F0041"))
        exSheet.SetValue(TitleCkey.Title028, Me.GetString("D0104F0042"))
        exSheet.SetValue(TitleCkey.Title029, Me._airflowUnit)
        exSheet.SetValue(TitleCkey.Title030, Me.GetString("D0104F0044"))
        exSheet.SetValue(TitleCkey.Title031, strPressure)
        exSheet.SetValue(TitleCkey.Title032, Me.GetString("D0005F0089"))
        exSheet.SetValue(TitleCkey.Title033, Me.GetString("D0037F0049"))
        exSheet.SetValue(TitleCkey.Title034, Me.GetString("D0001F1140"))
        exSheet.SetValue(TitleCkey.Title035, Me.GetString("D0005F0089"))
        exSheet.SetValue(TitleCkey.Title036, Me.GetString("D0005F0088"))
        exSheet.SetValue(TitleCkey.Title037, tempDB)
        exSheet.SetValue(TitleCkey.Title038, tempWB)

        ' The first captions of this range reappear in DeleteNotOutputColumns at header rows 0 to
        ' 2 when the first offered indoor-unit column is removed.
        exSheet.SetValue(TitleCkey.Title101, Me.GetString("D0104F0046"))
        exSheet.SetValue(TitleCkey.Title102, Me.GetString("D0104F0047"))
        exSheet.SetValue(TitleCkey.Title103, Me.GetString("D0001F0222"))
        exSheet.SetValue(TitleCkey.Title104, Me.GetString("D0005F0089"))
        exSheet.SetValue(TitleCkey.Title105, Me.GetString("D0014F0039"))
        exSheet.SetValue(TitleCkey.Title106, Me.GetString("D0001F1139"))
        exSheet.SetValue(TitleCkey.Title107, Me.GetString("D0104F0035"))
        exSheet.SetValue(TitleCkey.Title108, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title109, Me.GetString("D0097F0016"))
        exSheet.SetValue(TitleCkey.Title110, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title111, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title112, "(" & Me.GetString("D0019F0098") & ")")
        exSheet.SetValue(TitleCkey.Title113, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title114, Me.GetString("D0005F0156"))
        exSheet.SetValue(TitleCkey.Title115, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title116, "(" & Me.GetString("D0019F0098") & ")")
        exSheet.SetValue(TitleCkey.Title117, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title118, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title119, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title120, "(" & Me.GetString("D0039F0039") & ")")
        exSheet.SetValue(TitleCkey.Title121, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title122, Me.GetString("D0005F0156"))
        exSheet.SetValue(TitleCkey.Title123, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title124, "(" & Me.GetString("D0039F0039") & ")")
        exSheet.SetValue(TitleCkey.Title125, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title126, Me.GetString("D0104F0048"))
        exSheet.SetValue(TitleCkey.Title127, Me.GetString("D0104F0049"))
        exSheet.SetValue(TitleCkey.Title128, "(" & Me.GetString("D0104F0050") & ")")
        exSheet.SetValue(TitleCkey.Title129, Me.GetString("D0104F0040"))
        exSheet.SetValue(TitleCkey.Title130, Me.GetString("D0104F0051"))
        exSheet.SetValue(TitleCkey.Title131, Me._airflowUnit)
        exSheet.SetValue(TitleCkey.Title132, Me.GetString("D0104F0044"))
        exSheet.SetValue(TitleCkey.Title133, strPressure)
        exSheet.SetValue(TitleCkey.Title134, Me.GetString("D0104F0053"))
        exSheet.SetValue(TitleCkey.Title135, Me.GetString("D0066F0002"))
        exSheet.SetValue(TitleCkey.Title136, Me.GetString("D0104F0054"))
        exSheet.SetValue(TitleCkey.Title137, Me.GetString("D0066F0002"))
        exSheet.SetValue(TitleCkey.Title138, Me.GetString("D0104F0055"))
        exSheet.SetValue(TitleCkey.Title139, Me.GetString("D0104F0056"))
        exSheet.SetValue(TitleCkey.Title140, Me.GetString("D0104F0057"))
        exSheet.SetValue(TitleCkey.Title141, Me.GetString("D0104F0058"))
        exSheet.SetValue(TitleCkey.Title142, Me.GetString("D0001F0367"))
        exSheet.SetValue(TitleCkey.Title143, Me.GetString("D0104F0059").ToLower())
        exSheet.SetValue(TitleCkey.Title144, Me.GetString("D0104F0056"))
        exSheet.SetValue(TitleCkey.Title145, Me.GetString("D0104F0060"))
        exSheet.SetValue(TitleCkey.Title146, Me.GetString("D0104F0061"))
        exSheet.SetValue(TitleCkey.Title147, Me.GetString("D0104F0062"))
        exSheet.SetValue(TitleCkey.Title148, Me.GetString("D0104F0063"))
        exSheet.SetValue(TitleCkey.Title149, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title150, Me.GetString("D0104F0065"))
        exSheet.SetValue(TitleCkey.Title151, Me.GetString("D0104F0066"))
        exSheet.SetValue(TitleCkey.Title152, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title153, Me.GetString("D0104F0032"))
        ' "kW" is literal text here, not the document's capacity unit, so it does not follow a
        ' change of unit setting.
        exSheet.SetValue(TitleCkey.Title154, "kW")
        exSheet.SetValue(TitleCkey.Title155, Me.GetString("D0104F0067"))
        exSheet.SetValue(TitleCkey.Title156, Me.GetString("D0104F0068"))
        exSheet.SetValue(TitleCkey.Title157, Me.GetString("D0005F0132"))
        exSheet.SetValue(TitleCkey.Title158, Me.GetString("D0104F0069"))
        exSheet.SetValue(TitleCkey.Title159, Me.GetString("D0005F0135"))

        ' The first caption of this range is rewritten at header row 1 when the outdoor model name
        ' column is removed.
        exSheet.SetValue(TitleCkey.Title201, Me.GetString("D0001F0221"))
        exSheet.SetValue(TitleCkey.Title202, Me.GetString("D0001F1139"))
        exSheet.SetValue(TitleCkey.Title203, Me.GetString("D0104F0035"))
        exSheet.SetValue(TitleCkey.Title204, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title205, Me.GetString("D0097F0016"))
        exSheet.SetValue(TitleCkey.Title206, Me.GetString("D0014F0033"))
        exSheet.SetValue(TitleCkey.Title207, Me.GetString("D0104F0070"))
        exSheet.SetValue(TitleCkey.Title208, Me.GetString("D0033F0010"))
        exSheet.SetValue(TitleCkey.Title209, Me.GetString("D0021F0005"))
        exSheet.SetValue(TitleCkey.Title210, Me.GetString("D0104F0070"))
        exSheet.SetValue(TitleCkey.Title211, Me.GetString("D0033F0010"))
        exSheet.SetValue(TitleCkey.Title212, Me.GetString("D0103F0005"))
        exSheet.SetValue(TitleCkey.Title213, Me.GetString("D0024F0007") & Space(1) & Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title214, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title215, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title216, "(" & Me.GetString("D0039F0039") & ")")
        exSheet.SetValue(TitleCkey.Title217, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title218, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title219, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title220, "(" & Me.GetString("D0019F0098") & Space(1) & Me.GetString("D0104F0071") & ")")
        exSheet.SetValue(TitleCkey.Title221, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title222, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title223, Me.GetString("D0097F0013"))
        exSheet.SetValue(TitleCkey.Title224, "(" & Me.GetString("D0019F0098") & Space(1) & Me.GetString("D0104F0072") & ")")
        exSheet.SetValue(TitleCkey.Title225, Me._capacityUnit)
        exSheet.SetValue(TitleCkey.Title226, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title227, Me.GetString("D0104F0032"))
        exSheet.SetValue(TitleCkey.Title228, "(" & Me.GetString("D0039F0039") & ")")
        exSheet.SetValue(TitleCkey.Title229, "kW")
        exSheet.SetValue(TitleCkey.Title230, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title231, Me.GetString("D0104F0032"))
        exSheet.SetValue(TitleCkey.Title232, "(" & Me.GetString("D0019F0098") & Space(1) & Me.GetString("D0104F0071") & ")")
        exSheet.SetValue(TitleCkey.Title233, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title234, Me.GetString("D0104F0032"))
        exSheet.SetValue(TitleCkey.Title235, "(" & Me.GetString("D0019F0098") & Space(1) & Me.GetString("D0104F0072") & ")")
        exSheet.SetValue(TitleCkey.Title236, Me.GetString("D0104F0064"))
        exSheet.SetValue(TitleCkey.Title237, Me.GetString("D0104F0065"))
        exSheet.SetValue(TitleCkey.Title238, Me.GetString("D0104F0066"))
        exSheet.SetValue(TitleCkey.Title239, Me.GetString("D0104F0073"))
        exSheet.SetValue(TitleCkey.Title240, Me.GetString("D0001F0473"))
        exSheet.SetValue(TitleCkey.Title241, Me.GetString("D0005F0132"))
        exSheet.SetValue(TitleCkey.Title242, Me.GetString("D0001F0474"))
        exSheet.SetValue(TitleCkey.Title243, Me.GetString("D0005F0132"))
        exSheet.SetValue(TitleCkey.Title244, Me.GetString("D0104F0074"))
        exSheet.SetValue(TitleCkey.Title245, Me.GetString("D0005F0132"))
        exSheet.SetValue(TitleCkey.Title246, Me.GetString("D0104F0067"))
        exSheet.SetValue(TitleCkey.Title247, Me.GetString("D0104F0068"))
        exSheet.SetValue(TitleCkey.Title248, Me.GetString("D0005F0132"))
        exSheet.SetValue(TitleCkey.Title249, Me.GetString("D0104F0069"))
        exSheet.SetValue(TitleCkey.Title250, Me.GetString("D0005F0135"))
        exSheet.SetValue(TitleCkey.Title251, Me.GetString("D0001F0268"))
        exSheet.SetValue(TitleCkey.Title252, Me.GetString("D0033F0010"))
        exSheet.SetValue(TitleCkey.Title253, Me.GetString("D0104F0079"))
        exSheet.SetValue(TitleCkey.Title254, Me.GetString("D0081F0048"))
        exSheet.SetValue(TitleCkey.Title255, Me.GetString("D0001F0268"))
        exSheet.SetValue(TitleCkey.Title256, Me.GetString("D0001F1140"))
        exSheet.SetValue(TitleCkey.Title257, Me.GetString("D0104F0075"))
        exSheet.SetValue(TitleCkey.Title258, Me.GetString("D0033F0021"))
        exSheet.SetValue(TitleCkey.Title259, Me.GetString("D0104F0076"))
        exSheet.SetValue(TitleCkey.Title260, Me.GetString("D0104F0077"))
        exSheet.SetValue(TitleCkey.Title261, "kW")
        exSheet.SetValue(TitleCkey.Title262, "kW")
    End Sub

    ''' <summary>
    ''' Removes the columns the Show flags turn off, handling the output groups first and the input
    ''' groups after. Within a group, columns are removed in descending key order, and each position
    ''' is looked up again with GetCol. A group's start column is captured before its deletions, so
    ''' it stays valid only while every removed column lies to its right. When a group's first
    ''' column itself is removed, its header captions are rewritten into the column that moves into
    ''' its place, and borders are redrawn.
    ''' </summary>
    Private Sub DeleteNotOutputColumns(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' Start column of the offered indoor-unit output group, read before any deletion. It is
        ' also the start point when all output columns are removed.
        Dim colIdxInput As Integer = exSheet.GetCol(CkeyOutputIndoorUnit.IndoorType)
        If IsShowOutput Then
            Dim colIdxOutputOutdoor As Integer = exSheet.GetCol(CkeyOutputOutdoorUnit.ModelName)
            If IsShowOutdoorUnit Then
                If Not Me.IsShowNumberOfIndoorUnits Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.NumberOfIndoorUnits), 1)
                End If

                If Not Me.IsShowOutdoorUnitVrfSystemQty Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.VRFSystemQty), 1)
                End If

                If Not Me.IsShowOutdoorUnitSystemCombinationRatio Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.SystemCombinationRatio), 1)
                End If

                If Not Me.IsShowOutdoorUnitWeight Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.Weight), 1)
                End If

                If Not Me.IsShowOutdoorUnitDimension Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.Dimension), 1)
                End If

                If Not Me.IsShowOutdoorUnitPipingConnection Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.PipingConnectionLiquid), 3)
                End If

                If Not Me.IsShowOutdoorUnitPowerSupply Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.PowerSupply), 1)
                End If

                If Not Me.IsShowOutdoorUnitPowerInput Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.PowerInputCorrected), 3)
                End If

                If Not Me.IsShowOutdoorUnitCoolingCapacity Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.CoolingCapacityCorrected), 3)
                End If

                If Not Me.IsShowOutdoorUnitModulesCombination Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.ModulesCombinationHeader), 2)
                End If

                If Not Me.IsShowOutdoorUnitCapacityCode Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputOutdoorUnit.CapacityCode), 1)
                End If

                If Not Me.IsShowOutdoorUnitModelName Then
                    ' When the outdoor model name column is removed, the column that slides into
                    ' its place gets the group caption at row index 1 and full borders via
                    ' SetSheetPartitionLine.
                    exSheet.DeleteColumn(colIdxOutputOutdoor, 1)
                    exSheet.SetValueByAddress(1, colIdxOutputOutdoor, Me.GetString("D0001F0221"))
                    Me.SetSheetPartitionLine(exSheet, colIdxOutputOutdoor, Belnedex.ExBook.EC.ExSheet.Borders.All)
                End If
            Else
                ' Removes the whole outdoor output group: 19 columns starting at the model name
                ' column.
                exSheet.DeleteColumn(colIdxOutputOutdoor, Me._OutputOutdoorUnitCount)
            End If

            If Me.IsShowOfferedIndoorUnit Then
                If Not Me.IsShowOfferedIndoorUnitWeight Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.Weight), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitDemension Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.Dimension), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitPowerInput Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.PowerInput), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitPowerSupply Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.PowerSupply), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitSoundLavel Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.SoundLevel), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitAirVolumeWithNoAddtional Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.AirVolumeWithNoAdditionalStaticP), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitAdditionalStaticPressure Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.AdditionalStaticPressure), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitJumperSetting Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.JumperSetting), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitDN5dSetting Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.DN5DSetting), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitESP Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.ESP), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitAirVolume Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.AirVolume), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitFanSpeed Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.FanSpeed), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitSensibleCapacityCorrected Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.SensibleCapacityCorrected), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitCoolingCapacityCorrected Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.CoolingCapacityCorrected), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitSensibleCapacityRated Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.SensibleCapacityRated), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitCoolingCapacityRated Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.CoolingCapacityRated), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitCapacityCode Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.CapacityCode), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitModelName Then
                    exSheet.DeleteColumn(exSheet.GetCol(CkeyOutputIndoorUnit.ModelName), 1)
                End If

                If Not Me.IsShowOfferedIndoorUnitIndoorType Then
                    ' Applies the same re-captioning to the indoor group's first column: rows 0 to
                    ' 2 receive the strings SetSheetTitle wrote as Title101 to Title103.
                    exSheet.DeleteColumn(colIdxInput, 1)
                    exSheet.SetValueByAddress(0, colIdxInput, Me.GetString("D0104F0046"))
                    exSheet.SetValueByAddress(1, colIdxInput, Me.GetString("D0104F0047"))
                    exSheet.SetValueByAddress(2, colIdxInput, Me.GetString("D0001F0222"))
                    Me.SetSheetPartitionLine(exSheet, colIdxInput, Belnedex.ExBook.EC.ExSheet.Borders.All)
                End If
            End If

            ' After the whole indoor output group is removed, only the row-0 caption is rewritten
            ' and no borders are drawn.
            If Not Me.IsShowOfferedIndoorUnit Then
                exSheet.DeleteColumn(colIdxInput, Me._OutputIndoorUnitCount)
                exSheet.SetValueByAddress(0, colIdxInput, Me.GetString("D0104F0046"))
            End If
        End If

        If Not IsShowOutput Then
            ' Removes 19 + 19 = 38 columns from the indoor output start, which requires the
            ' outdoor output group to follow the indoor one directly.
            exSheet.DeleteColumn(colIdxInput, Me._OutputIndoorUnitCount + Me._OutputOutdoorUnitCount)
        End If

        ' Read after the output deletions, so it reflects the sheet's current layout.
        Dim colIdxInputIndoor As Integer = exSheet.GetCol(CkeyInput.FloorName)

        If Me.IsShowInput Then
            If Me.IsShowSpecified Then
                ' Per-column input handling needs at least one of these six group flags to be set;
                ' otherwise all 16 input columns go.
                If (Me.IsShowACLoad OrElse Me.IsShowIndoorType) OrElse
                   (Me.IsShowRoomName OrElse Me.IsShowOutdoorTagName) OrElse
                   (Me.IsShowIndoorTagName OrElse Me.IsShowFloor) Then


                    Dim colIdxInputACLoad As Integer = exSheet.GetCol(CkeyInput.DBC)

                    If Me.IsShowACLoad Then
                        ' If AC load is shown but none of these seven sub-flags is set, the else
                        ' branch removes all 11 columns from DBC.
                        If (Me.IsShowIndoorUnitQty OrElse Me.IsShowESP) OrElse
                           (Me.IsShowAirFlowRate OrElse Me.IsShowInputFanSpeed) OrElse
                           (Me.IsShowHeatingTC OrElse Me.IsShowCooling) OrElse
                           (Me.IsShowOnCoilTemp) Then

                            If Not IsShowIndoorUnitQty Then
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.IndoorUnitQty), 1)
                            End If
                            If Not IsShowESP Then
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.ESP), 1)
                            End If
                            If Not IsShowAirFlowRate Then
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.AirFlowRate), 1)
                            End If
                            If Not IsShowInputFanSpeed Then
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.FanSpeed), 1)
                            End If
                            If Not IsShowHeatingTC Then
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.HeatingTcKw), 1)
                            End If

                            If Not IsShowCooling Then
                                ' Removes two columns: the cooling total and the cooling sensible.
                                exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.CoolingTcKw), 2)
                            End If


                            If IsShowOnCoilTemp Then
                                If IsShowOnCoilTempIndoor OrElse IsShowOnCoilTempOutdoor Then


                                    ' Removing the indoor DB/WB pair shifts the outdoor pair into
                                    ' the captured DBC position, so the captions for rows 2 and 3
                                    ' are rewritten there. The outdoor removal that follows finds
                                    ' its column again through GetCol.
                                    If Not IsShowOnCoilTempIndoor Then
                                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.DBC), 2)
                                        exSheet.SetValueByAddress(2, colIdxInputACLoad, Me.GetString("D0104F0036"))
                                        exSheet.SetValueByAddress(3, colIdxInputACLoad, Me.GetString("D0104F0037"))
                                    End If

                                    If Not IsShowOnCoilTempOutdoor Then
                                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.OutdoorDBC), 2)
                                    End If
                                Else
                                    ' Neither on-coil pair is wanted, so all four temperature
                                    ' columns go, and the row-2 caption is rewritten into the
                                    ' column that now begins the load group.
                                    exSheet.DeleteColumn(colIdxInputACLoad, 4)
                                    exSheet.SetValueByAddress(2, colIdxInputACLoad, Me.GetString("D0104F0036"))
                                End If
                            Else
                                exSheet.DeleteColumn(colIdxInputACLoad, 4)
                                exSheet.SetValueByAddress(2, colIdxInputACLoad, Me.GetString("D0104F0036"))
                            End If
                        Else
                            exSheet.DeleteColumn(colIdxInputACLoad, Me._InputAcloadCount)
                        End If
                    Else
                        exSheet.DeleteColumn(colIdxInputACLoad, Me._InputAcloadCount)
                    End If

                    ' These run after the load group, so removing columns further right cannot
                    ' shift the columns still to be found.
                    If Not Me.IsShowIndoorType Then
                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.IndoorType), 1)
                    End If

                    If Not Me.IsShowRoomName Then
                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.RoomName), 1)
                    End If

                    If Not Me.IsShowOutdoorTagName Then
                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.OutdoorTagName), 1)
                    End If

                    If Not Me.IsShowIndoorTagName Then
                        exSheet.DeleteColumn(exSheet.GetCol(CkeyInput.IndoorTagName), 1)
                    End If

                    ' The floor column is the input group's first column. After deleting it, rows
                    ' 0 and 1 receive the Title001 and Title002 strings in the column that slides
                    ' in, with borders redrawn.
                    If Not Me.IsShowFloor Then
                        exSheet.DeleteColumn(colIdxInputIndoor, 1)
                        exSheet.SetValueByAddress(0, colIdxInputIndoor, Me.GetString("D0104F0032"))
                        exSheet.SetValueByAddress(1, colIdxInputIndoor, Me.GetString("D0104F0033"))
                        Me.SetSheetPartitionLine(exSheet, colIdxInputIndoor, Belnedex.ExBook.EC.ExSheet.Borders.All)
                    End If

                Else
                    exSheet.DeleteColumn(colIdxInputIndoor, Me._InputCount)
                End If
            Else
                exSheet.DeleteColumn(colIdxInputIndoor, Me._InputCount)
            End If
        Else
            exSheet.DeleteColumn(colIdxInputIndoor, Me._InputCount)
        End If
    End Sub

    ''' <summary>
    ''' Draws thin black borders on one column from row 1 down to row 6 + (_no - 1). _no is final
    ''' only after SetSheetDetail has listed every row, which is why this is called from the column
    ''' pass. With 10 listed units, _no is 11, so rows 1 to 15 get borders.
    ''' </summary>
    Private Sub SetSheetPartitionLine(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, ByVal colIndex As Integer,
                                      Optional ByVal borders As Belnedex.ExBook.EC.ExSheet.Borders = Belnedex.ExBook.EC.ExSheet.Borders.All)
        Dim setRow As Integer = 6 + (Me._no - 1)

        For i As Integer = 1 To setRow
            exSheet.SetLineStyle(i, colIndex, borders,
                                      Belnedex.ExBook.EC.ExSheet.BorderStyles.Thin, System.Drawing.Color.Black)
        Next
    End Sub

    ''' <summary>
    ''' Keys for the input columns, passed to GetRow, GetCol and SetValue to locate template cells.
    ''' Member count and order matter: spans are removed by count from FloorName and from DBC.
    ''' CoolingTcKw and CoolingScKw are removed as a pair, as are DBC with WBC and OutdoorDBC with
    ''' OutdoorWBC.
    ''' </summary>
    Private Enum CkeyInput

        FloorName = 10001
        IndoorTagName = 10002
        OutdoorTagName = 10003
        RoomName = 10004
        IndoorType = 10005
        DBC = 10006
        WBC = 10007
        OutdoorDBC = 10008
        OutdoorWBC = 10009
        CoolingTcKw = 10010
        CoolingScKw = 10011
        HeatingTcKw = 10012
        FanSpeed = 10013
        AirFlowRate = 10014
        ESP = 10015
        IndoorUnitQty = 10016
    End Enum

    ''' <summary>
    ''' Keys for the offered indoor-unit output columns. The 19 members give the span removed when
    ''' the group is hidden, counted from IndoorType.
    ''' </summary>
    Private Enum CkeyOutputIndoorUnit
        IndoorType = 20001
        ModelName = 20002
        CapacityCode = 20003
        CoolingCapacityRated = 20004
        SensibleCapacityRated = 20005
        CoolingCapacityCorrected = 20006
        SensibleCapacityCorrected = 20007
        FanSpeed = 20008
        AirVolume = 20009
        ESP = 20010
        DN5DSetting = 20011
        JumperSetting = 20012
        AdditionalStaticPressure = 20013
        AirVolumeWithNoAdditionalStaticP = 20014
        SoundLevel = 20015
        PowerSupply = 20016
        PowerInput = 20017
        Dimension = 20018
        Weight = 20019


    End Enum


    ''' <summary>
    ''' Keys for the outdoor output columns. Every member is merged vertically per block in
    ''' SetSheetIndoorUnitList, and the 19 members give the span removed when the group is hidden.
    ''' Spans of two or three columns are removed starting at ModulesCombinationHeader,
    ''' CoolingCapacityCorrected, PowerInputCorrected and PipingConnectionLiquid.
    ''' </summary>
    Private Enum CkeyOutputOutdoorUnit
        ModelName = 30001
        CapacityCode = 30002
        ModulesCombinationHeader = 30003
        ModulesCombinationFollowers = 30004
        CoolingCapacityCorrected = 30005
        CoolingCapacityRatedT3 = 30006
        CoolingCapacityRatedT1 = 30007
        PowerInputCorrected = 30008
        PowerInputRatedT3 = 30009
        PowerInputRatedT1 = 30010
        PowerSupply = 30011
        PipingConnectionLiquid = 30012
        PipingConnectionGas = 30013
        PipingConnectionBalance = 30014
        Dimension = 30015
        Weight = 30016
        SystemCombinationRatio = 30017
        VRFSystemQty = 30018
        NumberOfIndoorUnits = 30019
    End Enum


    ''' <summary>
    ''' Keys for the header caption cells filled by SetSheetTitle, grouped in three numbered ranges.
    ''' </summary>
    Private Enum TitleCkey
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
        Title033 = 33
        Title034 = 34
        Title035 = 35
        Title036 = 36
        Title037 = 37
        Title038 = 38

        Title101 = 101
        Title102 = 102
        Title103 = 103
        Title104 = 104
        Title105 = 105
        Title106 = 106
        Title107 = 107
        Title108 = 108
        Title109 = 109
        Title110 = 110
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
        Title128 = 128
        Title129 = 129
        Title130 = 130
        Title131 = 131
        Title132 = 132
        Title133 = 133
        Title134 = 134
        Title135 = 135
        Title136 = 136
        Title137 = 137
        Title138 = 138
        Title139 = 139
        Title140 = 140
        Title141 = 141
        Title142 = 142
        Title143 = 143
        Title144 = 144
        Title145 = 145
        Title146 = 146
        Title147 = 147
        Title148 = 148
        Title149 = 149
        Title150 = 150
        Title151 = 151
        Title152 = 152
        Title153 = 153
        Title154 = 154
        Title155 = 155
        Title156 = 156
        Title157 = 157
        Title158 = 158
        Title159 = 159

        Title201 = 201
        Title202 = 202
        Title203 = 203
        Title204 = 204
        Title205 = 205
        Title206 = 206
        Title207 = 207
        Title208 = 208
        Title209 = 209
        Title210 = 210
        Title211 = 211
        Title212 = 212
        Title213 = 213
        Title214 = 214
        Title215 = 215
        Title216 = 216
        Title217 = 217
        Title218 = 218
        Title219 = 219
        Title220 = 220
        Title221 = 221
        Title222 = 222
        Title223 = 223
        Title224 = 224
        Title225 = 225
        Title226 = 226
        Title227 = 227
        Title228 = 228
        Title229 = 229
        Title230 = 230
        Title231 = 231
        Title232 = 232
        Title233 = 233
        Title234 = 234
        Title235 = 235
        Title236 = 236
        Title237 = 237
        Title238 = 238
        Title239 = 239
        Title240 = 240
        Title241 = 241
        Title242 = 242
        Title243 = 243
        Title244 = 244
        Title245 = 245
        Title246 = 246
        Title247 = 247
        Title248 = 248
        Title249 = 249
        Title250 = 250
        Title251 = 251
        Title252 = 252
        Title253 = 253
        Title254 = 254
        Title255 = 255
        Title256 = 256
        Title257 = 257
        Title258 = 258
        Title259 = 259
        Title260 = 260
        Title261 = 261
        Title262 = 262
    End Enum

End Class
