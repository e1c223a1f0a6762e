''' <summary>
''' Holds one read-only performance row for an outdoor unit key, with a cooling/heating flag, an
''' order value, a TC_100 value and eight PI values for rates 100 down to 30 in steps of 10.
''' ReadFieldXML fills every field from one DataTable row through the FixedDatas readers, passing
''' zero as each default. The default property scales TC_100 linearly by a rate, while PI returns
''' the stored column for that rate. Both return zero for rates they do not accept. All properties
''' are read-only, so after construction ReadFieldXML is the only thing that changes the values.
''' </summary>
<Serializable()> Public Class FixedPerformanceData
    Inherits DataFixedKeyObjectItemBase(Of FixedPerformanceDatas, Integer, FixedPerformanceData)

    Protected _outdoorKey As Integer = 0
    ''' <summary>
    ''' PerformanceDispData compares this value with 0 to pick cooling rows and with 1 to pick
    ''' heating rows, so a row with any other value shows up in neither list.
    ''' </summary>
    Protected _cool_Heat As Integer = 0
    ''' <summary>
    ''' Only loaded and exposed here; the lists in PerformanceDispData follow the enumeration order
    ''' of FixedDatas.PerformanceData, not this value.
    ''' </summary>
    Protected _order As Integer = 0
    Protected _db As Decimal = Decimal.Zero
    Protected _wb As Decimal = Decimal.Zero
    Protected _teva As Decimal = Decimal.Zero
    Protected _tc_100 As Decimal = Decimal.Zero
    Protected _pi_100 As Decimal = Decimal.Zero
    Protected _pi_90 As Decimal = Decimal.Zero
    Protected _pi_80 As Decimal = Decimal.Zero
    Protected _pi_70 As Decimal = Decimal.Zero
    Protected _pi_60 As Decimal = Decimal.Zero
    Protected _pi_50 As Decimal = Decimal.Zero
    Protected _pi_40 As Decimal = Decimal.Zero
    Protected _pi_30 As Decimal = Decimal.Zero

    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return _outdoorKey
        End Get
    End Property

    Public ReadOnly Property Cool_Heat As Integer
        Get
            Return _cool_Heat
        End Get
    End Property

    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property

    Public ReadOnly Property DB As Decimal
        Get
            Return _db
        End Get
    End Property

    Public ReadOnly Property WB As Decimal
        Get
            Return _wb
        End Get
    End Property

    Public ReadOnly Property Teva As Decimal
        Get
            Return _teva
        End Get
    End Property

    Public ReadOnly Property TC_100 As Decimal
        Get
            Return _tc_100
        End Get
    End Property

    Public ReadOnly Property PI_100 As Decimal
        Get
            Return _pi_100
        End Get
    End Property

    Public ReadOnly Property PI_90 As Decimal
        Get
            Return _pi_90
        End Get
    End Property

    Public ReadOnly Property PI_80 As Decimal
        Get
            Return _pi_80
        End Get
    End Property

    Public ReadOnly Property PI_70 As Decimal
        Get
            Return _pi_70
        End Get
    End Property

    Public ReadOnly Property PI_60 As Decimal
        Get
            Return _pi_60
        End Get
    End Property

    Public ReadOnly Property PI_50 As Decimal
        Get
            Return _pi_50
        End Get
    End Property

    Public ReadOnly Property PI_40 As Decimal
        Get
            Return _pi_40
        End Get
    End Property

    Public ReadOnly Property PI_30 As Decimal
        Get
            Return _pi_30
        End Get
    End Property

    Default Public ReadOnly Property OBDALIA(ByVal rate As Integer) As Decimal
        Get
            ' A rate is accepted only if it lies from 30 to 100 and is a multiple of 10. For
            ' example 35, 110 or 20 all return zero. Negative rates fail the lower bound before
            ' Mod is checked.
            If 30 > rate OrElse rate > 100 OrElse rate Mod 10 <> 0 Then
                Return Decimal.Zero
            End If
            ' Capacity is taken as linear in the rate: with TC_100 = 12.5 and rate 80, the result
            ' is 12.5 * 80 / 100 = 10.0. The arithmetic stays in Decimal, so no floating-point
            ' rounding is added.
            Return _tc_100 * rate / 100
        End Get
    End Property

    Public ReadOnly Property PI(ByVal rate As Integer) As Decimal
        Get
            ' Unlike the default property, PI returns a stored value per rate and does not
            ' interpolate. A rate between steps, such as 75, falls through to zero just like an
            ' out-of-range rate.
            Select Case rate
                Case 100
                    Return _pi_100
                Case 90
                    Return _pi_90
                Case 80
                    Return _pi_80
                Case 70
                    Return _pi_70
                Case 60
                    Return _pi_60
                Case 50
                    Return _pi_50
                Case 40
                    Return _pi_40
                Case 30
                    Return _pi_30
            End Select
            Return Decimal.Zero
        End Get
    End Property

    ''' <summary>
    ''' The owner collection and the integer key go straight to the base class; every data field
    ''' keeps its zero initializer until ReadFieldXML runs.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedPerformanceDatas, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Each call overwrites all fifteen fields from the given row. Calling it again fully replaces
    ''' the earlier values, and a column the reader cannot supply takes the default of zero passed
    ''' here.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _outdoorKey = FixedDatas.ReadFixedDataInteger(dt, dr, "OutdoorKey", 0)
        _cool_Heat = FixedDatas.ReadFixedDataInteger(dt, dr, "Cool_Heat", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _db = FixedDatas.ReadFixedDataDecimal(dt, dr, "DB", Decimal.Zero)
        _wb = FixedDatas.ReadFixedDataDecimal(dt, dr, "WB", Decimal.Zero)
        _teva = FixedDatas.ReadFixedDataDecimal(dt, dr, "Teva", Decimal.Zero)
        _tc_100 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC_100", Decimal.Zero)
        _pi_100 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_100", Decimal.Zero)
        _pi_90 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_90", Decimal.Zero)
        _pi_80 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_80", Decimal.Zero)
        _pi_70 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_70", Decimal.Zero)
        _pi_60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_60", Decimal.Zero)
        _pi_50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_50", Decimal.Zero)
        _pi_40 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_40", Decimal.Zero)
        _pi_30 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_30", Decimal.Zero)
    End Sub

End Class
