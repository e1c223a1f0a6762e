' Describes one drawing placed on a print page: which tubing system and floor to draw, which input
' mode decides the layers, and where it sits on the page. Keys are stored next to the object
' references because LoadXml restores only keys, type and point. The caller then assigns
' TubingSystem and Floor by key, as SystemDiaglamPrintItem.LoadXml does. AppendXml needs a live
' tubing system, since it writes the system's key from the object.
Imports Belnedex.DrawingObjects

<Serializable()>
Public Class PrintItemDetail
    Private _type As InputModeTypes
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' Kept in step with _ts so the key is available while the object is still unresolved after
    ''' LoadXml.
    ''' </summary>
    Private _tsKey As Integer = 0
    Private _floor As Floor = Nothing
    Private _floorKey As Integer = 0
    Private _point As SdoPoint = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ts As TubingSystem, floor As Floor, type As InputModeTypes, pt As SdoPoint)
        _type = type
        _ts = ts
        ' ts must not be Nothing here, since its key is read at once.
        _tsKey = ts.Key
        _floor = floor
        ' A missing floor gives key 0; in SystemDiaglamPrintItem.InitShapes that matches shapes
        ' whose layer key is below 1000.
        If floor Is Nothing Then
            _floorKey = 0
        Else
            _floorKey = floor.Key
        End If


        _point = pt
    End Sub

    Public Property Type As InputModeTypes
        Get
            Return _type
        End Get
        Set
            _type = Value
        End Set
    End Property

    Public ReadOnly Property TubingSystemKey As Integer
        Get
            Return _tsKey
        End Get
    End Property

    Public Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
        Set(value As TubingSystem)
            _ts = value
            ' The key follows the new system, so value must not be Nothing.
            _tsKey = _ts.Key
        End Set
    End Property

    Public ReadOnly Property FloorKey As Integer
        Get
            Return _floorKey
        End Get
    End Property

    Public Property Floor As Floor
        Get
            Return _floor
        End Get
        Set(value As Floor)
            _floor = value
            ' Same as TubingSystem: the key is refreshed from value, which must not be Nothing.
            _floorKey = _floor.Key
        End Set
    End Property

    Public Property Point As SdoPoint
        Get
            Return _point
        End Get
        Set(value As SdoPoint)
            _point = value
        End Set
    End Property

    Public ReadOnly Property Text As String
        Get
            Dim result As String = _ts.Text
            ' The floor suffix is added only for a building-structured system that has floors, so
            ' a system text "A" with floor name "2F" gives "A-[2F]". In that case _floor must be
            ' set.
            If _ts.Floors.Any AndAlso _ts.FloorStructure = FloorStructureKey.Building Then
                result += "-[" + _floor.FloorName + "]"
            End If
            Return result
        End Get
    End Property

#Region "IO"
    Public Sub LoadXml(parent As Xml.XmlElement)

        _type = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "Type")), InputModeTypes)
        _tsKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "SystemKey"))
        _floorKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "FloorKey"))
        Dim pointX As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "PointX"))
        Dim pointY As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "PointY"))
        _point = New SdoPoint(pointX, pointY)

    End Sub

    Public Sub AppendXml(parent As Xml.XmlElement)

        ' The enum is stored as its integer value and cast back in LoadXml.
        XmlTools.AppendValue(parent, "Type", DirectCast(_type, Integer).ToString)
        ' Written from the live object rather than _tsKey, so the tubing system must be assigned
        ' before saving.
        XmlTools.AppendValue(parent, "SystemKey", _ts.Key.ToString)
        XmlTools.AppendValue(parent, "FloorKey", _floorKey.ToString)
        XmlTools.AppendValue(parent, "PointX", _point.X.ToString)
        XmlTools.AppendValue(parent, "PointY", _point.Y.ToString)

    End Sub
#End Region


End Class
