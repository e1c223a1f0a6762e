' Holds read-only master rows that pair an outdoor unit with an indoor unit for a system division
' and split type, and answers lookups over those rows. The rows come from the "LCDetails" table of
' the "01_OutdoorUnit" data set. FixedLC_Details builds itself in its constructor: it sorts the
' table rows numerically by division and order, then adds one FixedLC_Detail per row, and each
' detail fills its own fields in ReadFieldXML. The constructor also sets the HasRACData and
' HasLCData flags from FixedDatas.SystemDivisions. The lookup methods walk the collection and
' check each row against FixedDatas.OutdoorUnits, IndoorUnits and SystemDivisions, so those shared
' tables must be loaded before this collection is built or queried. Detail properties that return
' units or branches look up their keys in FixedDatas on every call instead of caching objects.
Option Strict On
Imports VALVIRIO.Define.GlobalModule

''' <summary>
''' Detail情報
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FixedLC_Detail
    Inherits DataFixedKeyObjectItemBase(Of FixedLC_Details, Integer, FixedLC_Detail)  '機器マスタ情報

#Region "Member Fields"

    ''' <summary>
    ''' Division and order together set the order in which the collection loads its rows, and the
    ''' division key is the first filter in every lookup method below.
    ''' </summary>
    Protected _divisionKey As Integer = 0
    Protected _splitType As LCType = LCType.none
    Protected _order As Integer = 0

    ' ------------- Item 
    Protected _outdoorKey As Integer = 0
    ''' <summary>
    ''' Both unit keys hold the value read from the row plus 10000000, and every comparison in this
    ''' file uses that shifted form.
    ''' </summary>
    Protected _indoorKey As Integer = 0

    ''' <summary>
    ''' The rated, min/max, pipe and charge figures are stored exactly as read, with no unit
    ''' conversion or range check.
    ''' </summary>
    Protected _coolRated As Decimal = 0
    Protected _sensibleRated As Decimal = 0
    Protected _heatRated As Decimal = 0

    Protected _coolMin As Decimal = 0
    Protected _coolMax As Decimal = 0
    Protected _heatMin As Decimal = 0
    Protected _heatMax As Decimal = 0

    Protected _mainPipeGas As Decimal = 0
    Protected _mainPipeLiquid As Decimal = 0
    Protected _indoorPipeGas As Decimal = 0
    Protected _indoorPipeLiquid As Decimal = 0

    Protected _branchPipeGas As Decimal = 0
    Protected _branchPipeLiquid As Decimal = 0

    ''' <summary>
    ''' FirstBranch looks up _firstBranchKey in FixedDatas.Branches, but for a SplitTriple row
    ''' TripleHeader looks up the same key in FixedDatas.HeaderBranches.
    ''' </summary>
    Protected _firstBranchKey As Integer = 0
    Protected _secondBranchKey As Integer = 0

    Protected _chargelessLength As Decimal = 0
    Protected _chargelessBeta As Decimal = 0

    Protected _addChargePattern As Integer = 0

    Protected _calcAlpha As Decimal = 0
    Protected _calcBeta As Decimal = 0
    Protected _calcGamma As Decimal = 0

    Protected _systemCheckTableKey As Integer = 0
    ''' <summary>
    ''' Sound, efficiency and current values are kept as raw text, exactly as read, with an empty
    ''' string as the default; nothing here parses them.
    ''' </summary>
    Protected _soundPressureOuCool As String = ""
    Protected _soundPressureOuHeat As String = ""
    Protected _soundPowerOuCool As String = ""
    Protected _soundPowerOuHeat As String = ""
    Protected _soundPressureIuCool As String = ""
    Protected _soundPressureIuHeat As String = ""
    Protected _soundPowerIuHeat As String = ""
    Protected _soundPowerIuCool As String = ""
    ''' <summary>
    ''' GetItem, GetUsableIndoorUnits and the six-argument GetUsableOutdoorUnits skip rows whose
    ''' flag is True.
    ''' </summary>
    Protected _hideFlag As Boolean = False

    Protected _sensibleFactor As String = ""

    Protected _maxBendCount As Integer = 0

    ' RAC-Range Input Interface
    Protected _pdesignOU As String = ""
    Protected _seer As String = ""
    Protected _aeer As String = ""
    Protected _classOU As String = ""
    Protected _pdesignIDU As String = ""
    Protected _scop As String = ""
    Protected _acop As String = ""
    Protected _classIDU As String = ""

    Protected _runningCurrentCool As String = ""
    Protected _runningCurrentHeat As String = ""
    Protected _consumptionCool As String = ""
    Protected _consumptionHeat As String = ""
    Protected _eer As String = ""
    Protected _cop As String = ""

    ' HUT Setting
    Protected _setModelName As String = ""
    Protected _capacityRank As Integer = 0
    Protected _filterRegion As String = ""
    Protected _filterSeries As String = ""

