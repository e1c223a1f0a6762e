' Models the rows of a controller address table and the control-wire drawing objects. It also
' holds a customer detail class and generic collection bases that tie collections and items to a
' Document. ControllerAddressItems builds each ControllerAddressItem through CreateItem, and each
' row can point at a linked device. Many column getters read from that device and fall back to
' their stored field only when the link is absent or of another kind. ControlWires carries the
' TubingSystem whose page hosts each wire's polyline shape; ControlWire creates, loads and imports
' shapes on that page and tags each shape back to its wire. The Document bases keep their Document
' reference until Dispose clears it.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports System.Xml
Imports System.Drawing

''' <summary>
''' Keyed collection of address rows. The base receives the document, and the extra constructor
''' argument is kept unchanged as LinkedObject for callers to read back.
''' </summary>
<Serializable()>
Public Class ControllerAddressItems
    Inherits SpgDocumentCountKeyCollectionBase(Of ControllerAddressItems, ControllerAddressItem)

    Sub New(ByVal document As Document, ByVal controller As Object)
        MyBase.New(document)
        Me._linkedObject = controller
    End Sub

    ''' <summary>
    ''' The base collection calls this factory for a new key, and each row is constructed with this
    ''' collection as its owner.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New ControllerAddressItem(Me, key)
    End Function

    ''' <summary>
    ''' Set only by the constructor. It is a separate field from the per-row LinkedObject of
    ''' ControllerAddressItem, and nothing in this class copies one to the other.
    ''' </summary>
    Private _linkedObject As Object = Nothing
    Public ReadOnly Property LinkedObject() As Object
        Get
            Return _linkedObject
        End Get
    End Property


End Class

''' <summary>
''' One row of the address table, with columns numbered by the existing column comments. FloorName,
''' RoomName, IndoorUnitSystemName, IndoorUnitName and TubingSystemName prefer data from
''' LinkedObject. The remaining columns are plain strings filled by their setters and by Import.
''' </summary>
<Serializable()>
Public Class ControllerAddressItem
    Inherits SpgDocumentCountKeyObjectItemBase(Of ControllerAddressItems, ControllerAddressItem)

    'TCC/LINKのアダプターアドレス最終位置
    Public Shared TCC_LINK_Adapter_SystemAddress As Integer = 31

#Region "AsTag"
    ''' <summary>
    ''' The device this row describes. Getters below cast it according to LinkedObjectType, so a
    ''' link whose type key disagrees with its real class makes those CType casts throw
    ''' InvalidCastException.
    ''' </summary>
    Private _LinkedObject As Object = Nothing
    Public Property LinkedObject() As Object
        Get
            Return _LinkedObject
        End Get
        Set(value As Object)
            _LinkedObject = value
        End Set
    End Property
    'リンクしてるObjectのタイプ
    Public ReadOnly Property LinkedObjectType() As ObjectTypeKeys
        Get
            ' Stays None for an unlinked row, so every Select Case on this value skips all device
            ' branches and the stored fields win.
            Dim objectType As ObjectTypeKeys = ObjectTypeKeys.None
            If Me.LinkedObject IsNot Nothing Then
                objectType = GlobalModule.GetObjectType(Me.LinkedObject)
            End If
            Return objectType
        End Get
    End Property

    ''' <summary>リンクしている室内機の番号(Order)。室内機でなければNothing</summary>
    Public Shared Function GetLineNumber(ByVal item As ControllerAddressItem) As Integer?
        ' TryCast gives Nothing for an unlinked row or any non-indoor device, which becomes an
        ' empty Integer?. For example, a row linked to an indoor unit with Order 7 returns 7.
        Dim iu As IndoorUnit = TryCast(item.LinkedObject, IndoorUnit)
        If iu Is Nothing Then Return Nothing
        Return iu.Order
    End Function
#End Region

