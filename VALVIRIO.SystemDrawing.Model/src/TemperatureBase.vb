''' <summary>
''' Groups a DB pair, which holds both cooling and heating values, with WB and RH, which hold
''' cooling values only. Import copies numbers into this object's own sub-objects rather than
''' sharing them. LoadXml reads four values as attributes and AppendXml writes the same four names.
''' </summary>
<Serializable()>
Public Class TemperatureBase

#Region "Constructors and Destructors"
    Public Sub New()
        ' All four values start at zero.
        Me.New(0D, 0D, 0D, 0D)
    End Sub

    Public Sub New(ByVal CoolDB As Decimal, ByVal HeatDB As Decimal, ByVal coolWB As Decimal, ByVal coolRH As Decimal)
        _db = New TemperaturePair(CoolDB, HeatDB)
        _wb = New TempBaseCool(coolWB)
        ' RH reuses the cooling-only holder, so it has no heating value.
        _rh = New TempBaseCool(coolRH)

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The values are copied, so later changes to item do not reach this object. item's DB, WB and
    ''' RH must not be Nothing.
    ''' </summary>
    Public Sub [Import](ByVal item As TemperatureBase)

        _db.Cooling = item.DB.Cooling
        _db.Heating = item.DB.Heating
        _wb.Cooling = item.WB.Cooling
        _rh.Cooling = item.RH.Cooling

    End Sub
#End Region

#Region "Properties"
    Private _db As TemperaturePair = Nothing

    Public Property DB() As TemperaturePair
        Get
            Return _db
        End Get
        Set(ByVal value As TemperaturePair)
            _db = value
        End Set
    End Property

    Private _wb As TempBaseCool = Nothing

    Public Property WB() As TempBaseCool
        Get
            Return _wb
        End Get
        Set(ByVal value As TempBaseCool)
            _wb = value
        End Set
    End Property

    Private _rh As TempBaseCool = Nothing

    Public Property RH() As TempBaseCool
        Get
            Return _rh
        End Get
        Set(ByVal value As TempBaseCool)
            _rh = value
        End Set
    End Property

#End Region

#Region "IO"
    Public Sub LoadXml(ByVal parent As Xml.XmlElement)
        ' Each current value is passed as the fallback, so values missing from the file keep what
        ' the object already held, for example the zeros from the parameterless constructor.
        _db.Cooling = XmlTools.GetAttributeValue(parent, "dbCooling", _db.Cooling)
        _wb.Cooling = XmlTools.GetAttributeValue(parent, "wbCooling", _wb.Cooling)
        _rh.Cooling = XmlTools.GetAttributeValue(parent, "rhCooling", _rh.Cooling)

        _db.Heating = XmlTools.GetAttributeValue(parent, "dbHeating", _db.Heating)

    End Sub

    Public Sub AppendXml(ByVal parent As Xml.XmlElement)
        ' Decimal.ToString uses the current culture's format, and LoadXml must read back the same
        ' text.
        XmlTools.AppendValue(parent, "dbCooling", _db.Cooling.ToString)
        XmlTools.AppendValue(parent, "wbCooling", _wb.Cooling.ToString)
        XmlTools.AppendValue(parent, "rhCooling", _rh.Cooling.ToString)

        XmlTools.AppendValue(parent, "dbHeating", _db.Heating.ToString)

    End Sub
#End Region

End Class
