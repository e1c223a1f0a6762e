''' <summary>
''' The coefficient of fan speeds
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FanSpeedcoefficient
    ''' <summary>
    ''' Collection of cooling fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _cool As New FanCoefs
    ''' <summary>
    ''' Collection of sensible fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _sensible As New FanCoefs
    ''' <summary>
    ''' Collection of heating fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _heat As New FanCoefs

    ''' <summary>
    ''' Collection of default cooling fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _defaultCool As New FanCoefs
    ''' <summary>
    ''' Collection of default sensible fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _defaultSensible As New FanCoefs
    ''' <summary>
    ''' Collection of default heating fan coefficient
    ''' </summary>
    ''' <remarks></remarks>
    Protected _defaultHeat As New FanCoefs

    ''' <summary>
    ''' Constructor function,initial some variables
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal document As Model.Document = Nothing)
        ' Project coefficients take priority over the fixed table. If neither source is available,
        ' every default stays at the FanCoefs starting value of 0.
        If Not document Is Nothing AndAlso
           Not document.Properties Is Nothing AndAlso
           Not document.Properties.FanSpeedCoef Is Nothing Then
            ' ACET 2301 2014/06/
            '-------------------------------------------------
            _defaultCool.High = document.Properties.FanSpeedCoef.Cool.High
            _defaultCool.MidPlus = document.Properties.FanSpeedCoef.Cool.MidPlus
            _defaultCool.Middle = document.Properties.FanSpeedCoef.Cool.Middle
            _defaultCool.LowPlus = document.Properties.FanSpeedCoef.Cool.LowPlus
            _defaultCool.Low = document.Properties.FanSpeedCoef.Cool.Low

            _defaultSensible.High = document.Properties.FanSpeedCoef.Sensible.High
            _defaultSensible.MidPlus = document.Properties.FanSpeedCoef.Sensible.MidPlus
            _defaultSensible.Middle = document.Properties.FanSpeedCoef.Sensible.Middle
            _defaultSensible.LowPlus = document.Properties.FanSpeedCoef.Sensible.LowPlus
            _defaultSensible.Low = document.Properties.FanSpeedCoef.Sensible.Low

            _defaultHeat.High = document.Properties.FanSpeedCoef.Heat.High
            _defaultHeat.MidPlus = document.Properties.FanSpeedCoef.Heat.MidPlus
            _defaultHeat.Middle = document.Properties.FanSpeedCoef.Heat.Middle
            _defaultHeat.LowPlus = document.Properties.FanSpeedCoef.Heat.LowPlus
            _defaultHeat.Low = document.Properties.FanSpeedCoef.Heat.Low
            '-------------------------------------------------ACET 2301 2014/06/
        ElseIf Not FixedDatas.DefaultValues Is Nothing Then
            ' Reads from DefaultValues by the integer values of FanDefaultValues, so renumbering
            ' that enum changes which stored default each speed level gets.
            _defaultCool.High = FixedDatas.DefaultValues.Item(FanDefaultValues.High_Cool).Value
            _defaultCool.MidPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_PLUS_COOL).Value
            _defaultCool.Middle = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_COOL).Value
            _defaultCool.LowPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_PLUS_COOL).Value
            _defaultCool.Low = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_COOL).Value

            _defaultSensible.High = FixedDatas.DefaultValues.Item(FanDefaultValues.HIGH_SENS).Value
            _defaultSensible.MidPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_PLUS_SENS).Value
            _defaultSensible.Middle = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_SENS).Value
            _defaultSensible.LowPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_PLUS_SENS).Value
            _defaultSensible.Low = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_SENS).Value

            _defaultHeat.High = FixedDatas.DefaultValues.Item(FanDefaultValues.HIGH_HEAT).Value
            _defaultHeat.MidPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_PLUS_HEAT).Value
            _defaultHeat.Middle = FixedDatas.DefaultValues.Item(FanDefaultValues.MEDIUM_HEAT).Value
            _defaultHeat.LowPlus = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_PLUS_HEAT).Value
            _defaultHeat.Low = FixedDatas.DefaultValues.Item(FanDefaultValues.LOW_HEAT).Value
        End If
        ' Makes a new instance start with its working coefficients equal to its defaults,
        ' whichever source supplied them.
        GetDefaultValues()
    End Sub

    ''' <summary>
    ''' Return the cooling fan coefficient data collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Cool() As FanCoefs
        Get
            Return _cool
        End Get
        Set(ByVal Value As FanCoefs)
            _cool = Value
        End Set
    End Property

    ''' <summary>
    ''' Return the sensible fan coefficient data collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Sensible() As FanCoefs
        Get
            Return _sensible
        End Get
        Set(ByVal Value As FanCoefs)
            _sensible = Value
        End Set
    End Property

    ''' <summary>
    ''' Return the heating fan coefficient data collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Heat() As FanCoefs
        Get
            Return _heat
        End Get
        Set(ByVal Value As FanCoefs)
            _heat = Value
        End Set
    End Property

    ''' <summary>
    ''' Get the default value of every kind fan coefficient collection,
    ''' when the default value of the project have been changed,the parameter collections here 
    ''' will not change.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetDefaultValues()
        ' Copies values one by one so _cool and _defaultCool remain separate objects. Assigning
        ' the objects instead would make later edits to Cool also change the defaults. Any values
        ' set earlier are overwritten, and a Nothing set through Cool, Sensible or Heat makes this
        ' throw.
        _cool.High = _defaultCool.High
        _sensible.High = _defaultSensible.High
        _heat.High = _defaultHeat.High

        _cool.MidPlus = _defaultCool.MidPlus
        _sensible.MidPlus = _defaultSensible.MidPlus
        _heat.MidPlus = _defaultHeat.MidPlus

        _cool.Middle = _defaultCool.Middle
        _sensible.Middle = _defaultSensible.Middle
        _heat.Middle = _defaultHeat.Middle

        _cool.LowPlus = _defaultCool.LowPlus
        _sensible.LowPlus = _defaultSensible.LowPlus
        _heat.LowPlus = _defaultHeat.LowPlus

        _cool.Low = _defaultCool.Low
        _sensible.Low = _defaultSensible.Low
        _heat.Low = _defaultHeat.Low
    End Sub

    ''' <summary>
    ''' Import data of parameter fan speed information class into this class
    ''' </summary>
    ''' <param name="item">input fan speed information</param>
    ''' <remarks></remarks>
    Public Sub Import(ByVal item As FanSpeedcoefficient)
        ' Writes into the existing FanCoefs objects, so references taken earlier through Cool,
        ' Sensible or Heat see the imported values. LoadXml behaves differently. Item and its
        ' three collections must not be Nothing.
        _cool.High = item.Cool.High
        _sensible.High = item.Sensible.High
        _heat.High = item.Heat.High

        _cool.MidPlus = item.Cool.MidPlus
        _sensible.MidPlus = item.Sensible.MidPlus
        _heat.MidPlus = item.Heat.MidPlus

        _cool.Middle = item.Cool.Middle
        _sensible.Middle = item.Sensible.Middle
        _heat.Middle = item.Heat.Middle

        _cool.LowPlus = item.Cool.LowPlus
        _sensible.LowPlus = item.Sensible.LowPlus
        _heat.LowPlus = item.Heat.LowPlus

        _cool.Low = item.Cool.Low
        _sensible.Low = item.Sensible.Low
        _heat.Low = item.Heat.Low
    End Sub

    ''' <summary>
    ''' Load fan speed information from xml file
    ''' </summary>
    ''' <param name="parent">parent xml element</param>
    ''' <remarks></remarks>
    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' A present element replaces the object with a fresh one, so references taken earlier no
        ' longer follow it. The fresh object starts at 0, so an attribute missing from the element
        ' loads as 0 rather than keeping the previous value. For example, a missing Low gives Low
        ' = 0. A missing element leaves the current object and its values untouched.
        If Not parent("Cool") Is Nothing Then
            _cool = New FanCoefs
            _cool.LoadXml(parent("Cool"))
        End If
        If Not parent("Sensible") Is Nothing Then
            _sensible = New FanCoefs
            _sensible.LoadXml(parent("Sensible"))
        End If

        If Not parent("Heat") Is Nothing Then
            _heat = New FanCoefs
            _heat.LoadXml(parent("Heat"))
        End If
    End Sub

    ''' <summary>
    ''' Append fan speed information into XmlElement,then it will be used to create xml file
    ''' </summary>
    ''' <param name="parent">parent xml element in XML doucument</param>
    ''' <remarks></remarks>
    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        ' A collection set to Nothing is skipped, so no element for it is written, and LoadXml
        ' then keeps that collection's current values.
        If Not _cool Is Nothing Then
            Dim el As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Cool")
            _cool.AppendXml(el)
        End If
        If Not _sensible Is Nothing Then
            Dim el As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Sensible")
            _sensible.AppendXml(el)
        End If
        If Not _heat Is Nothing Then
            Dim el As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Heat")
            _heat.AppendXml(el)
        End If
    End Sub

    ''' <summary>
    ''' Indexes of the fan coefficient default values
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum FanDefaultValues As Integer
        ''' <summary>
        ''' Values start at 3 and are ordered by speed level and then by cool, sensible, heat. Each
        ''' is an index into FixedDatas.DefaultValues, not a fan speed.
        ''' </summary>
        High_Cool = 3
        HIGH_SENS = 4
        HIGH_HEAT = 5
        MEDIUM_PLUS_COOL = 6
        MEDIUM_PLUS_SENS = 7
        MEDIUM_PLUS_HEAT = 8
        MEDIUM_COOL = 9
        MEDIUM_SENS = 10
        MEDIUM_HEAT = 11
        LOW_PLUS_COOL = 12
        LOW_PLUS_SENS = 13
        LOW_PLUS_HEAT = 14
        LOW_COOL = 15
        LOW_SENS = 16
        LOW_HEAT = 17
    End Enum
End Class