#Region "1列目"
    '1列目 室内機番号
    Protected _indoorUnitNumber As String = ""
    Public Property IndoorUnitNumber() As String
        Get
            Return _indoorUnitNumber
        End Get
        Set(value As String)
            _indoorUnitNumber = value
        End Set
    End Property
    '2列目 階名称
    Protected _floorName As String = ""
    Public Property FloorName() As String
        Get
            ' Starts from the stored value and replaces it for the four device kinds that carry a
            ' floor name. With an outdoor unit, indoor unit, ventilator or LeakDetectorIF link, a
            ' value written through the setter stays hidden until the link is cleared or points at
            ' another kind.
            Dim str As String = _floorName
            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    str = CType(Me.LinkedObject, OutdoorUnit).FloorName
                Case ObjectTypeKeys.室内機
                    str = CType(Me.LinkedObject, IndoorUnit).FloorName
                Case ObjectTypeKeys.全熱交換ユニット
                    str = CType(Me.LinkedObject, Ventilator).FloorName
                Case ObjectTypeKeys.LeakDetectorIF
                    str = CType(Me.LinkedObject, LeakDetectorIF).FloorName
            End Select

            Return str
        End Get
        Set(value As String)
            _floorName = value
        End Set
    End Property
    '3列目 部屋名
    Protected _roomName As String = ""
    Public Property RoomName() As String
        Get
            ' Only indoor units, LeakDetectorIF and ventilators supply a room name. An
            ' outdoor-unit link falls through to the stored _roomName, unlike FloorName, which
            ' does read outdoor units.
            Dim str As String = _roomName
            If Me.LinkedObjectType = ObjectTypeKeys.室内機 Then
                str = CType(Me.LinkedObject, IndoorUnit).RoomName
            ElseIf Me.LinkedObjectType = ObjectTypeKeys.LeakDetectorIF Then
                str = CType(Me.LinkedObject, LeakDetectorIF).RoomName
            ElseIf Me.LinkedObjectType = ObjectTypeKeys.全熱交換ユニット Then
                str = CType(Me.LinkedObject, Ventilator).RoomName
            End If

            Return str
        End Get
        Set(value As String)
            _roomName = value
        End Set
    End Property
    '4列目 親機システム名称
    Private _OutdoorUnitSystemName As String = ""
    Public Property OutdoorUnitSystemName() As String
        Get
            Return _OutdoorUnitSystemName
        End Get
        Set(value As String)
            _OutdoorUnitSystemName = value
        End Set
    End Property
    '5列目 システム名
    Protected _indoorUnitSystemName As String = ""
    Public Property IndoorUnitSystemName() As String
        Get
            ' A linked indoor unit or ventilator supplies its DrawingNumber. Rows linked to
            ' any other type, or unlinked, return the field written by the setter and by
            ' Import.
            Dim str As String = _indoorUnitSystemName
            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室内機
                    'OL変換後
                    '変換後は、DrawingNumberが名称の中にあるため新しく設定したDrawingNumberを返すことにした
                    str = CType(Me.LinkedObject, IndoorUnit).DrawingNumber
                Case ObjectTypeKeys.全熱交換ユニット
                    str = CType(Me.LinkedObject, Ventilator).DrawingNumber
            End Select
            Return str
        End Get
        Set(value As String)
            _indoorUnitSystemName = value
        End Set
    End Property
    '6列目 親室内機番号 もしくは　連番号(Of ControllerAddressItem)
    Private _ParentIndoorUnitNumber As String = ""
    Public Property ParentIndoorUnitNumber() As String
        Get
            Return _ParentIndoorUnitNumber
        End Get
        Set(value As String)
            _ParentIndoorUnitNumber = value
        End Set
    End Property
    '7列目 グループアドレス
    Private _GroupAddress As String = ""
    ''' <summary>
    ''' Group, system, indoor-unit and centralization addresses are held as text; this class neither
    ''' parses nor range-checks them.
    ''' </summary>
    Public Property GroupAddress() As String
        Get
            Return _GroupAddress
        End Get
        Set(value As String)
            _GroupAddress = value
        End Set
    End Property
    '8列目 システムアドレス
    Private _SystemAddress As String = ""
    Public Property SystemAddress() As String
        Get
            Return _SystemAddress
        End Get
        Set(value As String)
            _SystemAddress = value
        End Set
    End Property
    '9列目   室内機アドレス
    Private _IndoorUnitAddress As String = ""
    Public Property IndoorUnitAddress() As String
        Get
            Return _IndoorUnitAddress
        End Get
        Set(value As String)
            _IndoorUnitAddress = value
        End Set
    End Property
    '10列目   集中アドレス
    Private _CentralizationAddress As String = ""
    Public Property CentralizationAddress() As String
        Get
            Return _CentralizationAddress
        End Get
        Set(value As String)
            _CentralizationAddress = value
        End Set
    End Property
    '11列目 システム名
    Private _SystemName As String = ""
    Public Property SystemName() As String
        Get
            Return _SystemName
        End Get
        Set(value As String)
            _SystemName = value
        End Set
    End Property
    '12列目 テナント名
    Private _TenantName As String = ""
    Public Property TenantName() As String
        Get
            Return _TenantName
        End Get
        Set(value As String)
            _TenantName = value
        End Set
    End Property
    '13列目 親機形名
    Private _OutdoorUnitName As String = ""
    Public Property OutdoorUnitName() As String
        Get
            Return _OutdoorUnitName
        End Get
        Set(value As String)
            _OutdoorUnitName = value
        End Set
    End Property
    '14列目 室内機形名
    Public ReadOnly Property IndoorUnitName() As String
        Get
            ' Read-only with no stored field. Unlinked rows and rows linked to outdoor units or
            ' ERVKits return an empty string, and Import does not carry this column.
            Dim str As String = ""

            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室内機
                    'OL変換後
                    '変換後は、カラムに形名を追加するため暫定対処
                    Dim iu As IndoorUnit = CType(Me.LinkedObject, IndoorUnit)
                    ' An indoor unit without a Master record falls back to GetModelName(False,
                    ' False).
                    If iu.Master IsNot Nothing Then
                        str = iu.Master.ModelName
                    Else
                        str = iu.GetModelName(False, False)
                    End If
                Case ObjectTypeKeys.LeakDetectorIF
                    str = CType(Me.LinkedObject, LeakDetectorIF).Master.ModelName
                Case ObjectTypeKeys.全熱交換ユニット
                    str = CType(Me.LinkedObject, Ventilator).Master.ModelName
            End Select
            Return str
        End Get
    End Property
    '15列目 LINE_No
    Private _LINE_No As String = ""
    Public Property LINE_No() As String
        Get
            Return _LINE_No
        End Get
        Set(value As String)
            _LINE_No = value
        End Set
    End Property
    '16列目 リレーインターフェースアドレス
    Private _RelayInterfaceAddress As String = ""
    Public Property RelayInterfaceAddress() As String
        Get
            Return _RelayInterfaceAddress
        End Get
        Set(value As String)
            _RelayInterfaceAddress = value
        End Set
    End Property

    Public ReadOnly Property TubingSystemName() As String
        Get
            ' Computed on every call. Outdoor, indoor and LeakDetectorIF links give their
            ' TubingSystem's Text. Ventilators and ERVKits get a fixed English marker only when
            ' their Address reports a group header for them, and an empty string otherwise.
            Dim tubingName As String = String.Empty

            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    tubingName = CType(Me.LinkedObject, OutdoorUnit).TubingSystem.Text
                Case ObjectTypeKeys.室内機
                    tubingName = CType(Me.LinkedObject, IndoorUnit).TubingSystem.Text
                Case ObjectTypeKeys.LeakDetectorIF
                    tubingName = CType(Me.LinkedObject, LeakDetectorIF).TubingSystem.Text
                Case ObjectTypeKeys.全熱交換ユニット
                    Dim vt As Ventilator = CType(Me.LinkedObject, Ventilator)
                    If vt.Address.GetGroupHeader(vt) IsNot Nothing Then
                        tubingName = "The last line of the list."
                    End If
                Case ObjectTypeKeys.ERVKit
                    Dim kit As ERVKit = CType(Me.LinkedObject, ERVKit)
                    If kit.Address.GetGroupHeader(kit) IsNot Nothing Then
                        tubingName = "The last line of the list."
                    End If
            End Select
            Return tubingName
        End Get
    End Property
