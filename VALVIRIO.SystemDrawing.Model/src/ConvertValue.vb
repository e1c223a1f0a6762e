' Converts raw database strings to numbers, rounds values, and converts physical quantities
' between display units and a region-dependent base unit. The string parsers turn Nothing, blank
' or unparseable text into zero or False instead of throwing. The unit functions come in pairs
' (UnitToBaseUnit/BaseUnitToUnit, the two density functions and the two RoT load-density
' functions). For each unit case, one side of a pair multiplies by the factor the other divides
' by, so a value sent to base and back returns to its start apart from rounding. For NorthAmerica
' the identity cases, and so the base units, are FahrenHeit, feet, inch, cfm, kBTU_h, In_WG and
' lbs; every other region uses Celsius, metre, mm, m3_h, kW, Pa and kg. Unit labels come from the
' ResourceUtility singleton, and inch-style fractions are built as text.
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

'----------------------------------------------------------------------
' 変換に関するクラス
'----------------------------------------------------------------------
Public Module ConvertValue
    ' DBから取得した値を変換
    Public Function ToInt(ByVal s As String) As Integer
        ' Starts at 0 so that blank input returns 0 without parsing; TryParse also sets ret to 0
        ' on failure, so "abc" or "1,000" (not accepted by the default integer style) both give 0.
        Dim ret As Integer = 0
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            ' The Boolean result of TryParse is ignored because a failed parse already leaves ret
            ' at 0, the wanted fallback.
            Integer.TryParse(s, ret)
        End If
        Return ret
    End Function
    Public Function ToUInt(ByVal s As String) As UInteger
        ' Negative text such as "-5" fails to parse as unsigned, so it yields 0 rather than an
        ' error.
        Dim ret As UInteger = 0
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            UInteger.TryParse(s, ret)
        End If
        Return ret
    End Function
    Public Function ToDecimal(ByVal s As String) As Decimal
        Dim ret As Decimal = 0
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            ' Decimal parsing uses the current culture, so the decimal and group separators
            ' accepted depend on the machine settings.
            Decimal.TryParse(s, ret)
        End If
        Return ret
    End Function
    Public Function ToDouble(ByVal s As String) As Double
        Dim ret As Double = 0
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            Double.TryParse(s, ret)
        End If
        Return ret
    End Function
    Public Function ToBool(ByVal s As String) As Boolean
        Dim ret As Boolean = False
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            ' Only "True"/"False" in any letter case (with surrounding spaces) parse, so "1" or
            ' "yes" return False just like blank input.
            Boolean.TryParse(s, ret)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Blank input gives an empty string, but non-numeric text goes through ToDecimal and is
    ''' formatted as zero, e.g. Format("abc", "0.00") returns "0.00".
    ''' </summary>
    Public Function Format(ByVal s As String, ByVal formatStr As String) As String
        Dim ret As String = ""
        If (s Is Nothing OrElse s.Trim.Length = 0) Then
        Else
            ret = ToDecimal(s).ToString(formatStr)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Prepends the separator to every element and then strips the first one, e.g. {1,2,3} with ","
    ''' builds ",1,2,3" and returns "1,2,3"; an empty array returns "". A Nothing element makes the
    ''' ToString call throw.
    ''' </summary>
    Public Function ToString(ByVal values As Array, ByVal separator As String) As String
        Dim ret As String = ""
        For i As Integer = 0 To values.Length - 1
            ret &= separator & values.GetValue(i).ToString
        Next
        ' The length check guards Substring against an empty result; with an empty array there is
        ' no leading separator to remove.
        If (ret.Length <> 0) Then
            ret = ret.Substring(separator.Length)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' 文字列から整数配列に変換する
    ''' </summary>
    ''' <param name="text">区切り文字区切りの文字列</param>
    ''' <param name="separator">区切り文字列</param>
    ''' <returns>数値の配列</returns>
    ''' <remarks>配列の中身が""の場合は長さ0の配列を返す</remarks>
    Public Function ToIntArray(ByVal text As String, ByVal separator As String) As Integer()
        ' Declaring bound -1 creates a zero-length array, which is returned when the text holds
        ' only separators or is empty.
        Dim ret(-1) As Integer
        ' RemoveEmptyEntries drops empty pieces, so "1,,2" gives {1,2}; a piece of spaces is kept
        ' and becomes 0, and non-numeric pieces also become 0, e.g. "3;x;5" with ";" gives
        ' {3,0,5}. Nothing as text throws here.
        Dim values() As String = text.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
        If (values.Length <> 0) Then
            ' Resized to exactly the number of surviving pieces so that index never runs past the
            ' end.
            ReDim ret(values.Length - 1)
            Dim index As Integer = 0
            For Each v As String In values
                ret(index) = ToInt(v)
                index += 1
            Next
        End If
        Return ret
    End Function

    ' 四捨五入、切り上げ、切り下げ
    Public Function Round(ByVal d As Decimal, ByVal digits As Integer) As Decimal
        ' AwayFromZero makes halves round outward: 2.5 gives 3, -2.5 gives -3, and 1.25 with 1
        ' digit gives 1.3. Math.Round throws ArgumentOutOfRangeException when digits is outside 0
        ' to 28 for Decimal (0 to 15 for Double).
        Return Math.Round(d, digits, MidpointRounding.AwayFromZero)
    End Function
    Public Function Round(ByVal d As Double, ByVal digits As Integer) As Double
        Return Math.Round(d, digits, MidpointRounding.AwayFromZero)
    End Function
    Public Function RoundUp(ByVal d As Decimal, ByVal digits As Integer) As Decimal
        ' The power of ten is computed in Double and converted to Decimal, so the scaling stays
        ' exact for ordinary digit counts; a negative digits value scales by 0.1, 0.01 and so on.
        Dim Base As Decimal = Convert.ToDecimal(Math.Pow(10, digits))
        ' Ceiling moves toward positive infinity: 1.231 with 2 digits gives 123.1, ceiling 124,
        ' result 1.24, while -1.239 gives -123.9, ceiling -123, result -1.23. A product beyond the
        ' Decimal range throws OverflowException.
        Return Math.Ceiling(d * Base) / Base
    End Function
    Public Function RoundUp(ByVal d As Double, ByVal digits As Integer) As Double
        ' Same scale-ceiling-unscale scheme on Double, where the scaled product carries binary
        ' floating-point rounding.
        Dim Base As Double = Math.Pow(10, digits)
        Return Math.Ceiling(d * Base) / Base
    End Function
    ' 切り下げ
    Public Function RoundDown(ByVal d As Decimal, ByVal digits As Integer) As Decimal
        Dim Base As Decimal = Convert.ToDecimal(Math.Pow(10, digits))
        ' Floor moves toward negative infinity: 1.239 with 2 digits gives 1.23, while -1.231 gives
        ' -123.1, floor -124, result -1.24.
        Return Math.Floor(d * Base) / Base
    End Function
    Public Function RoundDown(ByVal d As Double, ByVal digits As Integer) As Double
        Dim Base As Double = Math.Pow(10, digits)
        Return Math.Floor(d * Base) / Base
    End Function
    ' 単位変換
    Public Function UnitToBaseUnit(ByVal region As GlobalModule.FirstRegionKeys, ByVal srcUnit As GlobalModule.PhysicalUnit, ByVal value As Decimal) As Decimal
        ' The region picks the base system; within it the source unit picks the factor. Constants
        ' written with a decimal point are Double, so those cases compute in Double and convert
        ' back to Decimal on return, while the temperature cases that use only integers stay in
        ' Decimal.
        Select Case region
            ' For NorthAmerica, metric inputs are scaled up to imperial bases, e.g. Celsius 100
            ' gives 100*9/5+32 = 212, and metre goes to feet while mm goes to inch.
            Case FirstRegionKeys.NorthAmerica
                Select Case srcUnit
                    Case PhysicalUnit.Celsius : Return ((value * 9 / 5) + 32)
                    Case PhysicalUnit.FahrenHeit : Return value
                    Case PhysicalUnit.metre : Return value / 0.3048
                    Case PhysicalUnit.feet : Return value
                    Case PhysicalUnit.mm : Return value * 0.0393701
                    Case PhysicalUnit.inch : Return value
                    Case PhysicalUnit.m3_h : Return value / 0.0283168 / 60
                    Case PhysicalUnit.m3_min : Return value / 0.0283168
                    Case PhysicalUnit.l_sec : Return value / 28.3168 * 60
                    Case PhysicalUnit.cfh : Return value / 60
                    Case PhysicalUnit.cfm : Return value
                    Case PhysicalUnit.kW : Return value / 0.293
                    Case PhysicalUnit.kcal_h : Return value / 0.293 * 0.001163
                    Case PhysicalUnit.kBTU_h : Return value
                    Case PhysicalUnit.Ton : Return value / 0.293 * 3.52
                    Case PhysicalUnit.DBT_RH : Return value
                    ' DBT_WBT is never scaled and always yields 0, in both regions and in both
                    ' directions; DBT_RH and WBT_RH pass through unchanged.
                    Case PhysicalUnit.DBT_WBT : Return 0
                    Case PhysicalUnit.WBT_RH : Return value
                    Case PhysicalUnit.Pa : Return value * 0.00401865
                    Case PhysicalUnit.In_WG : Return value
                    Case PhysicalUnit.kg : Return value / 0.453592
                    Case PhysicalUnit.lbs : Return value
                End Select
            ' Every region other than NorthAmerica uses metric bases, e.g. FahrenHeit 212 gives
            ' (212-32)*5/9 = 100.
            Case Else
                Select Case srcUnit
                    Case PhysicalUnit.Celsius : Return value
                    Case PhysicalUnit.FahrenHeit : Return (value - 32) * 5 / 9
                    Case PhysicalUnit.metre : Return value
                    Case PhysicalUnit.feet : Return value * 0.3048
                    Case PhysicalUnit.mm : Return value
                    Case PhysicalUnit.inch : Return value * 25.4
                    Case PhysicalUnit.m3_h : Return value
                    Case PhysicalUnit.m3_min : Return value * 60
                    ' Litres per second to the hourly base: 1 l/s is 1/1000*3600 = 3.6 m3_h;
                    ' likewise 1 cfm on the next lines becomes 0.0283168*60 = 1.699008 m3_h.
                    Case PhysicalUnit.l_sec : Return value / 1000 * 3600
                    Case PhysicalUnit.cfh : Return value * 0.0283168
                    Case PhysicalUnit.cfm : Return value * 0.0283168 * 60
                    Case PhysicalUnit.kW : Return value
                    Case PhysicalUnit.kcal_h : Return value * 0.001163
                    Case PhysicalUnit.kBTU_h : Return value * 0.2930710704
                    Case PhysicalUnit.Ton : Return value * 3.52
                    Case PhysicalUnit.DBT_RH : Return value
                    Case PhysicalUnit.DBT_WBT : Return 0
                    Case PhysicalUnit.WBT_RH : Return value 'DBT_WBTの片割れなのでここでは触らない
                    Case PhysicalUnit.Pa : Return value
                    Case PhysicalUnit.In_WG : Return value / 0.00401865
                    Case PhysicalUnit.kg : Return value
                    Case PhysicalUnit.lbs : Return value * 0.453592
                End Select
        End Select
        '該当なし
        Return 0
    End Function
    ''' <summary>
    ''' Mirror of UnitToBaseUnit: each case undoes the factor applied there, e.g. NorthAmerica base
    ''' 212 with Celsius gives (212-32)/9*5 = 100, the inverse of the 100 to 212 step.
    ''' </summary>
    Public Function BaseUnitToUnit(ByVal region As GlobalModule.FirstRegionKeys, ByVal baseValue As Decimal, ByVal dstUnit As GlobalModule.PhysicalUnit) As Decimal
        Select Case region
            Case FirstRegionKeys.NorthAmerica
                Select Case dstUnit
                    Case PhysicalUnit.Celsius : Return (baseValue - 32) / 9 * 5
                    Case PhysicalUnit.FahrenHeit : Return baseValue
                    Case PhysicalUnit.metre : Return baseValue * 0.3048
                    Case PhysicalUnit.feet : Return baseValue
                    Case PhysicalUnit.mm : Return baseValue / 0.0393701
                    Case PhysicalUnit.inch : Return baseValue
                    Case PhysicalUnit.m3_h : Return baseValue * 0.0283168 * 60
                    Case PhysicalUnit.m3_min : Return baseValue * 0.0283168
                    Case PhysicalUnit.l_sec : Return baseValue * 28.3168 / 60
                    Case PhysicalUnit.cfh : Return baseValue * 60
                    Case PhysicalUnit.cfm : Return baseValue
                    Case PhysicalUnit.kW : Return baseValue * 0.293
                    Case PhysicalUnit.kcal_h : Return baseValue * 0.293 / 0.001163
                    Case PhysicalUnit.kBTU_h : Return baseValue
                    Case PhysicalUnit.Ton : Return baseValue * 0.293 / 3.52
                    Case PhysicalUnit.DBT_RH : Return baseValue
                    Case PhysicalUnit.DBT_WBT : Return 0
                    Case PhysicalUnit.WBT_RH : Return baseValue
                    Case PhysicalUnit.Pa : Return baseValue / 0.00401865
                    Case PhysicalUnit.In_WG : Return baseValue
                    Case PhysicalUnit.kg : Return baseValue * 0.453592
                    Case PhysicalUnit.lbs : Return baseValue
                End Select
            Case Else
                Select Case dstUnit
                    Case PhysicalUnit.Celsius : Return baseValue
                    Case PhysicalUnit.FahrenHeit : Return (baseValue * 9 / 5) + 32
                    Case PhysicalUnit.metre : Return baseValue
                    Case PhysicalUnit.feet : Return baseValue / 0.3048
                    Case PhysicalUnit.mm : Return baseValue
                    ' Dividing by 0.0254 and then by 1000 is the same as dividing by 25.4, so 25.4
                    ' mm gives 1 inch and reverses the inch case of UnitToBaseUnit.
                    Case PhysicalUnit.inch : Return baseValue / 0.0254 / 1000
                    Case PhysicalUnit.m3_h : Return baseValue
                    Case PhysicalUnit.m3_min : Return baseValue / 60
                    Case PhysicalUnit.l_sec : Return baseValue * 1000 / 3600
                    Case PhysicalUnit.cfh : Return baseValue / 0.0283168
                    Case PhysicalUnit.cfm : Return baseValue / 0.0283168 / 60
                    Case PhysicalUnit.kW : Return baseValue
                    Case PhysicalUnit.kcal_h : Return baseValue / 0.001163
                    Case PhysicalUnit.kBTU_h : Return baseValue / 0.2930710704
                    Case PhysicalUnit.Ton : Return baseValue / 3.52
                    Case PhysicalUnit.DBT_RH : Return baseValue
                    Case PhysicalUnit.DBT_WBT : Return 0
                    Case PhysicalUnit.WBT_RH : Return baseValue
                    Case PhysicalUnit.Pa : Return baseValue
                    Case PhysicalUnit.In_WG : Return baseValue * 0.00401865
                    Case PhysicalUnit.kg : Return baseValue
                    Case PhysicalUnit.lbs : Return baseValue / 0.453592
                End Select
        End Select
        '該当なし
        Return 0
    End Function

    '温度単位変換（真空変換時用）
    Public Function ConvertTemperatureUnit(ByVal baseValue As Decimal, ByVal baseUnit As GlobalModule.PhysicalUnit, ByVal destUnit As GlobalModule.PhysicalUnit) As Decimal

        ' Only the two cross pairs convert; same-unit pairs and any non-temperature unit return
        ' the value unchanged, e.g. 100 Celsius to FahrenHeit gives 212.
        If (baseUnit = PhysicalUnit.Celsius AndAlso destUnit = PhysicalUnit.FahrenHeit) Then
            Return ((baseValue * 9 / 5) + 32)
        ElseIf (baseUnit = PhysicalUnit.FahrenHeit AndAlso destUnit = PhysicalUnit.Celsius) Then
            Return (baseValue - 32) / 9 * 5
        Else
            Return baseValue
        End If
    End Function

    '端数表示機能
    Public Function DecimalToFractionalText(ByVal value As Decimal, ByVal digits As Integer, ByVal unitText As String) As String
        ' st holds the whole part, dl the fractional part, dv the step size (1/fv) and rj the
        ' number of steps, which becomes the numerator of the rounded fraction.
        Dim str As String
        Dim st As Integer
        Dim dl As Decimal
        Dim dv As Decimal = 0.0
        Dim fv As Integer = 1
        Dim rj As Integer

        ' Floor keeps dl within 0 up to 1 even for negative values, since the whole part then
        ' rounds down; values outside the Integer range throw OverflowException.
        st = Convert.ToInt32(Math.Floor(value))
        dl = value - st
        ' Digits choose the precision: 0 returns a rounded whole number, 1 uses sixteenths, 2 uses
        ' 128ths, and any other value, negative ones included, uses 1024ths.
        Select Case digits
            Case 0
                Return Math.Round(value, 0, MidpointRounding.AwayFromZero).ToString
            Case 1
                dv = 0.625E-01
                fv = 16
            Case 2
                dv = 0.78125E-02
                fv = 128
            Case Else
                dv = 0.9765625E-03
                fv = 1024
        End Select
        ' Convert.ToInt32 rounds a Decimal to the nearest whole step with ties to the even number,
        ' e.g. 2.53 with sixteenths gives 0.53/0.0625 = 8.48, so rj is 8.
        rj = Convert.ToInt32(dl / dv)
        ' A fraction that rounds up to a whole step count carries into the whole part, e.g. 2.99
        ' with sixteenths gives 15.84, which rounds to 16, so the result is 3 with numerator 0.
        If rj = fv Then
            st += 1
            rj = 0
        End If
        ' The guard avoids an endless loop, since 0 Mod 2 is always 0; a zero numerator therefore
        ' keeps the full denominator, as in "0/16".
        If rj <> 0 Then
            ' Halving both parts while the numerator is even reduces the fraction to lowest terms,
            ' e.g. 8/16 becomes 4/8, then 2/4, then 1/2.
            Do While rj Mod 2 = 0
                rj = rj / 2
                fv = fv / 2
            Loop
        End If

        ' With a whole part the unit follows the integer, so 2.53 with "in" reads "2in-1/2";
        ' without one the unit trails the fraction, as in "1/2 in".
        If st <> 0 Then
            str = st.ToString + unitText + "-" + rj.ToString + "/" + fv.ToString
        Else
            str = rj.ToString + "/" + fv.ToString + " " + unitText
        End If

        Return str
    End Function

    '端数表示機能 単位なし
    Public Function DecimalToFractionalText_NoUnit(ByVal value As Decimal, ByVal digits As Integer) As String
        ' Same rounding and reduction steps as DecimalToFractionalText, but without the unit,
        ' producing "2-1/2" or "1/2".
        Dim str As String
        Dim st As Integer
        Dim dl As Decimal
        Dim dv As Decimal = 0.0
        Dim fv As Integer = 1
        Dim rj As Integer

        st = Convert.ToInt32(Math.Floor(value))
        dl = value - st
        Select Case digits
            Case 0
                Return Math.Round(value, 0, MidpointRounding.AwayFromZero).ToString
            Case 1
                dv = 0.625E-01
                fv = 16
            Case 2
                dv = 0.78125E-02
                fv = 128
            Case Else
                dv = 0.9765625E-03
                fv = 1024
        End Select
        rj = Convert.ToInt32(dl / dv)
        If rj = fv Then
            st += 1
            rj = 0
        End If
        If rj <> 0 Then
            Do While rj Mod 2 = 0
                rj = rj / 2
                fv = fv / 2
            Loop
        End If

        If st <> 0 Then
            str = st.ToString() + "-" + rj.ToString + "/" + fv.ToString
        Else
            str = rj.ToString + "/" + fv.ToString
        End If

        Return str
    End Function
    '密度単位変換
    '入力:baseValue　Kg/m3
    Public Function DencityBaseUnitToUnit(ByVal baseValue As Decimal, ByVal region As GlobalModule.FirstRegionKeys, ByVal WeightUnit As GlobalModule.PhysicalUnit,
                                    ByVal LengthUnit As GlobalModule.PhysicalUnit) As Decimal
        '基本単位がどれかを想定しない場合
        Select Case WeightUnit
            ' Input is in kg/m3 and is divided by the target unit factor, e.g. 16.018463 kg/m3 in
            ' lbs per feet gives 1, the inverse of DencityUnitToBaseUnit.
            Case PhysicalUnit.kg
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return baseValue
                    Case PhysicalUnit.feet
                        Return baseValue / 35.3146667
                End Select
            Case PhysicalUnit.lbs
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return baseValue / 0.45359237
                    Case PhysicalUnit.feet
                        Return baseValue / 16.018463
                End Select
        End Select
        ' Any weight or length combination not handled above returns the input unchanged.
        Return baseValue
    End Function
    '密度単位をしめす文字列を返す
    Public Function DencityUnitText(ByVal WeightUnit As GlobalModule.PhysicalUnit, ByVal LengthUnit As GlobalModule.PhysicalUnit) As String

        ' Labels are read by key from the shared ResourceUtility instance, so the text shown
        ' follows its current language resources.
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

        '基本単位がどれかを想定しない場合
        Select Case WeightUnit
            Case PhysicalUnit.kg
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0060")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0061")
                    ' An unrecognised length unit falls back to the metre label for the same
                    ' weight, so this function never returns an empty string.
                    Case Else
                        Return res.GetString("D0015F0060")
                End Select
            Case PhysicalUnit.lbs
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0062")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0063")
                    Case Else
                        Return res.GetString("D0015F0062")
                End Select


            ' An unrecognised weight unit falls back to the kg-per-metre label key.
            Case Else
                Return res.GetString("D0015F0060")

        End Select
    End Function


    '密度単位から基本単位へ変換
    '入力:v(Kg/m3  or  lbIb/feet3)
    '出力:baseValue
    Public Function DencityUnitToBaseUnit(ByVal v As Decimal, ByVal region As GlobalModule.FirstRegionKeys, ByVal WeightUnit As GlobalModule.PhysicalUnit,
                                          ByVal LengthUnit As GlobalModule.PhysicalUnit) As Decimal
        ' Multiplies by the same factors that DencityBaseUnitToUnit divides by, e.g. 1 in lbs per
        ' feet gives 16.018463.
        Select Case WeightUnit
            Case PhysicalUnit.kg
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v
                    Case PhysicalUnit.feet
                        Return 35.3146667 * v
                End Select
            Case PhysicalUnit.lbs
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return 0.45359237 * v
                    Case PhysicalUnit.feet
                        Return 16.018463 * v
                End Select
        End Select
        ' Unmatched combinations pass the value through, matching the fallback in
        ' DencityBaseUnitToUnit so a round trip is unchanged.
        Return v '基本単位がどれかを想定しない場合
    End Function

    '負荷密度（RoT）単位別基本単位変換
    '入力:v(kW/m2  or  BTU/feet2)
    '出力:baseValue(kW/m2)
    '戻り値:Decimal
    Public Function RoTUnitToBaseUnit(ByVal v As Decimal, ByVal region As GlobalModule.FirstRegionKeys, ByVal LoadUnit As GlobalModule.PhysicalUnit,
    ByVal LengthUnit As GlobalModule.PhysicalUnit) As Decimal
        ' Each load unit divides by its own factor, and the feet case additionally divides by
        ' 10.76391, e.g. 10.76391 in kW per feet gives 1. The factors are Double literals, so the
        ' result is computed in Double and converted to Decimal.
        Select Case LoadUnit
            Case PhysicalUnit.kW
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v
                    Case PhysicalUnit.feet
                        Return v / 10.76391
                End Select
            Case PhysicalUnit.kBTU_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v / 0.2930710704
                    Case PhysicalUnit.feet
                        Return v / 0.2930710704 / 10.76391
                End Select
            Case PhysicalUnit.kcal_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v / 0.001163
                    Case PhysicalUnit.feet
                        Return v / 0.001163 / 10.76391
                End Select
            Case PhysicalUnit.Ton
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v / 3516.85
                    Case PhysicalUnit.feet
                        Return v / 3516.85 / 10.76391
                End Select
        End Select
        ' Combinations with no case return the value as given.
        Return v
    End Function

    '負荷密度（RoT）の基本単位を指定単位に
    '入力:v(kW/m2)
    '出力:v(kW/m2  or  BTU/feet2)
    '戻り値:Decimal
    Public Function RoTBaseUnitToUnit(ByVal v As Decimal, ByVal region As GlobalModule.FirstRegionKeys, ByVal LoadUnit As GlobalModule.PhysicalUnit,
                                     ByVal LengthUnit As GlobalModule.PhysicalUnit) As Decimal

        ' Exact mirror of RoTUnitToBaseUnit: each case multiplies by the factors that function
        ' divides by, so 1 in kW per metre becomes 10.76391 in kW per feet.
        Select Case LoadUnit
            Case PhysicalUnit.kW
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v
                    Case PhysicalUnit.feet
                        Return v * 10.76391
                End Select
            Case PhysicalUnit.kBTU_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v * 0.2930710704
                    Case PhysicalUnit.feet
                        Return v * 0.2930710704 * 10.76391
                End Select
            Case PhysicalUnit.kcal_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v * 0.001163
                    Case PhysicalUnit.feet
                        Return v * 0.001163 * 10.76391
                End Select
            Case PhysicalUnit.Ton
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return v * 3516.85
                    Case PhysicalUnit.feet
                        Return v * 3516.85 * 10.76391
                End Select
        End Select
        Return v
    End Function

    '負荷密度（RoT）単位コードより単位文字を返す
    '入力:(LoadUnit,LengthUnit)
    '出力:"kW/m2"など
    '戻り値:string

    Public Function RoTUnitText(ByVal LoadUnit As GlobalModule.PhysicalUnit, ByVal LengthUnit As GlobalModule.PhysicalUnit) As String

        ' Unlike DencityUnitText there is no fallback label inside each branch; an unmatched load
        ' or length unit ends at the empty string below.
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

        Select Case LoadUnit
            Case PhysicalUnit.kW
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0064")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0065")
                End Select
            Case PhysicalUnit.kBTU_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0066")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0067")
                End Select
            Case PhysicalUnit.kcal_h
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0068")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0069")
                End Select
            Case PhysicalUnit.Ton
                Select Case LengthUnit
                    Case PhysicalUnit.metre
                        Return res.GetString("D0015F0070")
                    Case PhysicalUnit.feet
                        Return res.GetString("D0015F0071")
                End Select

        End Select
        ' An empty string is returned for any combination without a resource key.
        Return ""
    End Function

    ''kBTUをTonへ を変換する
    ''入力  value  kBTU/h
    ''戻り値       kBTU/h
    Public Function kBTUtoTon(ByVal kBTUValue As Decimal) As Decimal

        ''kBTUをそのまま返す
        Return kBTUValue

    End Function

    ''密度単位変換  値をKg/m3からLb/Feet3へ変換します
    ''入力  value  kg /m3
    ''戻り値       Lb / Feet3
    Public Function DensityKgmeter_to_LbFeet(ByVal value As Decimal) As Decimal
        ''戻り値    Value * 0.062428        小数第4位四捨五入
        Return Round(value * 0.062428, 4)

    End Function

    ''密度単位変換  値をLb/Feet3からKg/m3へ変換します
    ''入力  value       Lb / Feet3
    ''戻り値  value  kg /m3
    Public Function DensityLbFeet_to_Kgmeter(ByVal value As Decimal) As Decimal
        ''戻り値    Value / 0.062428        小数第3位四捨五入
        Return Round(value / 0.062428, 3)

    End Function

    ''' <summary>
    ''' Shc係数を求める。
    ''' </summary>
    ''' <param name="region">1stRegion</param>
    ''' <param name="WBT">温度</param>
    ''' <param name="DBT">温度</param>
    ''' <returns>Shc係数</returns>
    ''' <remarks></remarks>
    Public Function ShcFactor(ByVal region As GlobalModule.FirstRegionKeys, ByVal WBT As Decimal, ByVal DBT As Decimal) As Decimal
        ' WBT picks one of three bands: at or below the lower limit, strictly between the limits,
        ' or at or above the upper limit. The sums are done in Double and converted to Decimal on
        ' return.
        Select Case region
            Case FirstRegionKeys.NorthAmerica
                ' The NorthAmerica limits 64.4 and 71.6 are 18 and 22 passed through the
                ' Celsius-to-FahrenHeit formula of ConvertTemperatureUnit (18*9/5+32 = 64.4). WBT
                ' and DBT each go through an offset-and-scale expression before the linear
                ' factors.
                If Convert.ToDouble(WBT) <= 64.4 Then
                    Return ((-0.0181 * ((Convert.ToDouble(WBT) - 0.8) * 0.556 - 17.78) + 1.3564) _
                        * (0.0168 * ((Convert.ToDouble(DBT) + 0.6) * 0.5556 - 17.78) + 0.5341) _
                        * (0.019194 * ((Convert.ToDouble(WBT) - 0.8) * 0.5556 - 17.78) + 0.6528) _
                        + (-0.000965 * Math.Pow(Convert.ToDouble(WBT), 2) + 0.1139447 * Convert.ToDouble(WBT) - 3.3279419))
                ElseIf 64.4 < Convert.ToDouble(WBT) AndAlso Convert.ToDouble(WBT) < 71.6 Then
                    ' The middle band uses only the WBT and DBT linear factors, with no third
                    ' factor and no added term.
                    Return ((-0.0181 * ((Convert.ToDouble(WBT) - 0.8) * 0.556 - 17.78) + 1.3564) * (0.0168 * ((Convert.ToDouble(DBT) + 0.6) * 0.5556 - 17.78) + 0.5341))
                ElseIf 71.6 <= Convert.ToDouble(WBT) Then
                    Return ((-0.0181 * ((Convert.ToDouble(WBT) - 0.8) * 0.556 - 17.78) + 1.3564) * (0.0168 * ((Convert.ToDouble(DBT) + 0.6) * 0.5556 - 17.78) + 0.5341) _
                        * (-0.008257 * ((Convert.ToDouble(WBT) - 0.8) * 0.5556 - 17.78) + 1.181745))
                End If
            ' Other regions compare the Decimal WBT directly. For example, WBT 20 and DBT 27 fall
            ' in the middle band: (-0.0181*20+1.3564) = 0.9944 times (0.0168*27+0.5341) = 0.9877
            ' gives about 0.9822.
            Case Else
                ' The low band multiplies three linear factors and then adds a quadratic term in
                ' WBT.
                If WBT <= 18 Then
                    Return ((-0.0181 * Convert.ToDouble(WBT) + 1.3564) * (0.0168 * Convert.ToDouble(DBT) + 0.5341) * (0.019194 * Convert.ToDouble(WBT) + 0.6528) + (-0.0004167 * Math.Pow(Convert.ToDouble(WBT), 2) + 0.000737 * Convert.ToDouble(WBT) + 0.1254))
                ElseIf 18 < WBT AndAlso WBT < 22 Then
                    Return ((-0.0181 * Convert.ToDouble(WBT) + 1.3564) * (0.0168 * Convert.ToDouble(DBT) + 0.5341))
                ElseIf 22 <= WBT Then
                    Return ((-0.0181 * Convert.ToDouble(WBT) + 1.3564) * (0.0168 * Convert.ToDouble(DBT) + 0.5341) * (-0.008257 * Convert.ToDouble(WBT) + 1.181745))
                End If
        End Select
        ' Returned only if no band branch above has returned.
        Return 1
    End Function

    ''' <summary>
    ''' Shc係数を求める。
    ''' </summary>
    ''' <param name="ratedCooling">定格条件冷却能力</param>
    ''' <param name="ratedSensible">定格条件顕熱冷却能力</param>
    ''' <param name="correctCooling">運転条件冷却能力</param>
    ''' <returns>Shc係数</returns>
    ''' <remarks></remarks>
    Public Function MiddleEastShcFactor(ByVal ratedCooling As Decimal, ByVal ratedSensible As Decimal, ByVal correctCooling As Decimal) As Decimal

        '定格条件顕熱冷却能力が0の場合は計算を行わず0を返す.
        If ratedSensible = 0 Then
            ' This guard runs before any division, so a zero sensible capacity gives 0 even when
            ' ratedCooling is also 0; a zero ratedCooling with a nonzero sensible capacity makes
            ' the next division throw DivideByZeroException.
            Return 0
        End If

        '算出係数が0.4を下回る場合は計算を行わず1を返す.
        If ((correctCooling / ratedCooling) < 0.4) Then
            ' Below a load ratio of 0.4 the factor is fixed at 1. At exactly 0.4 the formula gives
            ' 1.667*0.4-0.6667 = 0.0001, so the result is just under 1 and the two cases nearly
            ' meet.
            Return 1
        End If

        ' At full load (ratio 1) the bracket is 1.0003, so the result is about
        ' ratedSensible/ratedCooling. For example, rated 10, sensible 7 and operating 8 give
        ' 1-0.3*(1.3336-0.6667) = 0.79993; the Double literal makes this a Double sum converted to
        ' Decimal.
        Return 1 - (1 - ratedSensible / ratedCooling) * (1.667 * correctCooling / ratedCooling - 0.6667)

    End Function

End Module
