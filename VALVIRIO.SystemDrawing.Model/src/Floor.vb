Imports System.Xml
Imports Belnedex.CadDrawing.Utilities

''' <summary>
''' This class is object of floor which can hold the floor's information.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Floor
    Inherits SpgDocumentCountKeyObjectItemBase(Of Floors, Floor)

#Region "Construct function"
    ''' <summary>
    ''' No parameter Constructor function,initial some variables
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Creates a floor with no owner collection and key 0, starting with an empty name,
        ' elevation 0 and both flags off.
        MyBase.New(Nothing, 0)
        FloorName = ""
        Elevation = 0.0
        ManualWiringFlag = False
        ManualPowerWiringFlag = False
    End Sub

    ''' <summary>
    ''' Construct function.Initial the floor's info with the parameters.
    ''' </summary>
    ''' <param name="ownerCollection">Collection,This floor belongs</param>
    ''' <param name="key">Temperatory primary key used to construct the interconnection between layers and floor </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As Floors, ByVal key As Integer)
        ' The key links this floor to its layers in the tubing system, which is why Floors.LoadXml
        ' passes item.Key to AddLayersByFloor.
        MyBase.New(ownerCollection, key)
        FloorName = ""
        Elevation = 0.0
        ManualWiringFlag = False
        ManualPowerWiringFlag = False
    End Sub
#End Region

#Region "Private Variable"
    ''' <summary>
    ''' Floor name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim _FloorName As String
    ''' <summary>
    ''' Floor Elevation
    ''' </summary>
    ''' <value>decimal</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim _Elevation As Decimal
    ''' <summary>
    ''' Floor manual wiring flag
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim _ManualWiringFlag As Boolean
    ''' <summary>
    ''' Floor manual power wiring flag
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim _ManualPowerWiringFlag As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Floor Name
    ''' </summary>
    ''' <value>Floor Name</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FloorName() As String
        Get
            Return _FloorName
        End Get
        Set(ByVal Value As String)
            _FloorName = Value
        End Set
    End Property

    ''' <summary>
    ''' Floor Elevation
    ''' </summary>
    ''' <value>Floor Elevation</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Elevation() As Decimal
        Get
            Return _Elevation
        End Get
        Set(ByVal Value As Decimal)
            _Elevation = Value
        End Set
    End Property

    ''' <summary>
    ''' Floor manual wiring flag
    ''' </summary>
    ''' <value>Floor manual wiring flag</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ManualWiringFlag() As Boolean
        Get
            Return _ManualWiringFlag
        End Get
        Set(ByVal Value As Boolean)
            _ManualWiringFlag = Value
        End Set
    End Property
    ''' <summary>
    ''' Floor manual power wiring flag
    ''' </summary>
    ''' <value>Floor manual power wiring flag</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ManualPowerWiringFlag() As Boolean
        Get
            Return _ManualPowerWiringFlag
        End Get
        Set(ByVal Value As Boolean)
            _ManualPowerWiringFlag = Value
        End Set
    End Property
    ''' <summary>
    ''' Return the floor name as the display text
    ''' </summary>
    ''' <value></value>
    ''' <returns>Floor name</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Text() As String
        Get
            ' An empty FloorName gives empty display text. ToString returns the same value, so
            ' list controls show the name.
            Return FloorName()
        End Get
    End Property


#End Region

#Region "Import, XML LoadXml and AppendXml functions"
    ''' <summary>
    ''' Copy the other floor info into this floor 
    ''' </summary>
    ''' <param name="item">Floor info ready to be converted</param>
    ''' <remarks></remarks>
    Public Overrides Sub Import(ByVal item As Floor)
        ' Base data is copied first, then the floor's own fields. Item must not be Nothing.
        MyBase.Import(item)
        With item
            FloorName = .FloorName
            Elevation = .Elevation
            ManualWiringFlag = .ManualWiringFlag
            ManualPowerWiringFlag = .ManualPowerWiringFlag
        End With
    End Sub

    ''' <summary>
    ''' Load Floor information from xml file
    ''' </summary>
    ''' <param name="parent">parent xml element, which is ready to load in the floor</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' The base reads its part of the element before the floor fields are read.
        MyBase.LoadXml(parent)
        ' Name and elevation are read without a fallback, while both flags fall back to "False".
        ' An element without the flag attributes therefore loads with both flags off.
        FloorName = XmlTools.GetValue(parent, "FloorName")
        ' The elevation text is converted to a Decimal. It was written with Decimal.ToString,
        ' which uses the current culture.
        Elevation = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "Elevation"))
        ManualWiringFlag = ConvertValue.ToBool(XmlTools.GetAttributeValue(parent, "ManualWiringFlag", CStr(False)))
        ManualPowerWiringFlag = ConvertValue.ToBool(XmlTools.GetAttributeValue(parent, "ManualPowerWiringFlag", CStr(False)))
    End Sub

    ''' <summary>
    ''' Append Floor information into XmlElement,then it will be used to create xml file
    ''' </summary>
    ''' <param name="parent">parent xml element in XML doucument</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        ' Writes the base data first, in the same order LoadXml reads it back.
        MyBase.AppendXml(parent)


        XmlTools.AppendValue(parent, "FloorName", FloorName())
        XmlTools.AppendValue(parent, "Elevation", Elevation.ToString)
        XmlTools.AppendValue(parent, "ManualWiringFlag", ManualWiringFlag.ToString)
        XmlTools.AppendValue(parent, "ManualPowerWiringFlag", ManualPowerWiringFlag.ToString)

    End Sub
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Overrides tostring() to return the floor name
    ''' </summary>
    ''' <returns>A converted string which represent the floor</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return FloorName
    End Function

#End Region
End Class