#End Region


    '特殊プロパティー -------------------------------------------------------------------
    'グループ名(名称)の取得
    Public ReadOnly Property GetGroupName() As String
        Get
            ' Unlinked rows, outdoor units and LeakDetectorIF rows all return an empty string; the
            ' other three kinds return their own GroupName unchanged.
            Dim str As String = ""
            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    '親機にはグループがない
                    str = ""
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = CType(Me.LinkedObject, IndoorUnit)
                    str = iu.GroupName
                Case ObjectTypeKeys.LeakDetectorIF
                    'LD_IFにはグループ概念がない
                    str = ""
                Case ObjectTypeKeys.全熱交換ユニット
                    Dim vt As Ventilator = CType(Me.LinkedObject, Ventilator)
                    str = vt.GroupName
                Case ObjectTypeKeys.ERVKit
                    Dim kit As ERVKit = CType(Me.LinkedObject, ERVKit)
                    str = kit.GroupName
            End Select
            Return str
        End Get
    End Property

    ''' <summary>
    ''' Resolves the unit heading obj's control group, independently of this row's own LinkedObject.
    ''' It returns Nothing for Nothing, outdoor units, LeakDetectorIF and any unlisted type. For
    ''' indoor units, ventilators and ERVKits, the result depends on their GroupControl.
    ''' </summary>
    Public Function GetGroupHeader(ByVal obj As Object) As Object
        Dim header As Object = Nothing
        Dim groupName As String = ""
        ' This starting value is overwritten in every branch that reaches the second Select Case,
        ' so it never decides the result.
        Dim groupControl As GlobalModule.GroupControlStats = GlobalModule.GroupControlStats.Header
        Dim Groups As IndoorUnitGroups = Nothing

        If obj Is Nothing Then
            Return header
        End If

        Dim HeaderIU As Object = Nothing

        Select Case True
            Case TypeOf obj Is OutdoorUnit
                Return header
            Case TypeOf obj Is IndoorUnit
                Dim iu As IndoorUnit = CType(obj, IndoorUnit)
                groupName = iu.GroupName
                groupControl = iu.GroupControl
                ' Indoor units reach the group table through their TubingSystem's Document,
                ' whereas ventilators and ERVKits use their own Document property.
                Groups = iu.TubingSystem.Document.IndoorUnitGroups
            Case TypeOf obj Is LeakDetectorIF
                Return header
            Case TypeOf obj Is Ventilator
                Dim vt As Ventilator = CType(obj, Ventilator)
                groupName = vt.GroupName
                groupControl = vt.GroupControl
                Groups = vt.Document.IndoorUnitGroups
            Case TypeOf obj Is ERVKit
                Dim kit As ERVKit = CType(obj, ERVKit)
                groupName = kit.GroupName
                groupControl = kit.GroupControl
                Groups = kit.Document.IndoorUnitGroups
            Case Else
                Return header
        End Select

        ' Header and Individual both return obj itself. A Follwer asks the group table for the
        ' header of its group name, passing -1 as the second argument, and yields Nothing when no
        ' table is available. Any other GroupControl value leaves header as Nothing.
        Select Case groupControl
            Case GlobalModule.GroupControlStats.Header
                header = obj
            Case GlobalModule.GroupControlStats.Follwer
                If Groups IsNot Nothing Then
                    HeaderIU = Groups.GetHeaderUnit(groupName, -1)
                End If
                header = HeaderIU
            Case GlobalModule.GroupControlStats.Individual
                header = obj
        End Select
        Return header

    End Function

    Public ReadOnly Property Order() As Integer
        Get
            ' Puts each linked kind on one integer scale: outdoor units use IndexOf, indoor units
            ' their Order, ventilators and ERVKits Order + 1000, and LeakDetectorIF Order + 1500.
            ' For example, Order 12 gives 12 for an indoor unit, 1012 for a ventilator and 1512
            ' for a LeakDetectorIF. A ventilator and an ERVKit with equal Order give the same
            ' value, and an unlinked row gives 0.
            Dim orderValue As Integer = 0

            Select Case Me.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    orderValue = CType(Me.LinkedObject, OutdoorUnit).IndexOf
                Case ObjectTypeKeys.室内機
                    orderValue = CType(Me.LinkedObject, IndoorUnit).Order
                Case ObjectTypeKeys.LeakDetectorIF
                    orderValue = CType(Me.LinkedObject, LeakDetectorIF).Order + 1500 '3000台まで配列
                Case ObjectTypeKeys.全熱交換ユニット
                    orderValue = CType(Me.LinkedObject, Ventilator).Order + 1000 '2000台まで配列
                Case ObjectTypeKeys.ERVKit
                    orderValue = CType(Me.LinkedObject, ERVKit).Order + 1000 '2000台まで配列
            End Select

            Return orderValue
        End Get
    End Property
    'end 特殊プロパティー -------------------------------------------------------------------

    Public Overrides Sub Import(item As ControllerAddressItem)
        ' Base content is copied first, then each writable column. Values are read through the
        ' source's getters, so for a linked source FloorName, RoomName and IndoorUnitSystemName
        ' store the linked device's current text rather than the source's stored fields.
        MyBase.Import(item)

        Me.RelayInterfaceAddress = item.RelayInterfaceAddress
        Me.LINE_No = item.LINE_No
        Me.OutdoorUnitName = item.OutdoorUnitName
        Me.TenantName = item.TenantName
        Me.SystemName = item.SystemName
        Me.CentralizationAddress = item.CentralizationAddress
        Me.IndoorUnitAddress = item.IndoorUnitAddress
        Me.SystemAddress = item.SystemAddress
        Me.GroupAddress = item.GroupAddress
        Me.ParentIndoorUnitNumber = item.ParentIndoorUnitNumber
        Me.IndoorUnitSystemName = item.IndoorUnitSystemName
        Me.OutdoorUnitSystemName = item.OutdoorUnitSystemName
        Me.RoomName = item.RoomName
        Me.FloorName = item.FloorName
        Me.IndoorUnitNumber = item.IndoorUnitNumber
        ' The link is assigned last, so this row ends up pointing at the same device as the
        ' source, and its derived getters again prefer that device's data.
        Me.LinkedObject = item.LinkedObject
    End Sub


    Public Sub New(ownerCollection As ControllerAddressItems, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Only base content is read back. None of the column fields or LinkedObject are restored from
    ''' XML by this override, matching AppendXml below, which writes only base content.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
    End Sub

    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
    End Sub
