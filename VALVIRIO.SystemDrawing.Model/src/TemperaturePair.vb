''' <summary>
''' A cooling and heating value pair. The constructor takes cooling first, then heating.
''' </summary>
<Serializable()>
Public Class TemperaturePair

#Region "Constructors and Destructors"
    ''' <summary>
    ''' Both values are stored exactly as passed, with no range check, so zero or negative values
    ''' are kept.
    ''' </summary>
    Public Sub New(ByVal sValue As Decimal, ByVal wValue As Decimal)
        _cooling = sValue
        _heating = wValue
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The default of 0 is always overwritten by the only constructor.
    ''' </summary>
    Private _cooling As Decimal = 0

    Public Property Cooling() As Decimal
        Get
            Return _cooling
        End Get
        Set(ByVal value As Decimal)
            _cooling = value
        End Set
    End Property

    Private _heating As Decimal = 0

    ''' <summary>
    ''' Each value can be changed on its own after construction.
    ''' </summary>
    Public Property Heating() As Decimal
        Get
            Return _heating
        End Get
        Set(ByVal value As Decimal)
            _heating = value
        End Set
    End Property
#End Region

End Class
