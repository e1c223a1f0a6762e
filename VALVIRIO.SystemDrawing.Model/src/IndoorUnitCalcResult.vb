''' <summary>
''' 室内機計算結果クラス
''' </summary>
''' <remarks></remarks>
Public Class IndoorUnitCalcResult
    Inherits CalcResult

#Region "メンバー変数"
    ''' <summary>
    ''' The unit passed to the constructor; its capacities, elevation and temperature seed this
    ''' result, and the IndoorUnit property returns this same reference.
    ''' </summary>
    Protected _iu As IndoorUnit = Nothing
    Protected _electricHeater As Decimal = 0
    ''' <summary>
    ''' Two-element arrays, one slot per CoolHeatKeys value; Qi and RevisionCapacity use the key's
    ''' numeric value directly as the slot index.
    ''' </summary>
    Protected _qi(1) As Decimal '必要能力
    Protected _revisionCapacity(1) As Decimal '補正後能力

    ''計算能力
    Public CalcNouryoku(1) As Decimal
    ''検討用Temp計算能力
    Public TempNouryoku(1) As Decimal
    ''検討用Temp計算能力2
    Public TempNouryoku2(1) As Decimal
    ''検討用Temp計算能力3
    Public TempNouryoku3(1) As Decimal
    ''配分率
    Public Haibunritu(1) As Decimal

#End Region


#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal iu As IndoorUnit)
        ' Base construction runs first, and the inherited capacity and outside-condition fields
        ' are filled only after it returns.
        MyBase.new()
        _iu = iu

        '室内機の定格能力値を初期値で設定
        _ratedCapacity(0) = _iu.GetCapacity(CoolHeatKeys.冷房)
        _ratedCapacity(1) = _iu.GetCapacity(CoolHeatKeys.暖房)

        '外気条件を設定
        _elevation = _iu.Elevation
        ' Import is called on the inherited _temperature object rather than assigning the unit's
        ' Temperature to it.
        _temperature.Import(_iu.Temperature)
    End Sub

#End Region

#Region "Public プロパティ"

    ''' <summary>
    ''' 室内機オブジェクト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property IndoorUnit() As IndoorUnit
        Get
            Return _iu
        End Get
    End Property

    ''' <summary>
    ''' 電気ヒータ設定値(kW)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ElectricHeater() As Decimal
        Get
            Return _electricHeater
        End Get
        Set(ByVal value As Decimal)
            _electricHeater = value
        End Set
    End Property

    ''' <summary>
    ''' 必要能力(kW)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Qi(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            ' Because reiDan is used as a raw array index, only keys whose value is 0 or 1 are
            ' valid; any other value throws IndexOutOfRangeException.
            Return _qi(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _qi(reiDan) = value
        End Set
    End Property

    ''' <summary>
    ''' 補正後能力(kW)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property RevisionCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            ' Kept in its own array, so setting the revised capacity leaves Qi and the rated
            ' capacity untouched.
            Return _revisionCapacity(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _revisionCapacity(reiDan) = value
        End Set
    End Property

#End Region

End Class
