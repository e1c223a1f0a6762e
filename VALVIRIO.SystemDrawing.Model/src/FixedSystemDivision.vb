''' <summary>
''' Holds one row of the fixed system-division master table and answers questions about it.
''' ReadFieldXML fills the protected fields from a DataTable row, using the FixedDatas read helpers
''' with per-column defaults, and the read-only properties expose those fields afterwards. The
''' system category and subcategory keys drive several derived flags. For the standard SMMS u2
''' renewal categories, isSMSu_Renewal swaps what PipingTableKey and PipingTableKey_Renewal return
''' and forces IsRenewal to False. Usable tests a TubingSystem against this division's frequency,
''' the system's assigned division and each indoor unit's allowed divisions. SetLanguageText
''' overwrites the division name from the shared text dictionary, so ToString shows whatever
''' language was applied last.
''' </summary>
<Serializable()> _
Public Class FixedSystemDivision
    Inherits DataFixedKeyObjectItemBase(Of FixedSystemDivisions, Integer, FixedSystemDivision) '*1
    Public Const AllFreshAirKey As Integer = 103
    Public Const AllFreshAir603Key As Integer = 603
    ''' <summary>
    ''' Repeats the values of AllFreshAirKey and AllFreshAir603Key as literals rather than
    ''' referencing the constants, so a change to either constant must be copied here by hand.
    ''' </summary>
    Private Shared AllFreshAirKeyList As New List(Of Integer) From {103, 603}
    ' FlexAir concentrate divisions: not set by this program's data.
    Public Enum Capability_Concentrate
        ''' <summary>
        ''' Each of these single-member enums carries only the value -1.
        ''' </summary>
        Fixed_ID = -1
    End Enum
    Public Enum ConnectIU_Concentrate
        Fixed_ID = -1
    End Enum
    Public Enum FlexAir_Concentrate
        Fixed_ID = -1
    End Enum
    Public Enum LS_Concentrate
        Fixed_ID = -1
    End Enum
    ' Indoor unit division kinds for high ambient: not set by this program's data.
    Public Enum SystemDivisionType
        DX_HiAmb = -1
        DX = -2
    End Enum

