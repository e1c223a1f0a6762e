' Models client records, their address locales and their unit price lines, and reads and writes
' them as XML. ClientDatas turns each child element into a ClientData, which fills its UserLocales
' collection of UserLocale addresses and its list of UnitPricingData values. Each AppendXml writes
' the element names that the matching LoadXml reads. ClientDatas and UserLocales map each record,
' as a dictionary key, to its 1-based position in load order.
Imports System.Xml
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports System.Collections.Generic

''' <summary>
''' A client record whose text fields are stored as child elements named after the properties,
''' together with its locales and price lines.
''' </summary>
Public Class ClientData
    Private _companyName As String = ""
    Private _add1 As String = ""
    Private _add2 As String = ""
    Private _add3 As String = ""
    Private _town_city As String = ""
    Private _county As String = ""
    Private _postCode As String = ""
    Private _country As String = ""
    Private _contact As String = ""
    Private _telNo As String = ""
    Private _email As String = ""

    ''' <summary>
    ''' Created by the constructor. LoadXml fills this same instance in place instead of creating a
    ''' new one.
    ''' </summary>
    Private _userLocales As UserLocales = Nothing
    ''' <summary>
    ''' Stays Nothing until LoadXml meets an UnitPricingDatas element or the property is set.
    ''' AppendXml checks for Nothing, and AppendXmlUnitPricing expects the list to be set.
    ''' </summary>
    Private _unitPricingList As List(Of UnitPricingData) = Nothing

    Public Sub New()
        Me._userLocales = New UserLocales()
    End Sub

    ''' <summary>
    ''' The setters store values as given, with no trimming or checks, and assigning Nothing
    ''' replaces the empty-string default.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return Me._companyName
        End Get
        Set(ByVal value As String)
            Me._companyName = value
        End Set
    End Property

    Public Property Add1() As String
        Get
            Return Me._add1
        End Get
        Set(ByVal value As String)
            Me._add1 = value
        End Set
    End Property

    Public Property Add2() As String
        Get
            Return Me._add2
        End Get
        Set(ByVal value As String)
            Me._add2 = value
        End Set
    End Property

    Public Property Add3() As String
        Get
            Return Me._add3
        End Get
        Set(ByVal value As String)
            Me._add3 = value
        End Set
    End Property

    Public Property TownCity() As String
        Get
            Return Me._town_city
        End Get
        Set(ByVal value As String)
            Me._town_city = value
        End Set
    End Property

    Public Property County() As String
        Get
            Return Me._county
        End Get
        Set(ByVal value As String)
            Me._county = value
        End Set
    End Property

    Public Property PostCode() As String
        Get
            Return Me._postCode
        End Get
        Set(ByVal value As String)
            Me._postCode = value
        End Set
    End Property

    Public Property Country() As String
        Get
            Return Me._country
        End Get
        Set(ByVal value As String)
            Me._country = value
        End Set
    End Property

    Public Property Contact() As String
        Get
            Return Me._contact
        End Get
        Set(ByVal value As String)
            Me._contact = value
        End Set
    End Property

    Public Property TelNo() As String
        Get
            Return Me._telNo
        End Get
        Set(ByVal value As String)
            Me._telNo = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return Me._email
        End Get
        Set(ByVal value As String)
            Me._email = value
        End Set
    End Property

    Public Property UserLocales() As UserLocales
        Get
            Return _userLocales
        End Get
        Set(ByVal value As UserLocales)
            _userLocales = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the stored list itself, so a caller that adds to it changes what AppendXml writes.
    ''' </summary>
    Public Property UnitPricing() As List(Of UnitPricingData)
        Get
            Return Me._unitPricingList
        End Get
        Set(ByVal value As List(Of UnitPricingData))
            Me._unitPricingList = value
        End Set
    End Property

    ''' <summary>
    ''' Each text field comes from the child element of the same name. The locale and price sections
    ''' are optional: when either is absent, the existing locales or price list are kept.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        Dim subParent As XmlElement = Nothing
        Me.CompanyName = XmlTools.GetElementInnerText(parent, "CompanyName")
        Me.Add1 = XmlTools.GetElementInnerText(parent, "Add1")
        Me.Add2 = XmlTools.GetElementInnerText(parent, "Add2")
        Me.Add3 = XmlTools.GetElementInnerText(parent, "Add3")
        Me.TownCity = XmlTools.GetElementInnerText(parent, "TownCity")
        Me.County = XmlTools.GetElementInnerText(parent, "County")
        Me.PostCode = XmlTools.GetElementInnerText(parent, "PostCode")
        Me.Country = XmlTools.GetElementInnerText(parent, "Country")
        Me.Contact = XmlTools.GetElementInnerText(parent, "Contact")
        Me.TelNo = XmlTools.GetElementInnerText(parent, "TelNo")
        Me.Email = XmlTools.GetElementInnerText(parent, "Email")

        subParent = parent("UserLocales")
        If subParent IsNot Nothing Then
            _userLocales.LoadXml(subParent)
        End If

        subParent = parent("UnitPricingDatas")
        If subParent IsNot Nothing Then
            Me.LoadXmlUnitPricing(subParent)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new list that replaces any earlier one. UnitPricingData is a structure, so Contains
    ''' compares every field by value. A line identical to one already read is skipped, while two
    ''' lines that differ only in quantity are both kept.
    ''' </summary>
    Public Sub LoadXmlUnitPricing(ByVal parent As XmlElement)
        Me._unitPricingList = New List(Of UnitPricingData)

        For Each childNode As XmlElement In parent.ChildNodes
            Dim item = New UnitPricingData()
            item.LoadXml(childNode)

            If Not Me._unitPricingList.Contains(item) Then
                Me._unitPricingList.Add(item)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the fields in the order LoadXml reads them. The UserLocales and UnitPricingDatas
    ''' elements are always present, and the latter is left empty when no list is set.
    ''' </summary>
    Public Sub AppendXml(ByVal parent As XmlElement)
        Dim subParent As XmlElement = Nothing
        XmlTools.AppendElement(parent, "CompanyName", Me.CompanyName)
        XmlTools.AppendElement(parent, "Add1", Me.Add1)
        XmlTools.AppendElement(parent, "Add2", Me.Add2)
        XmlTools.AppendElement(parent, "Add3", Me.Add3)
        XmlTools.AppendElement(parent, "TownCity", Me.TownCity)
        XmlTools.AppendElement(parent, "County", Me.County)
        XmlTools.AppendElement(parent, "PostCode", Me.PostCode)
        XmlTools.AppendElement(parent, "Country", Me.Country)
        XmlTools.AppendElement(parent, "Contact", Me.Contact)
        XmlTools.AppendElement(parent, "TelNo", Me.TelNo)
        XmlTools.AppendElement(parent, "Email", Me.Email)

        subParent = XmlTools.AppendElement(parent, "UserLocales")
        _userLocales.AppendXml(subParent)

        subParent = XmlTools.AppendElement(parent, "UnitPricingDatas")

        If Me.UnitPricing IsNot Nothing Then
            Me.AppendXmlUnitPricing(subParent)
        End If
    End Sub

    Public Sub AppendXmlUnitPricing(ByVal parent As XmlElement)
        For Each u As UnitPricingData In _unitPricingList
            Dim unitPricing As XmlElement = XmlTools.AppendElement(parent, "UnitPricingData")
            u.AppendXml(unitPricing)
        Next
    End Sub

    ''' <summary>
    ''' The company name becomes the record's display text wherever it is turned into a string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CompanyName
    End Function
