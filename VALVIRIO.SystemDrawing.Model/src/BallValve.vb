' Represents a ball valve placed on a tubing system's drawing page, linking the model item to its
' image shape and, optionally, to the tube it sits on. Import and LoadXml both create the shape on
' the tubing system's page and set the shape's Tag back to the valve, so the page shape leads back
' to the model object. When loading, the owner tube is looked up in the tubing system's Tubes by
' key, so tubes must already be loaded. When saving, a valve with no owner tube searches for one
' at its pin, and the chosen image depends on whether that tube is vertical there.
Option Strict On
Imports System.Xml
Imports Belnedex.DrawingObjects
Imports System.Collections.Generic
Imports System.Linq

<SerializableAttribute()> _
Public Class BallValve
    Inherits SpgDocumentCountKeyObjectItemBase(Of BallValves, BallValve)

    ''' <summary>
    ''' The image shape on the tubing system's page; Nothing means the valve is not drawn.
    ''' </summary>
    Private _shape As SdoImageShape = Nothing
    Private _ownerTube As Tube = Nothing

    Public Sub New(ByVal ownerCollection As BallValves, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Overrides Sub Import(ByVal item As BallValve)

        MyBase.Import(item)

        ' A new shape is added to the page only when none exists, using the source's pin, image
        ' and layer; Import then copies the remaining shape state onto it.
        If _shape Is Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
        End If
        _shape.Import(item.Shape)
        _shape.Refresh()
        ' Tag points back to this valve, so a shape found on the page can be mapped to its model
        ' object.
        _shape.Tag = Me
    End Sub

    Public Property OwnerTube() As Tube
        Get
            Return _ownerTube
        End Get
        Set(ByVal value As Tube)
            _ownerTube = value
        End Set
    End Property

    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property

    Public ReadOnly Property FloorKey() As Integer
        Get
            If _shape Is Nothing Then Return 0

            ' The floor is the thousands part of the layer key, using integer division; for
            ' example, layer key 3005 gives floor 3. A valve with no shape reports floor 0.
            Return _shape.LayerKey \ 1000
        End Get
    End Property

    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        Dim temp As String = XmlTools.GetValue(parent, "OwnerTubeKey")
        If temp.Length > 0 Then
            Dim tubeKey As Integer = CInt(temp)
            ' The tube is resolved by key in the tubing system's Tubes, so tubes have to be loaded
            ' before valves.
            _ownerTube = _ownerCollection.TubingSystem.Tubes(tubeKey)
        Else
            _ownerTube = Nothing
        End If

        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            _shape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
            ' The horizontal image is the default; with an owner tube, the vertical image is used
            ' when the tube is vertical at the valve's pin.
            Dim imagekey As String = "tc_ballvalve_h"
            If _ownerTube IsNot Nothing Then
                imagekey = If(_ownerTube.IsVertical(_shape.Pin), "tc_ballvalve_v", "tc_ballvalve_h")
            End If
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imagekey)
            _shape.Tag = Me
        End If


    End Sub

    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' Saving with no owner tube adopts the tube whose Shape is the one found at the
        ' valve's pin on the refrigerant tubing layer. This sets OwnerTube as a side effect
        ' and is skipped when there is no Shape.
        If _ownerTube Is Nothing AndAlso _shape IsNot Nothing Then
            Dim ts As TubingSystem = _ownerCollection.TubingSystem
            Dim btm As SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, Me.Shape.Pin, ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.None, Nothing, 1)

            ' Only a tube whose Shape is the same object as the shape found at the pin qualifies;
            ' if none does, the valve is saved without OwnerTubeKey.
            Dim tubes As IEnumerable(Of Tube) = From item As Tube In ts.Tubes Where item.Shape Is btm
            If tubes.Any Then
                _ownerTube = tubes.First
            End If
        End If

        If Me.OwnerTube IsNot Nothing Then
            XmlTools.AppendValue(parent, "OwnerTubeKey", _ownerTube.Key.ToString)
        End If
        If _shape IsNot Nothing Then
            Dim childElem As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(childElem)
        End If

    End Sub

End Class