#Region "Fields"

    ''' <summary>
    ''' Read by Usable. Zero or a negative value means any document cycle is accepted; a positive
    ''' value must equal the document's Cycle exactly. ReadFieldXML does not assign this or any
    ''' other public field in this region, so each keeps its initializer unless code outside this
    ''' class sets it.
    ''' </summary>
    Public FrequencyKey As Integer = 0
    ''' <summary>
    ''' IsCustom returns the negation of this flag, so a division left at the default False counts
    ''' as custom.
    ''' </summary>
    Public IsMulti As Boolean = False
    Public IsSuperEspacio As Boolean = False
    Public TubingTableKey As Integer = 0
    Public MaxOutdoorUnits As Integer = 0
    Public ImageKey As String = ""
    Public IceThermalStorageUnitBitFlg As Integer = 0
    Public IceThemalStorageUnitModeKey As Integer = 0
    Public BranchGroupKey As Integer
    Public BranchGroupKey2 As Integer
    Public HeaderBranchGroupKey As Integer = 0
    Public SolenoidValveGroupKey As Integer = 0
    Public CompoundSolenoidValveGroupKey As Integer = 0
    Public BallValveGroupKey As Integer
    Public AllowTriple As Boolean = False
    Public ActualCapacityCancel As Boolean = False
    Public FrostHeatRevisionCategoryKey As Integer = 0
    Public CoolOnly As Boolean = False
    Public AddChargeIndex As Integer = 0
    Public IsInverter As Boolean = False
    Public ShowTubingLengthOver90mMessage As Boolean = False
    Public MainUnitKey As Integer = 0
    Public BalancePipeSize As String = "9.52"
    Public AttachedBranchIndex As Integer = 0
    Public AttachedRAPValveIndex As Integer = 0
    Public MaxMainTubeLength As Double = 0
    Public MaxFirstBranchLongestShortest As Double = 0
    Public AlertFirstBranchLongestShortest As Double = 0
    Public MaxBranchToIndoor As Double = 0
    Public MaxLimitDensity As Double = 0
    Public DoubleTwinGasPipeSize As Decimal
    Public DoubleTwinLiquidPipeSize As Decimal
    ''' <summary>
    ''' In VB the declared bound is the upper index, so this array has four elements, indexed 0 to
    ''' 3.
    ''' </summary>
    Public MaxRefrigerantAmount(3) As Double
    Public IsOldProducts As Boolean = False
    Public AutoCreationReducer As Boolean = False
    Public AutoGrouping As Boolean = False
    Public Renewal As Boolean = False
    Public WaterHeatSource As Boolean = False
    Public MaxOutdoorPipingLongestShortest As Integer = 0
    ''' <summary>
    ''' Stays Nothing unless assigned from outside this class, so readers must check for Nothing
    ''' before using it.
    ''' </summary>
    Public SystemAddChargeList As Dictionary(Of Integer, Decimal) = Nothing
    Public TubeSizeDirectInput As Boolean = False
    Public LengthCheckGroupKey As LengthCheckGorupKeys = LengthCheckGorupKeys.None
    Public BranchSeriesKeyForOutdoorUnit As GlobalModule.JointSeriesKeys = GlobalModule.JointSeriesKeys.None
    Public BranchSeriesKeyForOther As GlobalModule.JointSeriesKeys = GlobalModule.JointSeriesKeys.None
    Public FolderName As String = ""
    Public ForbidAloneIndoorUnit As Boolean = False
    Public ModelNameHeader As String = ""

    Protected _order As Integer = 0
    Protected _systemModelKey As Integer
    Protected _textID As Integer
    Protected _divisionName As String
    Protected _hideFlag As Boolean
    Protected _refrigerantType As RefrigerantTypeKeys = RefrigerantTypeKeys.None '*H4
    Protected _addChargeCalcCoef As Decimal                   '*H4
    Protected _is3way As Boolean = False

    Protected _pipingTabaleKey As Integer

    Protected _imageName As String
    Protected _cadNameSys As String
    Protected _cadNameFloor As String

    Protected _maxOUCount As Integer

    Protected _coolIndoorDB As Decimal
    Protected _coolIndoorWB As Decimal
    Protected _coolOutdoorDB As Decimal
    Protected _heatIndoorDB As Decimal
    Protected _heatOutdoorDB As Decimal
    Protected _heatOutdoorWB As Decimal

    ''' <summary>
    ''' Zero doubles as the "no data" marker. A real reading of 0 therefore cannot be told apart
    ''' from a missing one, and ReadFieldXML uses exactly that test on CoolOuDBMaxPro to decide
    ''' whether to fall back to the standard values.
    ''' </summary>
    Public Const DIAGONAL_NODATA As Decimal = 0                 '当該ポイントのデータが無い場合0
    'Add 2021/01 (ACE#903)
    Protected _coolOuDBMin As Decimal                           '冷房運転時外気DB範囲（下限）
    Protected _coolOuDBMax As Decimal                           '冷房運転時外気DB範囲（上限）
    Protected _coolIuWBMin As Decimal                           '冷房運転時室内WB範囲（下限）
    Protected _coolIuWBMax As Decimal                           '冷房運転時室内WB範囲（上限）
    Protected _heatIuDBMin As Decimal                           '暖房運転時室内DB範囲（下限）
    Protected _heatIuDBMax As Decimal                           '暖房運転時室内DB範囲（上限）
    Protected _heatOuWBMin As Decimal                           '暖房運転時外気WB範囲（下限）
    Protected _heatOuWBMax As Decimal                           '暖房運転時外気WB範囲（上限）
    ''' <summary>
    ''' The 999999 initializer survives only when the CoolIuDBMin or CoolIuDBMax column is absent
    ''' from the table, because ReadFieldXML reads these two under a Columns.Contains guard.
    ''' </summary>
    Protected _coolIuDBMin As Decimal = 999999                         '冷房運転時室内DB範囲（下限）AutoDefaultTextにて使用'
    Protected _coolIuDBMax As Decimal = 999999                         '冷房運転時室内DB範囲（上限）AutoDefaultTextにて使用'
    'End Add 2021/01 (ACE#903)
    Protected _diagonalUpperRightIWB1 As Decimal = DIAGONAL_NODATA
    Protected _diagonalUpperRightODB2 As Decimal = DIAGONAL_NODATA
    ''' <summary>
    ''' The four Pro fields are loaded either from their own Pro columns or, when CoolOuDBMaxPro
    ''' reads as 0, copied from the standard CoolOuDBMax, CoolIuWBMax and diagonal columns.
    ''' </summary>
    Protected _coolOuDBMaxPro As Decimal = DIAGONAL_NODATA
    Protected _coolIuWBMaxPro As Decimal = DIAGONAL_NODATA
    Protected _diagonalUpperRightIWB1Pro As Decimal = DIAGONAL_NODATA
    Protected _diagonalUpperRightODB2Pro As Decimal = DIAGONAL_NODATA

    '/*Start 新外調対応新規 20220816*/
    Protected _intakeAirCoolWBMin As Decimal                  '外調空調運転時吸込空気（冷却運転時）WB範囲（下限）
    Protected _intakeAirCoolWBMax As Decimal                  '外調空調運転時吸込空気（冷却運転時）WB範囲（上限）
    Protected _intakeAirHeatDBMin As Decimal                  '外調空調運転時吸込空気（加熱運転時）DB範囲（下限）
    Protected _intakeAirHeatDBMax As Decimal                  '外調空調運転時吸込空気（加熱運転時）DB範囲（上限）
    Protected _outsideCoolWB As Decimal                       '外調空調運転時外気（冷却運転時）WB
    Protected _outsideHeatDB As Decimal                       '外調空調運転時外気（加熱運転時）DB

    Protected _intakeAirCoolDBMin As Decimal                  '外調空調運転時吸込空気（冷却運転時）DB範囲（下限）
    Protected _intakeAirCoolDBMax As Decimal                  '外調空調運転時吸込空気（冷却運転時）DB範囲（上限）
    Protected _intakeAirRHMin As Decimal                      '外調空調運転時吸込空気（冷却運転時）RH範囲（下限）
    Protected _intakeAirRHMax As Decimal                      '外調空調運転時吸込空気（冷却運転時）RH範囲（上限）
    Protected _outsideCoolDB As Decimal                       '外調空調運転時外気（冷却運転時）DB
    '/*End 新外調対応新規 20220816*/


    Protected _systemCheck_AllFreshAir As Integer = 0 'ＦＣ－３点警告機能の復旧
    Protected _systemCheck_DDC As Integer = 0
    Protected _underCentralIndoorCount As Integer '*1(集中コントローラー配下台数(0 or Null:配下に集中コントローラー不可)(ex.4の場合"0,1,2,3,4")*)

    ''' <summary>
    ''' Together with _systemSubCategoryKey, this drives IsUtypeSystem, isSMSu_Renewal and IsSHRM_u.
    ''' The subcategory alone drives IsFreshAir and IsDDC.
    ''' </summary>
    Protected _systemCategoryKey As SystemTypeKeys = SystemTypeKeys.None 'ADD 2017/06/29
    ''' <summary>
    ''' The Standard initializer is always replaced in ReadFieldXML. When the column reads as 0, the
    ''' field becomes whichever enum member has the value 0.
    ''' </summary>
    Protected _systemSubCategoryKey As SystemSubCategoryKeys = SystemSubCategoryKeys.Standard 'ADD 2017/06/29

    Protected _isRenewal As Boolean = False 'add 2018/10/18

    Protected _promodeOnly As Boolean = False
    ''' <summary>
    ''' Keeps TypeOld_1 when the table has no AgeNumber column, because that read is guarded.
    ''' </summary>
    Protected _ageNumber As GlobalModule.AgeNumber = GlobalModule.AgeNumber.TypeOld_1 'CHG 2020/11/24
    Protected _phase As GlobalModule.PhaseKeys
    Protected _minCoolCapacity As Decimal
    Protected _maxCoolCapacity As Decimal
    Protected _propertyKey As SystemDivisionPropertyKey
    Protected _enableAgeNumber As Boolean
    ''' <summary>
    ''' Nothing until ReadFieldXML builds it. UnusedFSSeries checks for Nothing before use.
    ''' </summary>
    Protected _unusedFSSeries As List(Of Integer) 'ADD 2019/03/01

    ''' <summary>
    ''' Both renewal keys stay 0 unless the table has a PipingTableKey_Renewal column;
    ''' SystemCheckTableKey_Renewal is read under that same single check.
    ''' </summary>
    Protected _pipingTableKey_Renewal As Integer = 0
    Protected _systemCheckTableKey_Renewal As Integer = 0

    ''' <summary>
    ''' Neither dictionary is assigned in this class. Accessories and TotalHeadExchangeUnits return
    ''' these same references, and callers can also reach them directly because the fields are
    ''' public.
    ''' </summary>
    Public _accessories As Dictionary(Of Integer, FixedControllerBase) = Nothing 'ADD 2020/01/16
    Public _totalHeadExchangeUnits As Dictionary(Of Integer, FixedIndoorUnit) = Nothing 'CAS2021010043
