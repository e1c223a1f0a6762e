' Holds a set of settings for each system, with every dictionary keyed by the same integer system
' key, and converts them to and from XML. The constructor starts every collection empty. LoadXml
' then adds entries from named sections under a parent element and calls LoadXmlRunTime for each
' run-time entry. AppendXml writes the same sections back and calls AppendXmlSetTime for each
' system's weekly map. The section, element and attribute names must match in both directions for
' a saved document to load again. LoadXml only adds entries, so it needs non-null collections that
' do not already hold the keys it reads.
Imports System.Xml

Public Class DataSPC

#Region "Enum && Structure"

    ''' <summary>
    ''' Monday is 0 and Sunday is 6, unlike System.DayOfWeek where Sunday is 0, so a DayOfWeek value
    ''' cast straight to Weekly lands on the wrong day. LoadXmlRunTime reads the day back as this
    ''' integer value.
    ''' </summary>
    Public Enum Weekly
        Monday = 0
        Tuesday = 1
        Wednesday = 2
        Thursday = 3
        Friday = 4
        Saturday = 5
        Sunday = 6
    End Enum

    ''' <summary>
    ''' A fixed set of 24 flags, Zero through TwentyThree. AppendXmlSetTime and LoadXmlRunTime move
    ''' each flag to and from an attribute with exactly the field's name, so renaming a field
    ''' changes the XML format and breaks loading of saved documents.
    ''' </summary>
    Public Structure SetTime
        Public Zero As Boolean
        Public One As Boolean
        Public Two As Boolean
        Public Three As Boolean
        Public Four As Boolean
        Public Five As Boolean
        Public Six As Boolean
        Public Seven As Boolean
        Public Eight As Boolean
        Public Nine As Boolean
        Public Ten As Boolean
        Public Eleven As Boolean
        Public Twelve As Boolean
        Public Thirteen As Boolean
        Public Fourteen As Boolean
        Public Fifteen As Boolean
        Public Sixteen As Boolean
        Public Seventeen As Boolean
        Public Eighteen As Boolean
        Public Nineteen As Boolean
        Public Twenty As Boolean
        Public TwentyOne As Boolean
        Public TwentyTwo As Boolean
        Public TwentyThree As Boolean
    End Structure

    ''' <summary>
    ''' A start and end DateTime pair. Nothing in this class checks that StartDate comes before
    ''' EndDate. Both values are saved with DateTime.ToString and read back with DateTime.Parse.
    ''' </summary>
    Public Structure Period
        Public StartDate As DateTime
        Public EndDate As DateTime
    End Structure

#End Region

