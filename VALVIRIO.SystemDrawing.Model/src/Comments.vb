' Holds two kinds of drawing-page annotations, each tied to a TubingSystem, and saves them to XML
' and restores them. A Comment keeps a text shape, and may also keep an image shape and a lead
' line, together with a status and a reference to the object it annotates. An EndCap keeps one
' image shape owned by either a tube or a header joint. Each collection creates its items through
' CreateItem and hands them its TubingSystem. LoadXml resolves owner keys against that
' TubingSystem's collections, so those collections must already be filled, and AppendXml writes
' back the same element names that LoadXml reads.
Imports System.Drawing
Imports System.Xml
Imports Belnedex.DrawingObjects

''' <summary>
''' コメント
''' </summary>
<Serializable()> _
Public Class Comment
    Inherits SpgDocumentCountKeyObjectItemBase(Of Comments, Comment)

    ''' <summary>
    ''' Binds the comment to its collection, from which it reaches the TubingSystem and its page. A
    ''' new comment starts with Normal status and no shapes.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As Comments, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        _status = CommentStatusKeys.Normal
    End Sub

    ''' <summary>
    ''' インポートする
    ''' </summary>
    ''' <param name="item">インポート元</param>
    ''' <param name="shapeImport">図面上の図形もインポートするか?</param>
    Public Overloads Sub Import(ByVal item As Comment, ByVal shapeImport As Boolean)
        MyBase.Import(item) 'キーをインポート
        _status = item.Status
        ' With shapeImport False, only the key and status are taken and this comment's shapes and
        ' initial point stay as they were.
        If shapeImport = True Then
            ' An existing text shape is reused. Otherwise a blank text shape is added at the
            ' source pin, and Import then fills in its content.
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddText(item.Shape.Pin.X, item.Shape.Pin.Y, "", -1)
            End If
            _shape.Import(item.Shape)
            ' ParentShape is reset after Import, so any parent that Import carried over is
            ' dropped.
            _shape.ParentShape = Nothing
            _shape.Refresh()
            ' Tag points back to this Comment so the page shape can be traced to the comment that
            ' owns it.
            _shape.Tag = Me

            If item.ImageShape IsNot Nothing Then
                If _imageShape Is Nothing Then
                    Dim img As Image = Nothing
                    ' The image is chosen from the source status in the same way LoadXml chooses
                    ' it. Any status not listed passes Nothing as the image.
                    Select Case item.Status
                        Case CommentStatusKeys.OU_CoolCapacity, CommentStatusKeys.IU_CoolCapacity
                            img = My.Resources.d_rated
                        Case CommentStatusKeys.OU_RequiredCooling, CommentStatusKeys.IU_RequiredCooling
                            img = My.Resources.d_required_noroom
                        Case CommentStatusKeys.OU_CorrectedCooling, CommentStatusKeys.IU_CorrectedCooling
                            img = My.Resources.d_corrected
                        Case CommentStatusKeys.IU_CapabilityCooling
                            img = My.Resources.d_capacity
                    End Select
                    _imageShape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.ImageShape.Pin, img, -1)
                End If
                _imageShape.Import(item.ImageShape)
                _imageShape.ParentShape = Nothing
                _imageShape.Refresh()
                _imageShape.Tag = Me
            End If

            'lead線はこちらで作成するため、ここではインポートしない
            _initialPoint = item.InitialPoint
        End If
    End Sub

    Private _shape As SdoTextShape = Nothing 'SdoTextShape
    Private _imageShape As SdoImageShape = Nothing

    ''' <summary>
    ''' 関連オブジェクト(配管・シャットオフバルブ・etc）
    ''' </summary>
    Private _ownerObject As Object = Nothing

    ''' <summary>
    ''' Lead線
    ''' </summary>
    Private _leadLine As SdoLineShape = Nothing

    ''' <summary>
    ''' 初期位置
    ''' </summary>
    Private _initialPoint As New SdoPoint

    ''' <summary>
    ''' Status picks the icon for ImageShape, and the TS_Name status registers the comment as its
    ''' TubingSystem's NameComment during LoadXml.
    ''' </summary>
    Private _status As CommentStatusKeys = CommentStatusKeys.Normal


    ''' <summary>
    ''' The owner is typed as Object because it can be any of the collections searched in LoadXml.
    ''' AppendXml, FindByOwnerObject and IsEnableCommnet all compare or classify it.
    ''' </summary>
    Public Property OwnerObject() As Object
        Get
            Return _ownerObject
        End Get
        Set(ByVal value As Object)
            _ownerObject = value
        End Set
    End Property
    ''' <summary>
    ''' Lead線
    ''' </summary>
    Public Property LeadLine() As SdoLineShape
        Get
            Return _leadLine
        End Get
        Set(ByVal value As SdoLineShape)
            _leadLine = value
        End Set
    End Property
    ''' <summary>
    ''' 初期位置
    ''' </summary>
    Public Property InitialPoint() As SdoPoint
        Get
            Return _initialPoint
        End Get
        Set(ByVal value As SdoPoint)
            _initialPoint = value
        End Set
    End Property

    Public Property Shape() As SdoTextShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoTextShape)
            _shape = value
        End Set
    End Property

    Public Property ImageShape() As SdoImageShape
        Get
            Return _imageShape
        End Get
        Set(value As SdoImageShape)
            _imageShape = value
        End Set
    End Property

    ''' <summary>
    ''' Import copies this value and LoadXml reads it, and each time it decides which resource image
    ''' the image shape gets.
    ''' </summary>
    Public Property Status As CommentStatusKeys
        Get
            Return _status

        End Get
        Set(ByVal value As CommentStatusKeys)
            _status = value
        End Set
    End Property

    ''' <summary>部屋に属するコメントか</summary>
    Public Property BelongToRoom As Boolean ' not set by this program's data

    ''' <summary>起点ユニットのキー</summary>
    Public Property StartPointUnitKey As Integer ' not set by this program's data

    ''' <summary>
    ''' 代表室外機に付いたコメントでなければ有効 (室外機を変えたときは代表室外機のコメントを開放する)
    ''' </summary>
    Public Function IsEnableCommnet(ByVal typicalOutdoor As OutdoorUnit) As Boolean
        ' Reference comparison. If both the owner and typicalOutdoor are Nothing, the result is
        ' False. If the comment is owned by a tube, the result is True for any outdoor unit.
        Return OwnerObject IsNot typicalOutdoor
    End Function

    ''' <summary>
    ''' Steps run in order: base data, status, owner lookup with back-links, name registration, then
    ''' shapes, initial point and lead line. The owner must be resolved before the lead-line step,
    ''' which checks whether it is a Tube.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        _status = ConvertValue.ToInt(XmlTools.GetValue(parent, "CommentStatusKey"))

        ' The owner is cleared first, so a missing type key, a missing object key or an unknown
        ' key all leave the comment without an owner.
        _ownerObject = Nothing
        Dim tmp As String = XmlTools.GetValue(parent, "OwnerObjectTypeKey")
        Dim ownerObjectType As ObjectTypeKeys = ObjectTypeKeys.None
        If tmp.Length > 0 Then
            ' AppendXml writes the type as its integer text, so the string converts straight back
            ' to the enum.
            ownerObjectType = CType(tmp, ObjectTypeKeys)
            tmp = XmlTools.GetValue(parent, "OwnerObjectKey")
            If tmp.Length > 0 Then
                Dim objectKey As Integer = CType(tmp, Integer)
                ' Each case takes the owner only if its collection contains the key. Some owner
                ' types also get a back-link to this comment, while OutdoorUnits, IndoorUnits and
                ' Ventilators receive none.
                Select Case ownerObjectType
                    Case ObjectTypeKeys.室外機
                        If _ownerCollection.TubingSystem.OutdoorUnits.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.OutdoorUnits(objectKey)
                        End If
                    Case ObjectTypeKeys.室内機
                        If _ownerCollection.TubingSystem.IndoorUnits.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.IndoorUnits(objectKey)
                        End If
                    Case ObjectTypeKeys.配管
                        If _ownerCollection.TubingSystem.Tubes.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.Tubes(objectKey)
                            CType(_ownerObject, Tube).SizeText = Me
                        End If
                    Case ObjectTypeKeys.分岐菅
                        If _ownerCollection.TubingSystem.Branches.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.Branches(objectKey)
                            CType(_ownerObject, Branch).NameText = Me
                        End If
                    Case ObjectTypeKeys.ヘッダー
                        If _ownerCollection.TubingSystem.HeaderJoints.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.HeaderJoints(objectKey)
                            CType(_ownerObject, HeaderJoint).NameText = Me
                        End If
                    Case ObjectTypeKeys.電磁弁
                        If _ownerCollection.TubingSystem.FlowSelectors.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.FlowSelectors(objectKey)
                            ' A FlowSelector can hold two comments. The one whose key equals
                            ' RoomNameShapeKey becomes RoomNameText and any other becomes
                            ' NameText. For example, with RoomNameShapeKey 12, comment 12 is the
                            ' room name and comment 13 is the name.
                            If CType(_ownerObject, FlowSelector).RoomNameShapeKey = Me.Key Then
                                CType(_ownerObject, FlowSelector).RoomNameText = Me
                            Else
                                CType(_ownerObject, FlowSelector).NameText = Me
                            End If
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ
                        If _ownerCollection.TubingSystem.ShutoffValves.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.ShutoffValves(objectKey)
                            If CType(_ownerObject, ShutoffValve).RoomNameShapeKey = Me.Key Then
                                CType(_ownerObject, ShutoffValve).RoomNameText = Me
                            Else
                                CType(_ownerObject, ShutoffValve).NameText = Me
                            End If
                        End If
                    Case ObjectTypeKeys.全熱交換ユニット
                        If _ownerCollection.TubingSystem.Ventilators.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.Ventilators(objectKey)
                        End If
                    Case ObjectTypeKeys.PMVキット
                        If _ownerCollection.TubingSystem.PMVKits.Contains(objectKey) = True Then
                            _ownerObject = _ownerCollection.TubingSystem.PMVKits(objectKey)
                            ' For a PMV kit the back-link goes to the kit's owning indoor unit
                            ' through PMVRoomNameText, not to the kit itself.
                            CType(_ownerObject, PmvKit).OwnerIndoorUnit.PMVRoomNameText = Me
                        End If
                    Case ObjectTypeKeys.LeakDetectorIF
                        If _ownerCollection.TubingSystem.LeakDetectorIFs.Contains(objectKey) Then
                            _ownerObject = _ownerCollection.TubingSystem.LeakDetectorIFs(objectKey)
                            If CType(_ownerObject, LeakDetectorIF).RoomNameShapeKey = Me.Key Then
                                CType(_ownerObject, LeakDetectorIF).RoomNameText = Me
                            Else
                                CType(_ownerObject, LeakDetectorIF).NameText = Me
                            End If
                        End If
                End Select
            End If
        End If

        ' The name registration depends only on the status, not on the owner, so it also happens
        ' when the owner lookup failed.
        If _status = CommentStatusKeys.TS_Name Then
            OwnerCollection.TubingSystem.NameComment = Me
        End If

        ' Without a Shape element everything below is skipped, and ImageShape, LeadLine and
        ' InitialPoint keep whatever values they already held.
        _shape = Nothing
        If parent("Shape") IsNot Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"), Nothing)
            _shape.Tag = Me
            _imageShape = Nothing
            If parent("ImageShape") IsNot Nothing Then
                ' The image shape's geometry comes from XML, but its picture is set again from
                ' resources according to the status that was just read.
                _imageShape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("ImageShape"), Nothing)
                Select Case _status
                    Case CommentStatusKeys.OU_CoolCapacity, CommentStatusKeys.IU_CoolCapacity
                        _imageShape.Image = My.Resources.d_rated
                    Case CommentStatusKeys.OU_RequiredCooling, CommentStatusKeys.IU_RequiredCooling
                        _imageShape.Image = My.Resources.d_required_noroom
                    Case CommentStatusKeys.OU_CorrectedCooling, CommentStatusKeys.IU_CorrectedCooling
                        _imageShape.Image = My.Resources.d_corrected
                    Case CommentStatusKeys.IU_CapabilityCooling
                        _imageShape.Image = My.Resources.d_capacity
                End Select
                _imageShape.Tag = Me
            End If
            _initialPoint.X = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "InitialPointX"))
            _initialPoint.Y = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "InitialPointY"))
            ' If the stored point is identical to a default-constructed SdoPoint, the text shape's
            ' pin is used as the initial point.
            If _initialPoint.Identical(New SdoPoint) = True Then
                _initialPoint = _shape.Pin
            End If

            _leadLine = Nothing
            ' Comments owned by a Tube never rebuild a lead line from XML, even when a LeadLine
            ' element exists.
            Dim t As Tube = TryCast(_ownerObject, Tube)
            If parent("LeadLine") IsNot Nothing AndAlso t Is Nothing Then
                _leadLine = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("LeadLine"), Nothing)
                ' The lead-line style is forced on load: thin, solid, dark gray and with no
                ' print-width items, whatever was stored.
                _leadLine.LineWidth = 0.1
                _leadLine.LineStyle = Drawing2D.DashStyle.Solid
                _leadLine.LineColor = Color.DarkGray
                _leadLine.LinePrintWidth.Items.Clear()
                'lead線は文字の下に表示する
                _ownerCollection.TubingSystem.SdoPage.Shapes.SetOrderBack(_leadLine, Shape)
                Me.LeadLine = _leadLine
                _leadLine.Tag = Me
                _leadLine.Refresh()
                Exit Sub
            ElseIf t IsNot Nothing AndAlso _shape IsNot Nothing Then
                ' For a tube size text still sitting at its initial point, the tube is flagged so
                ' its size text can be reset.
                If _initialPoint.Identical(_shape.Pin) Then
                    t.SizeTextResetFlg = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors LoadXml. The owner type comes from GetObjectType, and a type not listed below writes
    ''' only OwnerObjectTypeKey, which LoadXml then treats as having no owner.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        XmlTools.AppendValue(parent, "CommentStatusKey", CInt(_status).ToString)

        If _ownerObject IsNot Nothing Then
            Dim t As ObjectTypeKeys = GetObjectType(_ownerObject)
            XmlTools.AppendValue(parent, "OwnerObjectTypeKey", CInt(t).ToString)
            Select Case t
                Case ObjectTypeKeys.室外機
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, OutdoorUnit).Key.ToString)
                Case ObjectTypeKeys.室内機
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, IndoorUnit).Key.ToString)
                Case ObjectTypeKeys.配管
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, Tube).Key.ToString)
                Case ObjectTypeKeys.分岐菅
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, Branch).Key.ToString)
                Case ObjectTypeKeys.ヘッダー
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, HeaderJoint).Key.ToString)
                Case ObjectTypeKeys.電磁弁
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, FlowSelector).Key.ToString)
                Case ObjectTypeKeys.シャットオフバルブ
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, ShutoffValve).Key.ToString)
                Case ObjectTypeKeys.全熱交換ユニット
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, Ventilator).Key.ToString)
                Case ObjectTypeKeys.PMVキット
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, PmvKit).Key.ToString)
                Case ObjectTypeKeys.LeakDetectorIF
                    XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, LeakDetectorIF).Key.ToString)
            End Select
        End If

        ' ImageShape, LeadLine and the initial point are written only with a text shape, and as
        ' siblings of Shape rather than inside it, which matches where LoadXml looks for them.
        If _shape IsNot Nothing Then
            Dim parentShape As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(parentShape)
            If _imageShape IsNot Nothing Then
                _imageShape.AppendXml(XmlTools.AppendElement(parent, "ImageShape"))
            End If

            If _leadLine IsNot Nothing Then
                _leadLine.AppendXml(XmlTools.AppendElement(parent, "LeadLine"))
            End If
            XmlTools.AppendValue(parent, "InitialPointX", _initialPoint.X.ToString)
            XmlTools.AppendValue(parent, "InitialPointY", _initialPoint.Y.ToString)
        End If

    End Sub