#End Region

#Region "Properties"

    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property

    Public ReadOnly Property SystemModelKey() As Integer
        Get
            Return _systemModelKey
        End Get
    End Property

    Public ReadOnly Property TextID() As Integer
        Get
            Return Me._textID
        End Get
    End Property

    Public ReadOnly Property DivisionName() As String
        Get
            Return _divisionName
        End Get
    End Property

    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property

    Public ReadOnly Property RefrigerantType() As RefrigerantTypeKeys '*H4
        Get
            Return Me._refrigerantType
        End Get
    End Property

    ''' <summary>
    ''' Plain equality with the loaded refrigerant type. A division whose type read as None accepts
    ''' only None.
    ''' </summary>
    Public Function CanSelectRefrigerantType(ByVal refrigerantType As RefrigerantTypeKeys) As Boolean
        Return Me._refrigerantType = refrigerantType
    End Function

    Public ReadOnly Property AddChargeCalcCoef() As Decimal           '*H4
        Get
            Return Me._addChargeCalcCoef
        End Get
    End Property

    Public ReadOnly Property Is3way() As Boolean
        Get
            Return _is3way
        End Get
    End Property

    ''' <summary>
    ''' For standard SMMS u2 renewal divisions, the two piping keys trade places. With the
    ''' PipingTabaleKey column at 10 and PipingTableKey_Renewal at 20, this property returns 20 and
    ''' PipingTableKey_Renewal returns 10; every other division gets 10 and 20.
    ''' </summary>
    Public ReadOnly Property PipingTableKey() As Integer
        Get
            ' isSMSu_Renewal has no As clause and so returns Object; the If relies on VB
            ' converting the boxed Boolean.
            If isSMSu_Renewal Then
                Return _pipingTableKey_Renewal 'ADD 2018/10/18
            End If
            Return _pipingTabaleKey
        End Get
    End Property

    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

    Public ReadOnly Property CadNameSys() As String
        Get
            Return Me._cadNameSys
        End Get
    End Property

    Public ReadOnly Property CadNameFloor() As String
        Get
            Return Me._cadNameFloor
        End Get
    End Property

    Public ReadOnly Property MaxOUCount() As Integer
        Get
            Return Me._maxOUCount
        End Get
    End Property

    Public ReadOnly Property CoolOuDBMin() As Decimal
        Get
            Return Me._coolOuDBMin
        End Get
    End Property

    Public ReadOnly Property CoolOuDBMax() As Decimal
        Get
            Return Me._coolOuDBMax
        End Get
    End Property

    Public ReadOnly Property CoolIuWBMin() As Decimal
        Get
            Return Me._coolIuWBMin
        End Get
    End Property

    Public ReadOnly Property CoolIuWBMax() As Decimal
        Get
            Return Me._coolIuWBMax
        End Get
    End Property

    Public ReadOnly Property HeatIuDBMin() As Decimal
        Get
            Return Me._heatIuDBMin
        End Get
    End Property

    Public ReadOnly Property HeatIuDBMax() As Decimal
        Get
            Return Me._heatIuDBMax
        End Get
    End Property

    Public ReadOnly Property HeatOuWBMin() As Decimal
        Get
            Return Me._heatOuWBMin
        End Get
    End Property

    Public ReadOnly Property HeatOuWBMax() As Decimal
        Get
            Return Me._heatOuWBMax
        End Get
    End Property

    Public ReadOnly Property CoolIuDBMin() As Decimal
        Get
            Return Me._coolIuDBMin
        End Get
    End Property

    Public ReadOnly Property CoolIuDBMax() As Decimal
        Get
            Return Me._coolIuDBMax
        End Get
    End Property

    ''' <summary>
    ''' A value of 0 (DIAGONAL_NODATA) means the table has no diagonal point for this division.
    ''' </summary>
    Public ReadOnly Property DiagonalUpperRightIWB1() As Decimal
        Get
            Return Me._diagonalUpperRightIWB1
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightODB2() As Decimal
        Get
            Return Me._diagonalUpperRightODB2
        End Get
    End Property

    'Add 2019.07.04 --->>>
    Public ReadOnly Property CoolOuDBMaxPro() As Decimal
        Get
            Return Me._coolOuDBMaxPro
        End Get
    End Property

    Public ReadOnly Property CoolIuWBMaxPro() As Decimal
        Get
            Return Me._coolIuWBMaxPro
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightIWB1Pro() As Decimal
        Get
            Return Me._diagonalUpperRightIWB1Pro
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightODB2Pro() As Decimal
        Get
            Return Me._diagonalUpperRightODB2Pro
        End Get
    End Property
    'Add 2019.07.04 <<<---

