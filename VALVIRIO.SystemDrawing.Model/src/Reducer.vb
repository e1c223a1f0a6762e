' A reducer item kept in a tubing system's Reducers collection. It holds a direction and an
' optional image shape on that system's drawing page. Import copies base data and can create or
' update the shape. The XML methods save the direction as an integer and the shape as a child
' element. When loading, the shape is rebuilt from XML and its image is looked up by direction
' rather than read from the file. Every shape this class sets up gets its Tag pointed back at the
' reducer.
Imports Belnedex.DrawingObjects

<Serializable()>
Public Class Reducer
    Inherits SpgDocumentCountKeyObjectItemBase(Of Reducers, Reducer)

#Region "Constructors and Destructors"
    Public Sub New(ByVal ownerCollection As Reducers, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Shape copying is on by default.
    ''' </summary>
    Public Overloads Sub [Import](ByVal item As Reducer)
        [Import](item, True)
    End Sub

    ''' <summary>
    ''' When shapeImport is True, item.Shape must exist. If this reducer has no shape yet, one is
    ''' first added to the owning system's page with the source pin, image and layer, then filled
    ''' from the source.
    ''' </summary>
    Public Overloads Sub [Import](ByVal item As Reducer, ByVal shapeImport As Boolean)
        MyBase.Import(item)
        If shapeImport Then
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' The back-link lets code holding only the page shape find its reducer.
            _shape.Tag = Me
        End If
    End Sub

    ''' <summary>
    ''' Starts as None; GetImageKey then gives "" while LoadXml would pick the left image.
    ''' </summary>
    Private _direction As ReducerDirectionKeys = ReducerDirectionKeys.None
    Public Property Direction As ReducerDirectionKeys
        Get
            Return _direction
        End Get
        Set
            _direction = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps each of the four directions to its image key. Any other value, such as None, returns an
    ''' empty string.
    ''' </summary>
    Public Function GetImageKey() As String
        Select Case _direction
            Case ReducerDirectionKeys.Left
                Return "reducer_left"
            Case ReducerDirectionKeys.Top
                Return "reducer_top"
            Case ReducerDirectionKeys.Right
                Return "reducer_right"
            Case ReducerDirectionKeys.Bottom
                Return "reducer_bottom"
            Case Else
                Return ""
        End Select
    End Function


#End Region

#Region "Properties"
    Private _shape As SdoImageShape = Nothing
    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(value As SdoImageShape)
            _shape = value
        End Set
    End Property
#End Region

#Region "IO"
    Public Overrides Sub LoadXml(parent As Xml.XmlElement)
        MyBase.LoadXml(parent)

        Dim str As String = XmlTools.GetValue(parent, "Direction")
        ' An empty value keeps the current direction. Otherwise the numeric text written by
        ' AppendXml is converted back to the enum.
        If str.Length > 0 Then _direction = CType(str, ReducerDirectionKeys)

        ' Cleared first so that a record without a "Shape" element leaves the reducer with no
        ' shape.
        _shape = Nothing
        If Not parent.Item("Shape") Is Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing)

            Dim imageKey As String = ""
            Select Case _direction
                Case ReducerDirectionKeys.Top
                    imageKey = "reducer_top"

                Case ReducerDirectionKeys.Right
                    imageKey = "reducer_right"

                Case ReducerDirectionKeys.Bottom
                    imageKey = "reducer_bottom"

                ' Left and None both land here, so a loaded shape always gets an image key.
                Case Else
                    imageKey = "reducer_left"
            End Select
            ' The image is not saved with the shape; it is looked up again from the document's
            ' image manager on every load.
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageKey)
            _shape.Tag = Me

        End If
    End Sub

    Public Overrides Sub AppendXml(parent As Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' Saved as the integer value of the enum, which LoadXml reads back through CType.
        XmlTools.AppendValue(parent, "Direction", DirectCast(_direction, Integer).ToString)

        ' The "Shape" element is written only when a shape exists, and LoadXml rebuilds a shape
        ' only when it finds one.
        If Not _shape Is Nothing Then
            Dim xParent As Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(xParent)
        End If
    End Sub
#End Region
End Class