End Class


''' <summary>
''' One control wire, with a type, floor key, two pin points, a colour and an optional polyline
''' shape on the owner's TubingSystem page. AppendXml writes the pins and colour as attributes, and
''' TakeInShapeParam refreshes them from the shape.
''' </summary>
<Serializable()> _
Public Class ControlWire
    Inherits SpgDocumentCountKeyObjectItemBase(Of ControlWires, ControlWire)

    ''' <summary>操作配線線分の接続点と接続線分の接続点の座標をチェックし一致する座標
    ''' </summary>
    ''' <param name="checkWire">接続点を取得する操作配線</param>
    ''' <param name="connectPoint">取得した接続点</param>
    ''' <returns>True:取得成功、False:取得失敗</returns>
    ''' <remarks></remarks>
    Public Function GetConnectionPoint(ByVal checkWire As ControlWire, ByRef connectPoint As SdoPoint) As Boolean
        ' Compares only the first two vertices of each shape, in the order start-start, start-end,
        ' end-start, end-end. The first pair that CompareTo reports equal wins, and connectPoint
        ' receives this wire's vertex. A missing shape on either side returns False before any
        ' vertex is read, and on False connectPoint keeps whatever the caller passed.
        If Me.Shape Is Nothing Then
            Return False
        End If

        If checkWire Is Nothing OrElse checkWire.Shape Is Nothing Then
            Return False
        End If

        ' For example, this wire (0,0)-(100,0) against checkWire (100,0)-(100,50) fails the first
        ' two tests and matches on the third, giving (100,0).
        If Me.Shape.Vertexes.Item(0).CompareTo(checkWire.Shape.Vertexes.Item(0)) = 0 Then
            '始点と始点の比較
            connectPoint = Me.Shape.Vertexes.Item(0)
            Return True

        ElseIf Me.Shape.Vertexes.Item(0).CompareTo(checkWire.Shape.Vertexes.Item(1)) = 0 Then
            '始点と終点
            connectPoint = Me.Shape.Vertexes.Item(0)
            Return True

        ElseIf Me.Shape.Vertexes.Item(1).CompareTo(checkWire.Shape.Vertexes.Item(0)) = 0 Then
            '終点と始点の比較
            connectPoint = Me.Shape.Vertexes.Item(1)
            Return True

        ElseIf Me.Shape.Vertexes.Item(1).CompareTo(checkWire.Shape.Vertexes.Item(1)) = 0 Then
            '終点と終点の比較
            connectPoint = Me.Shape.Vertexes.Item(1)
            Return True
        Else
            Return False
        End If

    End Function

#Region "オリジナル変数"
    ''' <summary>
    ''' Defaults to U1U2, the type LoadXml forces to a solid line style.
    ''' </summary>
    Private _type As GlobalModule.ControlWireTypeKeys = GlobalModule.ControlWireTypeKeys.U1U2