#Region "外調新規対応 添加 20220816"
    Public ReadOnly Property IntakeAirCoolWBMin() As Decimal
        Get
            Return Me._intakeAirCoolWBMin
        End Get
    End Property

    Public ReadOnly Property IntakeAirCoolWBMax() As Decimal
        Get
            Return Me._intakeAirCoolWBMax
        End Get
    End Property

    Public ReadOnly Property IntakeAirHeatDBMin() As Decimal
        Get
            Return Me._intakeAirHeatDBMin
        End Get
    End Property

    Public ReadOnly Property IntakeAirHeatDBMax() As Decimal
        Get
            Return Me._intakeAirHeatDBMax
        End Get
    End Property

    Public ReadOnly Property OutsideCoolWB() As Decimal
        Get
            Return Me._outsideCoolWB
        End Get
    End Property

    Public ReadOnly Property OutsideHeatDB() As Decimal
        Get
            Return Me._outsideHeatDB
        End Get
    End Property

    '【ACE】空調システム区分マスタ内容変更及び一部のシステム選択時の制約追加

    Public ReadOnly Property IntakeAirCoolDBMin() As Decimal
        Get
            Return Me._intakeAirCoolDBMin
        End Get
    End Property

    Public ReadOnly Property IntakeAirCoolDBMax() As Decimal
        Get
            Return Me._intakeAirCoolDBMax
        End Get
    End Property

    Public ReadOnly Property IntakeAirRHMin() As Decimal
        Get
            Return Me._intakeAirRHMin
        End Get
    End Property

    Public ReadOnly Property IntakeAirRHMax() As Decimal
        Get
            Return Me._intakeAirRHMax
        End Get
    End Property

    Public ReadOnly Property OutsideCoolDB() As Decimal
        Get
            Return Me._outsideCoolDB
        End Get
    End Property
