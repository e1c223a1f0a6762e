' Keeps a header joint on a tubing drawing: its master branch data, name, direction and the image
' shape drawn for it on the page. LoadXml and AppendXml round-trip these values through XML. On
' load, the shape image is chosen from the master's branch count and the direction. Import copies
' another joint and can clone its shape onto this joint's page. Each shape's Tag points back to
' its joint. RefreshFunctionPoints and GetInTube read tube connections through the owner
' collection's tubing system.
Imports System.Xml

<Serializable()> _
    Public Class HeaderJoint
    Inherits SpgDocumentCountKeyObjectItemBase(Of HeaderJoints, HeaderJoint)

#Region "デリゲート宣言"
#End Region

#Region "フィールド"
    Private _master As FixedHeaderBranch = Nothing
    ''' <summary>
    ''' Image shape drawn on the owner tubing system's page; Import and LoadXml set its Tag to this
    ''' joint.
    ''' </summary>
    Private _shape As Belnedex.DrawingObjects.SdoImageShape = Nothing
    Private _name As String = ""
    ''' <summary>
    ''' Not serialized, and neither Import, LoadXml nor AppendXml touches it, so it must be set
    ''' again after any copy or load.
    ''' </summary>
    <NonSerialized()> Private _nameText As Comment = Nothing
    ''' <summary>
    ''' A new joint faces down until Import or LoadXml sets another direction.
    ''' </summary>
    Private _direction As HeaderJointDirectionKeys = HeaderJointDirectionKeys.down
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal ownerCollection As HeaderJoints, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

    End Sub
#End Region

#Region "メソッド"
    ''' <summary>
    ''' Same as Import(item, True), so the shape is copied as well.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As HeaderJoint)
        Import(item, True)
    End Sub
    ''' <summary>オブジェクトのコピー</summary>
    ''' <remarks>複製元のオブジェクトの値をコピーする</remarks>
    Public Overloads Sub Import(ByVal item As HeaderJoint, ByVal shapeImport As Boolean)

        'ベースクラス情報のコピー
        MyBase.Import(item)

        ' Master, name and direction are always copied; the name text is not.
        Me._master = item.Master
        Me._name = item.Name
        Me._direction = item.Direction


        ' With shapeImport False, the existing shape (or Nothing) is left as it is.
        If shapeImport = True Then
            ' A joint without a shape gets a new image shape on its own page, using the source's
            ' pin, image and layer key.
            If Me._shape Is Nothing Then
                Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage _
                (
                    item.Shape.Pin, _
                    item.Shape.Image, item.Shape.LayerKey
                )
            End If
            ' Import copies the source shape's state, Refresh redraws it, and Tag links the shape
            ' back to this joint.
            Me._shape.Import(item.Shape)
            Me._shape.Refresh()
            Me._shape.Tag = Me
        End If


    End Sub
    ''' <summary>マスターを取得/セットする</summary>
    Public Property Master() As FixedHeaderBranch

        Get
            Return Me._master
        End Get
        Set(ByVal Value As FixedHeaderBranch)
            Me._master = Value
        End Set

    End Property
    ''' <summary>シェイプを取得/セットする</summary>
    Public Property Shape() As Belnedex.DrawingObjects.SdoImageShape

        Get
            Return Me._shape
        End Get
        Set(ByVal Value As Belnedex.DrawingObjects.SdoImageShape)
            Me._shape = Value
        End Set

    End Property
    ''' <summary>名称テキストを取得/セットする</summary>
    Public Property NameText() As Comment

        Get
            Return Me._nameText
        End Get
        Set(ByVal Value As Comment)
            Me._nameText = Value
        End Set

    End Property
    ''' <summary>方向を取得/セットする</summary>
    Public Property Direction() As HeaderJointDirectionKeys

        Get
            Return Me._direction
        End Get
        Set(ByVal Value As HeaderJointDirectionKeys)
            Me._direction = Value
        End Set

    End Property
    ''' <summary>枝の数を取得する</summary>
    Public ReadOnly Property Count() As Integer

        Get
            ' Without a master the branch count is 0.
            If Me.Master IsNot Nothing Then
                Return Me.Master.BranchCount
            End If
            Return 0

        End Get

    End Property
    ''' <summary>名称を取得/セットする</summary>
    Public Property Name() As String

        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            Me._name = Value
        End Set

    End Property

    ''' <summary>
    ''' Reads and writes the same field as Name.
    ''' </summary>
    Public Property Text() As String
        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            Me._name = Value
        End Set

    End Property


    ''' <summary>XmlElementからオブジェクト情報を読み込む</summary>
    ''' <remarks>XmlElementが保持する情報をオブジェクトに設定する</remarks>
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)

        'ベースクラス情報のコピー
        MyBase.LoadXml(parent)

        ' An empty MasterKey or a key of 0 or below leaves the master unchanged.
        Dim value As String = XmlTools.GetValue(parent, "MasterKey")
        If value.Length > 0 Then
            Dim master_key As Integer = CInt(value)
            If master_key > 0 Then
                ' If the fixed branch table has no key 101, the lookup uses 100 instead.
                If master_key = 101 Then
                    If FixedDatas.HeaderBranches.Contains(101) = False Then master_key = 100
                End If
                Me._master = FixedDatas.HeaderBranches.Item(master_key)
            End If
        End If
        Me._name = XmlTools.GetValue(parent, "Name")
        ' An empty or non-numeric Direction falls back to down.
        If IsNumeric(XmlTools.GetValue(parent, "Direction")) = True Then
            ' The integer goes straight into the enum. A number outside the four cases matches no
            ' Select Case below, so the image loaded from XML is kept.
            Me._direction = CInt(XmlTools.GetValue(parent, "Direction"))
        Else
            Me._direction = HeaderJointDirectionKeys.down
        End If


        'シェイプ
        Me._shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            ' Any previous shape reference is replaced by a new shape built on the page from the
            ' stored Shape element.
            Me._shape = DirectCast(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), Belnedex.DrawingObjects.SdoImageShape)
            ' Without a master: LC or RAC systems get the 3-way images, shapes with more than 8
            ' function points get the 8-way images, and all others get the 4-way images.
            If Me._master Is Nothing Then
                'FCUヘッダージョイントのシェイプは四方に接続されるタイプをデフォルトにする

                If Not Me._ownerCollection.TubingSystem Is Nothing AndAlso (Me._ownerCollection.TubingSystem.IsLC = True OrElse Me._ownerCollection.TubingSystem.IsRAC = True) Then
                    'H出幅ヘッダージョイント
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_r")
                    End Select
                ElseIf Me._shape.FunctionPoints.Count > 8 Then
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_r")
                    End Select
                Else
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_r")
                    End Select
                End If

            Else

                'FCUヘッダージョイントのシェイプは四方に接続されるタイプをデフォルトにする
                If Me._master.BranchCount = 4 Then
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header4_r")
                    End Select
                ElseIf Me._master.BranchCount = 8 Then
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header8_r")
                    End Select
                ElseIf Me._master.BranchCount = 3 Then
                    Select Case Me._direction
                        Case HeaderJointDirectionKeys.down
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_d")
                        Case HeaderJointDirectionKeys.up
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_u")
                        Case HeaderJointDirectionKeys.left
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_l")
                        Case HeaderJointDirectionKeys.right
                            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("tc_header3_r")
                    End Select
                End If
            End If
            ' Links the shape back to this joint, as Import does. This runs only when a Shape
            ' element was present.
            Me._shape.Tag = Me
        End If

    End Sub
    ''' <summary>Xmlエレメントにオブジェクト情報を格納する</summary>
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)

        'ベースクラス情報のコピー
        MyBase.AppendXml(parent)

        'マスター情報
        If Me._master IsNot Nothing Then
            ' Written only when a master is set; LoadXml reads this key back to find the master
            ' again.
            XmlTools.AppendValue(parent, "MasterKey", Me._master.Key.ToString)
        End If
        ' Count comes from the master's branch count, so LoadXml restores it through MasterKey and
        ' does not read this value.
        XmlTools.AppendValue(parent, "Count", Me.Count.ToString)
        XmlTools.AppendValue(parent, "Name", Me.Name)
        ' Stored as an integer so that LoadXml's IsNumeric check accepts it.
        XmlTools.AppendValue(parent, "Direction", CInt(Me._direction).ToString)

        If Not Me._shape Is Nothing Then
            ' Written under a child element named Shape, the element LoadXml looks for.
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Shape")
            Me._shape.AppendXml(element)
        End If

    End Sub
    ''' <summary>ターゲットコントロールを基にしたファンクションポイントの表示/非表示情報を更新する</summary>
    Public Sub RefreshFunctionPoints()

        ' Function points 0 and 1 are checked. As soon as a tube connects at either one, the
        ' search stops.
        Dim from_input As Boolean = False
        For i As Integer = 0 To 1
            ' Needs a shape with at least two function points.
            Dim fp As Belnedex.DrawingObjects.SdoFunctionPoint = Me.Shape.FunctionPoints.Item(i)
            Dim tgt_tb As Tube = Nothing
            For Each tb As Tube In Me.OwnerCollection.TubingSystem.Tubes
                ' Every tube in the tubing system is scanned until one reports a connection at
                ' this point's location.
                If tb.CheckConnection(fp.Location) = True Then
                    tgt_tb = tb
                    Exit For
                End If
            Next
            If tgt_tb IsNot Nothing Then
                from_input = True
                Exit For
            End If
        Next

        ' Both points are hidden or shown together. If a tube touches either one, neither stays
        ' visible for a new connection.
        If from_input = True Then
            Me.Shape.FunctionPoints(0).IsVisible = False
            Me.Shape.FunctionPoints(1).IsVisible = False
        Else
            Me.Shape.FunctionPoints(0).IsVisible = True
            Me.Shape.FunctionPoints(1).IsVisible = True
        End If

    End Sub
