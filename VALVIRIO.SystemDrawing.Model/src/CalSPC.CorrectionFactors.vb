' Computes the correction factors used by the capacity calculation. Alpha is a curve fit in the
' load ratio LR and a weather value, chosen by mini outdoor type, horsepower, heating or cooling
' mode and the band the weather value falls in. Cooling and heating beta multiply a quadratic in
' an indoor temperature by a quadratic in the weather value. All three methods only read class
' state that is set elsewhere in the partial class: _miniType, _miniHP, _outdoorDivisionType,
' _miniCoefficient, _coefficient, the *10 coefficient fields and the indoor temperatures. Each
' method catches every exception, sets _errorType to CalculationError and returns 0, so callers
' have to check _errorType to spot a failure.
Partial Public Class CalSPC

#Region "参數定義"

#End Region

#Region "计算"
    ''' <summary>
    ''' 計算MiNiDHC的修正係數(α)
    ''' </summary>
    ''' <param name="LR"></param>
    ''' <param name="weatherData"></param>
    ''' <param name="isHeating"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalMiNiCorrectionFactorAlpha(ByVal LR As Decimal, ByVal weatherData As Decimal, ByVal isHeating As Boolean)

        ' No return type is declared, so the function returns Object holding this Decimal. Nothing
        ' initialises it to 0, and 0 is what comes back when no Case matches: an outdoor type
        ' other than HS8E, HSE or HTE, or a horsepower other than six, five or four, returns 0
        ' without setting _errorType.
        Dim result As Decimal = Nothing

        ' Most branches have the form (P(LR) * weatherData + Q(LR)) / divisor, where P and Q are
        ' polynomials in LR. Because ^ always yields Double, the arithmetic runs in Double and is
        ' converted to Decimal on assignment. A value outside Decimal range makes that conversion
        ' throw and lands in the Catch; this includes the infinite or NaN result of a zero
        ' divisor.
        Try

            ' HS8E and HSE share the same formulas; only the coefficient values loaded into
            ' _miniCoefficient can differ.
            Select Case _miniType
                Case MiNiOutdoorType.HS8E, MiNiOutdoorType.HSE
                    ' The same _miniCoefficient letters take different roles per branch, so the
                    ' field used as the divisor changes from case to case.
                    If isHeating = True Then
                        Select Case _miniHP
                            ' For six horsepower heating, P and Q are both cubics and HeatingE is
                            ' the divisor. With LR = 0.5 the powers are 0.125, 0.25 and 0.5, so P
                            ' = 0.125·A + 0.25·B + 0.5·C + D; P is multiplied by weatherData
                            ' before Q is added.
                            Case MiNiHP.SixHP

                                result = ((_miniCoefficient.HeatingA * LR ^ 3 _
                                     + _miniCoefficient.HeatingB * LR ^ 2 _
                                     + _miniCoefficient.HeatingC * LR + _miniCoefficient.HeatingD) * weatherData _
                                     + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                     + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                     + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                         / _miniCoefficient.HeatingE


                            Case MiNiHP.FiveHP

                                ' The band splits at 6 and includes 6 in the upper band:
                                ' weatherData 6 takes the sixth-degree P built from HeatingA..G,
                                ' while 5.9 takes the cubic P. Both bands divide by HeatingH, so
                                ' HeatingE and HeatingF are ordinary terms in the upper band.
                                If 6 <= weatherData Then
                                    result = ((_miniCoefficient.HeatingA * LR ^ 6 _
                                             + _miniCoefficient.HeatingB * LR ^ 5 _
                                             + _miniCoefficient.HeatingC * LR ^ 4 _
                                             + _miniCoefficient.HeatingD * LR ^ 3 _
                                             + _miniCoefficient.HeatingE * LR ^ 2 _
                                             + _miniCoefficient.HeatingF * LR _
                                             + _miniCoefficient.HeatingG) * weatherData _
                                             + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                             + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                             + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                             / _miniCoefficient.HeatingH
                                ElseIf weatherData < 6 Then
                                    ' The form matches the six horsepower cubic, but the divisor
                                    ' here is HeatingH, not HeatingE, and HeatingE is not read.
                                    result = ((_miniCoefficient.HeatingA * LR ^ 3 _
                                         + _miniCoefficient.HeatingB * LR ^ 2 _
                                         + _miniCoefficient.HeatingC * LR + _miniCoefficient.HeatingD) * weatherData _
                                         + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                         + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                         + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                             / _miniCoefficient.HeatingH
                                End If


                            ' Four horsepower heating has the same form as six horsepower heating,
                            ' cubic P and Q over HeatingE. Only the loaded coefficient values
                            ' differ.
                            Case MiNiHP.FourHP

                                result = ((_miniCoefficient.HeatingA * LR ^ 3 _
                                     + _miniCoefficient.HeatingB * LR ^ 2 _
                                     + _miniCoefficient.HeatingC * LR + _miniCoefficient.HeatingD) * weatherData _
                                     + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                     + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                     + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                         / _miniCoefficient.HeatingE


                        End Select
                    Else

                        Select Case _miniHP
                            Case MiNiHP.SixHP
                                ' The three bands are 35 and above, 25 up to but not including 35,
                                ' and below 25, so every value falls in exactly one band. For
                                ' example, 35 takes this branch, 34.9 the next and 24.9 the last.
                                If 35 <= weatherData Then
                                    ' Both polynomials are sixth degree, using CoolingA..G and
                                    ' CoolingA2..G2, with CoolingH as the divisor.
                                    result = ((_miniCoefficient.CoolingA * LR ^ 6 _
                                             + _miniCoefficient.CoolingB * LR ^ 5 _
                                             + _miniCoefficient.CoolingC * LR ^ 4 _
                                             + _miniCoefficient.CoolingD * LR ^ 3 _
                                             + _miniCoefficient.CoolingE * LR ^ 2 _
                                             + _miniCoefficient.CoolingF * LR _
                                             + _miniCoefficient.CoolingG) * weatherData _
                                             + (_miniCoefficient.CoolingA2 * LR ^ 6 _
                                             + _miniCoefficient.CoolingB2 * LR ^ 5 _
                                             + _miniCoefficient.CoolingC2 * LR ^ 4 _
                                             + _miniCoefficient.CoolingD2 * LR ^ 3 _
                                             + _miniCoefficient.CoolingE2 * LR ^ 2 _
                                             + _miniCoefficient.CoolingF2 * LR + _miniCoefficient.CoolingG2)) _
                                             / _miniCoefficient.CoolingH

                                ElseIf 25 <= weatherData AndAlso weatherData < 35 Then
                                    ' In the middle band P drops to fifth degree while Q stays
                                    ' sixth degree, so CoolingG is not read.
                                    result = ((_miniCoefficient.CoolingA * LR ^ 5 _
                                         + _miniCoefficient.CoolingB * LR ^ 4 _
                                         + _miniCoefficient.CoolingC * LR ^ 3 _
                                         + _miniCoefficient.CoolingD * LR ^ 2 _
                                         + _miniCoefficient.CoolingE * LR _
                                         + _miniCoefficient.CoolingF) * weatherData _
                                         + (_miniCoefficient.CoolingA2 * LR ^ 6 _
                                         + _miniCoefficient.CoolingB2 * LR ^ 5 _
                                         + _miniCoefficient.CoolingC2 * LR ^ 4 _
                                         + _miniCoefficient.CoolingD2 * LR ^ 3 _
                                         + _miniCoefficient.CoolingE2 * LR ^ 2 _
                                         + _miniCoefficient.CoolingF2 * LR + _miniCoefficient.CoolingG2)) _
                                         / _miniCoefficient.CoolingH

                                ElseIf weatherData < 25 Then
                                    ' Below 25 both polynomials are fifth degree, so neither
                                    ' CoolingG nor CoolingG2 is read.
                                    result = ((_miniCoefficient.CoolingA * LR ^ 5 _
                                         + _miniCoefficient.CoolingB * LR ^ 4 _
                                         + _miniCoefficient.CoolingC * LR ^ 3 _
                                         + _miniCoefficient.CoolingD * LR ^ 2 _
                                         + _miniCoefficient.CoolingE * LR _
                                         + _miniCoefficient.CoolingF) * weatherData _
                                         + (_miniCoefficient.CoolingA2 * LR ^ 5 _
                                         + _miniCoefficient.CoolingB2 * LR ^ 4 _
                                         + _miniCoefficient.CoolingC2 * LR ^ 3 _
                                         + _miniCoefficient.CoolingD2 * LR ^ 2 _
                                         + _miniCoefficient.CoolingE2 * LR + _miniCoefficient.CoolingF2)) _
                                         / _miniCoefficient.CoolingH
                                End If
                            Case MiNiHP.FiveHP
                                ' Five horsepower uses the same cut points at 35 and 25, but the
                                ' degree pairs differ from six horsepower: fourth and fourth at 35
                                ' and above, fifth and sixth in the middle band, sixth and fifth
                                ' below 25.
                                If 35 <= weatherData Then
                                    ' CoolingE and CoolingE2 are the constant terms here, and
                                    ' CoolingH is still the divisor.
                                    result = ((_miniCoefficient.CoolingA * LR ^ 4 _
                                             + _miniCoefficient.CoolingB * LR ^ 3 _
                                             + _miniCoefficient.CoolingC * LR ^ 2 _
                                             + _miniCoefficient.CoolingD * LR _
                                             + _miniCoefficient.CoolingE) * weatherData _
                                             + (_miniCoefficient.CoolingA2 * LR ^ 4 _
                                             + _miniCoefficient.CoolingB2 * LR ^ 3 _
                                             + _miniCoefficient.CoolingC2 * LR ^ 2 _
                                             + _miniCoefficient.CoolingD2 * LR _
                                             + _miniCoefficient.CoolingE2)) _
                                             / _miniCoefficient.CoolingH

                                ElseIf 25 <= weatherData AndAlso weatherData < 35 Then
                                    ' This band is the same expression as the six horsepower
                                    ' middle band.
                                    result = ((_miniCoefficient.CoolingA * LR ^ 5 _
                                         + _miniCoefficient.CoolingB * LR ^ 4 _
                                         + _miniCoefficient.CoolingC * LR ^ 3 _
                                         + _miniCoefficient.CoolingD * LR ^ 2 _
                                         + _miniCoefficient.CoolingE * LR _
                                         + _miniCoefficient.CoolingF) * weatherData _
                                         + (_miniCoefficient.CoolingA2 * LR ^ 6 _
                                         + _miniCoefficient.CoolingB2 * LR ^ 5 _
                                         + _miniCoefficient.CoolingC2 * LR ^ 4 _
                                         + _miniCoefficient.CoolingD2 * LR ^ 3 _
                                         + _miniCoefficient.CoolingE2 * LR ^ 2 _
                                         + _miniCoefficient.CoolingF2 * LR + _miniCoefficient.CoolingG2)) _
                                         / _miniCoefficient.CoolingH

                                ElseIf weatherData < 25 Then
                                    result = ((_miniCoefficient.CoolingA * LR ^ 6 _
                                         + _miniCoefficient.CoolingB * LR ^ 5 _
                                         + _miniCoefficient.CoolingC * LR ^ 4 _
                                         + _miniCoefficient.CoolingD * LR ^ 3 _
                                         + _miniCoefficient.CoolingE * LR ^ 2 _
                                         + _miniCoefficient.CoolingF * LR _
                                         + _miniCoefficient.CoolingG) * weatherData _
                                         + (_miniCoefficient.CoolingA2 * LR ^ 5 _
                                         + _miniCoefficient.CoolingB2 * LR ^ 4 _
                                         + _miniCoefficient.CoolingC2 * LR ^ 3 _
                                         + _miniCoefficient.CoolingD2 * LR ^ 2 _
                                         + _miniCoefficient.CoolingE2 * LR + _miniCoefficient.CoolingF2)) _
                                         / _miniCoefficient.CoolingH
                                End If
                            Case MiNiHP.FourHP
                                ' Four horsepower cooling has no weather bands: one pair of
                                ' sixth-degree polynomials over CoolingH applies to every
                                ' weatherData.
                                result = ((_miniCoefficient.CoolingA * LR ^ 6 _
                                     + _miniCoefficient.CoolingB * LR ^ 5 _
                                     + _miniCoefficient.CoolingC * LR ^ 4 _
                                     + _miniCoefficient.CoolingD * LR ^ 3 _
                                     + _miniCoefficient.CoolingE * LR ^ 2 _
                                     + _miniCoefficient.CoolingF * LR _
                                     + _miniCoefficient.CoolingG) * weatherData _
                                     + (_miniCoefficient.CoolingA2 * LR ^ 6 _
                                     + _miniCoefficient.CoolingB2 * LR ^ 5 _
                                     + _miniCoefficient.CoolingC2 * LR ^ 4 _
                                     + _miniCoefficient.CoolingD2 * LR ^ 3 _
                                     + _miniCoefficient.CoolingE2 * LR ^ 2 _
                                     + _miniCoefficient.CoolingF2 * LR + _miniCoefficient.CoolingG2)) _
                                     / _miniCoefficient.CoolingH
                        End Select
                    End If

                ' HTE has its own formulas. In heating the divisor is HeatingE or HeatingF
                ' depending on horsepower and band.
                Case MiNiOutdoorType.HTE
                    If isHeating = True Then
                        Select Case _miniHP
                            Case MiNiHP.SixHP
                                ' The split at 6 again includes 6 in the upper band. The upper
                                ' band uses quartic P and Q over HeatingF; the lower band uses
                                ' cubics over HeatingE.
                                If 6 <= weatherData Then
                                    result = ((_miniCoefficient.HeatingA * LR ^ 4 _
                                         + _miniCoefficient.HeatingB * LR ^ 3 _
                                         + _miniCoefficient.HeatingC * LR ^ 2 _
                                         + _miniCoefficient.HeatingD * LR _
                                         + _miniCoefficient.HeatingE) * weatherData _
                                         + (_miniCoefficient.HeatingA2 * LR ^ 4 _
                                         + _miniCoefficient.HeatingB2 * LR ^ 3 _
                                         + _miniCoefficient.HeatingC2 * LR ^ 2 _
                                         + _miniCoefficient.HeatingD2 * LR _
                                         + _miniCoefficient.HeatingE2)) _
                                         / _miniCoefficient.HeatingF
                                ElseIf weatherData < 6 Then
                                    result = ((_miniCoefficient.HeatingA * LR ^ 3 _
                                         + _miniCoefficient.HeatingB * LR ^ 2 _
                                         + _miniCoefficient.HeatingC * LR + _miniCoefficient.HeatingD) * weatherData _
                                         + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                         + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                         + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                             / _miniCoefficient.HeatingE
                                End If

                            Case MiNiHP.FiveHP
                                ' For five horsepower, the upper band pairs a quartic P with a
                                ' cubic Q, and the lower band pairs a quadratic P with a cubic Q.
                                ' Both bands divide by HeatingF.
                                If 6 <= weatherData Then
                                    result = ((_miniCoefficient.HeatingA * LR ^ 4 _
                                         + _miniCoefficient.HeatingB * LR ^ 3 _
                                         + _miniCoefficient.HeatingC * LR ^ 2 _
                                         + _miniCoefficient.HeatingD * LR _
                                         + _miniCoefficient.HeatingE) * weatherData _
                                         + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                         + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                         + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                             / _miniCoefficient.HeatingF
                                ElseIf weatherData < 6 Then
                                    ' P is built only from HeatingA..C here, so HeatingD and
                                    ' HeatingE are not read in this branch.
                                    result = ((_miniCoefficient.HeatingA * LR ^ 2 _
                                            + _miniCoefficient.HeatingB * LR + _miniCoefficient.HeatingC) * weatherData _
                                            + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                            + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                            + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                                / _miniCoefficient.HeatingF
                                End If

                            Case MiNiHP.FourHP
                                ' This is the same cubic-over-HeatingE form as HS8E/HSE four
                                ' horsepower heating.
                                result = ((_miniCoefficient.HeatingA * LR ^ 3 _
                                     + _miniCoefficient.HeatingB * LR ^ 2 _
                                     + _miniCoefficient.HeatingC * LR + _miniCoefficient.HeatingD) * weatherData _
                                     + (_miniCoefficient.HeatingA2 * LR ^ 3 _
                                     + _miniCoefficient.HeatingB2 * LR ^ 2 _
                                     + _miniCoefficient.HeatingC2 * LR + _miniCoefficient.HeatingD2)) _
                                         / _miniCoefficient.HeatingE


                        End Select

                    Else
                        ' HTE cooling does not check horsepower, and weatherData enters through an
                        ' exponent: result = P(LR) · exp(weatherData · Q(LR)) · CoolingE /
                        ' CoolingF, with cubic P and Q. A large positive weatherData · Q makes
                        ' Math.Exp return infinity, which then fails the Decimal conversion and
                        ' ends in the Catch.
                        result = ((_miniCoefficient.CoolingA * LR ^ 3 _
                             + _miniCoefficient.CoolingB * LR ^ 2 _
                             + _miniCoefficient.CoolingC * LR + _miniCoefficient.CoolingD) * Math.Exp(weatherData _
                             * (_miniCoefficient.CoolingA2 * LR ^ 3 _
                             + _miniCoefficient.CoolingB2 * LR ^ 2 _
                             + _miniCoefficient.CoolingC2 * LR + _miniCoefficient.CoolingD2)) _
                             * _miniCoefficient.CoolingE) _
                             / _miniCoefficient.CoolingF
                    End If
            End Select

        Catch ex As Exception
            ' This function only ever sets _errorType; a later successful call does not clear it.
            _errorType = ErrorType.CalculationError
            ' Resetting to Nothing returns 0, the same value an unmatched case returns, so
            ' _errorType is the only way to tell the two apart.
            result = Nothing
        End Try

        Return (result)

    End Function


    ''' <summary>
    ''' 計算Cooling CorrectionFactorBeta(β)
    ''' </summary>
    ''' <param name="weatherData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalCoolingCorrectionFactorBeta(ByVal weatherData As Decimal)

        ' Beta defaults to 0. The return type is again an implicit Object wrapping this Decimal.
        Dim result As Decimal = Nothing

        Try

            ' Division types other than SMMSe, SHRMe and MiNiSMMSe leave beta at 0 without recording
            ' an error.
            Select Case _outdoorDivisionType
                Case OutdoorDivisionType.SMMSe, OutdoorDivisionType.SHRMe
                    ' This is a quadratic in the indoor cooling wet-bulb times a quadratic in
                    ' weatherData. For example, wet-bulb 19 and weatherData 35 give (D10·361 +
                    ' E10·19 + F10) · (G10·1225 + H10·35 + J10).
                    result = ((_coolingD10 * _indoorWBCooling ^ 2 _
                         + _coolingE10 * _indoorWBCooling _
                         + _coolingF10) * (_coolingG10 * weatherData ^ 2 _
                         + _coolingH10 * weatherData _
                         + _coolingJ10))

                Case OutdoorDivisionType.MiNiSMMSe
                    ' Here weatherData is not used at all. Beta depends only on _indoorWBCooling
                    ' and reads the _heatingD10, _heatingE10 and _heatingF10 fields.
                    result = _heatingD10 * _indoorWBCooling ^ 2 _
                        + _heatingE10 * _indoorWBCooling + _heatingF10

            End Select

        Catch ex As Exception
            ' As in the alpha calculation, any exception records CalculationError and the method
            ' returns 0.
            _errorType = ErrorType.CalculationError
            result = Nothing
        End Try

        Return (result)

    End Function

    ''' <summary>
    ''' 計算Heating CorrectionFactorBeta(β)
    ''' </summary>
    ''' <param name="weatherData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalHeatingCorrectionFactorBeta(ByVal weatherData As Decimal)

        ' The structure mirrors the cooling beta, but it uses the indoor heating dry-bulb. For
        ' SMMSe and SHRMe, the linear and constant terms of the weather quadratic also depend on
        ' the weather value.
        Dim result As Decimal = Nothing

        Try

            Select Case _outdoorDivisionType
                Case OutdoorDivisionType.SMMSe, OutdoorDivisionType.SHRMe

                    ' Both branches of the If below assign these, so the Nothing initialisers only
                    ' zero them first.
                    Dim heatingH, heatingJ As Decimal
                    heatingH = Nothing
                    heatingJ = Nothing

                    ' This cut is strictly greater than 6, unlike the 6-inclusive split in the
                    ' alpha calculation. weatherData 6 uses HeatingH and HeatingJ, while 6.1 uses
                    ' the Morethan6Degrees pair.
                    If weatherData > 6 Then
                        ' These two come from _coefficient, whereas _heatingG10, the squared-term
                        ' coefficient, is the same for both ranges.
                        heatingH = _coefficient.HeatingHMorethan6Degrees
                        heatingJ = _coefficient.HeatingJMorethan6Degrees
                    Else
                        heatingH = _coefficient.HeatingH
                        heatingJ = _coefficient.HeatingJ
                    End If

                    ' For example, dry-bulb 20 and weatherData 7 give (D10·400 + E10·20 + F10) ·
                    ' (G10·49 + 7·HeatingHMorethan6Degrees + HeatingJMorethan6Degrees).
                    result = ((_heatingD10 * _indoorDBHeating ^ 2 _
                         + _heatingE10 * _indoorDBHeating _
                         + _heatingF10) * (_heatingG10 * weatherData ^ 2 _
                         + heatingH * weatherData _
                         + heatingJ))

                Case OutdoorDivisionType.MiNiSMMSe

                    ' This is a quadratic in _indoorDBHeating alone; weatherData and the
                    ' range-dependent coefficients play no part. Division types other than the
                    ' three matched here fall through and return 0 without an error.
                    result = _heatingD10 * _indoorDBHeating ^ 2 _
                        + _heatingE10 * _indoorDBHeating + _heatingF10

            End Select

        Catch ex As Exception
            ' A failure records CalculationError and returns 0, the same value as an unmatched
            ' division type.
            _errorType = ErrorType.CalculationError
            result = Nothing
        End Try

        Return (result)

    End Function


#End Region

End Class
