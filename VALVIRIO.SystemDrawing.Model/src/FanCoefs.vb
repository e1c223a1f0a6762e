''' <summary>
''' The coefficient of fan speed according to kind of different fan.
''' For instance,cooling fan has Higher,MidPlus,Middle,LowPlus and lower five kinds of coefficients.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FanCoefs
#Region "create defined variables"
    Private _high As Decimal = 0.0         '_high: High speed coefficient
    Private _midPlus As Decimal = 0.0      '_midPlus: MidPlus speed coefficient
    Private _middle As Decimal = 0.0       '_middle: Middle speed coefficient
    Private _lowPlus As Decimal = 0.0      '_lowPlus: LowPlus speed coefficient
    Private _low As Decimal = 0.0          '_low: Low speed coefficient
#End Region

#Region "Constructor functions"
    ''' <summary>
    ''' Public sub to new a instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _high = 0.0
        _midPlus = 0.0
        _middle = 0.0
        _lowPlus = 0.0
        _low = 0.0
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Return or set the coefficient of higher speed of cooling (sensible or heating) fan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property High() As Decimal
        Get
            Return _high
        End Get
        Set(ByVal value As Decimal)
            _high = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the coefficient of medium plus speed of cooling (sensible or heating) fan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MidPlus() As Decimal
        Get
            Return _midPlus
        End Get
        Set(ByVal value As Decimal)
            _midPlus = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the coefficient of middle speed of cooling (sensible or heating) fan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Middle() As Decimal
        Get
            Return _middle
        End Get
        Set(ByVal value As Decimal)
            _middle = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the coefficient of Low Plus speed of cooling (sensible or heating) fan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LowPlus() As Decimal
        Get
            Return _lowPlus
        End Get
        Set(ByVal value As Decimal)
            _lowPlus = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the coefficient of low speed of cooling (sensible or heating) fan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Low() As Decimal
        Get
            Return _low
        End Get
        Set(ByVal value As Decimal)
            _low = value
        End Set
    End Property
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Return the coefficient of cooling (sensible or heating) a fan speed
    ''' </summary>
    ''' <param name="speed">The given fan speed</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Factor(ByVal speed As GlobalModule.FanSpeeds) As Decimal
        Select Case speed
            Case GlobalModule.FanSpeeds.Low
                Return Low
            Case GlobalModule.FanSpeeds.LowPlus
                Return LowPlus
            Case GlobalModule.FanSpeeds.Medium
                Return Middle
            Case GlobalModule.FanSpeeds.MediumPlus
                Return MidPlus
            Case GlobalModule.FanSpeeds.High
                Return High
            Case Else
                ' Any speed outside the five levels gives a neutral factor of 1, so callers that
                ' multiply by it leave the capacity unchanged.
                Return 1D
        End Select
    End Function
#End Region

#Region "Import, XML LoadXml and AppendXml functions"
    ''' <summary>
    ''' Copy the other instance of this class and get the data into this class
    ''' </summary>
    ''' <param name="item">the FanCoefs instance which enpurt</param>
    ''' <remarks></remarks>
    Public Sub Import(ByVal item As FanCoefs)
        ' Reads the other instance's private fields directly. Item must not be Nothing.
        _high = item._high
        _midPlus = item._midPlus
        _middle = item._middle
        _lowPlus = item._lowPlus
        _low = item._low
    End Sub

    ''' <summary>
    ''' Load FanCoefs information from xml file
    ''' </summary>
    ''' <param name="parent">parent xml element, which is ready to load in FanCoefs</param>
    ''' <remarks></remarks>
    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' The current value is the fallback for a missing attribute, so a fresh instance yields 0.
        ' CDec parses with the current culture, the same one ToString uses when saving. The text
        ' therefore round-trips only between cultures that use the same decimal separator: "0.5"
        ' written under one may not parse as 0.5 under a culture using ",".
        High = CDec(XmlTools.GetAttributeValue(parent, "High", High.ToString))
        MidPlus = CDec(XmlTools.GetAttributeValue(parent, "MidPlus", MidPlus.ToString))
        Middle = CDec(XmlTools.GetAttributeValue(parent, "Middle", Middle.ToString))
        LowPlus = CDec(XmlTools.GetAttributeValue(parent, "LowPlus", LowPlus.ToString))
        Low = CDec(XmlTools.GetAttributeValue(parent, "Low", Low.ToString))
    End Sub

    ''' <summary>
    ''' Append FanCoefs information into XmlElement,then it will be used to create xml file.
    ''' </summary>
    ''' <param name="parent">parent xml element in XML doucument</param>
    ''' <remarks></remarks>
    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        ' Values are saved as current-culture text. See LoadXml for how they are read back.
        XmlTools.AppendValue(parent, "High", High.ToString)
        XmlTools.AppendValue(parent, "MidPlus", MidPlus.ToString)
        XmlTools.AppendValue(parent, "Middle", Middle.ToString)
        XmlTools.AppendValue(parent, "LowPlus", LowPlus.ToString)
        XmlTools.AppendValue(parent, "Low", Low.ToString)
    End Sub
#End Region
End Class