#End Region

#Region "プロパティ"
    ''' <summary>マスターの機種名</summary>
    Public ReadOnly Property ModelName() As String

        Get
            ' Empty string when no master is set.
            If Me._master IsNot Nothing Then Return Me._master.Model
            Return ""
        End Get

    End Property
    ''' <summary>階キー</summary>
    Public ReadOnly Property FloorKey() As Integer

        Get
            If Me._shape Is Nothing Then Return 0
            ' Integer division of the layer key; for example, layer key 3012 gives floor 3.
            ' Without a shape the floor is 0.
            Return Me._shape.LayerKey \ 1000

        End Get

    End Property
#End Region

#Region "フィールド"
    Private _ErrorState As ErrorStates
#End Region

#Region "プロパティ"
    ''' <summary>エラー状態</summary>
    Public Property ErrorState() As ErrorStates
        Set(ByVal value As ErrorStates)
            _ErrorState = value
        End Set
        Get
            Return _ErrorState
        End Get
    End Property

#End Region

#Region "プロパティ"

    Private _ErrorCapacity As Decimal
    ''' <summary>割合</summary>
    Public Property ErrorCapacity() As Decimal
        Set(ByVal value As Decimal)
            _ErrorCapacity = value
        End Set
        Get
            Return _ErrorCapacity
        End Get
    End Property

    Private _ErrorLimit As Decimal
    Public Property ErrorLimit() As Decimal
        Set(ByVal value As Decimal)
            _ErrorLimit = value
        End Set
        Get
            Return _ErrorLimit
        End Get
    End Property

    ''' <summary>
    ''' Values are none = 0, OuCapacity = 1 and DownStream = 2.
    ''' </summary>
    Public Enum ErrorStates As Integer
        none = 0
        OuCapacity
        DownStream
    End Enum
#End Region
    ''' <summary>
    ''' Returns the tube only when there is exactly one incoming item and it is a Tube. With no
    ''' inputs, several inputs or a non-tube input, it returns Nothing.
    ''' </summary>
    Public Function GetInTube() As Tube
        Dim _Tube As Tube = Nothing
        If InItems.Count = 1 AndAlso TypeOf (InItems.Item(0)) Is Tube Then
            _Tube = DirectCast(InItems.Item(0), Tube)
        End If
        Return _Tube
    End Function

End Class
