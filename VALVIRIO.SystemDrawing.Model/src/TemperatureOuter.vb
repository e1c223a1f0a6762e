''' <summary>
''' Holds a DB cooling value and a WB heating value, each in its own holder. Import copies both
''' numbers, and the XML methods read and write them under the names dbCooling and wbHeating.
''' </summary>
<Serializable()>
Public Class TemperatureOuter

#Region "Constructors and Destructors"
    Public Sub New()
        Me.New(0D, 0D)
    End Sub

    Public Sub New(ByVal CoolDB As Decimal, ByVal HeatWB As Decimal)
        _db = New TempBaseCool(CoolDB)
        ' WB uses the heating-only holder, unlike TemperatureBase, where WB holds a cooling value.
        _wb = New TempBaseHeat(HeatWB)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Copies numbers only, so this object keeps its own holders.
    ''' </summary>
    Public Sub [Import](ByVal item As TemperatureOuter)
        _db.Cooling = item.DB.Cooling
        _wb.Heating = item.WB.Heating

    End Sub
#End Region

#Region "Properties"
    Private _db As TempBaseCool = Nothing

    Public Property DB() As TempBaseCool
        Get
            Return _db
        End Get
        Set(ByVal value As TempBaseCool)
            _db = value
        End Set
    End Property
    Private _wb As TempBaseHeat = Nothing

    Public Property WB() As TempBaseHeat
        Get
            Return _wb
        End Get
        Set(ByVal value As TempBaseHeat)
            _wb = value
        End Set
    End Property

#End Region

#Region "IO"
    Public Sub LoadXml(ByVal parent As Xml.XmlElement)
        ' The current values serve as fallbacks when an attribute is absent.
        _db.Cooling = XmlTools.GetAttributeValue(parent, "dbCooling", _db.Cooling)
        _wb.Heating = XmlTools.GetAttributeValue(parent, "wbHeating", _wb.Heating)

    End Sub
    Public Sub AppendXml(ByVal parent As Xml.XmlElement)
        XmlTools.AppendValue(parent, "dbCooling", _db.Cooling.ToString)
        XmlTools.AppendValue(parent, "wbHeating", _wb.Heating.ToString)

    End Sub
#End Region

End Class
