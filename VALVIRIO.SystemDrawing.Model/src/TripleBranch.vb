' Models a three-way pipe branch placed on a tubing system's drawing page, together with the
' collection that owns such items. Each item keeps a fixed-branch master record, a direction and
' an image shape on the system's page, and the shape's Tag points back to the item. Items are
' created through the collection's CreateItem, copied with Import, and written and read by
' AppendXml and LoadXml using Direction, MasterKey and a Shape child element. The collection has
' to be built with its TubingSystem, because Import and LoadXml create shapes on that system's
' page.
Imports Belnedex.DrawingObjects
Imports System.Xml

''' <summary>
''' P&IDシステム配管トリプル機器オブジェクトクラス
''' </summary>
<Serializable()>
Public Class TripleBranch
    Inherits SpgDocumentCountKeyObjectItemBase(Of TripleBranches, TripleBranch)

    ''' <summary>
    ''' データマスター固定分岐データ
    ''' </summary>
    Private _master As FixedBranch = Nothing

    ''' <summary>
    ''' 対応図形オブジェクト
    ''' </summary>
    Private _shape As SdoImageShape = Nothing

    ''' <summary>
    ''' トリプルの向き
    ''' </summary>
    Private _direction As GlobalModule.BranchDirectionKeys = GlobalModule.BranchDirectionKeys.None

    ''' <summary>
    ''' 番号文字列オブジェクト
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()>
    Private _numberText As Comment = Nothing


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection"></param>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As TripleBranches, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

    End Sub

    ''' <summary>
    ''' 機器の複製
    ''' </summary>
    ''' <param name="item">複製もと</param>
    ''' <remarks>キーはコピーしない</remarks>
    Public Overloads Sub Import(ByVal item As TripleBranch)
        ' Passes True, so this overload copies the drawing shape as well as the data.
        Import(item, True)
    End Sub

    ''' <summary>
    ''' 機器の複製
    ''' </summary>
    ''' <param name="item">複製もと</param>
    ''' <remarks>キーはコピーしない</remarks>
    Public Overloads Sub Import(ByVal item As TripleBranch, ByVal shapeImport As Boolean)
        MyBase.Import(item)

        _master = item.Master

        'Shape複写
        If shapeImport Then
            ' A shape is added only when this item has none. Otherwise the existing shape is kept
            ' and overwritten by the following Import. A new shape takes the source's pin, image
            ' and layer key but is placed on this collection's page.
            If (_shape Is Nothing) Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' The Tag is pointed at this item after the import, so the shape resolves to the copy
            ' rather than to the source.
            _shape.Tag = Me
        End If
    End Sub

    ''' <summary>
    ''' トリプルの方向を設定します。
    ''' </summary>
    Public Property Direction() As GlobalModule.BranchDirectionKeys
        Get
            Return _direction
        End Get
        Set(ByVal value As GlobalModule.BranchDirectionKeys)
            _direction = value
        End Set
    End Property

    ''' <summary>
    ''' 番号文字列オブジェクトを取得または設定します。
    ''' </summary>
    Public Property NumberText() As Comment
        Get
            Return _numberText
        End Get
        Set(ByVal value As Comment)
            _numberText = value
        End Set
    End Property

    ''' <summary>
    ''' トリプル画像のイメージキーを取得します。
    ''' </summary>
    ''' <returns></returns>
    Public Function GetImageKey() As String

        ' Maps the direction to an image key, for example Top gives "triple_top". None and any
        ' other value give an empty string.
        Select Case _direction
            Case GlobalModule.BranchDirectionKeys.Left
                Return "triple_left"
            Case GlobalModule.BranchDirectionKeys.Top
                Return "triple_top"
            Case GlobalModule.BranchDirectionKeys.Right
                Return "triple_right"
            Case GlobalModule.BranchDirectionKeys.Bottom
                Return "triple_bottom"
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' データマスター固定分岐データを取得または設定します。
    ''' </summary>
    Public Property Master() As FixedBranch
        Get
            Return _master
        End Get
        Set(ByVal value As FixedBranch)
            _master = value
        End Set
    End Property

    ''' <summary>
    ''' 対応図形オブジェクトを取得または設定します。
    ''' </summary>
    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property

    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        ' Direction is stored as the enum's integer value. A missing or empty value keeps the
        ' current direction, and non-numeric text makes CInt throw.
        Dim text As String = XmlTools.GetValue(parent, "Direction")
        If (text.Length > 0) Then
            _direction = CType(CInt(text), GlobalModule.BranchDirectionKeys)
        End If

        Dim masterKeyText As String = XmlTools.GetValue(parent, "MasterKey")
        If (masterKeyText.Length > 0) Then

            Dim masterKey As Integer = CInt(masterKeyText)
            ' A key of zero or less does no lookup and keeps the current master. AppendXml writes
            ' MasterKey only when a master exists.
            If (masterKey > 0) Then
                _master = FixedDatas.Branches(masterKey)
            End If
        End If

        ' Cleared first, so that when there is no Shape element the item is left without a shape.
        _shape = Nothing

        If (Not parent("Shape") Is Nothing) Then
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"), Nothing), SdoImageShape)

            Dim imageKey As String = ""
            ' Unlike GetImageKey, None and unknown directions fall back to "triple_left", so a
            ' loaded shape always gets a non-empty key.
            Select Case _direction
                Case GlobalModule.BranchDirectionKeys.Top
                    imageKey = "triple_top"
                Case GlobalModule.BranchDirectionKeys.Right
                    imageKey = "triple_right"
                Case GlobalModule.BranchDirectionKeys.Bottom
                    imageKey = "triple_bottom"
                Case Else
                    imageKey = "triple_left"
            End Select

            ' The image is not taken from the XML. It is fetched again from the document's image
            ' manager according to the loaded direction.
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageKey)
            _shape.Tag = Me
        End If

    End Sub

    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' Direction is always written, even when it is None, as its integer value.
        XmlTools.AppendValue(parent, "Direction", CInt(_direction).ToString)

        If (Not _master Is Nothing) Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If

        ' The Shape element is written only when a shape exists. LoadXml reads its absence as no
        ' shape.
        If (Not _shape Is Nothing) Then
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(element)
        End If
    End Sub

End Class

''' <summary>
''' P&IDシステム配管トリプル機器オブジェクトコレクションクラス
''' </summary>
<Serializable()>
Public Class TripleBranches
    Inherits SpgDocumentCountKeyCollectionBase(Of TripleBranches, TripleBranch)

    ''' <summary>
    ''' 所属タブ情報オブジェクト
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()>
    Private _ts As TubingSystem = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.トリプル
        ' Kept so that items can reach the system's drawing page when they create or load shapes.
        _ts = ts
    End Sub

    ''' <summary>
    ''' 所属タブ情報オブジェクトを取得します。
    ''' </summary>
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New TripleBranch(Me, key)
    End Function

    Public Sub DisposeItems()

        ' When the collection is already disposed, nothing is done.
        If Not (disposed) Then
            For Each item As TripleBranch In items
                ' Each item's shape reference is cleared before the item itself is disposed.
                item.Shape = Nothing
                item.Dispose()
            Next
        End If

    End Sub

End Class