#End Region

#Region "New"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As FixedLC_Details, ByVal key As Integer)
        ' Only the owner collection and key go to the base class; every other field keeps its
        ' default until ReadFieldXML runs, which the FixedLC_Details constructor does right after
        ' Add.
        MyBase.New(ownerCollection, key)
    End Sub
#End Region

    ''' <summary>
    ''' プロパティデータのXMLヘッダ部読込
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="dr"></param>
    ''' <remarks></remarks>
    Public Overridable Sub ReadFieldXML(ByRef dt As Data.DataTable, dr As Data.DataRow)
        ' Each field is read by column name, with the last argument passed as the default. The
        ' names here must therefore match the table's columns literally, including "SinsibleRated"
        ' and "PdesognOU".
        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        ' The integer is cast to LCType without a range check, so a value outside LCType's members
        ' is stored as is and matches none of the split cases in the lookup methods.
        _splitType = CType(FixedDatas.ReadFixedDataInteger(dt, dr, "SplitType", 0), LCType)

        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)

        ' The shifted value is what OutdoorUnit, GetItem and the usable-unit filters compare and
        ' look up. Callers passing ouKey or iuKey must therefore use the shifted form, and lookups
        ' in FixedDatas.OutdoorUnits succeed only if it holds units under that shifted key. For
        ' example, a row value of 25 is stored as 10000025.
        _outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0) + 10000000             '2019/05/13 Add +10000000

        ' The indoor key gets the same shift as the outdoor key, so a row value of 7 is stored as
        ' 10000007.
        _indoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IndoorKey", 0) + 10000000               '2019/05/13 Add +10000000

        _coolRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolRated", 0)
        _sensibleRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "SinsibleRated", 0)    ' 2019/06/28 Delete .C6
        _heatRated = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatRated", 0)

        _coolMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolMin", 0)       ' -- Add 2019.09.17
        _coolMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolMax", 0)       ' -- Add 2019.09.17
        _heatMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatMin", 0)       ' -- Add 2019.09.17
        _heatMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatMax", 0)       ' -- Add 2019.09.17

        _mainPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "MainPipeGas", 0)
        _mainPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "MainPipeLiquid", 0)
        _indoorPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "IndoorPipeGas", 0)
        _indoorPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "IndoorPipeLiquid", 0)

        _branchPipeGas = FixedDatas.ReadFixedDataDecimal(dt, dr, "BranchPipeGas", 0)
        _branchPipeLiquid = FixedDatas.ReadFixedDataDecimal(dt, dr, "BranchPipeLiquid", 0)

        ' The branch keys are read as Decimal and converted with Convert.ToInt32. That call rounds
        ' to the nearest integer and to the even one on a tie, so 2.5 becomes 2 and 3.5 becomes 4;
        ' a value beyond Int32 range throws OverflowException.
        _firstBranchKey = Convert.ToInt32(FixedDatas.ReadFixedDataDecimal(dt, dr, "FirstBranchKey", 0))
        _secondBranchKey = Convert.ToInt32(FixedDatas.ReadFixedDataDecimal(dt, dr, "SecondBranchKey", 0))

        _chargelessLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "ChargelessLength", 0)

        _chargelessBeta = FixedDatas.ReadFixedDataDecimal(dt, dr, "ChargelessBeta", 0)

        _addChargePattern = FixedDatas.ReadFixedDataInteger(dt, dr, "AddChargePattern", 0)

        _calcAlpha = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcAlpha", 0)
        _calcBeta = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcBeta", 0)
        _calcGamma = FixedDatas.ReadFixedDataDecimal(dt, dr, "CalcGamma", 0)

        _systemCheckTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey", 0)
        _soundPressureOuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureOuCool", "")
        _soundPressureOuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureOuHeat", "")
        _soundPowerOuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerOuCool", "")
        _soundPowerOuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerOuHeat", "")
        _soundPressureIuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureIuCool", "")
        _soundPressureIuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureIuHeat", "")
        _soundPowerIuHeat = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerIuHeat", "")
        _soundPowerIuCool = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerIuCool", "")
        ' This flag is what lets the lookup methods leave a row in the table while keeping it out
        ' of results.
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)

        _sensibleFactor = FixedDatas.ReadFixedDataString(dt, dr, "SensibleFactor", "")      ' cerr no.A3 2019/06/26

        _maxBendCount = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxBendCount", 0)

        ' RAC-Range Input Interface
        _pdesignOU = FixedDatas.ReadFixedDataString(dt, dr, "PdesognOU", "")                ' T メンテナンスで、Pdesgn -> PdesognなのでPdesignOUに読み替え‘
        _seer = FixedDatas.ReadFixedDataString(dt, dr, "SEER", "")
        _aeer = FixedDatas.ReadFixedDataString(dt, dr, "AEER", "")
        _classOU = FixedDatas.ReadFixedDataString(dt, dr, "ClassOU", "")
        _pdesignIDU = FixedDatas.ReadFixedDataString(dt, dr, "PdesignIDU", "")
        _scop = FixedDatas.ReadFixedDataString(dt, dr, "SCOP", "")
        _acop = FixedDatas.ReadFixedDataString(dt, dr, "ACOP", "")
        _classIDU = FixedDatas.ReadFixedDataString(dt, dr, "ClassIDU", "")

        _runningCurrentCool = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentCool", "")      ' 2022.08.09 Add
        _runningCurrentHeat = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentHeat", "")      ' 2022.08.09 Add
        _consumptionCool = FixedDatas.ReadFixedDataString(dt, dr, "ConsumptionCool", "")
        _consumptionHeat = FixedDatas.ReadFixedDataString(dt, dr, "ConsumptionHeat", "")
        _eer = FixedDatas.ReadFixedDataString(dt, dr, "EER", "")
        _cop = FixedDatas.ReadFixedDataString(dt, dr, "COP", "")

        ' HUT Setting = 1:Hut, 0:Setset+Filter
        _setModelName = FixedDatas.ReadFixedDataString(dt, dr, "SetModelName", "")
        _capacityRank = FixedDatas.ReadFixedDataInteger(dt, dr, "CapacityRank", 0)
        _filterRegion = FixedDatas.ReadFixedDataString(dt, dr, "FilterRegion", "")
        _filterSeries = FixedDatas.ReadFixedDataString(dt, dr, "FilterSeries", "")
    End Sub

#Region "Property"
    ''' <summary>
    ''' System DivisionKey
    ''' </summary>
    Public ReadOnly Property DivisionKey As Integer
        Get
            Return Me._divisionKey
        End Get
    End Property

    ''' <summary>
    ''' System splitType
    ''' </summary>
    Public ReadOnly Property SplitType As LCType
        Get
            Return Me._splitType
        End Get
    End Property

    ''' <summary>
    ''' ' 2019/06/26 A9　hideFlag対応
    ''' </summary>
    Public ReadOnly Property HideFlag As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property

    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return Me._outdoorKey
        End Get
    End Property
    ''' <summary>
    ''' Looked up on every access; returns Nothing when FixedDatas.OutdoorUnits has no entry under
    ''' the shifted key, so callers must check for Nothing.
    ''' </summary>
    Public ReadOnly Property OutdoorUnit As FixedOutdoorUnit
        Get
            If FixedDatas.OutdoorUnits.Contains(Me._outdoorKey) Then
                Return FixedDatas.OutdoorUnits(Me._outdoorKey)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IndoorKey As Integer
        Get
            Return Me._indoorKey
        End Get
    End Property
    ''' <summary>
    ''' Same lookup pattern as OutdoorUnit, against FixedDatas.IndoorUnits; Nothing when the shifted
    ''' indoor key is absent.
    ''' </summary>
    Public ReadOnly Property IndoorUnit As FixedIndoorUnit
        Get
            If FixedDatas.IndoorUnits.Contains(Me._indoorKey) Then
                Return FixedDatas.IndoorUnits(Me._indoorKey)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property CoolRated As Decimal
        Get
            Return Me._coolRated
        End Get
    End Property

    Public ReadOnly Property SensibleRated As Decimal
        Get
            Return Me._sensibleRated
        End Get
    End Property

    Public ReadOnly Property HeatRated As Decimal
        Get
            Return Me._heatRated
        End Get
    End Property

    Public ReadOnly Property CoolMin As Decimal
        Get
            Return Me._coolMin
        End Get
    End Property

    Public ReadOnly Property CoolMax As Decimal
        Get
            Return Me._coolMax
        End Get
    End Property

    Public ReadOnly Property HeatMin As Decimal
        Get
            Return Me._heatMin
        End Get
    End Property

    Public ReadOnly Property HeatMax As Decimal
        Get
            Return Me._heatMax
        End Get
    End Property

    Public ReadOnly Property MainPipeGas As Decimal
        Get
            Return Me._mainPipeGas
        End Get
    End Property

    Public ReadOnly Property MainPipeLiquid As Decimal
        Get
            Return Me._mainPipeLiquid
        End Get
    End Property

    Public ReadOnly Property IndoorPipeGas As Decimal
        Get
            Return Me._indoorPipeGas
        End Get
    End Property

    Public ReadOnly Property IndoorPipeLiquid As Decimal
        Get
            Return Me._indoorPipeLiquid
        End Get
    End Property

    Public ReadOnly Property BranchPipeGas As Decimal
        Get
            Return Me._branchPipeGas
        End Get
    End Property

    Public ReadOnly Property BranchPipeLiquid As Decimal
        Get
            Return Me._branchPipeLiquid
        End Get
    End Property

    Public ReadOnly Property FirstBranchKey As Integer
        Get
            Return Me._firstBranchKey
        End Get
    End Property
    Public ReadOnly Property FirstBranch As FixedBranch
        Get
            If FixedDatas.Branches.Contains(Me._firstBranchKey) Then
                Return FixedDatas.Branches(Me._firstBranchKey)
            End If
            Return Nothing
        End Get
    End Property

    ' TripleHeader
    Public ReadOnly Property TripleHeader As FixedHeaderBranch
        Get
            ' Returns a header branch only for SplitTriple rows; for every other split type it
            ' returns Nothing even when the key exists in HeaderBranches.
            If Me._splitType = LCType.SplitTriple Then
                If FixedDatas.HeaderBranches.Contains(Me._firstBranchKey) Then
                    Return FixedDatas.HeaderBranches(Me._firstBranchKey)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SecondBranchKey As Integer
        Get
            Return Me._secondBranchKey
        End Get
    End Property
    ''' <summary>
    ''' Resolved against FixedDatas.Branches on each access; Nothing when the key is not present
    ''' there.
    ''' </summary>
    Public ReadOnly Property SecondBranch As FixedBranch
        Get
            If FixedDatas.Branches.Contains(Me._secondBranchKey) Then
                Return FixedDatas.Branches(Me._secondBranchKey)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ChargelessLength As Decimal
        Get
            Return Me._chargelessLength
        End Get
    End Property
    Public ReadOnly Property ChargelessBeta As Decimal
        Get
            Return Me._chargelessBeta
        End Get
    End Property

    Public ReadOnly Property CalcAlpha As Decimal
        Get
            Return Me._calcAlpha
        End Get
    End Property
    Public ReadOnly Property CalcBeta As Decimal
        Get
            Return Me._calcBeta
        End Get
    End Property
    Public ReadOnly Property CalcGamma As Decimal
        Get
            Return Me._calcGamma
        End Get
    End Property


    Public ReadOnly Property SystemCheckTableKey As Integer
        Get
            Return Me._systemCheckTableKey
        End Get
    End Property
    Public ReadOnly Property SoundPressureOuCool As String
        Get
            Return Me._soundPressureOuCool
        End Get
    End Property
    Public ReadOnly Property SoundPressureOuHeat As String
        Get
            Return Me._soundPressureOuHeat
        End Get
    End Property
    Public ReadOnly Property SoundPowerOuCool As String
        Get
            Return Me._soundPowerOuCool
        End Get
    End Property
    Public ReadOnly Property SoundPowerOuHeat As String
        Get
            Return Me._soundPowerOuHeat
        End Get
    End Property
    Public ReadOnly Property SoundPressureIuCool As String
        Get
            Return Me._soundPressureIuCool
        End Get
    End Property
    Public ReadOnly Property SoundPressureIuHeat As String
        Get
            Return Me._soundPressureIuHeat
        End Get
    End Property
    Public ReadOnly Property SoundPowerIuCool As String
        Get
            Return Me._soundPowerIuCool
        End Get
    End Property
    Public ReadOnly Property SoundPowerIuHeat As String
        Get
            Return Me._soundPowerIuHeat
        End Get
    End Property
    ' SensibleFactor
    Public ReadOnly Property SensibleFactor As String
        Get
            Return Me._sensibleFactor
        End Get
    End Property

    Public ReadOnly Property MaxBendCount As Integer
        Get
            Return Me._maxBendCount
        End Get
    End Property

    ' RAC-Range Input Interface
    Public ReadOnly Property PdesignOU As String
        Get
            Return Me._pdesignOU
        End Get
    End Property
    Public ReadOnly Property SEER As String
        Get
            Return Me._seer
        End Get
    End Property
    Public ReadOnly Property AEER As String
        Get
            Return Me._aeer
        End Get
    End Property
    Public ReadOnly Property ClassOU As String
        Get
            Return Me._classOU
        End Get
    End Property
    Public ReadOnly Property PdesignIDU As String
        Get
            Return Me._pdesignIDU
        End Get
    End Property
    Public ReadOnly Property SCOP As String
        Get
            Return Me._scop
        End Get
    End Property
    Public ReadOnly Property ACOP As String
        Get
            Return Me._acop
        End Get
    End Property
    Public ReadOnly Property ClassIDU As String
        Get
            Return Me._classIDU
        End Get
    End Property

    ' 2022.08.09 Add
    Public ReadOnly Property RunningCurrentCool As String
        Get
            Return Me._runningCurrentCool
        End Get
    End Property
    Public ReadOnly Property RunningCurrentHeat As String
        Get
            Return Me._runningCurrentHeat
        End Get
    End Property
    ' 2022.08.09 Add End

    Public ReadOnly Property ConsumptionCool As String
        Get
            Return Me._consumptionCool
        End Get
    End Property
    Public ReadOnly Property ConsumptionHeat As String
        Get
            Return Me._consumptionHeat
        End Get
    End Property
    Public ReadOnly Property EER As String
        Get
            Return Me._eer
        End Get
    End Property
    Public ReadOnly Property COP As String
        Get
            Return Me._cop
        End Get
    End Property

    ' HUT Setting
    Public ReadOnly Property SetModelName As String
        Get
            Return Me._setModelName
        End Get
    End Property
    Public ReadOnly Property CapacityRank As Integer
        Get
            Return Me._capacityRank
        End Get
    End Property
    Public ReadOnly Property FilterRegion As String
        Get
            Return Me._filterRegion
        End Get
    End Property
    Public ReadOnly Property FilterSeries As String
        Get
            Return Me._filterSeries
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Detail情報Collection
''' </summary>
''' <remarks></remarks>
Public Class FixedLC_Details
    Inherits DataFixedKeyCollectionBase(Of FixedLC_Details, Integer, FixedLC_Detail)        '機器マスタカテゴリー情報

    Const _xmlDataSetName As String = "01_OutdoorUnit"
    Const _xmlTableName As String = "LCDetails"