#End Region

#Region "非保存変数"
    ''' <summary>
    ''' Zero until set, and also zero when LoadXml finds no FloorKey attribute.
    ''' </summary>
    Private _floorKey As Integer = 0
    ''' <summary>
    ''' Polyline on the owner's TubingSystem page; Import and LoadXml set its Tag back to this wire
    ''' whenever they fill it.
    ''' </summary>
    Private _shape As SdoPolylineShape = Nothing
#End Region

    Public Sub New(ownerCollection As ControlWires, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Overloads Sub Import(item As ControlWire)
        ' Convenience overload that always imports the shape as well.
        Me.Import(item, True)
    End Sub

    Public Overloads Sub Import(item As ControlWire, shapeImport As Boolean)
        ' Copies the scalar state first; CadPin1 and CadPin2 are not part of the copy.
        MyBase.Import(item)

        Me._type = item.Type
        Me._floorKey = item.FloorKey
        Me._pin1 = item.Pin1
        Me._pin2 = item.Pin2
        Me._lineColor = item.LineColor

        ' With shapeImport False, or a source without a shape, this wire's own shape is left as it
        ' was. Otherwise an existing shape is reused and overwritten, and a new right-angle
        ' polyline is added to the owner's TubingSystem page only when none exists. This path
        ' needs the owner collection to have a TubingSystem.
        If shapeImport = True AndAlso item.Shape IsNot Nothing Then
            If Me._shape Is Nothing Then
                Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
            End If
            Me._shape.Import(item.Shape)
            ' Refresh follows the geometry import, and the Tag is set to this wire so the shape
            ' maps back here rather than to the source.
            Me._shape.Refresh()
            Me._shape.Tag = Me
        End If

    End Sub

    ''' <summary>
    ''' Assigning through this property stores the reference only; unlike Import and LoadXml, it
    ''' does not set the shape's Tag.
    ''' </summary>
    Public Property Shape() As SdoPolylineShape
        Get
            Return Me._shape
        End Get
        Set(ByVal value As SdoPolylineShape)
            Me._shape = value
        End Set
    End Property
    Public Property Type() As GlobalModule.ControlWireTypeKeys
        Get
            Return _type
        End Get
        Set(ByVal value As GlobalModule.ControlWireTypeKeys)
            _type = value
        End Set
    End Property
    Public Property FloorKey() As Integer
        Get
            Return Me._floorKey
        End Get
        Set(ByVal value As Integer)
            Me._floorKey = value
        End Set
    End Property


    ''' <summary>
    ''' The endpoints are stored apart from the shape and match its first two vertices only right
    ''' after TakeInShapeParam.
    ''' </summary>
    Private _pin1 As SdoPoint
    Public Property Pin1() As SdoPoint
        Get
            Return _pin1
        End Get
        Set(ByVal value As SdoPoint)
            _pin1 = value
        End Set
    End Property

    Private _pin2 As SdoPoint
    Public Property Pin2() As SdoPoint
        Get
            Return _pin2
        End Get
        Set(ByVal value As SdoPoint)
            _pin2 = value
        End Set
    End Property

    ''' <summary>
    ''' Alpha is not persisted: AppendXml writes R, G and B, and LoadXml rebuilds an opaque colour
    ''' with Color.FromArgb(r, g, b).
    ''' </summary>
    Private _lineColor As Color
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As Color)
            _lineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Held in memory only; neither XML method nor Import reads or writes CadPin1 or CadPin2.
    ''' </summary>
    Private _cadPin1 As SdoPoint
    Public Property CadPin1() As SdoPoint
        Get
            Return _cadPin1
        End Get
        Set(ByVal value As SdoPoint)
            _cadPin1 = value
        End Set
    End Property

    Private _cadPin2 As SdoPoint
    Public Property CadPin2() As SdoPoint
        Get
            Return _cadPin2
        End Get
        Set(ByVal value As SdoPoint)
            _cadPin2 = value
        End Set
    End Property


    Public Sub TakeInShapeParam()
        ' Call this after the shape is edited and before AppendXml, because the x1..y2 and R, G, B
        ' attributes are written from these properties rather than from the shape. Without a
        ' shape, nothing changes.
        If Me.Shape IsNot Nothing Then
            Me.Pin1 = Me.Shape.Vertexes.Item(0)
            Me.Pin2 = Me.Shape.Vertexes.Item(1)
            Me.LineColor = Me.Shape.LineColor
        End If

    End Sub

    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        Me._type = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "Type")), GlobalModule.ControlWireTypeKeys)
        Me._floorKey = XmlTools.GetAttributeValue(parent, "FloorKey", 0)
        ' Each of these attributes defaults to 0, so an element missing them loads with floor 0,
        ' both pins at (0,0) and a black colour.
        Dim pin1_X As Integer = XmlTools.GetAttributeValue(parent, "x1", 0)
        Dim pin1_Y As Integer = XmlTools.GetAttributeValue(parent, "y1", 0)
        Dim pin2_X As Integer = XmlTools.GetAttributeValue(parent, "x2", 0)
        Dim pin2_Y As Integer = XmlTools.GetAttributeValue(parent, "y2", 0)
        Dim r As Integer = XmlTools.GetAttributeValue(parent, "R", 0)
        Dim g As Integer = XmlTools.GetAttributeValue(parent, "G", 0)
        Dim b As Integer = XmlTools.GetAttributeValue(parent, "B", 0)
        Me._pin1 = New SdoPoint(pin1_X, pin1_Y)
        Me._pin2 = New SdoPoint(pin2_X, pin2_Y)
        Me._lineColor = Color.FromArgb(r, g, b)

        'Shape
        Me._shape = Nothing
        ' Any previous shape reference is dropped first, so an element without a Shape child
        ' leaves the wire shapeless. When the child is present, it is added to the owner's
        ' TubingSystem page, tagged back to this wire and initialized in control-wire input mode.
        If parent.Item("Shape") IsNot Nothing Then
            Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing) '変換不要

            Me._shape.Tag = Me
            Me._ownerCollection.TubingSystem.InitializeSpgSdoPolylineShape(Me._shape, GlobalModule.InputModeTypes.操作配線, 0)

            ' Runs after initialization, so for U1U2 wires the solid style is the one left in
            ' place.
            If Me._type = GlobalModule.ControlWireTypeKeys.U1U2 Then
                Me._shape.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
            End If

        End If

    End Sub

    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' Writes the counterpart of LoadXml: the type as its integer value, the floor key, the
        ' pins, the colour bytes and, when a shape exists, the shape under a Shape child element.
        XmlTools.AppendValue(parent, "Type", CInt(Me._type).ToString())
        XmlTools.AppendValue(parent, "FloorKey", Me._floorKey.ToString())
        XmlTools.AppendValue(parent, "x1", Me.Pin1.X)
        XmlTools.AppendValue(parent, "y1", Me.Pin1.Y)
        XmlTools.AppendValue(parent, "x2", Me.Pin2.X)
        XmlTools.AppendValue(parent, "y2", Me.Pin2.Y)
        XmlTools.AppendValue(parent, "R", Me.LineColor.R.ToString())
        XmlTools.AppendValue(parent, "G", Me.LineColor.G.ToString())
        XmlTools.AppendValue(parent, "B", Me.LineColor.B.ToString())

        If Me._shape IsNot Nothing Then
            Dim ele As XmlElement = XmlTools.AppendElement(parent, "Shape")
            Me._shape.AppendXml(ele)
        End If


    End Sub

