' Provides the piping-limit checks, the wiring-flag and wiring-list accessors, and the
' refrigerant-charge calculation for a tubing system. The piping checks combine the system
' division's category key, the master types of the indoor units, the outdoor master from
' GetSystemOuMaster, the cooling capacity ratio and stored results read through
' ErrorCheckClass.Results. A check that needs a stored result returns False when that result is
' not there. Wiring flags go to the active floor or a keyed floor on building structures with
' floors, and to system fields otherwise. AdditionalChargeAmount routes LC, RAC and IMS systems to
' private helpers and all others to a sum chosen by the outdoor master's charge pattern.
Imports VALVIRIO.Common.Structures
Imports VALVIRIO.Common

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "配管制限制約"

    ''' <summary>
    ''' SHRMa-AP(All-Fresh)であるか判定する : SHRM_Advance_3pipe or SHRM_Advance_2pipe
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>2015/12/15 Add</remarks>
    Public Function isAPtypeAllFresh_SHRM_Advance() As Boolean
        ' Starts False, so a missing division, another category, or a mixed or empty unit list all
        ' fall through to False.
        Dim result As Boolean = False
        If _systemDivision IsNot Nothing Then
            If _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe OrElse
                _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe Then
                With Me
                    ' A unit whose MasterDivision is Nothing never counts as fresh, so one such
                    ' unit makes the counts differ and the result False.
                    Dim FreshUnitList = _indoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Fresh_SHRM_Advance)
                    ' The Any test stops an empty indoor list from passing, since 0 = 0 would
                    ' otherwise give True. With 4 units of which 3 match, 3 ≠ 4 gives False.
                    If FreshUnitList.Any AndAlso FreshUnitList.Count = _indoorUnits.Count Then
                        '全てAF
                        result = True
                    End If
                End With
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' U型｜AFS型（AF専用タイプ）混在配管システムであるか判定する:VRF(Mini VRF)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>2016721 ADD</remarks>
    Public ReadOnly Property IsMixedUtypeAFA_SMMSinfinity As Boolean
        Get
            Dim result As Boolean = False
            ' Both IsSMMS_Infinity_Standard and IsMixedUtypeAFA must be True; if either is False
            ' the default False is returned.
            If IsSMMS_Infinity_Standard Then
                If IsMixedUtypeAFA Then
                    result = True
                End If
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' U型｜AFS型（AF専用タイプ）のみの配管システムであるか判定する:VRF(Mini VRF)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>2016721 ADD</remarks>
    Public Function isUtypeAllFresh_SMMSinfinity() As Boolean
        Dim result As Boolean = False
        ' Uses the same all-units rule as isAPtypeAllFresh_SHRM_Advance, but is gated on
        ' IsSMMS_Infinity_Standard instead of a category key.
        If IsSMMS_Infinity_Standard Then
            With Me
                Dim FreshUnitList = _indoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.U_Fresh_SMMSInfinity)
                ' Any guards the empty list. Every indoor unit must be U_Fresh_SMMSInfinity: 5 of
                ' 5 gives True, 4 of 5 gives False.
                If FreshUnitList.Any AndAlso FreshUnitList.Count = _indoorUnits.Count Then
                    '全てAF
                    result = True
                End If
            End With
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True in one of two ways: a TCTC interface with DDC zoning, or one of the listed
    ''' categories where every indoor unit is U_Fresh_SMMS_u. A system with no division always gives
    ''' False.
    ''' </summary>
    Public Function isUtypeDxKit0to10() As Boolean
        Dim result As Boolean = False
        If _systemDivision IsNot Nothing Then
            ' This test runs before the category test and does not look at the indoor units at
            ' all, so TCTC with DDC gives True for any category.
            If _dxIfType = GlobalModule.DxIFType.TCTC AndAlso ZoningTemperatureControl = GlobalModule.ZoningTempControls.DDC Then
                result = True
            ElseIf _systemDivision.IsUtypeSystem OrElse _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMS_Infinity_SystemCategory _
                OrElse _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe _
                OrElse _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe _
                OrElse _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.XCT_CoolingOnly Then
                With Me
                    ' Only U_Fresh_SMMS_u units count. The Any test on the next line keeps a
                    ' system with no indoor units from passing.
                    Dim UtypeUnitList = _indoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.U_Fresh_SMMS_u)
                    If UtypeUnitList.Any AndAlso UtypeUnitList.Count = _indoorUnits.Count Then
                        'U or AFのみでDxKIT0-10（電圧出力制御）

                        result = True
                    End If
                End With
            End If
        End If
        Return result
    End Function

    Public Function isSMMSu_MainPipeSizeUp(Optional ByVal sysChkCall As Boolean = False) As Boolean
        Dim result As Boolean = Nothing
        Dim bResult As Boolean = False
        ' Renewal mode returns False before any other test runs.
        If _renewalMode Then
            result = False
        Else
            Dim bAllFX As Boolean = False
            ' Mini SMMS Standard and Flexi categories join the check even when IsSMMS_u_Standard
            ' is False.
            If _systemDivision IsNot Nothing AndAlso (_systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.MiNi_SMMS_Standard OrElse _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.MiNi_SMMS_Flexi) Then
                bAllFX = True
            End If
            If IsSMMS_u_Standard OrElse bAllFX Then
                Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
                ' A missing master, or one with SetFlag True, skips the whole check and leaves
                ' False.
                If ouMaster IsNot Nothing AndAlso ouMaster.SetFlag = False Then
                    ' The ratio is turned into a percentage here: 1.04 becomes 104 and passes the
                    ' 105 limit, while 1.06 becomes 106 and fails. R32VRF_JP_LiquidSizeUp compares
                    ' the raw fraction with 1.05 instead.
                    Dim coolingTotalRate As Double = Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100
                    If coolingTotalRate <= 105 Then
                        Dim UnitTypes As List(Of Integer)
                        UnitTypes = New List(Of Integer)
                        UnitTypes.Add(GlobalModule.SystemTypeKeys.U_SMMS_u)
                        ' One indoor unit of type U_SMMS_u is enough to rule out the size-up.
                        If UnitTypes.Any AndAlso _indoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso UnitTypes.Contains(iu.MasterDivision.TypeEnum)).Any Then
                            result = False
                        ElseIf isUtypeAllFresh() OrElse IsMixedUtypeAFA_SMMSuSTD Then
                            result = False
                        Else
                            Dim FreshUnitList = _indoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.SystemTypeKeys.Fresh_SMMS_u)
                            ' Any Fresh_SMMS_u unit also rules out the size-up, because the checks
                            ' below run only when hasAF is False.
                            Dim hasAF = FreshUnitList.Any()
                            'XDC: HM
                            Dim checkThreshold015 = 3D
                            'XDC: Msg0078
                            Dim checkThreshold030 = 70D

                            If Not hasAF Then
                                Dim cRes As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                                ' Reads the stored result for this key. If it is missing, ret is
                                ' False and the result stays False.
                                Dim ret As Boolean = ErrorCheckClass.Results.GetItemByItemKey(KeyItems.QITEM_SMMSU_MAINPIPESIZE_CHECK, cRes)
                                ' Only a stored value of 3 or less moves on to the elevation test,
                                ' for example 2.5 passes and 3.5 does not.
                                If ret AndAlso cRes.Value <= checkThreshold015 Then
                                    If sysChkCall Then
                                        'システムチェックリストから呼ばれる場合:室内機取付高さ条件で判定
                                        Dim Altitude As Decimal = 0.0D
                                        For Each iu As IndoorUnit In _indoorUnits
                                            ' Altitude starts at 0 and keeps the minimum, so it
                                            ' ends as the lowest negative elevation, or 0 if none
                                            ' is negative. For elevations 5, -20 and -80 it ends
                                            ' at -80, and |−80| = 80 > 70 gives True. If every
                                            ' elevation is positive it stays 0 and gives False.
                                            Altitude = Math.Min(Altitude, iu.Elevation)
                                        Next
                                        '標高差
                                        If Math.Abs(Altitude) > checkThreshold030 Then
                                            bResult = True
                                        End If
                                    Else
                                        'メインプロジェクトチェック時（エラーチェックの実行）:配管の高さ条件で判定
                                        Dim cRes2 As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                                        Dim ret2 As Boolean = ErrorCheckClass.Results.GetItemByItemKey(KeyItems.QITEM_SMMS_HIEGHT_CHECK, cRes2)
                                        ' Math.Abs lets a stored height of either sign trip the
                                        ' limit, so -75 and 75 both give True.
                                        If ret2 AndAlso Math.Abs(cRes2.Value) > checkThreshold030 Then
                                            bResult = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Every non-renewal path ends here, so the False set on the excluding branches matters
            ' only because bResult is still False there. True comes only from the two elevation
            ' tests.
            result = bResult
        End If
        Return result
    End Function
    Public Function R32VRF_JP_LiquidSizeUp() As Boolean

        ' Runs only when the build region is Japanese and a division is set. Every other path
        ' reaches the final Return False.
        If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.Japanese AndAlso SystemDivision IsNot Nothing Then
            'R32VRF（JP）の場合
            If SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMS_u_HiCOP Then
                '室外機設定がない場合
                Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
                If ouMaster IsNot Nothing AndAlso Not ouMaster.SetFlag Then
                    '総合能力比105%以下
                    Dim coolingTotalRate As Double = Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房)

                    ' Compares the raw fraction, so 1.05 here means 105%: a ratio of 1.02 passes
                    ' and 1.08 does not.
                    If coolingTotalRate <= 1.05 Then
                        Dim cRes As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                        Dim ret As Boolean = ErrorCheckClass.Results.GetItemByItemKey(KeyItems.QITEM_R32VRF_JP_LIQUID_CHECK, cRes)
                        ' A stored value of 3 or less returns True. A missing item or a larger
                        ' value falls through to False.
                        If ret AndAlso cRes.Value <= 3 Then
                            'XDC: Msg0124:　システム判定Z=3m以下
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        Return False

    End Function
    ''' <summary>
    ''' SHRM-u(U型)のみであるか判定する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSHRM_u_MainpiprSizeup() As Boolean
        ' Only SHRM-u systems are checked, and only when the outdoor master exists with SetFlag
        ' False.
        If isSHRM_u = True Then
            '室外機設定がない場合
            Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
            If Not ouMaster Is Nothing AndAlso Not ouMaster.SetFlag Then
                Dim crItemMain As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                Dim crItemMSize As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
                ' The main tube and both stored items must all be present. If any one is missing,
                ' the method returns False.
                If _mainTube IsNot Nothing AndAlso
                    ErrorCheckClass.Results.GetItemByItemKey(KeyItems.QITEM_R32VRF_JP_LIQUID_CHECK, crItemMain) AndAlso
                    ErrorCheckClass.Results.GetItemByItemKey(KeyItems.QITEM_SHRM_U_Main_Pipe_Size_UpLim, crItemMSize) Then

                    ' Condi2 on the size-up limit item selects which length limit applies. For
                    ' example, if the stored value is below Condi2 and Limit2 is 40, a main tube
                    ' of 45 returns True and one of 40 returns False.
                    If crItemMain.Value < crItemMSize.LimitItem.Condi2 Then
                        If _mainTube.Length <= crItemMSize.LimitItem.Limit2 Then
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        ' On this branch only a length above Limit4 returns True. A length at or
                        ' below Limit4 falls through to the final False.
                        If _mainTube.Length > crItemMSize.LimitItem.Limit4 Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function
    '3WAY分岐
    Public ReadOnly Property is3way As Boolean
        Get
            ' With no division there is nothing to ask, so the result is False.
            If _systemDivision IsNot Nothing Then
                Return _systemDivision.Is3way
            Else
                Return False
            End If
        End Get
    End Property

    '20210604 ADD S
    ''' <summary>
    ''' 異容量組み合わせ配管チェックに使用可能なシステムかどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsAvailableDifferCombi As Boolean
        Get
            ' Requires both a custom system and LC_DifferCombi.
            If Me.IsCustom = True AndAlso Me.LC_DifferCombi = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' 標準組み合わせ配管チェックに使用可能なシステムかどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsAvailableStdCombi As Boolean
        Get
            ' For a custom system, exactly one of this and IsAvailableDifferCombi is True,
            ' depending on LC_DifferCombi. For a system that is not custom, both are False.
            If Me.IsCustom = True AndAlso Me.LC_DifferCombi = False Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    '20210604 ADD E

#End Region

#Region "配線制約"

    ''' <summary>
    ''' Reads and writes only the system-level field. Unlike SeparateFloorManualWiringFlag, it never
    ''' goes to a floor.
    ''' </summary>
    Public Property ManualWiringFlag() As Boolean
        Get
            Return _manualWiringFlag
        End Get
        Set(value As Boolean)
            _manualWiringFlag = value
        End Set
    End Property

    Public Property SeparateFloorManualWiringFlag As Boolean
        Get
            ' On a building with at least one floor the active floor's flag is used, so the value
            ' read can change when ActiveFloor changes. Any other structure, or a building with no
            ' floors, uses the system-level field.
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                Return ActiveFloor.ManualWiringFlag
            Else
                Return _manualWiringFlag
            End If
        End Get
        Set(value As Boolean)
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ActiveFloor.ManualWiringFlag = value
            Else
                _manualWiringFlag = value
            End If
        End Set
    End Property

    Public Property SeparateFloorManualWiringFlag(floorKey As Integer) As Boolean
        Get
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ' An unknown floor key reads as False; it does not fall back to the system-level
                ' flag.
                If Not Floors.Contains(floorKey) Then
                    Return False
                End If
                Return Floors(floorKey).ManualWiringFlag
            Else
                Return _manualWiringFlag
            End If
        End Get
        Set(value As Boolean)
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ' Setting a flag for an unknown floor key on a building is ignored: no floor
                ' changes and the system field is left as it is.
                If Not Floors.Contains(floorKey) Then
                Else
                    Dim theFloor = Floors(floorKey)
                    theFloor.ManualWiringFlag = value
                End If
            Else
                ' When the structure is not a building with floors, floorKey is ignored and the
                ' system-level flag is set.
                _manualWiringFlag = value
            End If
        End Set
    End Property

    Public ReadOnly Property U1U2TextDataList As List(Of U1U2TextData)
        Get
            Return _u1u2TextDataList
        End Get
    End Property

    Public ReadOnly Property DecorationLineDataList As List(Of DecorationLineData)
        Get
            Return _decorationLineDataList
        End Get
    End Property

    ''' <summary>
    ''' Plain system-level power-wiring flag; it is not routed to a floor.
    ''' </summary>
    Public Property ManualPowerWiringFlag() As Boolean
        Get
            Return _manualPowerWiringFlag
        End Get
        Set(value As Boolean)
            _manualPowerWiringFlag = value
        End Set
    End Property

    Public Property SeparateFloorManualPowerWiringFlag As Boolean
        Get
            ' Uses the same floor routing as SeparateFloorManualWiringFlag, but for the
            ' power-wiring flag.
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                Return ActiveFloor.ManualPowerWiringFlag
            Else
                Return _manualPowerWiringFlag
            End If
        End Get
        Set(value As Boolean)
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ActiveFloor.ManualPowerWiringFlag = value
            Else
                _manualPowerWiringFlag = value
            End If
        End Set
    End Property

    Public Property SeparateFloorManualPowerWiringFlag(floorKey As Integer) As Boolean
        Get
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ' An unknown key reads as False here too, not as the system-level power flag.
                If Not Floors.Contains(floorKey) Then
                    Return False
                End If
                Return Floors(floorKey).ManualPowerWiringFlag
            Else
                Return _manualPowerWiringFlag
            End If
        End Get
        Set(value As Boolean)
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
                ' An unknown key makes the setter do nothing.
                If Not Floors.Contains(floorKey) Then
                Else
                    Dim theFloor = Floors(floorKey)
                    theFloor.ManualPowerWiringFlag = value
                End If
            Else
                _manualPowerWiringFlag = value
            End If
        End Set
    End Property

    Public Property PowerWiringCreateCount As Integer
        Get
            Return _powerWiringCreateCount
        End Get
        Set(value As Integer)
            _powerWiringCreateCount = value
        End Set
    End Property

    ''' <summary>
    ''' 結線方式を保持して微調整
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PowerSupplyWiringTypeKey As GlobalModule.PowerSupplyWiringTypeKeys
        Get
            ' Shares its field with PowerSupplyWiringType, so setting either property changes what
            ' both return.
            Return _powerSupplyWiringTypeKey
        End Get
        Set(value As GlobalModule.PowerSupplyWiringTypeKeys)
            _powerSupplyWiringTypeKey = value
        End Set
    End Property

    Public ReadOnly Property PowerWires As PowerWires
        Get
            Return _powerWires
        End Get
    End Property

    Public ReadOnly Property PowerSwitches As PowerSwitches
        Get
            Return _powerSwitches
        End Get
    End Property

    Public Property PowerSupplyWiringType As GlobalModule.PowerSupplyWiringTypeKeys
        Get
            ' Reads the same field as PowerSupplyWiringTypeKey.
            Return _powerSupplyWiringTypeKey
        End Get
        Set(value As GlobalModule.PowerSupplyWiringTypeKeys)
            _powerSupplyWiringTypeKey = value
        End Set
    End Property

    Public ReadOnly Property CircuitBreakerDataList As List(Of CircuitBreakerData)
        Get
            Return _circuitBreakerDataList
        End Get
    End Property

    Public ReadOnly Property PowerSupplyTextDataList As List(Of PowerSupplyTextData)
        Get
            Return _powerSupplyTextDataList
        End Get
    End Property

    Public ReadOnly Property PowerDecorationLineDataList As List(Of PowerDecorationLineData)
        Get
            Return _powerDecorationLineDataList
        End Get
    End Property

    Public ReadOnly Property PullBoxDataList As List(Of PullBoxData)
        Get
            Return _pullBoxDataList
        End Get
    End Property

