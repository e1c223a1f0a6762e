' Defines the display item for a shape type and a fixed-key collection that registers 25
' SdoShapeTypes values, each with a label and an icon from the assembly resources. The constructor
' fills the collection in a fixed order, and CreateItem builds items bound to this collection.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' 図形の型名(表示型)
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeTypeItem
    Inherits Belnedex.DrawingObjects.BaseCollections.DataFixedKeyObjectItemBase(Of SdoShapeTypeItemCollection, SdoShapeTypes, SdoShapeTypeItem)

#Region "コンストラクタ"

    ''' <summary>
    ''' Items are tied to their owning collection and keyed by the shape type value.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As SdoShapeTypeItemCollection, ByVal key As SdoShapeTypes)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

End Class

''' <summary>
''' 図形の型名コレクション(表示型コレクション)
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeTypeItemCollection
    Inherits Belnedex.DrawingObjects.BaseCollections.DataFixedKeyCollectionBase(Of SdoShapeTypeItemCollection, SdoShapeTypes, SdoShapeTypeItem)

#Region "コンストラクタ"

    ''' <summary>
    ''' Registration order is fixed here, and several types share one icon: both polyline kinds use
    ''' ShapePolyline.
    ''' </summary>
    Public Sub New()
        Add(SdoShapeTypes.線分, "線分", My.Resources.Resources.ShapeLine)
        Add(SdoShapeTypes.円弧, "円弧", My.Resources.Resources.ShapeArc)
        Add(SdoShapeTypes.スプライン, "スプライン", My.Resources.Resources.ShapeSpline)
        Add(SdoShapeTypes.ポリライン, "ポリライン", My.Resources.Resources.ShapePolyline)
        Add(SdoShapeTypes.直角ポリライン, "直角ポリライン", My.Resources.Resources.ShapePolyline)
        Add(SdoShapeTypes.長方形, "長方形", My.Resources.Resources.ShapeRectangle)
        Add(SdoShapeTypes.円, "円", My.Resources.Resources.ShapeCircle)
        Add(SdoShapeTypes.楕円, "楕円", My.Resources.Resources.ShapeEllipse)
        Add(SdoShapeTypes.点, "点", My.Resources.Resources.ShapePoint)
        Add(SdoShapeTypes.図面間表示位置同期点, "図面間表示位置同期点", My.Resources.Resources.ShapeStartingPoint)
        Add(SdoShapeTypes.領域, "領域", My.Resources.Resources.ShapeRegion)
        Add(SdoShapeTypes.テキスト, "テキスト", My.Resources.Resources.ShapeText)
        Add(SdoShapeTypes.イメージ, "イメージ", My.Resources.Resources.ShapeImage)
        ' CADページ and the ten custom shapes all share the ShapeUser icon.
        Add(SdoShapeTypes.CADページ, "CADページ", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.グループ, "グループ", My.Resources.Resources.ShapeGroup)
        Add(SdoShapeTypes.カスタム図形1, "カスタム図形1", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形2, "カスタム図形2", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形3, "カスタム図形3", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形4, "カスタム図形4", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形5, "カスタム図形5", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形6, "カスタム図形6", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形7, "カスタム図形7", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形8, "カスタム図形8", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形9, "カスタム図形9", My.Resources.Resources.ShapeUser)
        Add(SdoShapeTypes.カスタム図形10, "カスタム図形10", My.Resources.Resources.ShapeUser)
    End Sub

    ''' <summary>
    ''' Overrides the base factory so each item created for a key is an SdoShapeTypeItem owned by
    ''' this collection.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As SdoShapeTypes) As Object
        Return New SdoShapeTypeItem(Me, key)
    End Function

#End Region

End Class