End Class

''' <summary>
''' Collection of control wires for one TubingSystem. Its object type is set to the control-wire key
''' on construction, and CreateItem builds each wire with this collection as owner.
''' </summary>
<Serializable()> _
Public Class ControlWires
    Inherits SpgDocumentCountKeyCollectionBase(Of ControlWires, ControlWire)

#Region "変数"
    ''' <summary>
    ''' Marked NonSerialized, so after binary deserialization this field is Nothing, while shape
    ''' creation in ControlWire.Import and LoadXml requires it.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return Me._ts
        End Get
    End Property
#End Region

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        Me._objectType = ObjectTypeKeys.操作配線
        Me._ts = ts

    End Sub

    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New ControlWire(Me, key)
    End Function

    Public Sub DisposeItems()
        ' Returns at once on a disposed collection. Otherwise, each wire's Shape reference is
        ' cleared before the wire itself is disposed; the wires are not removed from the
        ' collection.
        If disposed Then
            Return
        End If

        Dim ctrlWire As ControlWire
        For Each ctrlWire In items
            ctrlWire.Shape = Nothing
            ctrlWire.Dispose()
        Next
    End Sub


End Class


''' <summary>
''' Plain holder for client and site contact details, with no validation, XML or Import support.
''' Unlike the other classes here, it carries no Serializable attribute.
''' </summary>
Public Class CustomerList


    Private _Name As String = ""
    Private _ClientAddress1 As String = ""
    Private _ClientAddress2 As String = ""
    Private _ClientAddress3 As String = ""
    Private _ClientAddress4 As String = ""
    Private _ClientAddress5 As String = ""
    Private _Contact As String = ""
    Private _MainTelNo As String = ""
    Private _ClientEmail As String = ""
    Private _SiteName As String = ""
    Private _SiteAddress1 As String = ""
    Private _SiteAddress2 As String = ""
    Private _SiteAddress3 As String = ""
    Private _SiteAddress4 As String = ""
    Private _SiteAddress5 As String = ""
    Private _SiteContact As String = ""
    Private _SiteContactTelNo As String = ""
    Private _SiteEmail As String = ""

    ''' <summary>
    ''' The public names use a Customer prefix while the backing fields use Client or Site. Each
    ''' property only reads and writes its own field, and each field starts as an empty string.
    ''' </summary>
    Public Property CustomerName() As String
        Get

            Return _Name

        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Addresses are kept as five free-text lines per party, separately for the client and for the
    ''' site.
    ''' </summary>
    Public Property CustomerAddress1() As String
        Get

            Return _ClientAddress1

        End Get
        Set(ByVal value As String)
            _ClientAddress1 = value
        End Set
    End Property

    Public Property CustomerAddress2() As String
        Get

            Return _ClientAddress2

        End Get
        Set(ByVal value As String)
            _ClientAddress2 = value
        End Set
    End Property

    Public Property CustomerAddress3() As String
        Get

            Return _ClientAddress3

        End Get
        Set(ByVal value As String)
            _ClientAddress3 = value
        End Set
    End Property

    Public Property CustomerAddress4() As String
        Get

            Return _ClientAddress4

        End Get
        Set(ByVal value As String)
            _ClientAddress4 = value
        End Set
    End Property

    Public Property CustomerAddress5() As String
        Get

            Return _ClientAddress5

        End Get
        Set(ByVal value As String)
            _ClientAddress5 = value
        End Set
    End Property

    Public Property CustomerContact() As String
        Get

            Return _Contact

        End Get
        Set(ByVal value As String)
            _Contact = value
        End Set
    End Property

    Public Property CustomerMainTelNo() As String
        Get
            Return _MainTelNo
        End Get
        Set(ByVal value As String)
            _MainTelNo = value
        End Set
    End Property

    Public Property CustomerClientEmail() As String
        Get
            Return _ClientEmail
        End Get
        Set(ByVal value As String)
            _ClientEmail = value
        End Set
    End Property

    Public Property CustomerSiteName() As String
        Get
            Return _SiteName
        End Get
        Set(ByVal value As String)
            _SiteName = value
        End Set
    End Property

    Public Property CustomerSiteAddress1() As String
        Get
            Return _SiteAddress1
        End Get
        Set(ByVal value As String)
            _SiteAddress1 = value
        End Set
    End Property

    Public Property CustomerSiteAddress2() As String
        Get
            Return _SiteAddress2
        End Get
        Set(ByVal value As String)
            _SiteAddress2 = value
        End Set
    End Property

    Public Property CustomerSiteAddress3() As String
        Get
            Return _SiteAddress3
        End Get
        Set(ByVal value As String)
            _SiteAddress3 = value
        End Set
    End Property

    Public Property CustomerSiteAddress4() As String
        Get
            Return _SiteAddress4
        End Get
        Set(ByVal value As String)
            _SiteAddress4 = value
        End Set
    End Property

    Public Property CustomerSiteAddress5() As String
        Get
            Return _SiteAddress5
        End Get
        Set(ByVal value As String)
            _SiteAddress5 = value
        End Set
    End Property

    ''' <summary>
    ''' Site contact, phone and email mirror the client-side contact, phone and email fields above.
    ''' </summary>
    Public Property CustomerSiteContact() As String
        Get
            Return _SiteContact
        End Get
        Set(ByVal value As String)
            _SiteContact = value
        End Set
    End Property

    Public Property CustomerSiteContactTelNo() As String
        Get
            Return _SiteContactTelNo
        End Get
        Set(ByVal value As String)
            _SiteContactTelNo = value
        End Set
    End Property

    Public Property CustomerSiteEmail() As String
        Get
            Return _SiteEmail
        End Get
        Set(ByVal value As String)
            _SiteEmail = value
        End Set
    End Property