End Class

''' <summary>
''' One priced line tied to a tubing system by key. Being a value type, every assignment copies all
''' of its fields.
''' </summary>
Public Structure UnitPricingData
    Public objectKey As UnitPriceObjectKeys
    Public masterDataKey As String
    Public price As Decimal
    Public description As String
    Public quantity As Integer
    Public tubingSystemKey As Integer
    Public antiCorrosionPrice As Decimal

    Public Sub LoadXml(ByVal parent As XmlElement)
        ' CType to an enum does not check the value, so a number with no named member still loads
        ' unchanged.
        Me.objectKey = CType(CInt(XmlTools.GetAttributeValue(parent, "ObjectKey", "0")), UnitPriceObjectKeys)
        Me.masterDataKey = XmlTools.GetAttributeValue(parent, "MasterDataKey")
        ' A missing price, quantity, system key or anti-corrosion price reads as zero, and a
        ' missing description reads as an empty string.
        Me.price = CDec(XmlTools.GetAttributeValue(parent, "Price", "0"))
        Me.description = XmlTools.GetAttributeValue(parent, "Description", "")
        Me.quantity = CInt(XmlTools.GetAttributeValue(parent, "Quantity", "0"))
        Me.tubingSystemKey = CInt(XmlTools.GetAttributeValue(parent, "TubingSystemKey", "0"))
        Me.antiCorrosionPrice = CDec(XmlTools.GetAttributeValue(parent, "AntiCorrosionPrice", "0"))
    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        ' The enum is written as its integer value, which LoadXml casts back.
        XmlTools.AppendValue(parent, "ObjectKey", CType(Me.objectKey, Integer).ToString)
        XmlTools.AppendValue(parent, "MasterDataKey", Me.masterDataKey)
        XmlTools.AppendValue(parent, "Price", Me.price.ToString)
        XmlTools.AppendValue(parent, "Description", Me.description)
        XmlTools.AppendValue(parent, "Quantity", Me.quantity.ToString)
        XmlTools.AppendValue(parent, "TubingSystemKey", Me.tubingSystemKey.ToString)
        XmlTools.AppendValue(parent, "AntiCorrosionPrice", Me.antiCorrosionPrice.ToString)
    End Sub

