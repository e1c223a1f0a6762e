''' <summary>
''' 室外機運転時計算結果
''' </summary>
Public Class OutdoorUnitCalcResult
    Inherits CalcResult

    ''' <summary>
    ''' The unit whose rated capacities are copied into the base class. It stays Nothing when the
    ''' parameterless constructor is used, so OutdoorUnit can return Nothing.
    ''' </summary>
    Protected _ou As OutdoorUnit = Nothing
    '''<summary>冷媒配管延長による容量低下を除く、室内機毎の負荷率による容量低下後の能力[kW]</summary>
    Protected _capaEstimationByUnit(1) As Decimal
    '''<summary>霜取り運転による能力低下後の能力[kW]</summary>
    Protected _capaEstimationByFrostDefrost(1) As Decimal
    '''<summary>一時的な能力の値、暗黙的に使いまわされている。</summary>
    Protected _tempCapacity(1) As Decimal
    '''<summary>一時的な能力の値、暗黙的に使いまわされている。</summary>
    Protected _tempCapacity2(1) As Decimal

    ''' <summary> コンストラクタ</summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary> コンストラクタ</summary>
    Public Sub New(ByVal ou As OutdoorUnit)
        MyBase.New()
        _ou = ou
        ' The cooling and heating ratings are read once, here, and ou must not be Nothing. Later
        ' changes to the unit do not update _ratedCapacity.
        _ratedCapacity(CoolHeatKeys.冷房) = _ou.GetCapacity(CoolHeatKeys.冷房)
        _ratedCapacity(CoolHeatKeys.暖房) = _ou.GetCapacity(CoolHeatKeys.暖房)
    End Sub

    ''' <summary>機器</summary>
    Public ReadOnly Property OutdoorUnit() As OutdoorUnit
        Get
            Return _ou
        End Get
    End Property


    '''<summary>冷媒配管延長による容量低下を除く、室内機毎の負荷率による容量低下後の能力[kW]</summary>
    Default Public Property CapaEstimationByUnit(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            ' This is the default property, so result(key) on an instance reads and writes this
            ' capacity.
            Return _capaEstimationByUnit(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _capaEstimationByUnit(reiDan) = value
        End Set
    End Property
    '''<summary>霜取り運転による能力低下後の能力[kW]</summary>
    Public Property CapaEstimationByFrostDefrost(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _capaEstimationByFrostDefrost(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _capaEstimationByFrostDefrost(reiDan) = value
        End Set
    End Property
    '''<summary>一時的な能力の値、暗黙的に使いまわされている。</summary>
    Public Property TempCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            ' Values persist per instance until a caller overwrites them; nothing in this class
            ' resets them.
            Return _tempCapacity(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _tempCapacity(reiDan) = value
        End Set
    End Property
    '''<summary>一時的な能力の値、暗黙的に使いまわされている。</summary>
    Public Property TempCapacity2(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _tempCapacity2(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _tempCapacity2(reiDan) = value
        End Set
    End Property

    '''<summary>換気負荷を除く実運転時能力[kW]</summary>
    Public ReadOnly Property RevisionCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            ' Computed on every read, treating CapaEstimationByTemp as a percentage. For example,
            ' a rating of 28.0 kW with a value of 90 gives 28.0 * 90 / 100 = 25.2 kW.
            Return (Me.RatedCapacity(reiDan) * Me.CapaEstimationByTemp(reiDan)) / 100
        End Get
    End Property
End Class
