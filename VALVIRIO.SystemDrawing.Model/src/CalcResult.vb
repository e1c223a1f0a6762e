' Stores, per operating mode, the tubing length, its equivalent length and several capacity
' figures, each in a two-element Decimal array indexed by a CoolHeatKeys value. Equivalent length
' is never set directly: the Length and LengthCoef setters recompute it as length times
' coefficient, rounded to one decimal. The constructor creates the outdoor temperature object, and
' Temperature can replace it. The capacity arrays are plain storage that callers fill in and read
' back.
Imports System.Math
Imports VALVIRIO.Common

Public MustInherit Class CalcResult
	''' <summary>
	''' Creates a TemperatureBase up front so Temperature is not Nothing unless a caller assigns
	''' Nothing.
	''' </summary>
	Public Sub New()
		_temperature = New TemperatureBase
	End Sub
	''' <summary>
	''' 海抜
	''' </summary>
	Protected _elevation As Decimal = 0
	''' <summary>
	''' Only indexes 0 and 1 exist; a CoolHeatKeys value outside that range makes any indexed
	''' property throw IndexOutOfRangeException.
	''' </summary>
	Protected _length(1) As Decimal
	''' <summary>
	''' Multiplier from real length to equivalent length; with the default 1.2, a length of 7.3
	''' gives 8.76, which is stored as 8.8.
	''' </summary>
	Protected _lengthCoef As Decimal = 1.2

	Protected _equivLength(1) As Decimal
	Public Property LengthCoef() As Decimal
		Get
			Return _lengthCoef
		End Get
		Set(ByVal value As Decimal)
			' Both modes are recalculated because the coefficient is shared, so lengths set
			' earlier stay consistent with the new coefficient.
			_lengthCoef = value
			_equivLength(0) = Round(_length(0) * _lengthCoef, 1)
			_equivLength(1) = Round(_length(1) * _lengthCoef, 1)
		End Set
	End Property
	''' <summary>
	''' Read-only; it reflects the last Length or LengthCoef assignment and stays 0 for a mode whose
	''' length was never set.
	''' </summary>
	Default Public ReadOnly Property EquivLength(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _equivLength(reiDan)
		End Get
	End Property

	''' <summary>
	'''  外気温
	''' </summary>
	Protected _temperature As TemperatureBase = Nothing
	Public Property Temperature() As TemperatureBase
		Get
			Return _temperature
		End Get
		Set(ByVal value As TemperatureBase)
			_temperature = value
		End Set
	End Property
	''' <summary>
	''' 定格冷房(暖房)能力
	''' </summary>
	Protected _ratedCapacity(1) As Decimal
	''' <summary>
	''' 空調面積からの暫定能力
	''' </summary>
	Protected _capaEstimationByInOut(1) As Decimal
	''' <summary>
	''' 空調面積及び温度差からの補正能力
	''' </summary>
	Protected _capaEstimationByTemp(1) As Decimal
	''' <summary>
	''' 空調面積等及び配管長(TotalLength)からの補正能力
	''' 運転計算書では 補正能力 となる
	''' </summary>
	Protected _capaEstimationByTubingLength(1) As Decimal

	''' <summary>
	''' 暫定能力を出すときに設定した能力
	''' </summary>
	Protected _estimationCapa_kw(1) As Decimal
	''' <summary>
	''' 暫定能力を出すときに設定した能力
	''' </summary>
	Protected _estimationCapa_kcal(1) As Decimal
	''' <summary>
	''' 実際の能力(＝ユーザー指定値)
	''' </summary>
	Protected _actualCapacity_kw(1) As Decimal
	''' <summary>
	''' 実際の能力(＝ユーザー指定値)
	''' </summary>
	Protected _actualCapacity_kcal(1) As Decimal

	Public Property Length(Optional ByVal reiDan As CoolHeatKeys = CoolHeatKeys.冷房) As Decimal
		Get
			Return _length(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_length(reiDan) = value
			' Only this mode is updated, using the coefficient current at the time. Math.Round
			' uses banker's rounding by default, so a product of 12.25 becomes 12.2.
			_equivLength(reiDan) = Round(_length(reiDan) * _lengthCoef, 1)
		End Set
	End Property

	Public Property CapaEstimationByInOut(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _capaEstimationByInOut(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_capaEstimationByInOut(reiDan) = value
		End Set
	End Property
	Public Property CapaEstimationByTemp(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _capaEstimationByTemp(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_capaEstimationByTemp(reiDan) = value
		End Set
	End Property
	Public Property CapaEstimationByLength(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _capaEstimationByTubingLength(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_capaEstimationByTubingLength(reiDan) = value
		End Set
	End Property

	Public Property RatedCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _ratedCapacity(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_ratedCapacity(reiDan) = value
		End Set
	End Property
	''' <summary>
	''' 暫定能力を出すために設定した能力(kW)
	''' </summary>
	Public Property EstimationCapa_kw(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _estimationCapa_kw(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_estimationCapa_kw(reiDan) = value
		End Set
	End Property
	''' <summary>
	''' 暫定能力を出すために設定した能力(kcal)
	''' </summary>
	Public Property EstimationCapa_kcal(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _estimationCapa_kcal(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_estimationCapa_kcal(reiDan) = value
		End Set
	End Property

	''' <summary>
	''' 実際の能力(kW)(ユーザーが設定[画面の読込値]の能力)
	''' </summary>
	Public Property ActualCapacity_kw(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _actualCapacity_kw(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_actualCapacity_kw(reiDan) = value
		End Set
	End Property
	''' <summary>
	''' 実際の能力(kcal)(ユーザーが設定[画面の読込値]の能力)
	''' </summary>
	Public Property ActualCapacity_kcal(ByVal reiDan As CoolHeatKeys) As Decimal
		Get
			Return _actualCapacity_kcal(reiDan)
		End Get
		Set(ByVal value As Decimal)
			_actualCapacity_kcal(reiDan) = value
		End Set
	End Property
End Class