#End Region

    Public ReadOnly Property UnderCentralIndoorCount() As Integer '集中コントローラー配下台数
        Get
            Return _underCentralIndoorCount
        End Get
    End Property

    Public ReadOnly Property SystemCategoryKey() As SystemTypeKeys
        Get
            Return _systemCategoryKey
        End Get
    End Property

    Public ReadOnly Property SystemSubCategoryKey() As SystemSubCategoryKeys
        Get
            Return _systemSubCategoryKey
        End Get
    End Property

    ''' <summary>
    ''' Standard SMMS u2 renewal divisions always report False here, even when their isRenewal
    ''' column is True; every other division reports the column value.
    ''' </summary>
    Public ReadOnly Property IsRenewal() As Boolean
        Get
            If isSMSu_Renewal Then
                Return False
            Else
                Return _isRenewal
            End If
        End Get
    End Property

    ''' <summary>
    ''' As the Default property, this lets callers index the object itself with a renewal type. It
    ''' returns False for every argument.
    ''' </summary>
    Default Public ReadOnly Property isRenewalMainPipeOnly(ByVal RenewalType As JPMini_RenewalType) As Boolean 'add 2019/06/25 for JP mini
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns False for every division.
    ''' </summary>
    Public ReadOnly Property IsJPmini_1fan() As Boolean 'add 2019/12/05 for CAS2019110003
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True only when both conditions hold: the category is one of the listed u-type categories,
    ''' and the subcategory is Standard. For example, category SHRM_u with subcategory AllFreshAir
    ''' falls through to False.
    ''' </summary>
    Public ReadOnly Property IsUtypeSystem() As Boolean 'add 2020/03/04
        Get 'ADD 2017/07/03'
            Select Case _systemCategoryKey
                Case SystemTypeKeys.XCT_HeatPump,
                     SystemTypeKeys.SMMS_u_SystemCategory,
                     SystemTypeKeys.SMMS_u_HiCOP_SystemCategory,
                     SystemTypeKeys.SMMS_u2series,
                     SystemTypeKeys.SMMS_u2series_HiCOP,
                     SystemTypeKeys.SMMS_u2series_Renewal,
                     SystemTypeKeys.SMMS_u2series_Renewal_HiCOP,
                     SystemTypeKeys.SM_u_Flex_HiEff,
                     SystemTypeKeys.SM_u_Flex_HiEff_S,
                     SystemTypeKeys.SM_u_Flex_ColdRegion,
                     SystemTypeKeys.SMMS_u_Classic_SystemCategory,
                     SystemTypeKeys.SHRM_u ' ADD 2019/08/20
                    If _systemSubCategoryKey = SystemSubCategoryKeys.Standard Then
                        Return True
                    End If
            End Select
            Return False
        End Get 'ADD 2017/07/03'
    End Property

    ''' <summary>
    ''' Declared without an As clause, so callers receive a boxed Boolean as Object. Both listed
    ''' renewal categories also require the Standard subcategory.
    ''' </summary>
    Public ReadOnly Property isSMSu_Renewal()
        Get
            Select Case _systemCategoryKey
                Case SystemTypeKeys.SMMS_u2series_Renewal, SystemTypeKeys.SMMS_u2series_Renewal_HiCOP
                    If _systemSubCategoryKey = SystemSubCategoryKeys.Standard Then
                        Return True
                    End If
            End Select
            Return False
        End Get
    End Property
    Public ReadOnly Property PromodeOnly() As Boolean
        Get
            Return _promodeOnly
        End Get
    End Property

    Public ReadOnly Property AgeNumber() As GlobalModule.AgeNumber 'ADD 2018/04/24
        Get
            Return _ageNumber
        End Get
    End Property

    ''' <summary>相 (PhaseKeys)</summary>
    Public ReadOnly Property Phase() As GlobalModule.PhaseKeys
        Get
            Return _phase
        End Get
    End Property

    ''' <summary>区分の室外機冷房能力範囲 (MinCoolCapacity 以上 MaxCoolCapacity 未満)</summary>
    Public ReadOnly Property MinCoolCapacity() As Decimal
        Get
            Return _minCoolCapacity
        End Get
    End Property

    Public ReadOnly Property MaxCoolCapacity() As Decimal
        Get
            Return _maxCoolCapacity
        End Get
    End Property

    Public ReadOnly Property PropertyKey() As SystemDivisionPropertyKey
        Get
            Return _propertyKey
        End Get
    End Property

    ''' <summary>経年 (AgeNumber) を選べる区分か</summary>
    Public ReadOnly Property EnableAgeNumber() As Boolean
        Get
            Return _enableAgeNumber
        End Get
    End Property

    Public ReadOnly Property SystemCheck_AllFreshAir() As Integer 'ADD 2017/11/30'
        Get
            Return _systemCheck_AllFreshAir
        End Get
    End Property

    Public ReadOnly Property SystemCheck_DDC() As Integer 'ADD 2017/11/30'
        Get
            Return _systemCheck_DDC
        End Get
    End Property

    ''' <summary>
    ''' Mirror image of PipingTableKey: for standard SMMS u2 renewal divisions it returns the
    ''' ordinary PipingTabaleKey value, otherwise the renewal key.
    ''' </summary>
    Public ReadOnly Property PipingTableKey_Renewal() As Integer 'add 2018/10/18
        Get
            If isSMSu_Renewal Then
                Return _pipingTabaleKey 'add 2018/10/18
            End If
            Return _pipingTableKey_Renewal
        End Get
    End Property

    Public ReadOnly Property SystemCheckTableKey_Renewal() As Integer
        Get
            Return _systemCheckTableKey_Renewal
        End Get
    End Property

    Public ReadOnly Property Accessories() As Dictionary(Of Integer, FixedControllerBase) 'ADD 2020/01/16
        Get
            Return _accessories
        End Get
    End Property



    Public ReadOnly Property TotalHeadExchangeUnits() As Dictionary(Of Integer, FixedIndoorUnit) 'ADD CAS2021010043
        Get
            Return _totalHeadExchangeUnits
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Passes the owning collection and key to the base class. Every field keeps its initializer
    ''' until ReadFieldXML is called with this division's row.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedSystemDivisions, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub


    ''' <summary>
    ''' FreshAirかを調べる '*1
    ''' </summary>
    ''' <returns></returns>
    Public Function IsFreshAir() As Boolean '*1
        ' Reads the subcategory through the property, so only the AllFreshAir subcategory counts;
        ' the AllFreshAir key constants are not consulted here.
        Dim ans As Boolean = False
        'Chg 2020/04/30 Start
        Dim lSystemSubCategoryKey As SystemSubCategoryKeys = SystemSubCategoryKey
        If lSystemSubCategoryKey = SystemSubCategoryKeys.AllFreshAir Then
            ans = True
        End If
        'Chg 2020/04/30 End
        Return ans
    End Function

    ''' <summary>
    ''' True only for the DxKit subcategory.
    ''' </summary>
    Public Function IsDDC() As Boolean 'ADD 2018/01/22
        If SystemSubCategoryKey = SystemSubCategoryKeys.DxKit Then
            Return True
        End If
        Return False
    End Function

#Region "[XMLÇæ]"

    ''' <summary>
    ''' Reads one master row into the fields. dt is passed ByRef but never reassigned. Where a read
    ''' sits under a dt.Columns.Contains guard, an absent column leaves the field's initializer
    ''' rather than the default given to the helper. The steps must run in order: the image-name
    ''' fallback and the Pro fallback both depend on values read earlier in this method.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, _
                                  ByVal dr As DataRow)

        Me._order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        Me._systemModelKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemModelKey", 0)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        Me._divisionName = FixedDatas.ReadFixedDataString(dt, dr, "DivisionName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        If dt.Columns.Contains("AgeNumber") Then 'ADD 2018/04/24
            ' CType on an enum does not validate, so a number with no matching AgeNumber member is
            ' stored as-is.
            _ageNumber = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0), GlobalModule.AgeNumber)
        End If
        ' The same unchecked enum conversion applies here and to Phase, PropertyKey and the two
        ' category keys below.
        Me._refrigerantType = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "RefrigerantType", 0), RefrigerantTypeKeys) '*H4
        _phase = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "Phase", 0), GlobalModule.PhaseKeys)
        _minCoolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "MinCoolCapacity", 0D)
        _maxCoolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCoolCapacity", 0D)
        _propertyKey = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "PropertyKey", 0), SystemDivisionPropertyKey)
        _enableAgeNumber = FixedDatas.ReadFixedDataBoolean(dt, dr, "EnableAgeNumber", False)
        Me._addChargeCalcCoef = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeCalcCoef", 0D)           '*H4
        _is3way = FixedDatas.ReadFixedDataBoolean(dt, dr, "is3way", False)
        _isRenewal = FixedDatas.ReadFixedDataBoolean(dt, dr, "isRenewal", False) 'get pipingtable_renewal
        ' The column name is spelled "PipingTabaleKey" and must match the master data exactly.
        _pipingTabaleKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTabaleKey", 0)

        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        Me._cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        Me._cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        _maxOUCount = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxOUCount", 0)

        _coolIndoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIndoorDB", 0D)
        _coolIndoorWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIndoorWB", 0D)
        _coolOutdoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOutdoorDB", 0D)
        _heatIndoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIndoorDB", 0D)
        _heatOutdoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOutdoorDB", 0D)
        _heatOutdoorWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOutdoorWB", 0D)
        _coolOuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMin", 0D) 'Add 2021/01 (ACE#903)
        _coolOuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMax", 0D)
        _coolIuWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMin", 0D)
        _coolIuWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMax", 0D)
        _heatIuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIuDBMin", 0D)
        _heatIuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIuDBMax", 0D)
        _heatOuWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOuWBMin", 0D)
        _heatOuWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOuWBMax", 0D) 'End Add 2021/01 (ACE#903)
        ' These guards are what preserve the 999999 initializers when the table predates these two
        ' columns.
        If dt.Columns.Contains("CoolIuDBMin") Then 'Add 2021/01 (ACE#903)
            _coolIuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuDBMin", 0D)
        End If
        If dt.Columns.Contains("CoolIuDBMax") Then
            _coolIuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuDBMax", 0D)
        End If 'End Add 2021/01 (ACE#903)
        _diagonalUpperRightIWB1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1", 0D)
        _diagonalUpperRightODB2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2", 0D)

        'Add 2019.07.04 --->>>
        _coolOuDBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMaxPro", 0D)
        ' The fallback is all-or-nothing and keyed on CoolOuDBMaxPro alone. For example, if
        ' CoolOuDBMaxPro reads 0 and CoolOuDBMax is 43, then CoolOuDBMaxPro becomes 43 and the
        ' other three Pro fields copy their standard columns. If CoolOuDBMaxPro is nonzero, the
        ' other three Pro columns are used even when they read as 0.
        If _coolOuDBMaxPro <> 0D Then
            _coolIuWBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMaxPro", 0D)
            _diagonalUpperRightIWB1Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1Pro", 0D)
            _diagonalUpperRightODB2Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2Pro", 0D)
        Else 'Proにデータが無い場合Stdから取得
            _coolOuDBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMax", 0D)
            _coolIuWBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMax", 0D)
            _diagonalUpperRightIWB1Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1", 0D)
            _diagonalUpperRightODB2Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2", 0D)
        End If
        'Add 2019.07.04 <<<---

