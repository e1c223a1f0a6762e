' Holds three model types: a keyed collection of Room objects tied to a tubing system, a set of
' indoor and outdoor profile values, and a link that places a point and direction against a tubing
' system. Rooms gets its contents from XML by emptying itself and rebuilding one Room per child
' element, and each Room is created with the collection as its owner. TemplatureProfiles and
' SystemLink only store values; they compute and check nothing.
Imports Belnedex.Cad.Drawing
Imports Belnedex.DrawingObjects
Imports System.Xml
Imports MELRERO.Common
Imports MELRERO.Common.Utility
Imports Belnedex.Common.Alert
Imports System.Math

Imports System.ComponentModel
Imports System.IO.Compression


Imports System.Data.OleDb
Imports System.Data.SqlClient


Imports System.Drawing.Imaging

Imports Belnedex.CadDrawing.Win
Imports Belnedex.DrawingObjects.Win
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model.Utility

<Serializable()> _
Public Class Rooms
    Inherits SpgDocumentCountKeyCollectionBase(Of Rooms, Room)

#Region "Property - TubingSystem"

    ''' <summary>
    ''' Marked NonSerialized, so a deserialized Rooms holds Nothing here. Only the constructor
    ''' assigns it, so TubingSystem then returns Nothing.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region      'Property - TubingSystem

#Region "Constructors"

    Public Sub New( _
            ByVal document As Document, _
            ByVal ts As TubingSystem _
        )
        MyBase.New(document)
        ' Sets the inherited object type key to None for the collection itself. The tubing system
        ' is stored afterwards.
        _objectType = ObjectTypeKeys.None

        _ts = ts
    End Sub


#End Region            'Constructors

#Region "Methods"

    Public Overrides Sub LoadXml( _
            ByVal parent As System.Xml.XmlElement _
        )
        ' Clearing first makes a load replace the contents rather than append to them. An element
        ' with no children leaves the collection empty.
        Clear()

        ' The loop variable is typed XmlElement, so a child node that is not an element, such as a
        ' comment or text node, fails the cast and throws InvalidCastException.
        For Each _e As XmlElement In parent.ChildNodes
            Dim _r As Room
            ' Every Room here is created with key 0. Whatever key it ends up with depends on the
            ' inherited Add.
            _r = CType(CreateItem(0), Room)
            ' The room reads its own element before it joins the collection, so Add sees a fully
            ' loaded item.
            _r.LoadXml(_e)

            Add(_r)
        Next

    End Sub


#End Region 'Methods

#Region "Implementation of Abstract Methods"

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Passes Me so each new Room knows the collection that owns it, along with the given key.
        CreateItem = New Room(Me, key)

    End Function
#End Region

    Public Overloads Sub Insert(index As Integer, rm As Room)

        ' Forwards to the inherited Insert; this overload only narrows the item type to Room.
        MyBase.Insert(index, rm)
    End Sub

End Class

''' <summary>
''' Plain value holder with no validation. Each value set is a Decimal array whose meaning is not
''' fixed by the code.
''' </summary>
Public Class TemplatureProfiles
    Private _ProfileDescription As String = ""
    Private _Units As Integer = 0
    ''' <summary>
    ''' Declared with upper bound 1, so each array starts with two elements, indices 0 and 1, both
    ''' 0. The setters replace the array without checking its length, so later arrays can be of any
    ''' size or Nothing.
    ''' </summary>
    Private _InternalCDBT(1) As Decimal
    Private _InternalCWBT(1) As Decimal
    Private _InternalRelativeHumidity(1) As Decimal
    Private _InternalHDBT(1) As Decimal
    Private _InternalHWBT(1) As Decimal
    Private _OutdoorCDBT(1) As Decimal
    Private _OutdoorCWBT(1) As Decimal
    Private _OutdoorCRelativeHumidity(1) As Decimal
    Private _OutdoorHWBT(1) As Decimal
    Private _OutdoorHDBT(1) As Decimal
    Private _OutdoorHRelativeHumidity(1) As Decimal


    Public Sub New()

    End Sub
    Public Property ProfileDescription() As String
        Get
            Return _ProfileDescription
        End Get
        Set(value As String)
            _ProfileDescription = value
        End Set
    End Property
    Public Property Units() As Integer
        Get
            Return _Units
        End Get
        Set(value As Integer)
            _Units = value
        End Set
    End Property
    Public Property InternalCDBT() As Decimal()
        Get
            ' Returns the stored array itself, so writing to an element of the result changes the
            ' profile's value directly.
            Return _InternalCDBT
        End Get
        Set(value As Decimal())
            _InternalCDBT = value
        End Set
    End Property
    Public Property InternalCWBT() As Decimal()
        Get
            Return _InternalCWBT
        End Get
        Set(value As Decimal())
            _InternalCWBT = value
        End Set
    End Property
    Public Property InternalRelativeHumidity() As Decimal()
        Get
            Return _InternalRelativeHumidity
        End Get
        Set(value As Decimal())
            _InternalRelativeHumidity = value
        End Set
    End Property
    Public Property InternalHDBT() As Decimal()
        Get
            Return _InternalHDBT
        End Get
        Set(value As Decimal())
            _InternalHDBT = value
        End Set
    End Property
    Public Property InternalHWBT() As Decimal()
        Get
            Return _InternalHWBT
        End Get
        Set(value As Decimal())
            _InternalHWBT = value
        End Set
    End Property
    Public Property OutdoorCDBT() As Decimal()
        Get
            Return _OutdoorCDBT
        End Get
        Set(value As Decimal())
            _OutdoorCDBT = value
        End Set
    End Property
    Public Property OutdoorCWBT() As Decimal()
        Get
            Return _OutdoorCWBT
        End Get
        Set(value As Decimal())
            _OutdoorCWBT = value
        End Set
    End Property
    Public Property OutdoorCRelativeHumidity() As Decimal()
        Get
            Return _OutdoorCRelativeHumidity
        End Get
        Set(value As Decimal())
            _OutdoorCRelativeHumidity = value
        End Set
    End Property
    Public Property OutdoorHWBT() As Decimal()
        Get
            Return _OutdoorHWBT
        End Get
        Set(value As Decimal())
            _OutdoorHWBT = value
        End Set
    End Property
    Public Property OutdoorHDBT() As Decimal()
        Get
            Return _OutdoorHDBT
        End Get
        Set(value As Decimal())
            _OutdoorHDBT = value
        End Set
    End Property
    Public Property OutdoorHRelativeHumidity() As Decimal()
        Get
            Return _OutdoorHRelativeHumidity
        End Get
        Set(value As Decimal())
            _OutdoorHRelativeHumidity = value
        End Set
    End Property

End Class
Public Class SystemLink
    Private _point As SdoPoint = Nothing
    ''' <summary>
    ''' The default Left is always overwritten, since the only constructor assigns the direction.
    ''' </summary>
    Private _direction As LinkDirectionKeys = LinkDirectionKeys.Left
    Private _tubingSystem As TubingSystem = Nothing
    ''' <summary>
    ''' Stores the point and tubing system references exactly as given, with no null check. Every
    ''' property stays writable afterwards.
    ''' </summary>
    Public Sub New(point As SdoPoint, direction As LinkDirectionKeys, ts As TubingSystem)

        _point = point
        _direction = direction
        _tubingSystem = ts
    End Sub
    Public Property Point() As SdoPoint
        Get
            Return _point
        End Get
        Set(value As SdoPoint)
            _point = value
        End Set
    End Property
    Public Property Direction() As LinkDirectionKeys
        Get
            Return _direction
        End Get
        Set(value As LinkDirectionKeys)
            _direction = value
        End Set
    End Property
    Public Property TubingSystem() As TubingSystem
        Get
            Return _tubingSystem
        End Get
        Set(value As TubingSystem)
            _tubingSystem = value
        End Set
    End Property
End Class
