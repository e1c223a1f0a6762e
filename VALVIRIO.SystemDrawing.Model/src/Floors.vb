''' <summary>
''' This class is the collection of Floor
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Floors
    Inherits SpgDocumentCountKeyCollectionBase(Of Floors, Floor)

#Region "Private Variable"
    ''' <summary>
    ''' The tubingSystem containing this Floor
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing
#End Region

#Region "Construct"
    ''' <summary>
    ''' Construct function.Initial the Floor's info with the parameters.
    ''' </summary>
    ''' <param name="document">The parent document of the floors</param>
    ''' <param name="ts">The Ts which hold the layers</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.None
        _ts = ts
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Return the parent TubingSystem of the Floors
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region

#Region "Public Function"
    ''' <summary>
    ''' Load the Floors info from a xml segment and save to collection
    ''' </summary>
    ''' <param name="parent">The XmlElement contain the Floors info</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' Existing floors are removed before loading, so the collection ends up holding only the
        ' floors found in parent.
        Me.Clear()
        ' Every child node is converted to XmlElement, so a comment or text node inside parent
        ' fails the conversion and stops the load partway.
        For Each child As System.Xml.XmlElement In parent.ChildNodes
            Dim item As Floor = CType(Me.CreateItem(0), Floor)
            item.LoadXml(child)
            MyBase.Add(item)
            ' Called after the floor joins the collection, with its key. _ts is not serialized and
            ' is Nothing after deserialization, in which case this call throws.
            _ts.AddLayersByFloor(item.Key)
        Next
    End Sub

    ''' <summary>
    ''' Create a new Floor instance and return it
    ''' </summary>
    ''' <returns>New Floor instance</returns>
    ''' <remarks></remarks>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Floor(Me, key)
    End Function

    ''' <summary>
    ''' Insert the new Floor info into the given index of the collection
    ''' </summary>
    ''' <param name="index">The given index</param>
    ''' <param name="fl">The Floor info ready to be inserted</param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal index As Integer, ByVal fl As Floor)
        MyBase.Insert(index, fl)
    End Sub

    ''' <summary>
    ''' Arrange Floor according to the Elevation ,and the first index is the lowest floor ,the end index
    ''' is the highest floor. Then return the arranged key collection
    ''' </summary>
    ''' <returns>The newly arranged key collection</returns>
    ''' <remarks></remarks>
    Public Function GetFloorKeyListForSortedLow() As List(Of Integer)
        'make storedKeyList ordered by elevation through a sorted list
        Dim storedKeyList As New List(Of Integer)
        Dim Hash As New System.Collections.Generic.SortedList(Of Double, List(Of Integer))
        For Each fl As Floor In Me
            ' Floors sharing an elevation are kept together under one key, in collection order.
            Dim elev As Double = Convert.ToDouble(fl.Elevation)
            If Not Hash.ContainsKey(elev) Then Hash.Add(elev, New List(Of Integer))
            Hash(elev).Add(fl.Key)
        Next
        ' SortedList enumerates in ascending key order, so the lowest elevation comes first.
        For Each item As KeyValuePair(Of Double, List(Of Integer)) In Hash
            storedKeyList.AddRange(item.Value)
        Next

        Return storedKeyList
    End Function
#End Region
End Class
