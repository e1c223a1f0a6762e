''' <summary>
''' Chooses, from the fixed duct calculation factors that match a formula ID and fan speed, the
''' factor whose computed pressure at the required air volume best meets the required static
''' pressure. DoCalc does the selection and copies the chosen factor's settings into fields, which
''' the read-only properties expose. Until DoCalc finds a match, the properties return the
''' constructor's zeros and empty strings. A factor with the smallest non-negative surplus wins; if
''' none reaches the target, the one with the smallest shortfall is used.
''' </summary>
<Serializable>
Public Class DuctCalcResult

    Protected _factorList As List(Of FixedDuctCalclationFactor)
    Protected _pressuresetting As Integer
    Protected _calcPressure As Decimal
    Protected _differPressure As Decimal
    Protected _differAirVolume As Decimal
    Protected _minQ As Decimal
    Protected _maxQ As Decimal
    Protected _minP As Decimal
    Protected _dnCode As String
    Protected _jumper As String

    Public Sub New()
        _pressuresetting = 0
        _calcPressure = 0D
        _differPressure = 0D
        _differAirVolume = 0D
        _minQ = 0D
        _maxQ = 0D
        _minP = 0D
        _dnCode = ""
        _jumper = ""
        _factorList = New List(Of FixedDuctCalclationFactor)
    End Sub

    Public Sub DoCalc(calcMark As String, FanSpeed As GlobalModule.FanSpeeds, hiSensible As Boolean,
                      requireAV As Decimal, requireSP As Decimal)
        ' Each call replaces the list, so FactorList always reflects the last filter.
        _factorList = FixedDatas.DuctCalclationFactors.
            Where(Function(fct) fct.FormulaID = calcMark AndAlso fct.FanSpeed = FanSpeed).ToList()

        ' With no matching factor nothing is reset, so results from the constructor or an earlier
        ' call remain.
        If _factorList IsNot Nothing AndAlso _factorList.Any() Then
            ' The MaxValue sentinel lets the first non-negative difference win the strict
            ' comparison below.
            _differPressure = Decimal.MaxValue
            _differAirVolume = 0D
            _calcPressure = 0D
            _pressuresetting = 0
            _minQ = Decimal.MaxValue
            _maxQ = Decimal.MinValue
            _dnCode = ""
            _jumper = ""

            ' Tracks the negative difference closest to zero, and counts only while no factor has
            ' met the target.
            Dim minusDiffer As Decimal = Decimal.MinValue
            Dim found As Boolean = False

            For Each factor As FixedDuctCalclationFactor In _factorList
                Dim pressure As Decimal = factor.Calculation(requireAV)
                Dim differ As Decimal = pressure - requireSP
                Dim isSelect As Boolean = False

                ' Example: requireSP 100 and pressures 95, 110, 104 give -5, 10, 4; -5 is picked
                ' first, then replaced by 10, then by 4, so CalcPressure is 104.
                If differ >= 0D Then
                    ' The strict comparison keeps the earlier factor on a tie.
                    If differ < _differPressure Then
                        _differPressure = differ
                        _differAirVolume = 0D
                        found = True
                        isSelect = True
                    End If
                    ' An exact match leaves DifferAirVolume at 0; otherwise the surplus is also
                    ' expressed as extra air volume at the required pressure.
                    If isSelect AndAlso differ > 0D Then
                        Dim reverseAV As Decimal = factor.ReverseCalc(requireSP)
                        If reverseAV > requireAV Then
                            _differAirVolume = reverseAV - requireAV
                        End If
                    End If
                ElseIf Not found AndAlso differ > minusDiffer Then
                    minusDiffer = differ
                    isSelect = True
                End If

                If isSelect Then
                    _calcPressure = pressure
                    _pressuresetting = factor.PressureSetting
                    _minQ = factor.MinimumQ
                    _maxQ = factor.MaximumQ(hiSensible)
                    _dnCode = factor.DNCode
                    _jumper = factor.JumperSetting
                End If
            Next

            ' DifferPressure is then negative and DifferAirVolume stays 0.
            If Not found Then
                _differPressure = minusDiffer
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting the list does not recompute any result.
    ''' </summary>
    Public Property FactorList As List(Of FixedDuctCalclationFactor)
        Get
            Return _factorList
        End Get
        Set(value As List(Of FixedDuctCalclationFactor))
            _factorList = value
        End Set
    End Property

    Public ReadOnly Property PressureSetting As Integer
        Get
            Return _pressuresetting
        End Get
    End Property

    Public ReadOnly Property CalcPressure As Decimal
        Get
            Return _calcPressure
        End Get
    End Property

    Public ReadOnly Property DifferPressure As Decimal
        Get
            Return _differPressure
        End Get
    End Property

    Public ReadOnly Property DifferAirVolume As Decimal
        Get
            Return _differAirVolume
        End Get
    End Property

    Public ReadOnly Property minimumAV As Decimal
        Get
            Return _minQ
        End Get
    End Property

    Public ReadOnly Property maximumAV As Decimal
        Get
            Return _maxQ
        End Get
    End Property

    Public ReadOnly Property minimumPS As Decimal
        Get
            Return _minP
        End Get
    End Property

    Public ReadOnly Property DNCode As String
        Get
            Return _dnCode
        End Get
    End Property

    Public ReadOnly Property JumperSetting As String
        Get
            Return _jumper
        End Get
    End Property

End Class
