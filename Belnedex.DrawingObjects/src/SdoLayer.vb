' Represents one layer of a drawing as a keyed item of SdoLayerCollection, carrying display, edit,
' search and print flags, a colour and owner data. Root, Page and Shapes are read through the
' owning collection. A layer therefore has no shape list of its own and finds its shapes by
' comparing their LayerKey with its Key. Import, LoadXml and WriteXmlAttribute each run the base
' class step first and then handle this class's fields. Tag is copied by Import but is not stored
' in XML.
Imports System.Drawing
Imports System.Xml
Imports System.Xml.Serialization
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.DrawingObjects.BaseInterfaces
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' レイヤークラス
''' </summary>
<Serializable> _
Public Class SdoLayer
    Inherits DataCountKeyObjectItemBase(Of SdoLayerCollection, SdoLayer)

#Region " メンバー変数の定義 "

    ''' <summary>グループ名</summary>
    Public GroupName As String = "グループ1"
    ''' <summary>表示・非表示を示すフラグ</summary>
    Public Visible As Boolean = True
    ''' <summary>機能点表示・非表示を示すフラグ</summary>
    Public FunctionPointsVisible As Boolean = True
    ''' <summary>編集可能・不可を示すフラグ</summary>
    Public Enabled As Boolean = True
    ''' <summary>ポイントサーチ可能・不可を示すフラグ</summary>
    Public PointSearch As Boolean = True
    ''' <summary>描画色</summary>
    Public DrawColor As Color = Color.Empty
    ''' <summary>印刷・非印刷フラグ</summary>
    Public Printed As Boolean = True
    ''' <summary>背景フラグ</summary>
    Public Background As Boolean = False
    ''' <summary>所有者データ</summary>
    Public OwnerData As Integer = 0
    ''' <summary>データ</summary>
    Public Tag As Object = Nothing

#End Region

#Region " コンストラクタの定義 "

    ''' <summary>
    ''' レイヤーオブジェクトを生成します。
    ''' </summary>
    ''' <param name="ownerCollection">所有するコレクションクラス</param>
    ''' <param name="key">キー</param>
    Public Sub New(ByVal ownerCollection As SdoLayerCollection, ByVal key As Integer)
        ' The owning collection passed here is what Root, Page and Shapes later read through.
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region " デストラクタの定義 "



#End Region

#Region " 静的メソッドの定義 "

#End Region

#Region " メンバー関数の定義 "

    ''' <summary>
    ''' ワーク情報
    ''' </summary>
    Public ReadOnly Property Root() As SdoRoot
        Get
            Return _ownerCollection.Root
        End Get
    End Property

    ''' <summary>
    ''' ページ情報
    ''' </summary>
    Public ReadOnly Property Page() As SdoPage
        Get
            Return _ownerCollection.Page
        End Get
    End Property

    ''' <summary>
    ''' 図面オブジェクトコレクション
    ''' </summary>
    Public ReadOnly Property Shapes() As SdoShapeCollection
        Get
            Return _ownerCollection.Shapes
        End Get
    End Property

    ''' <summary>
    ''' データをコピーします。
    ''' </summary>
    ''' <param name="item">コピー元レイヤオブジェクト</param>
    Public Overrides Sub Import(ByVal item As SdoLayer)

        ' Base data is copied first. Tag is copied by reference, so both layers end up sharing the
        ' same object.
        MyBase.Import(item)

        With item

            GroupName = .GroupName
            Visible = .Visible
            FunctionPointsVisible = .FunctionPointsVisible
            Enabled = .Enabled
            PointSearch = .PointSearch
            DrawColor = .DrawColor
            Printed = .Printed
            Background = .Background
            OwnerData = .OwnerData
            Tag = .Tag

        End With

    End Sub

#Region " メンバー関数（フラグ関連） "

    ''' <summary>
    ''' 編集可能かどうかを判別します。
    ''' </summary>
    ''' <returns>編集可否</returns>
    Public Function CanEdit() As Boolean

        ' A hidden layer is never editable, whatever Enabled says, and PointSearch plays no part
        ' here.
        If Visible = False OrElse Enabled = False Then Return False
        Return True

    End Function

    ''' <summary>
    ''' ポイントサーチが可能かどうかを判別します。
    ''' </summary>
    ''' <returns>ポイントサーチ可否</returns>
    Public Function CanPointSearch() As Boolean

        ' Likewise, a hidden layer is never searched, regardless of PointSearch.
        If Visible = False OrElse PointSearch = False Then Return False
        Return True

    End Function

    ''' <summary>レイヤ内に図形が一つでもあればTrueを返します。</summary>
    ''' <returns>１つ以上あればTrue</returns>
    Public ReadOnly Property IsShapeUse() As Boolean
        Get
            Dim ret As Boolean = False
            ' Shapes comes from the owning collection, so the scan checks each shape there until
            ' the first whose LayerKey matches. The result is False for an empty collection.
            For Each shape As SdoShape In Shapes
                If shape.LayerKey = Key Then
                    ret = True
                    Exit For
                End If
            Next
            Return ret
        End Get
    End Property

#End Region

#End Region

#Region " XMLの取得・設定 "

    ''' <summary>
    ''' XMLオブジェクトから値を読み込みます。
    ''' </summary>
    ''' <param name="parent">読み込もとのXMLオブジェクト</param>
    ''' <param name="args">引数オブジェクト</param>
    Public Overloads Overrides Sub LoadXml(ByVal parent As Xml.XmlElement, ByVal args As SdoReadXmlIOArgs)

        MyBase.LoadXml(parent, args)

        ' Attributes are read under the same names that WriteXmlAttribute writes. Tag is not read
        ' and keeps its current value.
        GroupName = XmlTools.GetAttributeValueString(parent, "GroupName")
        Visible = XmlTools.GetAttributeValueBoolean(parent, "Visible")
        FunctionPointsVisible = XmlTools.GetAttributeValueBoolean(parent, "FunctionPointsVisible")
        Enabled = XmlTools.GetAttributeValueBoolean(parent, "Enabled")
        PointSearch = XmlTools.GetAttributeValueBoolean(parent, "PointSearch")
        DrawColor = XmlTools.GetAttributeValueColor(parent, "DrawColor")
        Printed = XmlTools.GetAttributeValueBoolean(parent, "Printed")
        Background = XmlTools.GetAttributeValueBoolean(parent, "Background")
        OwnerData = XmlTools.GetAttributeValueInteger(parent, "OwnerData")

    End Sub

    ''' <summary>
    ''' データ要素をターゲットresultに書き込みます。
    ''' </summary>
    ''' <param name="writer">書き込み先オブジェクト</param>
    ''' <param name="args">引数オブジェクト</param>
    Public Overrides Sub WriteXmlAttribute(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs)

        MyBase.WriteXmlAttribute(writer, args)

        ' Attribute order does not matter here, but every name must stay in step with LoadXml.
        XmlTools.WriteAttribute(writer, "GroupName", GroupName)
        XmlTools.WriteAttribute(writer, "Visible", Visible, True)
        XmlTools.WriteAttribute(writer, "FunctionPointsVisible", FunctionPointsVisible, True)
        XmlTools.WriteAttribute(writer, "Enabled", Enabled, True)
        XmlTools.WriteAttribute(writer, "PointSearch", PointSearch, True)
        XmlTools.WriteAttribute(writer, "DrawColor", DrawColor)
        XmlTools.WriteAttribute(writer, "Printed", Printed, True)
        XmlTools.WriteAttribute(writer, "Background", Background)
        XmlTools.WriteAttribute(writer, "OwnerData", OwnerData)

    End Sub

#End Region

End Class
