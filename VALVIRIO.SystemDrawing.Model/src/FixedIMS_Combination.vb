''' <summary>
''' Holds a single "fixed IMS combination" definition loaded from XML.
''' </summary>
<Serializable()> _
Public Class FixedIMS_Combination
    Inherits DataFixedKeyObjectItemBase(Of FixedIMS_Combinations, Integer, FixedIMS_Combination)

#Region "Constructor"

    ''' <summary>
    ''' Each instance belongs to the FixedIMS_Combinations collection that creates it and is
    ''' keyed by that collection's Integer key. Its data is blank until ReadFieldXML runs.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedIMS_Combinations, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region " Fields "

    '#5859 Fixed data for IMS combinations
    Protected _outdoorKey As Integer = 0
    Protected _splitCount As Integer = 0
    Protected _iuCode_A As Integer = 0
    Protected _iuCool_A As Decimal = 0
    Protected _iuHeat_A As Decimal = 0
    ''' <summary>
    ''' The five limit lists stay Nothing until ReadFieldXML runs. After that they are never
    ''' Nothing, only possibly empty.
    ''' </summary>
    Protected _limitIU_A As List(Of Integer)
    Protected _iuCode_B As Integer = 0
    Protected _iuCool_B As Decimal = 0
    Protected _iuHeat_B As Decimal = 0
    Protected _limitIU_B As List(Of Integer)
    Protected _iuCode_C As Integer = 0
    Protected _iuCool_C As Decimal = 0
    Protected _iuHeat_C As Decimal = 0
    Protected _limitIU_C As List(Of Integer)
    Protected _iuCode_D As Integer = 0
    Protected _iuCool_D As Decimal = 0
    Protected _iuHeat_D As Decimal = 0
    Protected _limitIU_D As List(Of Integer)
    Protected _iuCode_E As Integer = 0
    Protected _iuCool_E As Decimal = 0
    Protected _iuHeat_E As Decimal = 0
    Protected _limitIU_E As List(Of Integer)

    Protected _coolCapacity As Decimal = 0
    Protected _coolInput As Decimal = 0
    Protected _coolCurrent As Decimal = 0
    Protected _coolFactor As Decimal = 0
    Protected _eer As Decimal = 0
    Protected _heatCapacity As Decimal = 0
    Protected _heatInput As Decimal = 0
    Protected _heatCurrent As Decimal = 0
    Protected _heatFactor As Decimal = 0
    Protected _cop As Decimal = 0
    '[OMS] OMS_Cプロジェクト
    Protected _iuCapas As New SortedList(Of Integer, Decimal)
    Protected _iuLimits As New SortedList(Of Integer, List(Of Integer))
    Protected _iuRatedCools As New SortedList(Of Integer, Decimal)
    Protected _iuRatdeHeats As New SortedList(Of Integer, Decimal)
    ' SourceAPI
    Protected _sEER As Decimal = 0
    Protected _pdesignCool As Decimal = 0
    Protected _classCool As String = ""
    Protected _sCOP As Decimal = 0
    Protected _pdesignHeat As Decimal = 0
    Protected _classHeat As String = ""

#End Region

