' Evaluates an alpha or beta correction coefficient for seasonal power consumption from tabulated
' fixed calculation data. CalcAlphaOrBeta picks the FixedCalcSpcData rows that fit the typical
' fixed outdoor unit, the cooling or heating mode and the region. It passes them to
' SetCoefficientUsingFixdData, then evaluates the formula named by the chosen row's calculation
' pattern. SetCoefficientUsingFixdData reads one unit's coefficients through
' GetCoefficientUsingFixdData, or averages a set's member coefficients weighted by capacity code.
' GetCoefficientUsingFixdData picks the row whose condition range holds the weather value and
' reports that row's pattern back by reference.
Partial Public Class CalSPC
    ''' <summary>
    ''' Carries the sixteen factors copied from one FixedCalcSpcData row (Factor1 to Factor16), or
    ''' their capacity-weighted average for a set; which of them a formula reads depends on the
    ''' calculation pattern.
    ''' </summary>
    Public Structure CoefficientUsingFixdCalcSpc
        Dim F1 As Decimal
        Dim F2 As Decimal
        Dim F3 As Decimal
        Dim F4 As Decimal
        Dim F5 As Decimal
        Dim F6 As Decimal
        Dim F7 As Decimal
        Dim F8 As Decimal
        Dim F9 As Decimal
        Dim F10 As Decimal
        Dim F11 As Decimal
        Dim F12 As Decimal
        Dim F13 As Decimal
        Dim F14 As Decimal
        Dim F15 As Decimal
        Dim F16 As Decimal
    End Structure
#Region "退避用"
#End Region
#Region "補正関数から　移動"
    ''' <summary>
    ''' Returns 0 when no row matches or the pattern is outside 1 to 8, because ret and pattern
    ''' start at 0 and only a matching row sets the pattern. Rows store the index as alphaOrBeta -
    ''' 1, so passing 1 selects rows whose AlphaOrBeta is 0.
    ''' </summary>
    Private Function CalcAlphaOrBeta(ByVal LR As Decimal, ByVal weatherData As Decimal, ByVal isHeating As Boolean, ByVal alphaOrBeta As Integer) As Decimal
        Dim ret As Decimal
        ret = 0
        Dim pattern As Integer = 0
        Dim fou As FixedOutdoorUnit = _ts.GetTypicalFixedOutdoorUnit()
        Dim coeffstru As New CoefficientUsingFixdCalcSpc
        Dim processMode As Integer
        ' Mode 1 means cooling and 2 means heating, and the same number goes to both match
        ' functions below.
        processMode = 1 'CalcGrade_Modules.PROCESSMODE_暖房で始まってたら暖房で。冷房で始まってたら冷房。
        If isHeating = True Then
            processMode = 2
        End If
        ' FirstRegiron is scaled by 100 before the cast, so a value of 3 becomes enum value 300.
        Dim targetReg As VALVIRIO.SystemDrawing.Model.GlobalModule.SpcRegionEnum = CType(_ts.Document.AppConfig.FirstRegiron * 100, GlobalModule.SpcRegionEnum)
        Dim fixdDatas As IEnumerable(Of VALVIRIO.SystemDrawing.Model.FixedCalcSpcData)
        ' Exact matches are preferred; only when there are none does the wider
        ' MatchCondOfCalutionPlusMinus10 condition supply rows, so the two sets are never mixed.
        If _seasonalPowerConsumption.CaluculateSpcDatas.Where(Function(data) _seasonalPowerConsumption.MatchCondOfCalution(data, fou, processMode, targetReg)).Any() = True Then
            fixdDatas = _seasonalPowerConsumption.CaluculateSpcDatas.Where(Function(data) _
                _seasonalPowerConsumption.MatchCondOfCalution(data, fou, processMode, targetReg))
        Else
            fixdDatas = _seasonalPowerConsumption.CaluculateSpcDatas.Where(Function(data) _seasonalPowerConsumption.MatchCondOfCalutionPlusMinus10(data, fou, processMode, targetReg))
        End If
        Dim fixdDatas2 As New List(Of VALVIRIO.SystemDrawing.Model.FixedCalcSpcData)
        fixdDatas2 = fixdDatas.ToList()
        If fixdDatas2.Count > 0 Then
            ' With several candidates, narrow to the requested alpha or beta rows, but keep the
            ' full list if that narrowing would leave nothing.
            If fixdDatas2.Count > 1 Then
                fixdDatas = fixdDatas2.Where(Function(data) data.AlphaOrBeta = (alphaOrBeta - 1))
                If fixdDatas.Any = True Then
                    fixdDatas2 = fixdDatas.ToList()
                End If

            End If
            If fixdDatas2.Any = True Then
                ' coeffstru and pattern come back by reference; if no row's range holds
                ' weatherData, pattern stays 0 and the Select below leaves ret at 0.
                Me.SetCoefficientUsingFixdData(fou, coeffstru, fixdDatas2, weatherData, pattern)
            End If
        End If
        Select Case pattern
            Case 1 'α=1
                ret = coeffstru.F1 * LR ^ 6 + coeffstru.F2 * LR ^ 5 + coeffstru.F3 * LR ^ 4 + coeffstru.F4 * LR ^ 3 + coeffstru.F5 * LR ^ 2 + coeffstru.F6 * LR + coeffstru.F7
            Case 2 'α=xn1+y1, y1=xn10 xn1=x4,x5,x6, xn10=x11,x12,x13, 
                ' Cooling form: a quadratic in the indoor cooling wet-bulb value (F5 to F7) times
                ' a quadratic in weatherData (F12 to F14).
                ret = (coeffstru.F5 * _indoorWBCooling ^ 2 + coeffstru.F6 * _indoorWBCooling + coeffstru.F7) * (coeffstru.F12 * weatherData ^ 2 + coeffstru.F13 * weatherData + coeffstru.F14)
            Case 3
                ' Heating form: a quadratic in the indoor heating dry-bulb value (F5 to F7) times
                ' a linear term in weatherData (F13, F14).
                ret = (coeffstru.F5 * _indoorDBHeating ^ 2 + coeffstru.F6 * _indoorDBHeating + coeffstru.F7) * (coeffstru.F13 * weatherData + coeffstru.F14)
            Case 4
                ' Patterns 4 and 5 share one formula: a sixth-degree polynomial in LR (F1 to F7)
                ' times weatherData, plus a second one (F8 to F14), all divided by F15. A zero F15
                ' leaves ret at 0 instead of dividing.
                If coeffstru.F15 <> 0 Then
                    ret = ((coeffstru.F1 * LR ^ 6 + coeffstru.F2 * LR ^ 5 + coeffstru.F3 * LR ^ 4 + coeffstru.F4 * LR ^ 3 + coeffstru.F5 * LR ^ 2 + coeffstru.F6 * LR + coeffstru.F7) * weatherData + (coeffstru.F8 * LR ^ 6 + coeffstru.F9 * LR ^ 5 + coeffstru.F10 * LR ^ 4 + coeffstru.F11 * LR ^ 3 + coeffstru.F12 * LR ^ 2 + coeffstru.F13 * LR + coeffstru.F14)) / coeffstru.F15
                End If
            Case 5 '除外Pattern
                If coeffstru.F15 <> 0 Then
                    ret = ((coeffstru.F1 * LR ^ 6 + coeffstru.F2 * LR ^ 5 + coeffstru.F3 * LR ^ 4 + coeffstru.F4 * LR ^ 3 + coeffstru.F5 * LR ^ 2 + coeffstru.F6 * LR + coeffstru.F7) * weatherData + (coeffstru.F8 * LR ^ 6 + coeffstru.F9 * LR ^ 5 + coeffstru.F10 * LR ^ 4 + coeffstru.F11 * LR ^ 3 + coeffstru.F12 * LR ^ 2 + coeffstru.F13 * LR + coeffstru.F14)) / coeffstru.F15
                End If
            Case 6 'Aoc系
                ' Patterns 6 and 7 drop the weatherData factor and keep only the indoor quadratic.
                ret = coeffstru.F5 * _indoorWBCooling ^ 2 + coeffstru.F6 * _indoorWBCooling + coeffstru.F7
            Case 7
                ret = coeffstru.F5 * _indoorDBHeating ^ 2 + coeffstru.F6 * _indoorDBHeating + coeffstru.F7

            Case 8
                ' Multiplies a cubic in LR by an exponential of weatherData times another cubic in
                ' LR, then scales by F15 / F16; a zero F16 leaves ret at 0.
                If coeffstru.F16 <> 0 Then
                    ret = (coeffstru.F4 * LR ^ 3 + coeffstru.F5 * LR ^ 2 + coeffstru.F6 * LR - 0.013) * Math.Exp(weatherData * (coeffstru.F11 * LR ^ 3 + coeffstru.F12 * LR ^ 2 - coeffstru.F13 * LR + coeffstru.F14)) * coeffstru.F15 / coeffstru.F16
                End If
        End Select

        Return ret
    End Function

    Public Sub SetCoefficientUsingFixdData(ByVal fou As FixedOutdoorUnit, ByRef coeffStru As CoefficientUsingFixdCalcSpc, ByVal fixdDatas As List(Of FixedCalcSpcData), ByVal weatherData As Decimal, ByRef pattern As Integer)
        ' A single unit uses its own coefficients directly, and the incoming coeffStru is replaced
        ' rather than added to.
        If fou.SetFlag = False Then
            coeffStru = CType(Me.GetCoefficientUsingFixdData(fou.CapacityCode, fixdDatas, weatherData, pattern), CoefficientUsingFixdCalcSpc)
            Return
        End If
        ' Each member's coefficients are weighted by its CapacityCode and summed into coeffStru,
        ' so coeffStru must arrive at zero. pattern is overwritten by every member whose lookup
        ' matches, so the last matching member decides the formula.
        For Each key As Integer In fou.SetOutdoorUnits.Keys
            Dim ou As FixedOutdoorUnit
            ou = CType(fou.SetOutdoorUnits(key), FixedOutdoorUnit)
            Dim wk_coeffStru As CoefficientUsingFixdCalcSpc = CType(Me.GetCoefficientUsingFixdData(ou.CapacityCode, fixdDatas, weatherData, pattern), CoefficientUsingFixdCalcSpc)
            coeffStru.F1 += wk_coeffStru.F1 * ou.CapacityCode
            coeffStru.F2 += wk_coeffStru.F2 * ou.CapacityCode
            coeffStru.F3 += wk_coeffStru.F3 * ou.CapacityCode
            coeffStru.F4 += wk_coeffStru.F4 * ou.CapacityCode
            coeffStru.F5 += wk_coeffStru.F5 * ou.CapacityCode
            coeffStru.F6 += wk_coeffStru.F6 * ou.CapacityCode
            coeffStru.F7 += wk_coeffStru.F7 * ou.CapacityCode
            coeffStru.F8 += wk_coeffStru.F8 * ou.CapacityCode
            coeffStru.F9 += wk_coeffStru.F9 * ou.CapacityCode
            coeffStru.F10 += wk_coeffStru.F10 * ou.CapacityCode
            coeffStru.F11 += wk_coeffStru.F11 * ou.CapacityCode
            coeffStru.F12 += wk_coeffStru.F12 * ou.CapacityCode
            coeffStru.F13 += wk_coeffStru.F13 * ou.CapacityCode
            coeffStru.F14 += wk_coeffStru.F14 * ou.CapacityCode
            coeffStru.F15 += wk_coeffStru.F15 * ou.CapacityCode
            coeffStru.F16 += wk_coeffStru.F16 * ou.CapacityCode

        Next
        ' Dividing by the set's CapacityCode turns the sum into a weighted average when that code
        ' equals the members' total. For example, members 10 and 20 with F1 of 1 and 4 and a set
        ' code of 30 give (10 + 80) / 30 = 3.
        coeffStru.F1 /= fou.CapacityCode
        coeffStru.F2 /= fou.CapacityCode
        coeffStru.F3 /= fou.CapacityCode
        coeffStru.F4 /= fou.CapacityCode
        coeffStru.F5 /= fou.CapacityCode
        coeffStru.F6 /= fou.CapacityCode
        coeffStru.F7 /= fou.CapacityCode
        coeffStru.F8 /= fou.CapacityCode
        coeffStru.F9 /= fou.CapacityCode
        coeffStru.F10 /= fou.CapacityCode
        coeffStru.F11 /= fou.CapacityCode
        coeffStru.F12 /= fou.CapacityCode
        coeffStru.F13 /= fou.CapacityCode
        coeffStru.F14 /= fou.CapacityCode
        coeffStru.F15 /= fou.CapacityCode
        coeffStru.F16 /= fou.CapacityCode
    End Sub

    ''' <summary>
    ''' Declared without a return type, so the structure comes back as Object and callers convert it
    ''' with CType. hp is compared with each row's Hp, and callers pass a CapacityCode.
    ''' </summary>
    Private Function GetCoefficientUsingFixdData(ByVal hp As Decimal, ByVal fixdDatas As List(Of FixedCalcSpcData), ByVal weatherData As Decimal, ByRef pattern As Integer)
        Dim coeffStru As New CoefficientUsingFixdCalcSpc
        Dim fixdData As List(Of FixedCalcSpcData) = fixdDatas.Where(Function(data) (data.Hp = hp)).ToList()
        If fixdData.Count > 0 Then
            For Each fd In fixdData
                Dim lowerValue As Decimal
                ' NaN marks an open bound, with -999 below and 999 above standing for no limit; a
                ' bound that fails to parse is left at 0 by TryParse.
                If fd.AndOverCondition = "NaN" Then
                    lowerValue = CType(-999, Decimal)
                Else
                    Decimal.TryParse(fd.AndOverCondition, lowerValue)
                End If
                Dim upperValue As Decimal
                If fd.LessConditon = "NaN" Then
                    upperValue = CType(999, Decimal)
                Else
                    Decimal.TryParse(fd.LessConditon, upperValue)
                End If
                ' The range is lower-inclusive and upper-exclusive, and the first row holding
                ' weatherData wins: with rows NaN to 0 and 0 to NaN, weatherData 0 falls in the
                ' second. With no match, a zeroed structure is returned and pattern is left
                ' unchanged.
                If lowerValue <= weatherData AndAlso weatherData < upperValue Then
                    coeffStru.F1 = fd.Factor1
                    coeffStru.F2 = fd.Factor2
                    coeffStru.F3 = fd.Factor3
                    coeffStru.F4 = fd.Factor4
                    coeffStru.F5 = fd.Factor5
                    coeffStru.F6 = fd.Factor6
                    coeffStru.F7 = fd.Factor7
                    coeffStru.F8 = fd.Factor8
                    coeffStru.F9 = fd.Factor9
                    coeffStru.F10 = fd.Factor10
                    coeffStru.F11 = fd.Factor11
                    coeffStru.F12 = fd.Factor12
                    coeffStru.F13 = fd.Factor13
                    coeffStru.F14 = fd.Factor14
                    coeffStru.F15 = fd.Factor15
                    coeffStru.F16 = fd.Factor16
                    pattern = fd.CalculationPattern
                    Exit For

                End If
            Next
        End If
        Return coeffStru
    End Function
#End Region

End Class