End Class

''' <summary>
''' Keyed collection of Comment items that share one TubingSystem.
''' </summary>
<Serializable()> _
Public Class Comments
    Inherits SpgDocumentCountKeyCollectionBase(Of Comments, Comment)

    ''' <summary>
    ''' NonSerialized keeps the TubingSystem out of binary serialization, so after deserialization
    ''' this field is Nothing until it is set again.
    ''' </summary>
    <NonSerialized()> Private _ts As TubingSystem = Nothing
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        ' Marks the collection's object type, which the base class keeps in _objectType.
        _objectType = ObjectTypeKeys.テキスト
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    ''' <summary>
    ''' Factory override: each created comment is bound to this collection and so to its
    ''' TubingSystem.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Comment(Me, key)
    End Function

    ''' <summary>
    ''' オーナーオブジェクトからCommentを取得する
    ''' </summary>
    Public Overridable Function FindByOwnerObject(ByVal ownerObject As Object) As Comment
        ' Linear search by reference that returns the first match. Passing Nothing finds the first
        ' comment without an owner, and Nothing is returned when there is no match.
        Dim retItem As Comment = Nothing
        For Each item As Comment In Me
            If item.OwnerObject Is ownerObject Then
                retItem = item
                Exit For
            End If
        Next
        Return retItem
    End Function

    ''' <summary>
    ''' アイテムコレクションを破棄する
    ''' </summary>
    Public Sub DisposeItems()

        ' Does nothing once the collection is disposed. Otherwise it clears each item's shape
        ' references before disposing that item.
        If disposed Then
            Exit Sub
        End If
        For Each item As Comment In items
            item.Shape = Nothing
            item.ImageShape = Nothing
            item.Dispose()
        Next

    End Sub