#Region "外調新規対応 添加 20220816"
        _intakeAirCoolWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolWBMin", 0D)
        _intakeAirCoolWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolWBMax", 0D)
        _intakeAirHeatDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirHeatDBMin", 0D)
        _intakeAirHeatDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirHeatDBMax", 0D)
        _outsideCoolWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "OutsideCoolWB", 0D)
        _outsideHeatDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "OutsideHeatDB", 0D)

        '【ACE】空調システム区分マスタ内容変更及び一部のシステム選択時の制約追加
        _intakeAirCoolDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolDBMin", 0D)
        _intakeAirCoolDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolDBMax", 0D)
        ' The RH fields come from the columns "IntakeAirCoolRHMin" and "IntakeAirCoolRHMax", whose
        ' names differ from the property names.
        _intakeAirRHMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolRHMin", 0D)
        _intakeAirRHMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "IntakeAirCoolRHMax", 0D)
        _outsideCoolDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "OutsideCoolDB", 0D)

#End Region

        _systemCheck_AllFreshAir = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey_AllFreshAir", 0) 'ADD 2017/11/30'

        _systemCheck_DDC = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheck_DDC", 0)
        _underCentralIndoorCount = FixedDatas.ReadFixedDataInteger(dt, dr, "UnderCentralIndoorCount", 0) '*1

        _systemCategoryKey = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCategoryKey", 0), SystemTypeKeys) 'ADD 2017/06/29
        _systemSubCategoryKey = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "SystemSubCategoryKey", 0), SystemSubCategoryKeys)

        ' Must run after _imageName is read. Only system model keys 102 and 104 with an empty
        ' image name get "ou_noimage"; all other keys keep the empty string, which ImageViewName
        ' then returns for the side view.
        If Me._systemModelKey = 102 OrElse Me._systemModelKey = 104 Then
            If Me._imageName = String.Empty Then
                Me._imageName = "ou_noimage"
            End If
        End If

        _promodeOnly = FixedDatas.ReadFixedDataBoolean(dt, dr, "PromodeOnly", False)

        ' A new list is created on every call, so reloading replaces rather than appends.
        _unusedFSSeries = New List(Of Integer) 'ADD 2019/03/01
        ' Comma-separated series numbers are kept only if they parse. "3, 99" yields {3, 99},
        ' because Integer.TryParse accepts surrounding spaces by default. "3,x,5" yields {3, 5},
        ' and an empty string gives one empty item that fails to parse, leaving the list empty.
        For Each item As String In FixedDatas.ReadFixedDataString(dt, dr, "UnusedFSSeries", "").Split(","c) 'ADD 2019/03/01
            Dim num As Integer = 0 'ADD 2019/03/01
            If Integer.TryParse(item, num) Then 'ADD 2019/03/01
                _unusedFSSeries.Add(num) 'ADD 2019/03/01
            End If 'ADD 2019/03/01
        Next 'ADD 2019/03/01


        ' The presence of PipingTableKey_Renewal alone decides whether SystemCheckTableKey_Renewal
        ' is read as well.
        If dt.Columns.Contains("PipingTableKey_Renewal") Then 'add 2018/10/18
            _pipingTableKey_Renewal = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTableKey_Renewal", 0)
            _systemCheckTableKey_Renewal = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey_Renewal", 0)
        End If

    End Sub

