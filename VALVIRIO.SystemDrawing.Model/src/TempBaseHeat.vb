''' <summary>
''' Serializable holder for one Heating value, used as the WB part of TemperatureOuter. It has no
''' parameterless constructor.
''' </summary>
<Serializable()>
Public Class TempBaseHeat

#Region "Constructors and Destructors"
    Public Sub New(ByVal hValue As Decimal)
        _heating = hValue
    End Sub
#End Region

#Region "Properties"
    Private _heating As Decimal = 0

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
