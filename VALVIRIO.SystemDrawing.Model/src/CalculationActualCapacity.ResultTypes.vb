' Declares the result records nested in CalculationActualCapacity: one for an outdoor unit,
' holding its correction factors, diversity values and capacity totals; one for an indoor unit,
' holding its temperatures, pipe data, fan and altitude corrections and sensible-heat figures; a
' private pipe-length record; and a private enum of selectors. The types hold data only and call
' nothing on each other. Values are assigned from outside. Only calcOUResult.Initialize sets
' defaults.
Imports VALVIRIO.SystemDrawing.Model.DefaultDataModule
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.CurvesEstimationModule
Imports VALVIRIO.SystemDrawing.Model.HeatEcoModule
Imports VALVIRIO.SystemDrawing.Model.HeatPerfModule
Imports HeatPerfObject = VALVIRIO.SystemDrawing.Model.HeatPerfModule.HeatPerfObject
Imports HeatPerfDevice = VALVIRIO.SystemDrawing.Model.HeatPerfModule.HeatPerfDevice
Imports CapacityCalculationModule = VALVIRIO.SystemDrawing.Model.CapacityCalculationModule

Partial Public Class CalculationActualCapacity
	''' <summary>
	''' Per-outdoor-unit result record. Every field is public and mutable, with no validation.
	''' </summary>
	Public Class calcOUResult
		'２～10[追加]
		Public IsOverCapacity As Boolean				'28. [室外ユニット] 能力オーバー
		Public IT_Factor As Decimal
		Public IT_FactorOrg As Decimal
		Public IT_FactorNoSoft As Decimal
		Public IT_MIN_IWBT As Decimal
		Public OT_MIN As Decimal
		Public ODB_Factor As Decimal
		Public ODB_FactorOrg As Decimal
		Public ODB_FactorNoSoft As Decimal
		Public PipeLengthMax As Decimal	'11. 最遠管相当長
		Public PipeH2 As Decimal			'20. 上下配管長
		Public PipeLengthCorrected As Decimal
		Public PipeH_Factor As Decimal
		Public Pipe_Factor As Decimal
		Public Pipe_FactorOrg As Decimal
		Public Altitude_Factor As Decimal
		Public Defrost_Factor As Decimal
		Public StdDiversityValue As Decimal
		Public BuildingDiversityValue As Decimal
		Public StdDiversityFactor As Decimal
		Public DiversityDashValue As Decimal
		Public DiversityDashFactor As Decimal
		Public FinalDiversityFactor As Decimal
		Public Corrected As Decimal
		Public Required As Decimal
		Public CorrectedIUSum As Decimal

		Public CalcSLC As Decimal
		Public FinalSLC As Decimal
		''' <summary>
		''' 課題1284:蒸発器顕熱・潜熱分離機能
		''' </summary>
		Public SystemSensibleFactor As Decimal
		''' <summary>
		''' 課題1284:蒸発器顕熱・潜熱分離機能
		''' </summary>
		Public SystemSensibleCorrect As Decimal

		''' <summary>
		''' The constructor sets nothing, so every Decimal starts at 0, including the factor fields.
		''' Call Initialize to get factor defaults of 1.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' Sets the factor fields listed here to 1 and the lengths, diversity values and sums to 0,
		''' except PipeH_Factor, which is set to 0. Fields it skips keep their current values on a
		''' reused instance, for example IT_FactorOrg, ODB_FactorNoSoft, Pipe_FactorOrg, Required,
		''' StdDiversityFactor and IsOverCapacity.
		''' </summary>
		Public Sub Initialize()
			IT_Factor = 1
			OT_MIN = 0
			ODB_Factor = 1
			PipeLengthMax = 0
			PipeH2 = 0
			PipeH_Factor = 0
			Altitude_Factor = 1
			Pipe_Factor = 1
			Defrost_Factor = 1
			StdDiversityValue = 0
			BuildingDiversityValue = 0
			DiversityDashValue = 0
			DiversityDashFactor = 1
			FinalDiversityFactor = 1
			Corrected = 0
			CorrectedIUSum = 0
			CalcSLC = 0
			FinalSLC = 0
		End Sub
	End Class

	''' <summary>
	''' 室内機計算結果クラス
	''' </summary>
	Public Class calcIUResult
		''' <summary>
		''' This reference stays Nothing until it is assigned, so readers must check it first.
		''' </summary>
		Public iu As IndoorUnit		'1. [室内機] 機器名称
		Public E_室内温度 As Decimal		'5. [室内機] 室内温度
		'5. [室内機][条件]
		'	facctor_dry, draft_dry, duct_dry
		Public 室内温度Factor As Decimal
		Public 室内温度FactorNoSoft As Decimal
		Public 室内温度FactorOrg As Decimal
		''' <summary>
		''' 16. 室外ー室内配管相当長
		''' </summary>
		Public H_室外_室内_配管相当長 As Decimal
		''' <summary>
		''' 17. 落差[室外上／室内下]
		''' </summary>
		Public I_室外上_室内下_落差 As Decimal
		''' <summary>
		''' 17. 落差[室外上／室内下]補正
		''' </summary>
		Public I_室外上_室内下_落差補正 As Decimal
		''' <summary>
		''' 落差考慮配管長[室外上／室内下]
		''' </summary>
		Public J_室外_室内_落差考慮配管長 As Decimal
		''' <summary>
		''' 配管ファクター選択セルの色
		''' </summary>
		Public 配管FactorIsCeiling As Boolean = False
		''' <summary>
		''' 18. 配管ファクター
		''' </summary>
		Public 配管Factor As Decimal
		''' <summary>
		''' 18. 配管ファクター
		''' </summary>
		Public 配管FactorOrg As Decimal
		Public 配管FactorNoSoft As Decimal
		Public 配管Factor0 As Decimal
		Public IsOverCapacity As Boolean		'19. [室内機] 能力オーバー
		Private _isRequiredOverMaxIuCapacity As Boolean '要最大能力オーバー
		''' <summary>
		''' A plain pass-through to the backing field, with no checks or side effects on set.
		''' </summary>
		Public Property IsRequiredOverMaxIuCapacity As Boolean	'要最大能力オーバー
			Get
				Return _isRequiredOverMaxIuCapacity
			End Get
			Set(value As Boolean)
				_isRequiredOverMaxIuCapacity = value
			End Set
		End Property
		Public 室内外ユニットNo As Integer		'21. [室内機] ユニットNo
		Public 室内外階名称 As String				'21. [室内機] 階名称
		Public 室内外機器名称 As String			'21. [室内機] 機器名称
		Public 室内機形名 As String			'21. [室内機] 機器名称
		Public 室外湿球温度 As Decimal			'28. [室内機] 室外湿球温度	
		Public 室内乾球温度 As Decimal			'28. [室内機] 室内乾球温度
		Public 室外相対湿度 As Decimal			'28. [室内機] 室外相対湿度
		Public 室内相対湿度 As Decimal			'28. [室内機] 室内相対湿度
		Public Fan補正設定 As FanSpeeds 		'28. [室内機] Fan補正設定
		Public FanFactor As Decimal				'28. [室内機] Fan補正
		Public FanSensibleFactor As Decimal		'28. [室内機] Fan補正(顕熱)
		Public AltitudeFactor As Decimal		'28. [室内機] 標高補正
		Public SHC As Decimal					'28. [室内機] 能力　顕熱[kW]
		Public SHF As Decimal					'28. [室内機] SHF
		Public SH算出_冷房顕熱負荷 As Decimal	'28. [室内機] SH算出_冷房顕熱負荷[kW]
		Public 最終冷房顕熱負荷 As Decimal		'28. [室内機] 風量・SH考慮後顕熱負荷[kW]
		''' <summary>
		''' The constructor sets nothing. Every field keeps its type default: 0 for Decimal, Nothing
		''' for strings and references, False for Boolean.
		''' </summary>
		Public Sub New()

		End Sub

	End Class
	''' <summary>
	''' 室外ユニットの配管長データクラス
	''' </summary>
	Private Class OUTubeInfo
		''' <summary>
		''' A new instance starts with zero length and zero equivalent length.
		''' </summary>
		Protected Friend Length As Decimal = 0
		Protected Friend EquivalentLength As Decimal = 0
		''' <summary>
		''' This is the only non-zero default in the class.
		''' </summary>
		Protected Friend EquivalentRatio As Decimal = 1.2D
		''' <summary>
		''' The two bend counts are auto-properties and start at 0.
		''' </summary>
		Protected Friend Property BendCountNormal As Integer = 0
		Protected Friend Property BendCountLong As Integer = 0
		Public Sub New()
		End Sub
	End Class
	''' <summary>
	''' ダクト風量計算方法選択
	''' </summary>
	Private Enum DuctSensParams
		''' <summary>
		''' Members are numbered from 1, so an unassigned DuctSensParams variable holds 0 and
		''' matches none of the named members.
		''' </summary>
		Cooling = 1
		AirVolume = 2
		DB = 3
		RH = 4
	End Enum

End Class