#Region "Memmber Fields"
    Protected _hasRACData As Boolean = False            ' RACデータがあるかどうか              ' Init 2019/10/06
    Protected _hasLCData As Boolean = False             ' LC  データがあるかどうか
#End Region


#Region "New"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlDataSets As Generic.List(Of Data.DataSet))
        ' The data set is matched by name without regard to case, by upper-casing both sides. If
        ' the set or its "LCDetails" table is missing, the collection stays empty and both flags
        ' stay False.
        Dim xmlDataSet As Data.DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        If xmlDataSet IsNot Nothing AndAlso xmlDataSet.Tables.Contains(_xmlTableName) Then
            Dim dt As Data.DataTable = xmlDataSet.Tables(_xmlTableName)
            '順序を定めるカラムを追加
            dt.Columns.Add("IDivisionKey", GetType(Integer), "Convert(DivisionKey, 'System.Int32')")
            dt.Columns.Add("IOrder", GetType(Integer), "Convert(Order, 'System.Int32')")

            ' An empty filter selects every row; the sort string orders rows by division first and
            ' then by order within a division, and rows are added in that order.
            For Each dr As Data.DataRow In dt.Select("", "IDivisionKey ASC,IOrder ASC")
                ' CInt on the "Key" cell throws when the cell is DBNull or not numeric. Add
                ' receives the new detail from CreateItem and returns it, unfilled, for the next
                ' line to fill.
                Dim fxLcDetail As FixedLC_Detail = Me.Add(CInt(dr.Item("Key")))
                fxLcDetail.ReadFieldXML(dt, dr)

                ' RACデータ有り ? = System Division の Key が RACならTRUE Key = 104, RAC RANGE = 105
                If Me._hasRACData = False Then
                    ' The flag is re-evaluated row by row only while it is False. It becomes True
                    ' as soon as one row's division has SystemModelKey 104 and then never changes.
                    ' A division missing from FixedDatas.SystemDivisions contributes nothing, so
                    ' SystemDivisions must be loaded first.
                    If FixedDatas.SystemDivisions.Contains(fxLcDetail.DivisionKey) Then
                        Me._hasRACData = (FixedDatas.SystemDivisions(fxLcDetail.DivisionKey).SystemModelKey = 104)
                    End If
                End If

                ' LCデータ有り ? = System Division の Key がLCならTRUE Key = 102, LC VRF =103
                If Me._hasLCData = False Then
                    ' Same latch pattern as the RAC flag, set when any row's division has
                    ' SystemModelKey 102.
                    If FixedDatas.SystemDivisions.Contains(fxLcDetail.DivisionKey) Then
                        Me._hasLCData = (FixedDatas.SystemDivisions(fxLcDetail.DivisionKey).SystemModelKey = 102)
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#Region "Method"

    ''' <summary>
    ''' 条件に一致するDetailを取得
    ''' </summary>
    Public Function GetItem(ByVal divKey As Integer, ByVal [type] As LCType, ByVal ouKey As Integer, ByVal iuKey As Integer) As Object
        ' Returns the first visible row, in collection order, that matches all five criteria, or
        ' Nothing when none match. The return type is Object, so callers must cast it to
        ' FixedLC_Detail.
        Dim result As FixedLC_Detail = Nothing
        For Each fxLcDetail As FixedLC_Detail In Me
            ' ouKey and iuKey are compared with the stored shifted keys, so they must include the
            ' 10000000 offset.
            If Not fxLcDetail.HideFlag AndAlso fxLcDetail.DivisionKey = divKey AndAlso fxLcDetail.SplitType = [type] AndAlso fxLcDetail.OutdoorKey = ouKey AndAlso fxLcDetail.IndoorKey = iuKey Then
                result = fxLcDetail
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 使用可能な室外機を取得
    ''' </summary>
    Public Function GetUsableOutdoorUnits(ByVal division As FixedSystemDivision, ByVal SecondRegion As SecondRegionKeys, ByVal cycle As CycleKeys, ByVal phase As PhaseKeys, ByVal anticorrosion As Boolean, ByVal heavyAnticorrosion As Boolean) As Generic.List(Of FixedOutdoorUnit)
        ' One entry is added per qualifying row, not per unit. An outdoor unit paired with three
        ' qualifying indoor units appears three times; the eight-argument overload removes these
        ' repeats.
        Dim units As New Generic.List(Of FixedOutdoorUnit)
        For Each fxLcDetail As FixedLC_Detail In Me
            ' Both unit keys must exist in FixedDatas before the unit objects are fetched on the
            ' next lines, so a row pointing at a missing unit is skipped instead of throwing.
            If Not fxLcDetail.HideFlag AndAlso fxLcDetail.DivisionKey = division.Key AndAlso FixedDatas.OutdoorUnits.Contains(fxLcDetail.OutdoorKey) AndAlso FixedDatas.IndoorUnits.Contains(fxLcDetail.IndoorKey) Then
                Dim isUsable As Boolean = False
                Dim ou As FixedOutdoorUnit = FixedDatas.OutdoorUnits(fxLcDetail.OutdoorKey)
                Dim iu As FixedIndoorUnit = FixedDatas.IndoorUnits(fxLcDetail.IndoorKey)
                ' The outdoor unit must be visible, belong to the same division, list the region
                ' and cycle, and match the phase exactly.
                If Not ou.HideFlag AndAlso ou.DivisionKey = division.Key AndAlso ou.RegionKeys.Contains(CInt(SecondRegion)) AndAlso ou.Cycle.Contains(CInt(cycle)) AndAlso ou.Phase = CInt(phase) Then
                    ' When anticorrosion is requested, outdoor units with no AntiCorrosionName are
                    ' dropped. When it is not requested, units with or without that name both
                    ' pass.
                    If anticorrosion AndAlso String.IsNullOrEmpty(ou.AntiCorrosionName) Then
                        Continue For
                    End If
                    ' The indoor unit must have a visible division, be visible itself, be linked
                    ' to the requested system division, and list the cycle and region. Only then
                    ' does the pairing make the outdoor unit usable.
                    If iu.Division IsNot Nothing AndAlso Not iu.Division.HideFlag AndAlso Not iu.HideFlag AndAlso iu.SystemDivisions.ContainsKey(division.Key) AndAlso iu.Cycle.Contains(CInt(cycle)) AndAlso iu.RegionKeys.Contains(SecondRegion) Then
                        isUsable = True
                    End If
                End If
                If isUsable Then
                    units.Add(ou)
                End If
            End If
        Next
        Return units
    End Function

    ''' <summary>
    ''' 使用可能な室外機を取得 (UnitType, Split指定)
    ''' </summary>
    Public Function GetUsableOutdoorUnits(ByVal division As FixedSystemDivision, ByVal SecondRegion As SecondRegionKeys, ByVal cycle As CycleKeys, ByVal phase As PhaseKeys, ByVal anticorrosion As Boolean, ByVal heavyAnticorrosion As Boolean, ByVal unitType As UnitTypeKeys, ByVal Split As LCType) As Generic.SortedList(Of Integer, FixedOutdoorUnit)
        ' The result is keyed by ou.IndexOf, so it comes back in ascending IndexOf order, and each
        ' IndexOf appears at most once.
        Dim units As New Generic.SortedList(Of Integer, FixedOutdoorUnit)
        Dim outdoorUnits As IEnumerable(Of FixedOutdoorUnit) = GetUsableOutdoorUnits(division, SecondRegion, cycle, phase, anticorrosion, heavyAnticorrosion)
        If outdoorUnits IsNot Nothing AndAlso outdoorUnits.Any Then
            ' Because the result is sorted by IndexOf, this ordering by TypeEnum, Order and Key
            ' only decides which unit is kept when two units share an IndexOf; the earliest one in
            ' this order wins.
            For Each ou As FixedOutdoorUnit In outdoorUnits.OrderBy(Function(ord1) ord1.TypeEnum).ThenBy(Function(ord4) ord4.Order).ThenBy(Function(ord5) ord5.Key)
                ' A TypeEnum of 1 or 3 counts as cool-only. Cool-only unit types accept only those
                ' units, and every other unit type accepts only the rest.
                Dim isCoolOnly As Boolean = (ou.TypeEnum = 1 OrElse ou.TypeEnum = 3)
                Dim isUsable As Boolean = False
                Select Case unitType
                    Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                        isUsable = isCoolOnly
                    Case Else
                        isUsable = Not isCoolOnly
                End Select

                If isUsable Then
                    ' Each split type checks its matching Use flag on the outdoor unit. A split
                    ' value with no case here, such as none, leaves isUsable as the unit-type
                    ' check set it.
                    Select Case Split
                        Case LCType.SplitSingle
                            isUsable = ou.UseSingle
                        Case LCType.SplitTwin
                            isUsable = ou.UseTwin
                        Case LCType.SplitTriple
                            isUsable = ou.UseTriple
                        Case LCType.SplitDoubleTwin
                            isUsable = ou.UseWTwin
                    End Select
                End If

                If isUsable Then
                    ' The unit must also have at least one row in the shared FixedDatas.LC_Details
                    ' with this split and division. Unlike the first filter, this check does not
                    ' look at HideFlag.
                    Dim details As IEnumerable(Of FixedLC_Detail) = FixedDatas.LC_Details.Where(Function(fxLcDetail) fxLcDetail.OutdoorKey = ou.Key AndAlso fxLcDetail.SplitType = Split AndAlso fxLcDetail.DivisionKey = division.Key)
                    If details Is Nothing OrElse Not details.Any Then
                        isUsable = False
                    End If
                End If

                ' The ContainsKey check stops SortedList.Add from throwing when the same unit, or
                ' another with the same IndexOf, comes up again.
                If isUsable AndAlso Not units.ContainsKey(ou.IndexOf) Then
                    units.Add(ou.IndexOf, ou)
                End If
            Next
        End If
        Return units
    End Function

    ''' <summary>
    ''' 使用可能な室内機を取得
    ''' </summary>
    Public Function GetUsableIndoorUnits(ByVal division As FixedSystemDivision, ByVal secondRegion As SecondRegionKeys, ByVal cycle As CycleKeys, ByVal ouKey As Integer, ByVal Split As LCType, Optional ByVal isIuModel As Boolean = False, Optional ByVal ageNum As AgeNumber = AgeNumber.Mixed0and1) As Generic.SortedList(Of Integer, FixedIndoorUnit)
        ' Returns one indoor unit per sort key, in ascending key order; the key choice depends on
        ' isIuModel, and the first unit to claim a key keeps it.
        Dim units As New Generic.SortedList(Of Integer, FixedIndoorUnit)
        For Each fxLcDetail As FixedLC_Detail In Me
            If Not fxLcDetail.HideFlag AndAlso fxLcDetail.DivisionKey = division.Key AndAlso fxLcDetail.OutdoorKey = ouKey AndAlso fxLcDetail.SplitType = Split AndAlso FixedDatas.IndoorUnits.Contains(fxLcDetail.IndoorKey) Then
                Dim iu As FixedIndoorUnit = FixedDatas.IndoorUnits(fxLcDetail.IndoorKey)
                ' When ageNum converts to a nonzero value, units of any age pass. When it converts
                ' to 0, only units whose AgeNumber is 0 pass.
                If CInt(ageNum) <> 0 OrElse CInt(iu.AgeNumber) = 0 Then
                    If iu.Division IsNot Nothing AndAlso Not iu.Division.HideFlag AndAlso Not iu.HideFlag AndAlso iu.RegionKeys.Contains(secondRegion) AndAlso iu.SystemDivisions.ContainsKey(division.Key) AndAlso iu.Cycle.Contains(CInt(cycle)) Then
                        If isIuModel Then
                            ' Model mode keys each unit by division and order, for example
                            ' DivisionKey 3 and Order 12 give 30012. An Order of 10000 or more can
                            ' collide with the next division's keys, and the first unit to claim a
                            ' key wins.
                            Dim sortKey As Integer = iu.DivisionKey * 10000 + iu.Order
                            If Not units.ContainsKey(sortKey) Then
                                units.Add(sortKey, iu)
                            End If
                        ElseIf Not units.ContainsKey(iu.Division.Order) Then
                            ' Without isIuModel, the key is the indoor division's order. Only the
                            ' first qualifying indoor unit from each division is returned, which
                            ' gives one entry per division.
                            units.Add(iu.Division.Order, iu)
                        End If
                    End If
                End If
            End If
        Next
        Return units
    End Function

    ''' <summary>
    ''' The base collection calls this to create items for Add; each new detail is tied to this
    ''' collection and key, with empty fields until ReadFieldXML runs.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedLC_Detail(Me, key)
    End Function

#End Region

#Region "Property"

    ''' <summary>
    ''' Set only in the constructor; it stays False when the data set, the table or the matching
    ''' system divisions are missing.
    ''' </summary>
    Public ReadOnly Property HasRACData As Boolean
        Get
            Return Me._hasRACData
        End Get
    End Property

    ''' <summary>
    ''' Like HasRACData, it is fixed once construction finishes and never recomputed afterwards.
    ''' </summary>
    Public ReadOnly Property HasLCData As Boolean
        Get
            Return Me._hasLCData
        End Get
    End Property

#End Region

End Class
