' Converts between dry-bulb, wet-bulb and relative humidity. CalcRH gets the saturation vapour
' pressure in mbar at each temperature from 6.1078·10^(7.5t/(237.3+t)). It subtracts a
' psychrometric term of 662e-6 × 1013 × (DB − WB) and divides by the dry-bulb pressure.
' CalcWetBulb inverts this by stepping candidate wet-bulb values through CalcRH. For the North
' America region, inputs are converted with ConvertValue before the formula and the wet-bulb
' result is converted back.
Imports System.Math
Imports VALVIRIO.Common

Public Class CalcTemperature

  Public Enum RHKind
    Cool = 1
    Heat
  End Enum
  Public Enum RHType
    Internal = 1
    Outdoor
  End Enum


  Const CoefA As Decimal = 662 * 0.000001
  Const CoefB As Decimal = 6.1078
  Const CoefC As Decimal = 7.5
  Const CoefD As Decimal = 237.3

  Private _unitSet As UnitSetting = Nothing
  Private _firstRegion As FirstRegionKeys = FirstRegionKeys.None
  Private _digit As Integer = 1

  ''' <summary>
  ''' Only the region is read from the configuration; the rounding digit stays 1 either way, so
  ''' temperatures are rounded to one decimal before use.
  ''' </summary>
  Public Sub New(ByVal app As AppConfig)
    If app IsNot Nothing Then
      _firstRegion = app.FirstRegiron
      If app.UnitSetting IsNot Nothing Then
        _digit = 1
      End If
    End If
  End Sub

  ''' <summary>
  '''   湿度の計算metric規準(単位系指定なし)
  ''' </summary>
  ''' <param name="DB">乾球温度(摂氏℃) mbar </param>
  ''' <param name="WB"> 湿球温度(摂氏℃)</param>
  Public Function CalcRH(ByVal DB As Decimal, _
                         ByVal WB As Decimal, _
                         ByVal kind As RHKind, _
                         ByVal type As RHType, _
                         Optional noConv As Boolean = False) As Decimal
    ' noConv lets CalcWetBulb pass a value it has already converted, so that value is not
    ' converted twice.
    If noConv = False AndAlso _firstRegion = FirstRegionKeys.NorthAmerica Then
      DB = ConvertValue.BaseUnitToUnit(_firstRegion, DB, PhysicalUnit.Celsius)
      WB = ConvertValue.BaseUnitToUnit(_firstRegion, WB, PhysicalUnit.Celsius)
    End If
    DB = Math.Round(DB, _digit, MidpointRounding.AwayFromZero)
    WB = Math.Round(WB, _digit, MidpointRounding.AwayFromZero)

    '6.1078*10^((((7.5*t)/(237.3+t)))) 
    Dim Pvw As Decimal = 0
    Try
      Pvw = 6.1078 * 10 ^ ((((CoefC * DB) / (CoefD + DB)))) 'mbar換算  bak 引数値 Db
      ' Example: DB 25 and WB 20 give 31.67 and 23.38 mbar and a psychrometric term of 3.35, so
      ' (23.38 − 3.35) / 31.67 × 100 ≈ 63.2, which is returned as 63.
      Dim DpRH As Decimal = (CDec(6.1078 * 10 ^ ((CoefC * WB) / (CoefD + WB))) - (CoefA * 1013 * (DB - WB))) / Pvw * 100

      Dim DpRHRound As Decimal = Math.Round(DpRH, 0)
      Dim MinValue As Decimal = 0
      Dim MaxValue As Decimal = 999
      If DpRHRound < MinValue Then
        DpRHRound = MinValue
      ElseIf DpRHRound > MaxValue Then
        DpRHRound = MaxValue
      End If
      Return DpRHRound
    Catch ex As Exception
    End Try
    ' Any exception ends up here, for example a DB of exactly −237.3, where the exponent divides
    ' by zero; Nothing as a Decimal is 0.
    Return Nothing

  End Function
  ''' <summary>
  ''' Same calculation, but the flag decides the conversion instead of the configured region.
  ''' </summary>
  Public Function CalcRH(ByVal isImperial As Boolean, _
                         ByVal DB As Decimal, _
                         ByVal WB As Decimal, _
                         ByVal kind As RHKind, _
                         ByVal type As RHType) As Decimal
    If isImperial Then
      DB = ConvertValue.BaseUnitToUnit(FirstRegionKeys.NorthAmerica, DB, PhysicalUnit.Celsius)
      WB = ConvertValue.BaseUnitToUnit(FirstRegionKeys.NorthAmerica, WB, PhysicalUnit.Celsius)
    End If
    DB = Math.Round(DB, _digit, MidpointRounding.AwayFromZero)
    WB = Math.Round(WB, _digit, MidpointRounding.AwayFromZero)
    Dim Pvw As Decimal = 0
    Try
      Pvw = 6.1078 * 10 ^ ((((CoefC * DB) / (CoefD + DB)))) 'mbar換算  bak 引数値 Db
      Dim DpRH As Decimal = (CDec(6.1078 * 10 ^ ((CoefC * WB) / (CoefD + WB))) - (CoefA * 1013 * (DB - WB))) / Pvw * 100

      Dim DpRHRound As Decimal = Math.Round(DpRH, 0)
      Dim MinValue As Decimal = 0
      Dim MaxValue As Decimal = 999
      If DpRHRound < MinValue Then
        DpRHRound = MinValue
      ElseIf DpRHRound > MaxValue Then
        DpRHRound = MaxValue
      End If
      Return DpRHRound
    Catch ex As Exception
    End Try
    Return Nothing
  End Function

  Public Function CalcWetBulb(ByVal DB As Decimal, _
                             ByVal RH As Decimal, _
                             ByVal kind As RHKind, _
                             ByVal type As RHType) As Decimal
    ' When both values are zero, the method returns 0 without searching.
    If DB = 0 AndAlso RH = 0 Then
      Return 0
    End If
    If _firstRegion = FirstRegionKeys.NorthAmerica Then
      DB = ConvertValue.BaseUnitToUnit(_firstRegion, DB, PhysicalUnit.Celsius)
    End If
    DB = Math.Round(DB, _digit, MidpointRounding.AwayFromZero)
    Dim min As Decimal = -CoefD
    Dim max As Decimal = 999
    Dim wb As Decimal = 0
    Dim bestDiff As Decimal = Decimal.MaxValue
    ' The loop scans wet-bulb values from -CoefD °C upward in 0.1 steps and keeps the one whose
    ' whole-number RH is closest to RH, the lowest among equals (the highest while RH is clamped
    ' to 0). It stops once the computed RH passes RH.
    For incrementAt As Decimal = min To max Step 0.1
      ' The first step, −237.3, hits the divide-by-zero path and yields RH 0.
      Dim targetRH As Decimal = CalcRH(DB, incrementAt, kind, type, True)
      Dim diff As Decimal = Abs(targetRH - RH)
      If diff < bestDiff OrElse (diff = bestDiff AndAlso targetRH = 0) Then
        bestDiff = diff
        wb = incrementAt
      End If
      If targetRH > RH Then
        Exit For
      End If
    Next
    ' Converts the result back into the same unit as the DB argument.
    If _firstRegion = FirstRegionKeys.NorthAmerica Then
      wb = ConvertValue.UnitToBaseUnit(_firstRegion, PhysicalUnit.Celsius, wb)
    End If
    Return wb

  End Function


End Class