#End Region

    ''' <summary>con可否</summary>
    ''' <param name="ts">対象系統ts</param>
    ''' <returns>con可否</returns>
    Public Function Usable(ByVal ts As TubingSystem) As Boolean
        Dim result As Boolean = True
        '周波数
        If FrequencyKey > 0 _
            AndAlso FrequencyKey <> ts.OwnerCollection.Document.Properties.Cycle Then
            Return False
        End If
        'システム区分
        If ts.SystemDivision IsNot Nothing Then
            If ts.SystemDivisionKey <> Key Then
                Return False
            End If
        End If
        If 0 < ts.IndoorUnits.GetIndoorUnits.Count Then
            Dim sdk As Integer = _key
            For Each iu As IndoorUnit In ts.IndoorUnits.GetIndoorUnits
                ' Units whose MasterDivision is Nothing are skipped, so they never block the
                ' division. The loop stops at the first unit that fails.
                If iu.MasterDivision IsNot Nothing _
                        AndAlso Not iu.Master.SystemDivisions.ContainsKey(sdk) Then
                    result = False
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The inverse of the public IsMulti field, which this class never sets itself.
    ''' </summary>
    Public ReadOnly Property IsCustom As Boolean
        Get
            Dim ans As Boolean = False
            If Me.IsMulti = False Then
                ans = True
            End If
            Return ans
        End Get
    End Property

    ''' <summary>
    ''' No As clause, so it returns a boxed False as Object for every division.
    ''' </summary>
    Public ReadOnly Property IsJPCustomPAC() 'ADD 2018/03/07
        Get
            Return False 'ADD 2018/03/07
        End Get
    End Property

    Public ReadOnly Property isLargePAC() As Boolean 'ADD 2020/11/24
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the loaded DivisionName text, or the localized text once SetLanguageText has found
    ''' an entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DivisionName
    End Function

    ''' <summary>
    ''' Leaves the current name unchanged when the shared dictionary is Nothing or has no entry for
    ''' _textID. A missing translation therefore keeps the DivisionName column value or the
    ''' previously applied language.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        If FixedDatas.Text_Dictionary IsNot Nothing Then
            If FixedDatas.Text_Dictionary.ContainsKey(_textID) Then
                Me._divisionName = FixedDatas.Text_Dictionary(_textID).Text(lang)
            End If
        End If
    End Sub

    Public Function ImageViewName(ByVal isTopView As Boolean) As String 'Add 20220131
        Dim ans As String
        If isTopView = True Then
            If CadNameFloor.Length > 0 Then
                'Chg 20220222 Start
                ans = CadNameFloor + "@TopView"
                'Chg 20220222 End
            Else
                ans = ""
            End If
        Else
            ans = ImageName
        End If
        Return ans
    End Function

    ''' <summary>
    ''' FSユニットが使用できるかどうか
    ''' </summary>
    ''' <param name="checkFsUnit"></param>
    ''' <returns></returns>
    Public Function UnusedFSSeries(ByVal checkFsUnit As UseFsUnits) As Boolean 'ADD 2019/03/01
        Dim ret As Boolean = False 'ADD 2019/03/01

        If _unusedFSSeries IsNot Nothing AndAlso _unusedFSSeries.Any Then '使用不可対象ユニットあり 'ADD 2019/03/01
            Select Case checkFsUnit 'ADD 2019/03/01
                Case UseFsUnits.Multiport '99 'ADD 2019/03/01
                    ret = _unusedFSSeries.Contains(99)
                Case UseFsUnits.Singleport_3series '3 'ADD 2019/03/01
                    ret = _unusedFSSeries.Contains(3) '3シリーズ 'ADD 2019/03/01
                Case UseFsUnits.Singleport_4series '4 'ADD 2019/03/01
                    ret = _unusedFSSeries.Contains(4) '4シリーズ 'ADD 2019/03/01
                Case UseFsUnits.Singleport_Useries '1 'ADD 2019/03/01
                    ret = _unusedFSSeries.Contains(1)
                Case UseFsUnits.Singleport_UVseries '5 'ADD 2019/03/01
                    ret = _unusedFSSeries.Contains(5)
            End Select 'ADD 2019/03/01
        Else '使用不可対称ユニットなし 'ADD 2019/03/01
        End If 'ADD 2019/03/01

        Return ret 'ADD 2019/03/01
    End Function

    ''' <summary>
    ''' Returns False for every region argument.
    ''' </summary>
    Public ReadOnly Property IsCarrierModel(ByVal region2nd As GlobalModule.SecondRegionKeys) As Boolean 'add 2019/12/18
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Unlike IsUtypeSystem, this needs system model key 101 in addition to the SHRM_u category,
    ''' and it ignores the subcategory.
    ''' </summary>
    Public ReadOnly Property IsSHRM_u() As Boolean
        Get
            If _systemModelKey = 101 AndAlso _systemCategoryKey = SystemTypeKeys.SHRM_u Then
                Return True
            End If
            Return False
        End Get
    End Property

End Class
