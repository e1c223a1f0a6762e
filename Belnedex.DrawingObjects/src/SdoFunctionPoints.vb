' Defines a point on a shape with a type, location, height, page-link flags, reconnection layer
' names, a note and a tag, plus a collection of such points and an argument bundle for drawing
' one. Each point can be saved to and restored from a byte stream and XML. In the byte form,
' ToBytes and FromBytes must keep the same field order, and the ByRef startIndex moves past each
' record as it is read. The collection owns its list and copies points through the byte form, so
' copied collections get their own point objects.
Imports System.Xml
Imports Belnedex.Math
Imports Belnedex.DrawingObjects.Utilities

<Serializable>
Public Class SdoFunctionPoint
    Public Delegate Sub DrawConnectPointDelegate(e As SdoDrawConnectPointArgs)
    ''' <summary>
    ''' Shared by every instance. One handler set here serves all points, and it stays Nothing until
    ''' a caller assigns one.
    ''' </summary>
    Public Shared DrawConnectPoint As DrawConnectPointDelegate = Nothing
    Public Type As SdoFunctionPointTypes = SdoFunctionPointTypes.ConnectPoint
    Public Location As New SdoPoint
    Public Height As Double = 0
    Public PageLink As Boolean = False
    Public PageLinkLocationFixed As Boolean = False
    ''' <summary>
    ''' ReadOnly fixes only the list reference. FromBytes and LoadXml clear this list and refill it
    ''' in place.
    ''' </summary>
    Public ReadOnly ReconnectionShapeLayerNames As New List(Of String)
    Public Note As String = ""
    Public Tag As Object = Nothing
    ''' <summary>
    ''' The field default is False, but the full constructor sets True, and the XML and byte
    ''' constructors take the value from the saved data.
    ''' </summary>
    Public IsVisible As Boolean = False
    ''' <summary>Set by the user of the point: whether a line is joined here. Not saved.</summary>
    Public IsLinked As Boolean = False
    ''' <summary>Set by the user of the point: the line joined here, or Nothing. Not saved.</summary>
    Public WireShape As SdoPolylineShape = Nothing
    '---------------------------------------------------------------------------
    Public Sub New(pointType As SdoFunctionPointTypes, location As SdoPoint)
        ' Chains to the full constructor with height 0, both flags False, an empty note and no
        ' tag.
        Me.New(pointType, location, 0, False, False, "", Nothing)
    End Sub
    Public Sub New(pointType As SdoFunctionPointTypes, location As SdoPoint, height As Double, pageLink As Boolean, pageLinkLocationFixed As Boolean, note As String, tag As Object)
        Type = pointType
        Me.Location = location
        Me.Height = height
        Me.PageLink = pageLink
        Me.PageLinkLocationFixed = pageLinkLocationFixed
        Me.Note = note
        Me.Tag = tag
        IsVisible = True
    End Sub
    Public Sub New(parent As XmlElement)
        LoadXml(parent)
    End Sub

    ''' <summary>
    ''' startIndex is ByRef and ends just past this point's bytes, so a caller can read the next
    ''' record from the same array.
    ''' </summary>
    Public Sub New(bytes As Byte(), ByRef startIndex As Integer)
        FromBytes(bytes, startIndex)
    End Sub
    '---------------------------------------------------------------------------------------------------
    Public Function ToBytes() As Byte()
        Dim bytesList As New List(Of Byte)
        ' Type is stored as one byte, so its value must fit 0 to 255, and CByte throws on larger
        ' values. FromBytes reads the fields back in exactly this order.
        bytesList.AddRange(SerializeTools.ToBytes(CByte(Type)))
        bytesList.AddRange(Location.ToBytes)
        bytesList.AddRange(SerializeTools.ToBytes(Height))
        bytesList.AddRange(SerializeTools.ToBytes(PageLink))
        bytesList.AddRange(SerializeTools.ToBytes(PageLinkLocationFixed))
        ' The count goes before the names so FromBytes knows how many strings to read.
        bytesList.AddRange(SerializeTools.ToBytes(ReconnectionShapeLayerNames.Count))
        For Each ln As String In ReconnectionShapeLayerNames
            bytesList.AddRange(SerializeTools.ToBytes(ln))
        Next
        bytesList.AddRange(SerializeTools.ToBytes(Note))
        bytesList.AddRange(SerializeTools.ToBytes(Tag))
        bytesList.AddRange(SerializeTools.ToBytes(IsVisible))
        '-----------------------------------------------------------------------
        Return bytesList.ToArray
    End Function

    Public Sub FromBytes(bytes As Byte(), ByRef startIndex As Integer)
        Type = SerializeTools.ToByte(bytes, startIndex)
        ' Reads into the Location object this instance already holds instead of assigning a new
        ' one.
        Location.FromBytes(bytes, startIndex)
        Height = SerializeTools.ToDouble(bytes, startIndex)
        PageLink = SerializeTools.ToBoolean(bytes, startIndex)
        PageLinkLocationFixed = SerializeTools.ToBoolean(bytes, startIndex)
        ReconnectionShapeLayerNames.Clear()
        ' The count is read once, when the loop bounds are evaluated. A count of 0 gives 0 To -1,
        ' and the loop body never runs.
        For i = 0 To SerializeTools.ToInteger(bytes, startIndex) - 1
            Dim ln As String = SerializeTools.ToString(bytes, startIndex)
            ReconnectionShapeLayerNames.Add(ln)
        Next
        Note = SerializeTools.ToString(bytes, startIndex)
        Tag = SerializeTools.ToObject(bytes, startIndex)
        IsVisible = SerializeTools.ToBoolean(bytes, startIndex)
    End Sub

    ''' <summary>
    ''' Takes the source's saved fields by writing it to bytes and reading them back, the same path
    ''' AddRange uses. IsLinked and WireShape are not in the byte form and keep their current
    ''' values.
    ''' </summary>
    Public Sub Import(sourceItem As SdoFunctionPoint)
        Dim bytes As Byte() = sourceItem.ToBytes
        Dim startIndex As Integer = 0
        Me.FromBytes(bytes, startIndex)
    End Sub

    Public Sub LoadXml(parent As XmlElement)
        Type = XmlTools.GetAttributeValueByte(parent, "Type")
        ' Location is rebuilt from the child element named Location that WriteXml writes.
        Location = New SdoPoint(parent("Location"))
        Height = XmlTools.GetAttributeValueDouble(parent, "Height")
        PageLink = XmlTools.GetAttributeValueBoolean(parent, "PageLink")
        PageLinkLocationFixed = XmlTools.GetAttributeValueBoolean(parent, "PageLinkLocationFixed")
        IsVisible = XmlTools.GetAttributeValueBoolean(parent, "IsVisible")
        '-----------------------------------------------------------------------
        ReconnectionShapeLayerNames.Clear()
        ' The element is optional, because WriteXml leaves it out when the list is empty. A
        ' missing element leaves the list empty.
        If XmlTools.ContainsChildElement(parent, "ReconnectionShapeLayerNames") Then
            For Each a As Object In parent("ReconnectionShapeLayerNames").ChildNodes
                ' Text, whitespace and comment nodes fail the cast and are skipped. Item elements
                ' without a LayerName attribute are skipped too.
                Dim element As XmlElement = TryCast(a, XmlElement)
                If element IsNot Nothing Then
                    If element.Name = "Item" Then
                        If XmlTools.ContainsAttribute(element, "LayerName") Then
                            ReconnectionShapeLayerNames.Add(XmlTools.GetAttributeValueString(element, "LayerName"))
                        End If
                    End If
                End If
            Next
        End If
        Note = XmlTools.GetAttributeValueString(parent, "Note")
        '------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' The caller has already opened the enclosing element. Tag is carried only by the byte form
    ''' and is not written here.
    ''' </summary>
    Public Sub WriteXml(writer As System.Xml.XmlWriter, args As SdoWriteXmlIOArgs)
        XmlTools.WriteAttribute(writer, "Type", CByte(Type))
        XmlTools.WriteAttribute(writer, "Height", Height)
        XmlTools.WriteAttribute(writer, "PageLink", PageLink)
        XmlTools.WriteAttribute(writer, "PageLinkLocationFixed", PageLinkLocationFixed)
        '----------------------------------------------------------------
        XmlTools.WriteAttribute(writer, "Note", Note)
        ' All attributes must be written before the Location child is started. An attribute
        ' written after WriteStartElement would land on the child element.
        XmlTools.WriteAttribute(writer, "IsVisible", IsVisible)
        writer.WriteStartElement("Location")
        Location.WriteXml(writer, args)
        writer.WriteEndElement()
        '----------------------------------------------------------------
        If ReconnectionShapeLayerNames.Count Then
            writer.WriteStartElement("ReconnectionShapeLayerNames")
            For Each ln In ReconnectionShapeLayerNames
                writer.WriteStartElement("Item")
                XmlTools.WriteAttribute(writer, "LayerName", ln)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
    End Sub
End Class
'-----------------------------------------------------------------------------------------------------------------------
<Serializable>
Public Class SdoFunctionPoints
    Implements IEnumerable(Of SdoFunctionPoint)
    Private _items As New List(Of SdoFunctionPoint)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Builds the collection through Import, so it holds new point instances rather than the
    ''' source's own objects.
    ''' </summary>
    Public Sub New(sourceCollection As SdoFunctionPoints)
        Import(sourceCollection)
    End Sub
    Public Sub New(parent As XmlElement)
        LoadXml(parent)
    End Sub
    Public Sub New(bytes As Byte(), ByRef startIndex As Integer)
        FromBytes(bytes, startIndex)
    End Sub
    Public Sub Clear()
        _items.Clear()
    End Sub

    ''' <summary>
    ''' Passes straight to the list, so an index outside 0 to Count - 1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Integer) As SdoFunctionPoint
        Get
            Return _items(index)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that stops at the first point of the given type.
    ''' </summary>
    Public Function Contains(pointType As SdoFunctionPointTypes) As Boolean
        Dim result As Boolean = False
        For i = 0 To _items.Count - 1
            If _items(i).Type = pointType Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' A point matches only if both its type and its Location are equal by SdoPoint.Identical.
    ''' </summary>
    Public Function Contains(pointType As SdoFunctionPointTypes, point As SdoPoint) As Boolean
        Dim result As Boolean = False
        For i = 0 To _items.Count - 1
            Dim fp As SdoFunctionPoint = _items(i)
            If fp.Type = pointType Then
                If fp.Location.Identical(point) Then
                    result = True
                    Exit For
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns True and sets resultPoint from the first LocationPoint in list order. If there is
    ''' none, it returns False and leaves resultPoint untouched.
    ''' </summary>
    Public Function FirstLocationPoint(ByRef resultPoint As SdoPoint) As Boolean
        Dim exist = False
        For i = 0 To _items.Count - 1
            Dim fp As SdoFunctionPoint = _items(i)
            If fp.Type = SdoFunctionPointTypes.LocationPoint Then
                exist = True
                resultPoint = fp.Location
                Exit For
            End If
        Next
        Return exist
    End Function

    ''' <summary>
    ''' Clears the list first, then appends new copies of every source point.
    ''' </summary>
    Public Sub Import(sourceCollection As SdoFunctionPoints)
        _items.Clear()
        AddRange(sourceCollection)
    End Sub

    ''' <summary>
    ''' Stores the given instance itself, unlike AddRange, which stores copies.
    ''' </summary>
    Public Sub Add(item As SdoFunctionPoint)
        _items.Add(item)
    End Sub
    Public Function Add(pointType As SdoFunctionPointTypes, x As Double, y As Double, Optional height As Double = 0, Optional pageLink As Boolean = False, Optional pageLinkLocationFixed As Boolean = False, Optional tag As String = "") As SdoFunctionPoint
        ' The note is always empty here. The string tag becomes the point's Tag object, and
        ' IsVisible ends up True through the full constructor.
        Dim point As SdoFunctionPoint = New SdoFunctionPoint(pointType, New SdoPoint(x, y), height, pageLink, pageLinkLocationFixed, "", tag)
        _items.Add(point)
        Return point
    End Function

    Public Sub AddRange(sourceCollection As SdoFunctionPoints)
        For Each fp As SdoFunctionPoint In sourceCollection
            ' Each point is round-tripped through its bytes into a new instance. The literal 0
            ' fills the ByRef startIndex with a temporary, which is fine because each array holds
            ' one point.
            _items.Add(New SdoFunctionPoint(fp.ToBytes, 0))
        Next
    End Sub

    Public Sub Remove(index As Integer)
        _items.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Rounds each point's Location in place, with no copies made.
    ''' </summary>
    Public Sub RoundPoint()
        For Each fp As SdoFunctionPoint In _items
            fp.Location.RoundPoint()
        Next
    End Sub

    Public Function ToBytes() As Byte()
        Dim bytesList As New List(Of Byte)
        ' A leading item count, then each point's own record back to back, so FromBytes knows how
        ' many records to read.
        bytesList.AddRange(SerializeTools.ToBytes(_items.Count))
        For i = 0 To _items.Count - 1
            bytesList.AddRange(_items(i).ToBytes)
        Next
        Return bytesList.ToArray
    End Function

    Public Sub FromBytes(bytes As Byte(), ByRef startIndex As Integer)
        Clear()
        ' Nothing bytes leaves the collection empty. Otherwise each point's constructor moves
        ' startIndex past its own record.
        If bytes IsNot Nothing Then
            For i = 0 To SerializeTools.ToInteger(bytes, startIndex) - 1
                Me.Add(New SdoFunctionPoint(bytes, startIndex))
            Next
        End If
    End Sub

    Public Sub LoadXml(parent As XmlElement)
        _items.Clear()
        ' Every child node is cast to XmlElement, so parent must hold only element children. Only
        ' those named Item become points.
        For Each element As XmlElement In parent.ChildNodes
            If element.Name = "Item" Then
                _items.Add(New SdoFunctionPoint(element))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one Item element per point, the shape LoadXml reads back. The caller supplies the
    ''' enclosing element.
    ''' </summary>
    Public Sub WriteXml(writer As System.Xml.XmlWriter, args As SdoWriteXmlIOArgs)
        For Each fp As SdoFunctionPoint In _items
            writer.WriteStartElement("Item")
            fp.WriteXml(writer, args)
            writer.WriteEndElement()
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of SdoFunctionPoint) Implements IEnumerable(Of SdoFunctionPoint).GetEnumerator
        ' Returns the list's own enumerator, so adding or removing items during a For Each throws
        ' InvalidOperationException.
        Return _items.GetEnumerator
    End Function

    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function
End Class
'-----------------------------------------------------------------------------------------------------------------------
<Serializable>
Public Class SdoDrawConnectPointArgs
    ''' <summary>
    ''' Bundles the drawing arguments, a location, the point's index, the point and its shape into
    ''' one object that a caller passes to the shared DrawConnectPoint handler.
    ''' </summary>
    Public SdoShapeDrawArgs As SdoShapeDrawArgs
    Public Location As SdoPoint
    Public FunctionPointIndex As Integer
    Public FunctionPoint As SdoFunctionPoint
    Public Shape As SdoShape
    '-------------------------------------------------------------------------------------------------------------------
    Public Sub New(d As SdoShapeDrawArgs, location As SdoPoint, index As Integer, fp As SdoFunctionPoint, shape As SdoShape)
        SdoShapeDrawArgs = d
        Me.Location = location
        FunctionPointIndex = index
        FunctionPoint = fp
        Me.Shape = shape
    End Sub
End Class