#Region "Function"

    ''' <summary>
    ''' Fills every field from one row of the Combination_IMS table. Each read passes 0 (or an
    ''' empty string) as its fallback, so a missing column leaves the value zero or blank. Call
    ''' this only once per instance: the SortedList.Add calls at the end throw ArgumentException
    ''' on a second call because keys 1 to 5 already exist.
    ''' </summary>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

        '#5859 Fixed data for IMS combinations
        _outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
        _splitCount = FixedDatas.ReadFixedDataInteger(dt, dr, "SplitCount", 0)
        _iuCode_A = FixedDatas.ReadFixedDataInteger(dt, dr, "IUCode_A", 0)
        _iuCool_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUCool_A", 0)
        _iuHeat_A = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUHeat_A", 0)
        _iuCode_B = FixedDatas.ReadFixedDataInteger(dt, dr, "IUCode_B", 0)
        _iuCool_B = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUCool_B", 0)
        _iuHeat_B = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUHeat_B", 0)
        _iuCode_C = FixedDatas.ReadFixedDataInteger(dt, dr, "IUCode_C", 0)
        _iuCool_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUCool_C", 0)
        _iuHeat_C = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUHeat_C", 0)
        _iuCode_D = FixedDatas.ReadFixedDataInteger(dt, dr, "IUCode_D", 0)
        _iuCool_D = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUCool_D", 0)
        _iuHeat_D = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUHeat_D", 0)
        _iuCode_E = FixedDatas.ReadFixedDataInteger(dt, dr, "IUCode_E", 0)
        _iuCool_E = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUCool_E", 0)
        _iuHeat_E = FixedDatas.ReadFixedDataDecimal(dt, dr, "IUHeat_E", 0)

        ' Each LimitIU column is a comma-separated list of indoor unit keys. Tokens that do
        ' not parse as integers are skipped without error. For example, "101, 102,x" gives
        ' [101, 102]. An empty or missing column gives an empty list, which
        ' GetUsableIndoorUnits treats as no restriction for that position.
        _limitIU_A = New List(Of Integer)
        For Each limit As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LimitIU_A", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(limit, n) Then
                _limitIU_A.Add(CInt(limit))
            End If
        Next
        _limitIU_B = New List(Of Integer)
        For Each limit As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LimitIU_B", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(limit, n) Then
                _limitIU_B.Add(CInt(limit))
            End If
        Next
        _limitIU_C = New List(Of Integer)
        For Each limit As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LimitIU_C", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(limit, n) Then
                _limitIU_C.Add(CInt(limit))
            End If
        Next
        _limitIU_D = New List(Of Integer)
        For Each limit As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LimitIU_D", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(limit, n) Then
                _limitIU_D.Add(CInt(limit))
            End If
        Next
        _limitIU_E = New List(Of Integer)
        For Each limit As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LimitIU_E", ""), ",")
            Dim n As Integer = 0
            If Integer.TryParse(limit, n) Then
                _limitIU_E.Add(CInt(limit))
            End If
        Next

        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", 0)
        _coolInput = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolInput", 0)
        _coolCurrent = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCurrent", 0)
        _coolFactor = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolFactor", 0)
        _eer = FixedDatas.ReadFixedDataDecimal(dt, dr, "EER", 0)
        _heatCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCapacity", 0)
        _heatInput = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatInput", 0)
        _heatCurrent = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCurrent", 0)
        _heatFactor = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatFactor", 0)
        _cop = FixedDatas.ReadFixedDataDecimal(dt, dr, "COP", 0)
        ' SourceAPI
        _sEER = FixedDatas.ReadFixedDataDecimal(dt, dr, "SEER", 0)
        _pdesignCool = FixedDatas.ReadFixedDataDecimal(dt, dr, "PdesignCool", 0)
        _classCool = FixedDatas.ReadFixedDataString(dt, dr, "ClassCool", "")
        _sCOP = FixedDatas.ReadFixedDataDecimal(dt, dr, "SCOP", 0)
        _pdesignHeat = FixedDatas.ReadFixedDataDecimal(dt, dr, "PdesignHeat", 0)
        _classHeat = FixedDatas.ReadFixedDataString(dt, dr, "ClassHeat", "")
        '[OMS] OMS_Cプロジェクト
        _iuCapas.Add(1, CDec(_iuCode_A))
        ' The capacity code is stored as Decimal here. GetUsableIndoorUnits compares it
        ' against an Integer rank.
        _iuCapas.Add(2, CDec(_iuCode_B))
        _iuCapas.Add(3, CDec(_iuCode_C))
        _iuCapas.Add(4, CDec(_iuCode_D))
        _iuCapas.Add(5, CDec(_iuCode_E))
        ' These entries hold the same List instances as _limitIU_A to _limitIU_E. A change
        ' made through LimitIU_A also shows through IuLimits(1), and the reverse holds too.
        _iuLimits.Add(1, _limitIU_A)
        _iuLimits.Add(2, _limitIU_B)
        _iuLimits.Add(3, _limitIU_C)
        _iuLimits.Add(4, _limitIU_D)
        _iuLimits.Add(5, _limitIU_E)
        _iuRatedCools.Add(1, _iuCool_A)
        _iuRatedCools.Add(2, _iuCool_B)
        _iuRatedCools.Add(3, _iuCool_C)
        _iuRatedCools.Add(4, _iuCool_D)
        _iuRatedCools.Add(5, _iuCool_E)
        ' IuRatedHeats reads from this list.
        _iuRatdeHeats.Add(1, _iuHeat_A)
        _iuRatdeHeats.Add(2, _iuHeat_B)
        _iuRatdeHeats.Add(3, _iuHeat_C)
        _iuRatdeHeats.Add(4, _iuHeat_D)
        _iuRatdeHeats.Add(5, _iuHeat_E)

    End Sub

#End Region

#Region "Properties"

    '#5859 Fixed data for IMS combinations
    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return _outdoorKey
        End Get
    End Property
    Public ReadOnly Property SplitCount As Integer
        Get
            Return _splitCount
        End Get
    End Property
    Public ReadOnly Property IUCode_A As Integer
        Get
            Return _iuCode_A
        End Get
    End Property
    Public ReadOnly Property IUCool_A As Decimal
        Get
            Return _iuCool_A
        End Get
    End Property
    Public ReadOnly Property IUHeat_A As Decimal
        Get
            Return _iuHeat_A
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list rather than a copy. Changing it alters the loaded reference data
    ''' for every later lookup.
    ''' </summary>
    Public ReadOnly Property LimitIU_A As List(Of Integer)
        Get
            Return _limitIU_A
        End Get
    End Property
    Public ReadOnly Property IUCode_B As Integer
        Get
            Return _iuCode_B
        End Get
    End Property
    Public ReadOnly Property IUCool_B As Decimal
        Get
            Return _iuCool_B
        End Get
    End Property
    Public ReadOnly Property IUHeat_B As Decimal
        Get
            Return _iuHeat_B
        End Get
    End Property
    Public ReadOnly Property LimitIU_B As List(Of Integer)
        Get
            Return _limitIU_B
        End Get
    End Property
    Public ReadOnly Property IUCode_C As Integer
        Get
            Return _iuCode_C
        End Get
    End Property
    Public ReadOnly Property IUCool_C As Decimal
        Get
            Return _iuCool_C
        End Get
    End Property
    Public ReadOnly Property IUHeat_C As Decimal
        Get
            Return _iuHeat_C
        End Get
    End Property
    Public ReadOnly Property LimitIU_C As List(Of Integer)
        Get
            Return _limitIU_C
        End Get
    End Property
    Public ReadOnly Property IUCode_D As Integer
        Get
            Return _iuCode_D
        End Get
    End Property
    Public ReadOnly Property IUCool_D As Decimal
        Get
            Return _iuCool_D
        End Get
    End Property
    Public ReadOnly Property IUHeat_D As Decimal
        Get
            Return _iuHeat_D
        End Get
    End Property
    Public ReadOnly Property LimitIU_D As List(Of Integer)
        Get
            Return _limitIU_D
        End Get
    End Property
    Public ReadOnly Property IUCode_E As Integer
        Get
            Return _iuCode_E
        End Get
    End Property
    Public ReadOnly Property IUCool_E As Decimal
        Get
            Return _iuCool_E
        End Get
    End Property
    Public ReadOnly Property IUHeat_E As Decimal
        Get
            Return _iuHeat_E
        End Get
    End Property
    Public ReadOnly Property LimitIU_E As List(Of Integer)
        Get
            Return _limitIU_E
        End Get
    End Property

    Public ReadOnly Property CoolCapacity As Decimal
        Get
            Return _coolCapacity
        End Get
    End Property
    Public ReadOnly Property CoolInput As Decimal
        Get
            Return _coolInput
        End Get
    End Property
    Public ReadOnly Property CoolCurrent As Decimal
        Get
            Return _coolCurrent
        End Get
    End Property
    Public ReadOnly Property CoolFactor As Decimal
        Get
            Return _coolFactor
        End Get
    End Property
    Public ReadOnly Property EER As Decimal
        Get
            Return _eer
        End Get
    End Property
    Public ReadOnly Property HeatCapacity As Decimal
        Get
            Return _heatCapacity
        End Get
    End Property
    Public ReadOnly Property HeatInput As Decimal
        Get
            Return _heatInput
        End Get
    End Property
    Public ReadOnly Property HeatCurrent As Decimal
        Get
            Return _heatCurrent
        End Get
    End Property
    Public ReadOnly Property HeatFactor As Decimal
        Get
            Return _heatFactor
        End Get
    End Property
    Public ReadOnly Property COP As Decimal
        Get
            Return _cop
        End Get
    End Property
    Public ReadOnly Property SEER As Decimal
        Get
            Return _sEER
        End Get
    End Property
    Public ReadOnly Property PdesignCool As Decimal
        Get
            Return _pdesignCool
        End Get
    End Property
    Public ReadOnly Property ClassCool As String
        Get
            Return _classCool
        End Get
    End Property
    Public ReadOnly Property SCOP As Decimal
        Get
            Return _sCOP
        End Get
    End Property
    Public ReadOnly Property PdesignHeat As Decimal
        Get
            Return _pdesignHeat
        End Get
    End Property
    Public ReadOnly Property ClassHeat As String
        Get
            Return _classHeat
        End Get
    End Property
    '[OMS] OMS_Cプロジェクト
    Public ReadOnly Property IuCapas() As SortedList(Of Integer, Decimal)
        Get
            Return _iuCapas
        End Get
    End Property
    ''' <summary>
    ''' Keyed 1 to 5. An empty list for a position means any indoor unit key is allowed there.
    ''' </summary>
    Public ReadOnly Property IuLimits() As SortedList(Of Integer, List(Of Integer))
        Get
            Return _iuLimits
        End Get
    End Property
    Public ReadOnly Property IuRatedCools() As SortedList(Of Integer, Decimal)
        Get
            Return _iuRatedCools
        End Get
    End Property
    Public ReadOnly Property IuRatedHeats() As SortedList(Of Integer, Decimal)
        Get
            Return _iuRatdeHeats
        End Get
    End Property

#End Region

End Class