End Structure

''' <summary>
''' Holds the client records read from XML, each mapped to its 1-based load position.
''' </summary>
Public Class ClientDatas
    ''' <summary>
    ''' ClientData does not override Equals or GetHashCode, so keys compare by reference and two
    ''' records with identical fields remain separate keys.
    ''' </summary>
    Private _userClientDict As Dictionary(Of ClientData, Integer)
    Protected ReadOnly _userClientDataKey As String = "UserClientData"

    Public ReadOnly Property UserClientDict() As Dictionary(Of ClientData, Integer)
        Get
            Return Me._userClientDict
        End Get
    End Property

    Public Sub New()
        Me._userClientDict = New Dictionary(Of ClientData, Integer)
    End Sub

    ''' <summary>
    ''' Adds to the current entries without clearing them, and numbering continues from the current
    ''' count. Loading 2 clients into a dictionary that already holds 3 assigns them 4 and 5.
    ''' ContainsKey compares the fresh instance by reference.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        For Each child As XmlElement In parent.ChildNodes
            Dim u = New ClientData()
            u.LoadXml(child)
            If Not Me._userClientDict.ContainsKey(u) Then
                Me._userClientDict.Add(u, Me._userClientDict.Values.Count + 1)
            End If
        Next
    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        ' Each record becomes a UserClientData element. LoadXml reads every child without checking
        ' its name, so the name matters only to other readers.
        For Each u As ClientData In Me._userClientDict.Keys
            Dim user As XmlElement = XmlTools.AppendElement(parent, Me._userClientDataKey)
            u.AppendXml(user)
        Next
    End Sub

End Class

''' <summary>
''' One named address with contact details, stored as child elements named after each property.
''' </summary>
<Serializable()> _
Public Class UserLocale

    ''' <summary>
    ''' The same fields as ClientData, with Description in place of CompanyName.
    ''' </summary>
    Private _description As String = ""
    Private _add1 As String = ""
    Private _add2 As String = ""
    Private _add3 As String = ""
    Private _town_city As String = ""
    Private _county As String = ""
    Private _postCode As String = ""
    Private _country As String = ""
    Private _contact As String = ""
    Private _telNo As String = ""
    Private _email As String = ""


    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
        End Set
    End Property

    Public Property Add1() As String
        Get
            Return Me._add1
        End Get
        Set(ByVal value As String)
            Me._add1 = value
        End Set
    End Property

    Public Property Add2() As String
        Get
            Return Me._add2
        End Get
        Set(ByVal value As String)
            Me._add2 = value
        End Set
    End Property

    Public Property Add3() As String
        Get
            Return Me._add3
        End Get
        Set(ByVal value As String)
            Me._add3 = value
        End Set
    End Property

    Public Property TownCity() As String
        Get
            Return Me._town_city
        End Get
        Set(ByVal value As String)
            Me._town_city = value
        End Set
    End Property

    Public Property County() As String
        Get
            Return Me._county
        End Get
        Set(ByVal value As String)
            Me._county = value
        End Set
    End Property

    Public Property PostCode() As String
        Get
            Return Me._postCode
        End Get
        Set(ByVal value As String)
            Me._postCode = value
        End Set
    End Property

    Public Property Country() As String
        Get
            Return Me._country
        End Get
        Set(ByVal value As String)
            Me._country = value
        End Set
    End Property

    Public Property Contact() As String
        Get
            Return Me._contact
        End Get
        Set(ByVal value As String)
            Me._contact = value
        End Set
    End Property

    Public Property TelNo() As String
        Get
            Return Me._telNo
        End Get
        Set(ByVal value As String)
            Me._telNo = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return Me._email
        End Get
        Set(ByVal value As String)
            Me._email = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the element names that AppendXml writes, so a saved locale reads back field for field.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        Me.Description = XmlTools.GetElementInnerText(parent, "Description")
        Me.Add1 = XmlTools.GetElementInnerText(parent, "Add1")
        Me.Add2 = XmlTools.GetElementInnerText(parent, "Add2")
        Me.Add3 = XmlTools.GetElementInnerText(parent, "Add3")
        Me.TownCity = XmlTools.GetElementInnerText(parent, "TownCity")
        Me.County = XmlTools.GetElementInnerText(parent, "County")
        Me.PostCode = XmlTools.GetElementInnerText(parent, "PostCode")
        Me.Country = XmlTools.GetElementInnerText(parent, "Country")
        Me.Contact = XmlTools.GetElementInnerText(parent, "Contact")
        Me.TelNo = XmlTools.GetElementInnerText(parent, "TelNo")
        Me.Email = XmlTools.GetElementInnerText(parent, "Email")

    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        XmlTools.AppendElement(parent, "Description", Me.Description)
        XmlTools.AppendElement(parent, "Add1", Me.Add1)
        XmlTools.AppendElement(parent, "Add2", Me.Add2)
        XmlTools.AppendElement(parent, "Add3", Me.Add3)
        XmlTools.AppendElement(parent, "TownCity", Me.TownCity)
        XmlTools.AppendElement(parent, "County", Me.County)
        XmlTools.AppendElement(parent, "PostCode", Me.PostCode)
        XmlTools.AppendElement(parent, "Country", Me.Country)
        XmlTools.AppendElement(parent, "Contact", Me.Contact)
        XmlTools.AppendElement(parent, "TelNo", Me.TelNo)
        XmlTools.AppendElement(parent, "Email", Me.Email)

    End Sub
End Class

''' <summary>
''' A collection of UserLocale addresses, each mapped to its 1-based load position.
''' </summary>
<Serializable()> _
Public Class UserLocales

    Private _userLocaleDict As Dictionary(Of UserLocale, Integer)
    ''' <summary>
    ''' Element name that AppendXml gives to each locale.
    ''' </summary>
    Protected ReadOnly _userLocaleDataKey As String = "UserLocaleData"

    Public ReadOnly Property UserLocaleDict() As Dictionary(Of UserLocale, Integer)
        Get
            Return Me._userLocaleDict
        End Get
    End Property

    Public Sub New()
        Me._userLocaleDict = New Dictionary(Of UserLocale, Integer)
    End Sub

    ''' <summary>
    ''' Clears first, so loading replaces every entry: the first child gets 1 and the second gets 2.
    ''' There is no ContainsKey check, yet Add cannot collide because each key is a new instance
    ''' compared by reference.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        Me._userLocaleDict.Clear()
        For Each child As XmlElement In parent.ChildNodes
            ' CreateItem is the single place a new locale is constructed, and its Object result is
            ' cast back to UserLocale.
            Dim u As UserLocale = CType(Me.CreateItem(), UserLocale)

            u.LoadXml(child)
            Me._userLocaleDict.Add(u, Me._userLocaleDict.Count + 1)
        Next
    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        ' Only the keys are written. The numbers are not saved, and LoadXml reassigns them from 1
        ' in element order.
        For Each u As UserLocale In Me._userLocaleDict.Keys
            Dim userLocale As XmlElement = XmlTools.AppendElement(parent, Me._userLocaleDataKey)
            u.AppendXml(userLocale)
        Next
    End Sub

    ''' <summary>
    ''' Returns a new locale whose fields all start as empty strings.
    ''' </summary>
    Protected Function CreateItem() As Object
        Return New UserLocale
    End Function
End Class
