' Base for items of SpgDocumentCountKeyCollectionBase collections, exposing them through
' ISystemObject. Each item takes its object type from its owner collection when it is constructed.
' It also holds four link lists: in, out, PW-in and PW-out. These lists live only at run time;
' they exist after construction and are rebuilt empty after deserialization, so links must be
' filled again by other code. ResetImageShapeSize scales an image shape to a fixed base size while
' keeping its aspect ratio.
Imports Belnedex.DrawingObjects

<Serializable()>
Public MustInherit Class SpgDocumentCountKeyObjectItemBase(Of TCollection As SpgDocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As SpgDocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DocumentCountKeyObjectItemBase(Of TCollection, TItem)
    Implements ISystemObject

    Protected _objectType As ObjectTypeKeys = ObjectTypeKeys.None

#Region "Constructors"

    Public Sub New(ownerCollection As TCollection, key As Integer)
        MyBase.New(ownerCollection, key)

        ' With no owner, the type stays None.
        If Not ownerCollection Is Nothing Then _objectType = ownerCollection.ObjectType
        _inItems = New ArrayList
        _outItems = New ArrayList
        _pwInItems = New ArrayList
        _pwOutItems = New ArrayList

    End Sub

    ''' <summary>
    ''' Runs after binary deserialization. Without it, the non-serialized lists would be Nothing and
    ''' the count properties would fail.
    ''' </summary>
    <System.Runtime.Serialization.OnDeserialized()>
    Private Sub RestoreLinkLists(context As System.Runtime.Serialization.StreamingContext)
        _inItems = New ArrayList
        _outItems = New ArrayList
        _pwInItems = New ArrayList
        _pwOutItems = New ArrayList
    End Sub
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property Key As Integer Implements ISystemObject.Key
        Get
            Return MyBase.Key
        End Get
    End Property

    Public ReadOnly Property ObjectType As ObjectTypeKeys Implements ISystemObject.ObjectType
        Get
            Return _objectType
        End Get
    End Property

    ''' <summary>
    ''' These lists are not serialized. The constructor creates them, and they are created
    ''' again, empty, after deserialization.
    ''' </summary>
    <NonSerialized()> Protected _inItems As ArrayList = Nothing
    Public ReadOnly Property InItems As ArrayList Implements ISystemObject.InItems
        Get
            Return _inItems
        End Get
    End Property

    <NonSerialized()> Protected _outItems As ArrayList = Nothing
    Public ReadOnly Property OutItems As ArrayList Implements ISystemObject.OutItems
        Get
            Return _outItems
        End Get
    End Property

    ''' <summary>
    ''' Counts only the in and out lists; the PW lists are counted separately by
    ''' PWConnectedItemCount.
    ''' </summary>
    Public Overridable ReadOnly Property ConnectedItemCount As Integer
        Get
            Return _inItems.Count + _outItems.Count
        End Get
    End Property


    <NonSerialized()> Protected _pwInItems As ArrayList = Nothing
    Public ReadOnly Property PWInItems As ArrayList
        Get
            Return _pwInItems
        End Get
    End Property

    <NonSerialized()> Protected _pwOutItems As ArrayList = Nothing
    Public ReadOnly Property PWOutItems As ArrayList
        Get
            Return _pwOutItems
        End Get
    End Property

    Public Overridable ReadOnly Property PWConnectedItemCount As Integer
        Get
            Return _pwInItems.Count + _pwOutItems.Count
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' A wider image gets width 80 + 10*zoom; any other image, including a square one, gets height
    ''' 60 + 10*zoom. The other side follows the aspect ratio, using floating division. For example,
    ''' a 200x100 image at zoom 0 becomes 80x40, and a 100x200 image becomes 30x60. A shape with no
    ''' image is left unchanged.
    ''' </summary>
    Public Sub ResetImageShapeSize(shape As SdoImageShape, Optional zoom As Integer = 0)
        With shape
            If Not .Image Is Nothing Then
                If .Image.Width > .Image.Height Then
                    .Width = 80 + 10 * zoom
                    .Height = .Width * (.Image.Height / .Image.Width)
                Else
                    .Height = 60 + 10 * zoom
                    .Width = .Height * (.Image.Width / .Image.Height)
                End If
                .Refresh()
            End If
        End With
    End Sub


#End Region

End Class