End Class

''' <summary>
''' Image marker owned by either a tube or a header joint connection point, with a direction that
''' selects its picture on load.
''' </summary>
<Serializable()> _
Public Class EndCap
    Inherits SpgDocumentCountKeyObjectItemBase(Of EndCaps, EndCap)

    Public Sub New(ByVal ownerCollection As EndCaps, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' インポートする
    ''' </summary>
    Public Overrides Sub Import(ByVal item As EndCap)
        'MyBase.Inportの前にオーナープロパティをセットする
        If item.OwnerTube IsNot Nothing Then
            ' The owner is looked up again in this TubingSystem by the source's key, so the
            ' source's own instances are not kept. If both owners are set, the tube wins and the
            ' header joint is ignored.
            _ownerTube = _ownerCollection.TubingSystem.Tubes(item.OwnerTube.Key)
        ElseIf item.OwnerHeaderJoint IsNot Nothing Then
            _ownerHeaderJoint = _ownerCollection.TubingSystem.HeaderJoints(item.OwnerHeaderJoint.Key)
            _ownerHeaderJointPointKey = item.OwnerHeaderJointFunctionPointKey
        End If

        _direction = item.Direction

        MyBase.Import(item)
        ' An existing shape is reused. Otherwise a new image shape is added with the source's pin,
        ' image and layer key, and Import then copies the rest.
        If _shape Is Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
        End If
        _shape.Import(item.Shape)
        _shape.Refresh()
        _shape.Tag = Me
    End Sub

    ''' <summary>
    ''' オーナーチューブ
    ''' </summary>
    Private _ownerTube As Tube = Nothing
    ''' <summary>
    ''' オーナーヘッダージョイント
    ''' </summary>
    Private _ownerHeaderJoint As HeaderJoint = Nothing

    ''' <summary>
    ''' オーナーヘッダージョイント接続点
    ''' </summary>
    Private _ownerHeaderJointPointKey As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.in1

    ''' <summary>
    ''' 向き
    ''' </summary>
    Private _direction As EndCapDirectionKeys = EndCapDirectionKeys.up

    ''' <summary>
    ''' オーナーチューブ
    ''' </summary>
    Public Property OwnerTube() As Tube
        Get
            Return _ownerTube
        End Get
        Set(ByVal value As Tube)
            _ownerTube = value
        End Set
    End Property

    ''' <summary>
    ''' オーナーヘッダージョイント
    ''' </summary>
    Public Property OwnerHeaderJoint() As HeaderJoint
        Get
            Return _ownerHeaderJoint
        End Get
        Set(ByVal value As HeaderJoint)
            _ownerHeaderJoint = value
        End Set
    End Property

    ''' <summary>
    ''' オーナーヘッダージョイント接続点
    ''' </summary>
    Public Property OwnerHeaderJointFunctionPointKey() As HeaderJointFunctionPointKeys
        Get
            Return _ownerHeaderJointPointKey
        End Get
        Set(ByVal value As HeaderJointFunctionPointKeys)
            _ownerHeaderJointPointKey = value
        End Set
    End Property
    Private _shape As SdoImageShape = Nothing
    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property
    ''' <summary>
    ''' 向き
    ''' </summary>
    Public Property Direction() As EndCapDirectionKeys
        Get
            Return _direction
        End Get
        Set(ByVal value As EndCapDirectionKeys)
            _direction = value
        End Set
    End Property
    ''' <summary>
    ''' 階キー(shape.layerKey \ 1000)
    ''' </summary>
    Public ReadOnly Property FloorKey() As Integer
        Get
            ' Integer division of the layer key. LayerKey 3005 gives floor 3, and with no shape
            ' the floor is 0.
            If _shape Is Nothing Then
                Return 0
            Else
                Return _shape.LayerKey \ 1000
            End If
        End Get
    End Property

    ''' <summary>
    ''' Owner keys are resolved through the TubingSystem collections, so Tubes and HeaderJoints must
    ''' be loaded first.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        Dim tmp As String

        tmp = XmlTools.GetValue(parent, "OwnerTubeKey")
        If tmp.Length > 0 Then
            Dim ownerTubeKey As Integer = CType(tmp, Integer)
            ' Uses the indexer directly, with no Contains check as in Comment.LoadXml, so the
            ' stored key is expected to exist in Tubes.
            _ownerTube = _ownerCollection.TubingSystem.Tubes(ownerTubeKey)
        Else
            _ownerTube = Nothing
        End If

        tmp = XmlTools.GetValue(parent, "OwnerHeaderJointKey")
        If tmp.Length > 0 Then
            Dim ownerHeaderJointKey As Integer = CType(tmp, Integer)
            _ownerHeaderJoint = _ownerCollection.TubingSystem.HeaderJoints(ownerHeaderJointKey)
            ' TryParse accepts the enum name that AppendXml writes. If it fails, the header joint
            ' owner is dropped and the point goes back to in1.
            If Not [Enum].TryParse(XmlTools.GetValue(parent, "OwnerHeaderJointFunctionPointKey"), _ownerHeaderJointPointKey) Then
                _ownerHeaderJoint = Nothing
                _ownerHeaderJointPointKey = HeaderJointFunctionPointKeys.in1
            End If
        Else
            _ownerHeaderJoint = Nothing
            _ownerHeaderJointPointKey = HeaderJointFunctionPointKeys.in1
        End If

        _direction = CType(XmlTools.GetValue(parent, "Direction"), EndCapDirectionKeys)
        _shape = Nothing
        If parent("Shape") IsNot Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"), Nothing)
            ' The picture comes from the document's ImageManager by a name derived from the
            ' direction, not from the stored shape. Any direction not listed keeps "endcap".
            Dim wImageName As String = "endcap"
            Select Case _direction
                Case EndCapDirectionKeys.down
                    wImageName = "endcap_down"
                Case EndCapDirectionKeys.up
                    wImageName = "endcap"
                Case EndCapDirectionKeys.left
                    wImageName = "endcap_left"
                Case EndCapDirectionKeys.right
                    wImageName = "endcap_right"
            End Select
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(wImageName)
            _shape.Tag = Me
        End If
    End Sub

    ''' <summary>
    ''' Writes one owner only, the tube before the header joint, which matches the precedence in
    ''' Import. The header joint point is written as its enum name for TryParse in LoadXml.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        If _ownerTube IsNot Nothing Then
            XmlTools.AppendValue(parent, "OwnerTubeKey", _ownerTube.Key.ToString)
        ElseIf _ownerHeaderJoint IsNot Nothing Then
            XmlTools.AppendValue(parent, "OwnerHeaderJointKey", _ownerHeaderJoint.Key.ToString)
            XmlTools.AppendValue(parent, "OwnerHeaderJointFunctionPointKey", _ownerHeaderJointPointKey.ToString)
        End If
        XmlTools.AppendValue(parent, "Direction", _direction)

        If _shape IsNot Nothing Then
            Dim parentShape As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(parentShape)
        End If

    End Sub

End Class

''' <summary>
''' Keyed collection of EndCap items that share one TubingSystem, built in the same way as Comments.
''' </summary>
<Serializable()> _
Public Class EndCaps
    Inherits SpgDocumentCountKeyCollectionBase(Of EndCaps, EndCap)

    ''' <summary>
    ''' As in Comments, this is left out of binary serialization and is Nothing after
    ''' deserialization until it is set again.
    ''' </summary>
    <NonSerialized()> Private _ts As TubingSystem = Nothing
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.エンドキャップ
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    ''' <summary>
    ''' Factory override: each created end cap is bound to this collection and so to its
    ''' TubingSystem.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New EndCap(Me, key)
    End Function

    ''' <summary>
    ''' アイテムコレクションを破棄する
    ''' </summary>
    Public Sub DisposeItems()
        ' Does nothing once disposed. Otherwise it clears each item's shape reference before
        ' disposing that item.
        If disposed Then
            Exit Sub
        End If
        For Each item As EndCap In items
            item.Shape = Nothing
            item.Dispose()
        Next

    End Sub

End Class
