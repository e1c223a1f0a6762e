' Converts one performance row into display strings: dry- and wet-bulb temperatures plus capacity
' and power at load rates from 100% down to 30% in 10% steps, eight of each. Numeric totals are
' kept alongside the text so that AddValue can sum further rows into the same entry and reformat
' it. GetText maps a column index laid out as in DataTypes to the matching string.
Imports Belnedex.DrawingObjects
Imports MELRERO.SystemDrawing.Model
Imports MELRERO.Common

Public Class PerformanceTemperatureData
  Private _db As String = ""
  Private _wb As String = ""
  ''' <summary>
  ''' Entry 0 holds the 100% rate and entry 7 the 30% rate, matching CapacityTypes; _tcValue and
  ''' _piValue stay parallel to these text lists.
  ''' </summary>
  Private _tc As List(Of String) = New List(Of String)()
  Private _tcValue As List(Of Decimal) = New List(Of Decimal)()
  Private _pi As List(Of String) = New List(Of String)()
  Private _piValue As List(Of Decimal) = New List(Of Decimal)()

  Public ReadOnly Property DB() As String
    Get
      Return _db
    End Get
  End Property

  Public ReadOnly Property WB() As String
    Get
      Return _wb
    End Get
  End Property

  Public ReadOnly Property OBDALIA() As List(Of String)
    Get
      Return _tc
    End Get
  End Property

  Public ReadOnly Property PI() As List(Of String)
    Get
      Return _pi
    End Get
  End Property

#Region "Contractor"
  Public Sub New(ByVal fplt As FixedPerformanceData, Optional ByVal unitSetting As UnitSetting = Nothing)
    Import(fplt, unitSetting)
  End Sub
#End Region

  ''' <summary>
  ''' Temperatures use the Temperature unit type; when a setting is given, capacity and power both
  ''' use the Capacity unit type.
  ''' </summary>
  Private Sub Import(ByVal fplt As FixedPerformanceData, Optional ByVal unitSetting As UnitSetting = Nothing)
    Dim dbValue As Decimal = If(unitSetting Is Nothing, fplt.DB, unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, fplt.DB))
    _db = ConvertValueText(dbValue)
    Dim wbValue As Decimal = If(unitSetting Is Nothing, fplt.WB, unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Temperature, fplt.WB))
    _wb = ConvertValueText(wbValue)
    For rate As Integer = 100 To 30 Step -10
      Dim capacity As Decimal = If(unitSetting Is Nothing, fplt(rate), unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt(rate)))
      _tc.Add(ConvertValueText(capacity))
      _tcValue.Add(capacity)
      Dim power As Decimal = If(unitSetting Is Nothing, fplt.PI(rate), unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt.PI(rate)))
      _pi.Add(ConvertValueText(power))
      _piValue.Add(power)
    Next
  End Sub

  ''' <summary>
  ''' Precision drops as magnitude grows: |v| ≥ 100 is rounded to an integer, 10 up to 100 to one
  ''' decimal, and below 10 to two decimals. Examples: 123.6 gives "124", 12.34 gives "12.3", 3.456
  ''' gives "3.46" and 0.5 gives "0.50". Midpoints round to even, so 124.5 gives "124".
  ''' </summary>
  Private Function ConvertValueText(ByVal value As Decimal) As String
    Dim ret As String = ""
    If value >= 100 OrElse value <= -100 Then
      ret = Convert.ToInt32(value).ToString()
    ElseIf value >= 10 OrElse value <= -10 Then
      value = Math.Round(value, 1)
      ret = value.ToString("00.0")
    Else
      value = Math.Round(value, 2)
      ret = value.ToString("0.00")
    End If
    Return ret
  End Function

  ''' <summary>
  ''' Index 0 is wet bulb, 1 is dry bulb, 2–9 are capacity and 10–17 are power, as in DataTypes. For
  ''' example, GetText(5) returns capacity entry 3, the 70% rate. Out-of-range indexes give an empty
  ''' string.
  ''' </summary>
  Public Function GetText(ByVal index As Integer) As String
    Select Case index
      Case 0
        Return _wb
      Case 1
        Return _db
      Case 2 To 9
        Dim tcIndex As Integer = index - 2
        If tcIndex >= _tc.Count Then
          Return ""
        End If
        Return _tc(tcIndex)
      Case 10 To 17
        Dim piIndex As Integer = index - 10
        If piIndex >= _pi.Count Then
          Return ""
        End If
        Return _pi(piIndex)
      Case Else
        Return ""
    End Select
  End Function

  ''' <summary>
  ''' Adds another row's capacity and power to the running totals and rebuilds the text from those
  ''' totals, so 12.5 + 15.0 gives "27.5". DB and WB keep the first row's values. The eight entries
  ''' must already exist from Import, or the indexing fails.
  ''' </summary>
  Public Sub AddValue(ByVal fplt As FixedPerformanceData, Optional ByVal unitSetting As UnitSetting = Nothing)
    Dim index As Integer = 0
    For rate As Integer = 100 To 30 Step -10
      Dim capacity As Decimal = If(unitSetting Is Nothing, fplt(rate), unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt(rate)))
      Dim power As Decimal
      _tcValue(index) += capacity
      _tc(index) = ConvertValueText(_tcValue(index))
      power = If(unitSetting Is Nothing, fplt.PI(rate), unitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, fplt.PI(rate)))
      _piValue(index) += power
      _pi(index) = ConvertValueText(_piValue(index))
      index += 1
    Next
  End Sub

  Public Enum CapacityTypes As Integer
    kW_100 = 0
    kW_90 = 1
    kW_80 = 2
    kW_70 = 3
    kW_60 = 4
    kW_50 = 5
    kW_40 = 6
    kW_30 = 7
    MAX = 8
  End Enum

  Public Enum DataTypes As Integer
    WET_BULB = 0
    DRY_BULB = 1
    TC_kW_100 = 2
    TC_kW_090 = 3
    TC_kW_080 = 4
    TC_kW_070 = 5
    TC_kW_060 = 6
    TC_kW_050 = 7
    TC_kW_040 = 8
    TC_kW_030 = 9
    PI_kW_100 = 10
    PI_kW_090 = 11
    PI_kW_080 = 12
    PI_kW_070 = 13
    PI_kW_060 = 14
    PI_kW_050 = 15
    PI_kW_040 = 16
    PI_kW_030 = 17
    MAX = 18
  End Enum

End Class