End Class

''' <summary>
''' The self-referencing type parameters let the base classes expose members typed as the concrete
''' collection and item. This layer adds only a Document reference.
''' </summary>
<Serializable()> _
Public MustInherit Class DocumentCountKeyCollectionBase(Of TCollection As DocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As DocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits CountKeyCollectionBase(Of TCollection, TItem)

#Region "変数"
    <NonSerialized()> _
    Protected _document As Document = Nothing
    Public ReadOnly Property Document() As Document
        Get
            Return Me._document
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Passes 1 as the base's startKey argument.
    ''' </summary>
    Public Sub New(document As Document)
        Me.New(document, 1)
    End Sub

    Public Sub New(ByVal document As Document, ByVal startKey As Integer)
        MyBase.New(startKey)

        Me._document = document
    End Sub

    ''' <summary>
    ''' A repeat call returns at once. The first call drops the Document reference before the base
    ''' Dispose runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposed Then
            Return
        End If

        Me._document = Nothing

        MyBase.Dispose(disposing)
    End Sub
End Class


''' <summary>
''' Item counterpart of the collection base above; it reaches its Document only through its owner
''' collection.
''' </summary>
<Serializable()> _
Public MustInherit Class DocumentCountKeyObjectItemBase(Of TCollection As DocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As DocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits CountKeyObjectItemBase(Of TCollection, TItem)

    Public Sub New(ownerCollection As TCollection, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than throwing when the item has no owner or the owner has no
    ''' Document, for example after the owner's Dispose cleared it.
    ''' </summary>
    Public ReadOnly Property Document() As Document
        Get
            If Me._ownerCollection IsNot Nothing AndAlso Me._ownerCollection.Document IsNot Nothing Then
                Return Me.OwnerCollection.Document
            Else
                Return Nothing
            End If
        End Get
    End Property
End Class

<Serializable()> _
Public MustInherit Class DocumentDataCountKeyCollectionBase(Of TCollection As DocumentDataCountKeyCollectionBase(Of TCollection, TItem), TItem As DocumentDataCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DataCountKeyCollectionBase(Of TCollection, TItem)

#Region "変数"
    <NonSerialized()> _
    Protected _document As Document = Nothing
    Public ReadOnly Property Document() As Document
        Get
            Return Me._document
        End Get
    End Property
#End Region

    ''' <summary>
    ''' There is no explicit MyBase.New, so the base's parameterless constructor runs and no start
    ''' key is passed, unlike DocumentCountKeyCollectionBase.
    ''' </summary>
    Public Sub New(document As Document)
        Me._document = document
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposed Then
            Return
        End If

        Me._document = Nothing

        MyBase.Dispose(disposing)
    End Sub
End Class

<Serializable()> _
Public MustInherit Class DocumentDataCountKeyObjectItemBase(Of TCollection As DocumentDataCountKeyCollectionBase(Of TCollection, TItem), TItem As DocumentDataCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DataCountKeyObjectItemBase(Of TCollection, TItem)

    Public Sub New(ownerCollection As TCollection, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Only the owner is null-checked here; a disposed owner yields Nothing through its own cleared
    ''' Document.
    ''' </summary>
    Public ReadOnly Property Document() As Document
        Get
            If Me.OwnerCollection Is Nothing Then
                Return Nothing
            Else
                Return Me.OwnerCollection.Document
            End If
        End Get
    End Property
End Class

''' <summary>
''' TKey must be a value type. The Document handling matches the other collection bases.
''' </summary>
<Serializable()> _
Public MustInherit Class DocumentFixedKeyCollectionBase(Of TCollection As DocumentFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
    Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region "変数"
    <NonSerialized()> _
    Protected _document As Document = Nothing
    Public ReadOnly Property Document() As Document
        Get
            Return Me._document
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Like the data variant, this relies on the base's parameterless constructor.
    ''' </summary>
    Public Sub New(document As Document)
        Me._document = document
    End Sub

    ''' <summary>
    ''' Follows the same order as the other bases: skip when already disposed, clear Document, then
    ''' dispose the base.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposed Then
            Return
        End If
        Me._document = Nothing

        MyBase.Dispose(disposing)
    End Sub
End Class