#Region "Properties"

    ''' <summary>
    ''' AppendXml writes nothing at all unless this list holds at least one key, so the other
    ''' settings are saved only alongside a non-empty key list. Unlike the dictionaries below, this
    ''' list may hold the same key twice.
    ''' </summary>
    Private _systemKeyList As List(Of Integer) = Nothing
    Public Property SystemKeyList() As List(Of Integer)
        Get
            Return _systemKeyList
        End Get
        Set(ByVal value As List(Of Integer))
            _systemKeyList = value
        End Set
    End Property

    ''' <summary>
    ''' Each dictionary below maps a system key to one value, so a key can appear at most once per
    ''' dictionary. A setter may replace a collection with Nothing. AppendXml skips such a
    ''' collection, but LoadXml calls Add on it without a check and throws if its section is
    ''' present.
    ''' </summary>
    Private _countryList As Dictionary(Of Integer, String) = Nothing
    Public Property CountryList() As Dictionary(Of Integer, String)
        Get
            Return _countryList
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _countryList = value
        End Set
    End Property

    Private _cityList As Dictionary(Of Integer, String) = Nothing
    Public Property CityList() As Dictionary(Of Integer, String)
        Get
            Return _cityList
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _cityList = value
        End Set
    End Property

    Private _heatingThermoOffValues As Dictionary(Of Integer, Decimal) = Nothing
    Public Property HeatingThermoOffValues() As Dictionary(Of Integer, Decimal)
        Get
            Return _heatingThermoOffValues
        End Get
        Set(ByVal value As Dictionary(Of Integer, Decimal))
            _heatingThermoOffValues = value
        End Set
    End Property

    Private _coolingThermoOffValues As Dictionary(Of Integer, Decimal) = Nothing
    Public Property CoolingThermoOffValues() As Dictionary(Of Integer, Decimal)
        Get
            Return _coolingThermoOffValues
        End Get
        Set(ByVal value As Dictionary(Of Integer, Decimal))
            _coolingThermoOffValues = value
        End Set
    End Property

    Private _firstHeatingPeriod As Dictionary(Of Integer, Period) = Nothing
    Public Property FirstHeatingPeriod() As Dictionary(Of Integer, Period)
        Get
            Return _firstHeatingPeriod
        End Get
        Set(ByVal value As Dictionary(Of Integer, Period))
            _firstHeatingPeriod = value
        End Set
    End Property

    Private _secondHeatingPeriod As Dictionary(Of Integer, Period) = Nothing
    Public Property SecondHeatingPeriod() As Dictionary(Of Integer, Period)
        Get
            Return _secondHeatingPeriod
        End Get
        Set(ByVal value As Dictionary(Of Integer, Period))
            _secondHeatingPeriod = value
        End Set
    End Property

    Private _coolingPeriod As Dictionary(Of Integer, Period) = Nothing
    Public Property CoolingPeriod() As Dictionary(Of Integer, Period)
        Get
            Return _coolingPeriod
        End Get
        Set(ByVal value As Dictionary(Of Integer, Period))
            _coolingPeriod = value
        End Set
    End Property

    Private _secondCoolingPeriod As Dictionary(Of Integer, Period) = Nothing
    Public Property SecondCoolingPeriod() As Dictionary(Of Integer, Period)
        Get
            Return _secondCoolingPeriod
        End Get
        Set(ByVal value As Dictionary(Of Integer, Period))
            _secondCoolingPeriod = value
        End Set
    End Property

    ''' <summary>
    ''' Two levels: a system key maps to a per-day map, and each day holds one SetTime. A system
    ''' need not have all seven days, because only the days found in the XML are added.
    ''' </summary>
    Private _heatingRunTimes As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime)) = Nothing
    Public Property HeatingRunTimes() As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime))
        Get
            Return _heatingRunTimes
        End Get
        Set(ByVal value As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime)))
            _heatingRunTimes = value
        End Set
    End Property

    Private _coolingRunTimes As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime)) = Nothing
    Public Property CoolingRunTimes() As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime))
        Get
            Return _coolingRunTimes
        End Get
        Set(ByVal value As Dictionary(Of Integer, Dictionary(Of Weekly, SetTime)))
            _coolingRunTimes = value
        End Set
    End Property

    ''' <summary>
    ''' On save, Boolean.ToString writes these flags as "True" or "False". On load, the attribute
    ''' text is converted back on assignment.
    ''' </summary>
    Private _useCoolingSetting As Dictionary(Of Integer, Boolean) = Nothing
    Public Property UseCoolingSetting() As Dictionary(Of Integer, Boolean)
        Get
            Return _useCoolingSetting
        End Get
        Set(ByVal value As Dictionary(Of Integer, Boolean))
            _useCoolingSetting = value
        End Set
    End Property

    Private _useSecondCoolingPeriod As Dictionary(Of Integer, Boolean) = Nothing
    Public Property UseSecondCoolingPeriod() As Dictionary(Of Integer, Boolean)
        Get
            Return _useSecondCoolingPeriod
        End Get
        Set(ByVal value As Dictionary(Of Integer, Boolean))
            _useSecondCoolingPeriod = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Gives every property an empty collection so that LoadXml can add to them right away. A new
    ''' instance writes nothing from AppendXml because its key list is empty.
    ''' </summary>
    Public Sub New(document As Document)
        _systemKeyList = New List(Of Integer)
        _countryList = New Dictionary(Of Integer, String)
        _cityList = New Dictionary(Of Integer, String)
        _heatingThermoOffValues = New Dictionary(Of Integer, Decimal)
        _coolingThermoOffValues = New Dictionary(Of Integer, Decimal)
        _firstHeatingPeriod = New Dictionary(Of Integer, Period)
        _secondHeatingPeriod = New Dictionary(Of Integer, Period)
        _coolingPeriod = New Dictionary(Of Integer, Period)
        _secondCoolingPeriod = New Dictionary(Of Integer, Period)
        _heatingRunTimes = New Dictionary(Of Integer, Dictionary(Of Weekly, SetTime))
        _coolingRunTimes = New Dictionary(Of Integer, Dictionary(Of Weekly, SetTime))
        _useCoolingSetting = New Dictionary(Of Integer, Boolean)
        _useSecondCoolingPeriod = New Dictionary(Of Integer, Boolean)
    End Sub

#End Region

#Region "Load && Save"

    ''' <summary>
    ''' Every section is optional: when parent has no child element of that name, the matching
    ''' collection is left unchanged. Within a section, every child node must be an XmlElement,
    ''' because the loop variable is typed XmlElement and a comment or text node would fail the
    ''' cast. Child element names are not checked, except for the SystemKey child inside run-time
    ''' entries.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        Dim cxn As XmlElement = Nothing
        Dim systemId As Integer = 0

        ' The XmlElement indexer returns the first child element with this name, or Nothing when
        ' there is none, which is what the Nothing check relies on.
        cxn = parent("SystemKeyList")
        If (Not cxn Is Nothing) Then

            For Each key As XmlElement In cxn.ChildNodes
                ' A missing Key attribute falls back to "0", and the value is converted to Integer
                ' on assignment.
                systemId = XmlTools.GetAttributeValue(key, "Key", "0")
                SystemKeyList.Add(systemId)
            Next
        End If

        cxn = parent("CountryList")
        If (Not cxn Is Nothing) Then
            Dim country As String
            For Each cl As XmlElement In cxn.ChildNodes
                ' Dictionary.Add throws ArgumentException on a repeated key. For example, two
                ' Country children that both lack SystemKey both map to 0, and the second Add
                ' fails. Calling LoadXml twice on the same instance fails the same way on its
                ' first entry.
                systemId = XmlTools.GetAttributeValue(cl, "SystemKey", "0")
                country = XmlTools.GetAttributeValue(cl, "Name")
                CountryList.Add(systemId, country)
            Next
        End If

        cxn = parent("CityList")
        If (Not cxn Is Nothing) Then
            Dim city As String
            For Each cl As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(cl, "SystemKey", "0")
                city = XmlTools.GetAttributeValue(cl, "Name")
                CityList.Add(systemId, city)
            Next
        End If

        cxn = parent("HeatingThermoOffValues")
        If (Not cxn Is Nothing) Then
            Dim values As Decimal = 0D
            For Each hp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(hp, "SystemKey", "0")
                ' No default is passed for Value. The text was written by Decimal.ToString in
                ' AppendXml, so the saving and loading cultures must agree on the decimal
                ' separator.
                values = XmlTools.GetAttributeValue(hp, "Value")
                HeatingThermoOffValues.Add(systemId, values)
            Next
        End If

        cxn = parent("CoolingThermoOffValues")
        If (Not cxn Is Nothing) Then
            Dim values As Decimal = 0D
            For Each cp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(cp, "SystemKey", "0")
                values = XmlTools.GetAttributeValue(cp, "Value")
                CoolingThermoOffValues.Add(systemId, values)
            Next
        End If

        cxn = parent("FirstHeatingPeriod")
        If (Not cxn Is Nothing) Then
            Dim p As Period
            For Each fhp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(fhp, "SystemKey", "0")
                p = New Period()
                ' DateTime.Parse throws FormatException on text it cannot read. That aborts the
                ' load with the earlier sections already added, so the instance is left partly
                ' filled.
                p.StartDate = DateTime.Parse(XmlTools.GetAttributeValue(fhp, "PeriodStart"))
                p.EndDate = DateTime.Parse(XmlTools.GetAttributeValue(fhp, "PeriodEnd"))
                FirstHeatingPeriod.Add(systemId, p)
            Next
        End If

        cxn = parent("SecondHeatingPeriod")
        If (Not cxn Is Nothing) Then
            Dim p As Period
            For Each shp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(shp, "SystemKey", "0")
                p = New Period()
                p.StartDate = DateTime.Parse(XmlTools.GetAttributeValue(shp, "PeriodStart"))
                p.EndDate = DateTime.Parse(XmlTools.GetAttributeValue(shp, "PeriodEnd"))
                Me.SecondHeatingPeriod.Add(systemId, p)
            Next
        End If

        cxn = parent("CoolingPeriod")
        If (Not cxn Is Nothing) Then
            Dim p As Period
            For Each cp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(cp, "SystemKey", "0")
                p = New Period()
                p.StartDate = DateTime.Parse(XmlTools.GetAttributeValue(cp, "PeriodStart"))
                p.EndDate = DateTime.Parse(XmlTools.GetAttributeValue(cp, "PeriodEnd"))
                Me.CoolingPeriod.Add(systemId, p)
            Next
        End If

        cxn = parent("SecondCoolingPeriod")
        If (Not cxn Is Nothing) Then
            Dim p As Period
            For Each cp As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(cp, "SystemKey", "0")
                p = New Period()
                p.StartDate = DateTime.Parse(XmlTools.GetAttributeValue(cp, "PeriodStart"))
                p.EndDate = DateTime.Parse(XmlTools.GetAttributeValue(cp, "PeriodEnd"))
                Me.SecondCoolingPeriod.Add(systemId, p)
            Next
        End If

        ' st holds whatever LoadXmlRunTime returns. Each call builds a new dictionary, so no two
        ' systems share one day map.
        Dim st As New Dictionary(Of Weekly, SetTime)

        cxn = parent("HeatingRunTimes")
        If (Not cxn Is Nothing) Then
            For Each rs As XmlElement In cxn.ChildNodes
                ' Unlike the other sections, the key here is the inner text of a SystemKey child
                ' element, matching the element AppendXml writes with AppendElement instead of
                ' AppendValue.
                systemId = XmlTools.GetElementInnerText(rs, "SystemKey", "0")
                st = LoadXmlRunTime(rs)
                HeatingRunTimes.Add(systemId, st)
            Next
        End If
        cxn = parent("CoolingRunTimes")
        If (Not cxn Is Nothing) Then
            For Each rs As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetElementInnerText(rs, "SystemKey", "0")
                st = LoadXmlRunTime(rs)
                Me.CoolingRunTimes.Add(systemId, st)
            Next
        End If

        cxn = parent("UseCoolingSetting")
        If (Not cxn Is Nothing) Then
            Dim uc As Boolean = False
            For Each c As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(c, "SystemKey", "0")
                ' The text written here by Boolean.ToString is "True" or "False", and either
                ' converts back to Boolean on assignment.
                uc = XmlTools.GetAttributeValue(c, "Use")
                Me.UseCoolingSetting.Add(systemId, uc)
            Next
        End If

        cxn = parent("UseSecondCoolingPeriod")
        If (Not cxn Is Nothing) Then
            Dim uc As Boolean = False
            For Each c As XmlElement In cxn.ChildNodes
                systemId = XmlTools.GetAttributeValue(c, "SystemKey", "0")
                uc = XmlTools.GetAttributeValue(c, "Use")
                UseSecondCoolingPeriod.Add(systemId, uc)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Treats every child except the one named SystemKey as one day's schedule, so the SystemKey
    ''' element may appear anywhere among the days. A day repeated within one entry makes Add throw.
    ''' Days absent from the XML are absent from the result.
    ''' </summary>
    Public Function LoadXmlRunTime(ByVal parent As XmlElement) As Dictionary(Of Weekly, SetTime)
        Dim st As New Dictionary(Of Weekly, SetTime)
        Dim sT2 As SetTime

        For Each cxn As XmlElement In parent.ChildNodes
            If (Not cxn.Name.Equals("SystemKey")) Then
                ' DayName must hold a number. CInt turns "2" into 2, CStr turns it back into "2",
                ' and CType of that string to Weekly gives Wednesday. A name such as "Wednesday"
                ' fails in CInt. A number outside 0 to 6, such as 9, is not rejected and yields a
                ' Weekly value with no name.
                Dim day As String = CStr(CInt(XmlTools.GetAttributeValue(cxn, "DayName")))
                sT2 = New SetTime()
                ' Each flag is converted from its attribute text on assignment. AppendXmlSetTime
                ' writes these values with Boolean.ToString.
                sT2.Zero = XmlTools.GetAttributeValue(cxn, "Zero")
                sT2.One = XmlTools.GetAttributeValue(cxn, "One")
                sT2.Two = XmlTools.GetAttributeValue(cxn, "Two")
                sT2.Three = XmlTools.GetAttributeValue(cxn, "Three")
                sT2.Four = XmlTools.GetAttributeValue(cxn, "Four")
                sT2.Five = XmlTools.GetAttributeValue(cxn, "Five")
                sT2.Six = XmlTools.GetAttributeValue(cxn, "Six")
                sT2.Seven = XmlTools.GetAttributeValue(cxn, "Seven")
                sT2.Eight = XmlTools.GetAttributeValue(cxn, "Eight")
                sT2.Nine = XmlTools.GetAttributeValue(cxn, "Nine")
                sT2.Ten = XmlTools.GetAttributeValue(cxn, "Ten")
                sT2.Eleven = XmlTools.GetAttributeValue(cxn, "Eleven")
                sT2.Twelve = XmlTools.GetAttributeValue(cxn, "Twelve")
                sT2.Thirteen = XmlTools.GetAttributeValue(cxn, "Thirteen")
                sT2.Fourteen = XmlTools.GetAttributeValue(cxn, "Fourteen")
                sT2.Fifteen = XmlTools.GetAttributeValue(cxn, "Fifteen")
                sT2.Sixteen = XmlTools.GetAttributeValue(cxn, "Sixteen")
                sT2.Seventeen = XmlTools.GetAttributeValue(cxn, "Seventeen")
                sT2.Eighteen = XmlTools.GetAttributeValue(cxn, "Eighteen")
                sT2.Nineteen = XmlTools.GetAttributeValue(cxn, "Nineteen")
                sT2.Twenty = XmlTools.GetAttributeValue(cxn, "Twenty")
                sT2.TwentyOne = XmlTools.GetAttributeValue(cxn, "TwentyOne")
                sT2.TwentyTwo = XmlTools.GetAttributeValue(cxn, "TwentyTwo")
                sT2.TwentyThree = XmlTools.GetAttributeValue(cxn, "TwentyThree")

                st.Add(CType(day, Weekly), sT2)
            End If
        Next

        Return st
    End Function

    ''' <summary>
    ''' LoadXml finds sections by name, so the order in which they are written here does not matter
    ''' to it. Everything sits inside the key-list check, so an empty or Nothing key list writes no
    ''' sections even when other dictionaries hold entries. Each section element is appended before
    ''' its collection is checked, so an empty or Nothing collection still produces an empty
    ''' section, which LoadXml reads as no entries.
    ''' </summary>
    Public Sub AppendXml(ByVal parent As XmlElement)
        If (Not SystemKeyList Is Nothing AndAlso 0 <> SystemKeyList.Count) Then
            Dim cxn As XmlElement = Nothing
            Dim c As XmlElement = Nothing

            cxn = XmlTools.AppendElement(parent, "SystemKeyList")
            If (Not SystemKeyList Is Nothing) Then
                For Each sklSystemKey As Integer In SystemKeyList
                    ' The child is named System, but LoadXml reads only its Key attribute and
                    ' ignores the element name.
                    c = XmlTools.AppendElement(cxn, "System")
                    XmlTools.AppendValue(c, "Key", sklSystemKey.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "CountryList")
            If (Not CountryList Is Nothing) Then
                For Each cl As KeyValuePair(Of Integer, String) In CountryList
                    c = XmlTools.AppendElement(cxn, "Country")
                    XmlTools.AppendValue(c, "SystemKey", cl.Key.ToString())
                    XmlTools.AppendValue(c, "Name", cl.Value)
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "CityList")
            If (Not CityList Is Nothing) Then
                For Each ccl As KeyValuePair(Of Integer, String) In CityList
                    c = XmlTools.AppendElement(cxn, "City")
                    XmlTools.AppendValue(c, "SystemKey", ccl.Key.ToString())
                    XmlTools.AppendValue(c, "Name", ccl.Value)
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "HeatingThermoOffValues")
            If (Not HeatingThermoOffValues Is Nothing) Then
                For Each hp As KeyValuePair(Of Integer, Decimal) In HeatingThermoOffValues
                    c = XmlTools.AppendElement(cxn, "HeatingThermoOff")
                    XmlTools.AppendValue(c, "SystemKey", hp.Key.ToString())
                    XmlTools.AppendValue(c, "Value", hp.Value.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "CoolingThermoOffValues")
            If (Not CoolingThermoOffValues Is Nothing) Then
                For Each cp As KeyValuePair(Of Integer, Decimal) In CoolingThermoOffValues
                    c = XmlTools.AppendElement(cxn, "CoolingThermoOff")
                    XmlTools.AppendValue(c, "SystemKey", cp.Key.ToString())
                    XmlTools.AppendValue(c, "Value", cp.Value.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "FirstHeatingPeriod")
            If (Not FirstHeatingPeriod Is Nothing) Then
                For Each fhp As KeyValuePair(Of Integer, Period) In FirstHeatingPeriod
                    c = XmlTools.AppendElement(cxn, "FirstHeating")
                    XmlTools.AppendValue(c, "SystemKey", fhp.Key.ToString())
                    ' DateTime.ToString uses the current culture's format, and LoadXml reads the
                    ' value with DateTime.Parse. A document saved under one culture may therefore
                    ' fail to parse under another, or parse with day and month swapped.
                    XmlTools.AppendValue(c, "PeriodStart", fhp.Value.StartDate.ToString())
                    XmlTools.AppendValue(c, "PeriodEnd", fhp.Value.EndDate.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "SecondHeatingPeriod")
            If (Not SecondHeatingPeriod Is Nothing) Then
                For Each shp As KeyValuePair(Of Integer, Period) In SecondHeatingPeriod
                    c = XmlTools.AppendElement(cxn, "SecondHeating")
                    XmlTools.AppendValue(c, "SystemKey", shp.Key.ToString())
                    XmlTools.AppendValue(c, "PeriodStart", shp.Value.StartDate.ToString())
                    XmlTools.AppendValue(c, "PeriodEnd", shp.Value.EndDate.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "CoolingPeriod")
            If (Not CoolingPeriod Is Nothing) Then
                For Each cp As KeyValuePair(Of Integer, Period) In CoolingPeriod
                    c = XmlTools.AppendElement(cxn, "Cooling")
                    XmlTools.AppendValue(c, "SystemKey", cp.Key.ToString())
                    XmlTools.AppendValue(c, "PeriodStart", cp.Value.StartDate.ToString())
                    XmlTools.AppendValue(c, "PeriodEnd", cp.Value.EndDate.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "SecondCoolingPeriod")
            If (Not SecondCoolingPeriod Is Nothing) Then
                For Each cp As KeyValuePair(Of Integer, Period) In SecondCoolingPeriod
                    c = XmlTools.AppendElement(cxn, "SecondCooling")
                    XmlTools.AppendValue(c, "SystemKey", cp.Key.ToString())
                    XmlTools.AppendValue(c, "PeriodStart", cp.Value.StartDate.ToString())
                    XmlTools.AppendValue(c, "PeriodEnd", cp.Value.EndDate.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "HeatingRunTimes")
            If (Not HeatingRunTimes Is Nothing) Then
                For Each rts As KeyValuePair(Of Integer, Dictionary(Of Weekly, SetTime)) In HeatingRunTimes
                    c = XmlTools.AppendElement(cxn, "HeatingRunTime")
                    ' The key goes into a SystemKey child element rather than an attribute, and it
                    ' is written before the day elements. LoadXmlRunTime skips this child by its
                    ' name and LoadXml reads its inner text.
                    XmlTools.AppendElement(c, "SystemKey", rts.Key.ToString())
                    AppendXmlSetTime(c, rts.Value)
                Next
            End If
            cxn = XmlTools.AppendElement(parent, "CoolingRunTimes")
            If (Not CoolingRunTimes Is Nothing) Then
                For Each rts As KeyValuePair(Of Integer, Dictionary(Of Weekly, SetTime)) In CoolingRunTimes
                    c = XmlTools.AppendElement(cxn, "CoolingRunTime")
                    XmlTools.AppendElement(c, "SystemKey", rts.Key.ToString())
                    AppendXmlSetTime(c, rts.Value)
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "UseCoolingSetting")
            If (Not UseCoolingSetting Is Nothing) Then
                For Each uc As KeyValuePair(Of Integer, Boolean) In UseCoolingSetting
                    c = XmlTools.AppendElement(cxn, "UseCooling")
                    XmlTools.AppendValue(c, "SystemKey", uc.Key.ToString())
                    XmlTools.AppendValue(c, "Use", uc.Value.ToString())
                Next
            End If

            cxn = XmlTools.AppendElement(parent, "UseSecondCoolingPeriod")
            If (Not UseSecondCoolingPeriod Is Nothing) Then
                For Each uc As KeyValuePair(Of Integer, Boolean) In UseSecondCoolingPeriod
                    ' The child element has the same name as its section. LoadXml reads only its
                    ' SystemKey and Use attributes.
                    c = XmlTools.AppendElement(cxn, "UseSecondCoolingPeriod")
                    XmlTools.AppendValue(c, "SystemKey", uc.Key.ToString())
                    XmlTools.AppendValue(c, "Use", uc.Value.ToString())
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes one Weekly element for each day entry, in the dictionary's enumeration order,
    ''' carrying the day and all 24 flags. LoadXmlRunTime reads these elements back, skipping the
    ''' SystemKey child that the caller appended first.
    ''' </summary>
    Public Sub AppendXmlSetTime(ByVal parent As XmlElement, ByVal values As Dictionary(Of Weekly, SetTime))
        Dim c As XmlElement = Nothing

        For Each item As KeyValuePair(Of Weekly, SetTime) In values
            c = XmlTools.AppendElement(parent, "Weekly")
            ' item.Key is a Weekly passed without ToString. LoadXmlRunTime applies CInt to this
            ' attribute, so it must come out as the day's number, such as "4" for Friday, for the
            ' entry to load again.
            XmlTools.AppendValue(c, "DayName", item.Key)
            XmlTools.AppendValue(c, "Zero", item.Value.Zero.ToString())
            XmlTools.AppendValue(c, "One", item.Value.One.ToString())
            XmlTools.AppendValue(c, "Two", item.Value.Two.ToString())
            XmlTools.AppendValue(c, "Three", item.Value.Three.ToString())
            XmlTools.AppendValue(c, "Four", item.Value.Four.ToString())
            XmlTools.AppendValue(c, "Five", item.Value.Five.ToString())
            XmlTools.AppendValue(c, "Six", item.Value.Six.ToString())
            XmlTools.AppendValue(c, "Seven", item.Value.Seven.ToString())
            XmlTools.AppendValue(c, "Eight", item.Value.Eight.ToString())
            XmlTools.AppendValue(c, "Nine", item.Value.Nine.ToString())
            XmlTools.AppendValue(c, "Ten", item.Value.Ten.ToString())
            XmlTools.AppendValue(c, "Eleven", item.Value.Eleven.ToString())
            XmlTools.AppendValue(c, "Twelve", item.Value.Twelve.ToString())
            XmlTools.AppendValue(c, "Thirteen", item.Value.Thirteen.ToString())
            XmlTools.AppendValue(c, "Fourteen", item.Value.Fourteen.ToString())
            XmlTools.AppendValue(c, "Fifteen", item.Value.Fifteen.ToString())
            XmlTools.AppendValue(c, "Sixteen", item.Value.Sixteen.ToString())
            XmlTools.AppendValue(c, "Seventeen", item.Value.Seventeen.ToString())
            XmlTools.AppendValue(c, "Eighteen", item.Value.Eighteen.ToString())
            XmlTools.AppendValue(c, "Nineteen", item.Value.Nineteen.ToString())
            XmlTools.AppendValue(c, "Twenty", item.Value.Twenty.ToString())
            XmlTools.AppendValue(c, "TwentyOne", item.Value.TwentyOne.ToString())
            XmlTools.AppendValue(c, "TwentyTwo", item.Value.TwentyTwo.ToString())
            XmlTools.AppendValue(c, "TwentyThree", item.Value.TwentyThree.ToString())
        Next

    End Sub

#End Region

    End Class