#End Region

#Region "追加冷媒量"

    ''' <summary>
    ''' 追加冷媒量
    ''' </summary>
    ''' <param name="totalCharge">初期充填量を含める場合True</param>
    Public ReadOnly Property AdditionalChargeAmount(Optional ByVal totalCharge As Boolean = False) As Double
        Get
            Dim result As Double
            ' LC and RAC systems both go to GetLCRefrigerant, IMS goes to GetIMSRefrigerant, and
            ' every other system is priced from the outdoor master's charge pattern.
            If IsLC OrElse IsRAC Then
                result = CDbl(GetLCRefrigerant(totalCharge))
            ElseIf IsIMS Then
                result = CDbl(GetIMSRefrigerant(totalCharge))
            Else
                Dim patternKey As GlobalModule.AddChargePatternKeys = GlobalModule.AddChargePatternKeys.none
                Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
                ' With no outdoor master the result is 0. The initial charge is not added either,
                ' even when totalCharge is True.
                If ouMaster Is Nothing Then
                    result = 0
                Else
                    patternKey = CType(ouMaster.AddChargePattern, GlobalModule.AddChargePatternKeys)
                    ' Starts from the division's coefficient, or 0 with no division, and uses the
                    ' outdoor master's own coefficient instead when that is not zero. Only the
                    ' SMMS_e, SHRM_e and Mini_MCY_MAP branches use it.
                    Dim calcCoef As Decimal = If(_systemDivision IsNot Nothing, _systemDivision.AddChargeCalcCoef, 0D)
                    If ouMaster.AddChargeCalcCoef <> 0 Then
                        calcCoef = ouMaster.AddChargeCalcCoef
                    End If
                    Dim amount As Double = 0
                    ' A pattern not listed here, including none, leaves amount at 0 before the
                    ' later adjustments.
                    Select Case patternKey
                        Case GlobalModule.AddChargePatternKeys.SMMS_e
                            ' Multiplication binds first, so calcCoef scales only the tube term.
                            ' With outdoor 2, indoor 1, tube 10 and coefficient 1.2, the result is
                            ' 2 + 1 + 12 = 15.
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountIndoorUnit(False) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) * calcCoef)
                        Case GlobalModule.AddChargePatternKeys.Mini
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none))
                        Case GlobalModule.AddChargePatternKeys.Sideblow
                            amount = CDbl(AdditionalChargeAmountOdu_Sideblow() + AdditionalChargeAmountIndoorUnit(True) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none))
                            ' For MiNi_SMMS_R32 the whole Sideblow sum is scaled by the division
                            ' coefficient. The outdoor master's override is not used here.
                            If _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.MiNi_SMMS_R32 AndAlso _systemDivision.AddChargeCalcCoef <> 0 Then
                                amount *= CDbl(_systemDivision.AddChargeCalcCoef)
                            End If
                        Case GlobalModule.AddChargePatternKeys.SideblowR32VRF
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none))
                        Case GlobalModule.AddChargePatternKeys.SMMS_7
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none))
                        Case GlobalModule.AddChargePatternKeys.SHRM_e
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) * calcCoef)
                        Case GlobalModule.AddChargePatternKeys.Mini_MCY_MAP
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) * calcCoef)
                        Case GlobalModule.AddChargePatternKeys.RefrigerantSaving
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none))
                        Case GlobalModule.AddChargePatternKeys.SMMS_u
                            Dim systemCount As Integer = 1
                            ' For a large PAC with detail data, the outdoor term is counted once
                            ' per system. Otherwise systemCount stays 1.
                            If isLargePAC AndAlso _largePACDetail IsNot Nothing Then
                                systemCount = _largePACDetail.SystemCount
                            End If
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() * systemCount + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmount_SMMS_u_Table4())
                        Case GlobalModule.AddChargePatternKeys.SHRM_A_2pipe, GlobalModule.AddChargePatternKeys.SHRM_A_3pipe
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmount_SMMS_u_Table4())
                        Case GlobalModule.AddChargePatternKeys.SMMS_Infinity
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey))
                        Case GlobalModule.AddChargePatternKeys.LargePAC
                            ' Same per-system multiplication as the SMMS_u branch, defaulting to 1
                            ' when there is no detail data.
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() * If(_largePACDetail IsNot Nothing, _largePACDetail.SystemCount, 1) + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey))
                        Case GlobalModule.AddChargePatternKeys.SHRMu_Euro
                            Dim tubeCoef As Decimal = 1.3D
                            ' The tube coefficient falls from 1.3 to 1.2 once the cooling ratio
                            ' reaches 1.35. A tube term of 10 adds 13 at a ratio of 1.30 and 12 at
                            ' a ratio of 1.40.
                            If Me.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) >= 1.35 Then
                                tubeCoef = 1.2D
                            End If
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) * tubeCoef + AddChargeIndoorUnit_New(patternKey) + AdditionalChargeAmount_SHRM_u_Table4(True))
                        Case GlobalModule.AddChargePatternKeys.SMu_R32JP
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey) + AddCharge_SM_uR32JP_Table4())
                        Case GlobalModule.AddChargePatternKeys.SMMS_Flexi
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AdditionalChargeAmount_SMMS_Flexi_Table3())
                        Case GlobalModule.AddChargePatternKeys.SMmini_R32
                            amount = CDbl(AdditionalChargeAmountOutdoorUnit() + AdditionalChargeAmountTube(patternKey, GlobalModule.AddChargePipePosition.none) + AddChargeIndoorUnit_New(patternKey) + AddCharge_SMminiR32_Table4())
                    End Select
                    ' The super-slim duct amount is added before the clamp, so a negative value
                    ' from it can pull the total down to zero but not below.
                    amount += AmountRefrigerantbySuperSlimDuct()
                    ' The floor at 0 is applied before the indoor-unit refrigerant and the initial
                    ' charge are added, so those two are always added in full.
                    If amount < 0 Then
                        amount = 0
                    End If
                    amount += CDbl(IndoorUnitsAddRfrigerant(patternKey))
                    If totalCharge Then
                        ' For a large PAC the initial charge is counted once per system. For
                        ' example, an initial charge of 5 with 3 systems adds 15.
                        If isLargePAC AndAlso _largePACDetail IsNot Nothing Then
                            amount += CDbl(ouMaster.InitialRefrigerant * _largePACDetail.SystemCount)
                        Else
                            amount += CDbl(ouMaster.InitialRefrigerant)
                        End If
                    End If
                    result = amount
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 大型PACの分割冷媒情報
    ''' </summary>
    Public Function GetLargePac_SplitRefInfo() As List(Of GlobalModule.LargePAC_SplitRefInfo)
        ' Returns one entry for each of PacMainTube_1 to PacMainTube_3 that exists. The list is
        ' empty when the system is not a large PAC, has no detail data or has no outdoor master.
        Dim result As New List(Of GlobalModule.LargePAC_SplitRefInfo)
        If isLargePAC AndAlso _largePACDetail IsNot Nothing Then
            Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
            If ouMaster IsNot Nothing Then
                Dim patternKey As GlobalModule.AddChargePatternKeys = GlobalModule.AddChargePatternKeys.none
                patternKey = CType(ouMaster.AddChargePattern, GlobalModule.AddChargePatternKeys)
                Dim indoorCharge As Decimal
                ' The indoor charge is split evenly over the systems: 3.0 over 2 systems gives 1.5
                ' per entry. With SystemCount 0 the Decimal stays at its default of 0.
                If _largePACDetail.SystemCount <> 0 Then
                    indoorCharge = AddChargeIndoorUnit_New(patternKey) / _largePACDetail.SystemCount
                End If
                If PacMainTube_1 IsNot Nothing Then
                    Dim info1 As New GlobalModule.LargePAC_SplitRefInfo
                    info1.OuModelName = ouMaster.ModelName
                    info1.OuInithiaiCharge = ouMaster.InitialRefrigerant
                    info1.AddCharge = ouMaster.CorrectRefrigerant
                    info1.AddCharge += indoorCharge
                    ' The per-length rate is looked up from the liquid pipe size and the charge
                    ' pattern, then multiplied by the tube length and added to the correction
                    ' charge and the indoor share.
                    info1.AddCharge += FixedDatas.GetAddRefByLiquidDiameter(PacMainTube_1.GetPipeSize().Liquid, patternKey, GlobalModule.AddChargePipePosition.none) * PacMainTube_1.Length
                    result.Add(info1)
                End If
                If PacMainTube_2 IsNot Nothing Then
                    Dim info2 As New GlobalModule.LargePAC_SplitRefInfo
                    info2.OuModelName = ouMaster.ModelName
                    info2.OuInithiaiCharge = ouMaster.InitialRefrigerant
                    info2.AddCharge = ouMaster.CorrectRefrigerant
                    info2.AddCharge += indoorCharge
                    info2.AddCharge += FixedDatas.GetAddRefByLiquidDiameter(PacMainTube_2.GetPipeSize().Liquid, patternKey, GlobalModule.AddChargePipePosition.none) * PacMainTube_2.Length
                    result.Add(info2)
                End If
                If PacMainTube_3 IsNot Nothing Then
                    Dim info3 As New GlobalModule.LargePAC_SplitRefInfo
                    info3.OuModelName = ouMaster.ModelName
                    info3.OuInithiaiCharge = ouMaster.InitialRefrigerant
                    info3.AddCharge = ouMaster.CorrectRefrigerant
                    info3.AddCharge += indoorCharge
                    info3.AddCharge += FixedDatas.GetAddRefByLiquidDiameter(PacMainTube_3.GetPipeSize().Liquid, patternKey, GlobalModule.AddChargePipePosition.none) * PacMainTube_3.Length
                    result.Add(info3)
                End If
            End If
        End If
        Return result
    End Function

    Private Function GetLCRefrigerant(Optional ByVal totalCharge As Boolean = False) As Decimal
        Dim result As Decimal = 0
        Dim lcData As FixedDatas.LCDetailData
        Dim branchLength As Decimal
        Dim chargelessBeta As Decimal
        ' Requires at least one outdoor unit with a typical unit and a master. Otherwise the
        ' calculation is skipped and only the clamp and initial charge apply.
        If _outdoorUnits.Count > 0 AndAlso _outdoorUnits.Typical IsNot Nothing AndAlso _outdoorUnits.Typical.Master IsNot Nothing Then
            lcData = Nothing
            ' GetLCDetailData fills lcData. If it returns False, the tube loop never runs and
            ' result stays 0.
            If GetLCDetailData(lcData, _outdoorUnits.Typical.Master.Key, -1) Then
                branchLength = 0
                For Each aTube As Tube In _tubes
                    ' Tubes with no length or no connection at either end are skipped. Only the
                    ' first in-item and first out-item decide how a tube is classified.
                    If aTube.Length > 0 AndAlso aTube.InItems.Count > 0 AndAlso aTube.OutItems.Count > 0 Then
                        Dim inType As ObjectTypeKeys = GlobalModule.GetObjectType(aTube.InItems(0))
                        Dim outType As ObjectTypeKeys = GlobalModule.GetObjectType(aTube.OutItems(0))
                        ' Select Case True takes the first case that matches. A main tube leaving
                        ' the outdoor unit is charged at alpha even if it ends at an indoor unit.
                        Select Case True
                            Case inType = ObjectTypeKeys.室外機 AndAlso aTube.IsMainTube
                                ' Only the length past ChargelessLength is charged, and a shorter
                                ' tube subtracts. With alpha 0.05, length 30 and chargeless 20, it
                                ' adds 0.5. A length of 10 subtracts 0.5 instead.
                                result += lcData.CalcAlpha * (aTube.Length - lcData.ChargelessLength)
                            Case outType = ObjectTypeKeys.室内機
                                ' Double-twin layouts charge each indoor-unit tube at gamma. Other
                                ' layouts add its length to branchLength, which is charged at beta
                                ' later.
                                If LcType = GlobalModule.LCType.SplitDoubleTwin Then
                                    result += lcData.CalcGamma * aTube.Length
                                Else
                                    branchLength += aTube.Length
                                End If
                            ' Tubes between two branch pipes count only for double-twin layouts.
                            ' In other layouts they add nothing.
                            Case inType = ObjectTypeKeys.分岐菅 AndAlso outType = ObjectTypeKeys.分岐菅
                                If LcType = GlobalModule.LCType.SplitDoubleTwin Then
                                    branchLength += aTube.Length
                                End If
                        End Select
                    End If
                Next
                chargelessBeta = lcData.ChargelessBeta
                Select Case LcType
                    Case GlobalModule.LCType.SplitTwin, GlobalModule.LCType.SplitDoubleTwin
                        ' A stored chargeless beta of 0 is replaced with 4 for twin and
                        ' double-twin layouts and with 6 for triple layouts. Other layouts keep 0.
                        If chargelessBeta = 0 Then
                            chargelessBeta = 4
                        End If
                    Case GlobalModule.LCType.SplitTriple
                        If chargelessBeta = 0 Then
                            chargelessBeta = 6
                        End If
                End Select
                ' With beta 0.02, a branch length of 10 and a chargeless beta of 4, this adds
                ' 0.12. A branch length below the allowance subtracts.
                result += lcData.CalcBeta * (branchLength - chargelessBeta)
            End If
        End If
        ' The floor at zero applies to the whole sum, so main-tube or branch deductions never make
        ' the charge negative.
        If result < 0 Then
            result = 0
        End If
        ' The initial charge is added after the clamp, so it is always added in full when
        ' totalCharge is True.
        If totalCharge AndAlso _outdoorUnits.Typical IsNot Nothing AndAlso _outdoorUnits.Typical.Master IsNot Nothing Then
            result += _outdoorUnits.Typical.Master.InitialRefrigerant
        End If
        Return result
    End Function

    Private Function GetIMSRefrigerant(Optional ByVal totalCharge As Boolean = False) As Decimal
        Dim result As Decimal = 0
        Dim ouMaster As FixedOutdoorUnit
        Dim totalLength As Decimal
        If _outdoorUnits.Count > 0 AndAlso _outdoorUnits.Typical IsNot Nothing AndAlso _outdoorUnits.Typical.Master IsNot Nothing Then
            ouMaster = _outdoorUnits.Typical.Master
            totalLength = 0
            ' Every tube is summed, whatever its role, length or connections.
            For Each aTube As Tube In _tubes
                totalLength += aTube.Length
            Next
            ' Only the length beyond ChargelessLength is charged. A total of 25, a chargeless
            ' length of 15 and a rate of 0.02 give 0.2. A total of 15 or less gives 0.
            If totalLength > ouMaster.ChargelessLength Then
                result = ouMaster.CorrectRefrigerant * (totalLength - ouMaster.ChargelessLength)
            End If
            If result < 0 Then
                result = 0
            End If
            ' The initial charge is added only inside the outdoor-unit block, so a system with no
            ' typical master returns 0 even when totalCharge is True.
            If totalCharge Then
                result += ouMaster.InitialRefrigerant
            End If
        End If
        Return result
    End Function

#End Region

End Class
