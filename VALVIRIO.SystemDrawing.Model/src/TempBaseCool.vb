''' <summary>
''' Serializable holder for one Cooling value, used for WB and RH in TemperatureBase and for DB in
''' TemperatureOuter.
''' </summary>
<Serializable()>
Public Class TempBaseCool

#Region "Constructors and Destructors"
    Public Sub New(ByVal cValue As Decimal)
        _cooling = cValue
    End Sub
#End Region

#Region "Properties"
    Private _cooling As Decimal = 0

    Public Property Cooling() As Decimal
        Get
            Return _cooling
        End Get
        Set(ByVal value As Decimal)
            _cooling = value
        End Set
    End Property
#End Region

End Class
