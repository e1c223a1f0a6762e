''' <summary>
''' Holds one design condition, made of indoor, outdoor and fresh-air temperature sets plus a name
''' and a unit flag, and copies it from a source item or to and from XML. The constructor creates
''' all three temperature objects, so Import and LoadXml write into existing instances. Each
''' temperature set serializes itself under its own child element.
''' </summary>
Public Class DesignCondition

    Inherits CountKeyObjectItemBase(Of DesignConditions, Model.DesignCondition)

    Sub New(ByVal ownerCollection As DesignConditions, ByVal key As Integer)


        MyBase.New(ownerCollection, key)
        ' Created here so that Import and LoadXml can call into these objects without first
        ' checking for Nothing.
        Internal = New TemperatureBase
        Outdoor = New TemperatureOuter
        FreshAir = New TemperatureBase

    End Sub

    Public Internal As TemperatureBase
    Public Outdoor As TemperatureOuter
    Public FreshAir As TemperatureBase
    Public Name As String = ""
    Public isImperial As Boolean = False

    Public Overrides Sub Import(item As Model.DesignCondition)
        MyBase.Import(item)
        Internal.Import(item.Internal)
        Outdoor.Import(item.Outdoor)
        FreshAir.Import(item.FreshAir)
        Name = item.Name
        isImperial = item.isImperial
    End Sub
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)


        If Internal IsNot Nothing Then
            Dim aSub As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Internal")
            Internal.AppendXml(aSub)
        End If
        If Outdoor IsNot Nothing Then
            Dim aSub As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Outdoor")
            Outdoor.AppendXml(aSub)
        End If

        If FreshAir IsNot Nothing Then
            Dim aSub As System.Xml.XmlElement = XmlTools.AppendElement(parent, "FreshAir")
            FreshAir.AppendXml(aSub)
        End If
        XmlTools.AppendValue(parent, "Name", Name.ToString)
        XmlTools.AppendValue(parent, "isImperial", isImperial.ToString)
    End Sub
    ''' <summary>
    ''' A missing Internal or Outdoor element leaves the current values as they are, but a missing
    ''' FreshAir element fills in defaults instead.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        If parent.Item("Internal") IsNot Nothing Then
            Internal.LoadXml(parent.Item("Internal"))
        End If
        If parent.Item("Outdoor") IsNot Nothing Then
            Outdoor.LoadXml(parent.Item("Outdoor"))
        End If
        If parent.Item("FreshAir") Is Nothing Then
            SetAFADefault()
        Else
            FreshAir.LoadXml(parent.Item("FreshAir"))
        End If

        Name = XmlTools.GetValue(parent, "Name")

        ' The current flag is passed as the fallback, so an absent value keeps what the object
        ' already holds.
        isImperial = CBool(XmlTools.GetAttributeValue(parent, "isImperial", CStr(isImperial)))
    End Sub
    ''' <summary>
    ''' Sets fresh-air cooling dry bulb, cooling wet bulb and heating dry bulb from fixed default
    ''' entries 65, 66 and 67; other FreshAir values keep what they held before.
    ''' </summary>
    Private Sub SetAFADefault()
        Dim db As Decimal = FixedDatas.DefaultValues(65).Value
        FreshAir.DB.Cooling = db
        Dim wb As Decimal = FixedDatas.DefaultValues(66).Value
        FreshAir.WB.Cooling = wb
        FreshAir.DB.Heating = FixedDatas.DefaultValues(67).Value
    End Sub
End Class
