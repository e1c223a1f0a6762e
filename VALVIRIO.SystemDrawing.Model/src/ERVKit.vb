' Models one ERV kit placed in a tubing system, and the per-system collection that owns these
' kits. Each kit holds references into master data (FixedDatas), a drawing shape on the system's
' page, a room, fan speed, group-control settings, remote controllers, a schedule timer and a
' controller address. LoadXml and AppendXml round-trip the state under matching element names, and
' Import copies it from another kit. RefreshAddresses derives the address fields from the group
' settings, searching this collection first and then the indoor units of the sibling tubing
' systems. ERVKits.LoadXml rebuilds the collection from XML and keeps only kits whose master key
' resolves.
Imports VALVIRIO
Imports VALVIRIO.SystemDrawing
Imports Belnedex.DrawingObjects
Imports System.Xml

''' <summary>
''' 全熱交換器タイプの入出力キットを表すクラス
''' </summary>
<Serializable> _
Public Class ERVKit
    Inherits SpgDocumentCountKeyObjectItemBase(Of ERVKits, ERVKit)
    '▼2013/4/11 12-63 追加------------------------------------------------------------ここから
    Private _master As FixedERVKit = Nothing
    ''' <summary>
    ''' LoadXml fills both fields, taking the division from the resolved master. Import copies both
    ''' references from the source kit. The Master setter changes only _master, so a caller that
    ''' swaps masters must update MasterDivision as well.
    ''' </summary>
    Private _masterDivision As FixedERVKitDivision = Nothing
    '▲------------------------------------------------------------------------------ここまで

    <NonSerialized()> Private _shape As SdoImageShape = Nothing

    ''2013/5/29 番号システム変更-----------------------------------------
    Private _order As Integer
    '--------------------------------------------------------------------
    '▼2012/10/22 到達距離NG交換-----------------------------------------------
    Private _unitName As String = "" '空調機識別名
    ''' <summary>
    ''' Is loaded from, saved to and imported under its own XML value, but the DrawingNumber
    ''' property reads and writes _unitName instead, so this field is reached only by LoadXml,
    ''' AppendXml and Import.
    ''' </summary>
    Private _drawingNumber As String = "" '通り芯
    '▲------------------------------------------------------------------------------------
    Private _room As Room = Nothing     'かかわり同℃があるルームへの参照
    ''' <summary>
    ''' Stays High until a master is first assigned to a newly constructed kit through Master, which
    ''' then applies the project default. LoadXml passes the current value as the fallback when the
    ''' FanSpeed value is absent.
    ''' </summary>
    Private _fanSpeed As FanSpeeds = FanSpeeds.High
    Private _fanSpeedDetail As FanSpeedcoefficient = Nothing
    '2012/10/18--------------------------------------------------
    Private _rmControllers As List(Of FixedRemoteController) = Nothing
    ' リモートコントローラー
    '--------------------------------------------------------------------

    Private _isGroupParent As Boolean = False '   True:グループの親（代表）　False : 子
    ''' <summary>
    ''' Read by RefreshAddresses only when _groupName is not empty: Header gives group address "1",
    ''' Follwer gives "2", and anything else leaves "0".
    ''' </summary>
    Private _groupControl As GroupControlStats = GroupControlStats.Individual '2013/04/15 add
    Private _groupName As String = "" '   グルーピングコントロール名（連動時の識別名）

    Private _elevation As Decimal = 0D

    '2015/11/26 連動アドレス設定＆吹出風量追加-----------------------------------------------
    Private _address As ControllerAddressItem = Nothing   '連動アドレス
    ''' <summary>
    ''' Resolved from FixedDatas.CentralControllers by key. AppendXml writes key "0" when this is
    ''' Nothing, and LoadXml skips the lookup for that key.
    ''' </summary>
    Private _scheduleTimer As FixedCentralController = Nothing  'スケジュールタイマーへの参照
    ''' <summary>
    ''' True from construction until the first non-Nothing assignment through Master, so the project
    ''' default fan speed is applied at most once per kit.
    ''' </summary>
    Private _isNew As Boolean = False
    ''' <summary>吹出風量</summary>
    Private _airVolume As Decimal = 0
    'ヒーター関連追加
    ''' <summary>ヒーター接続可否</summary>
    Private _heaterConnectable As Boolean = False
    ''' <summary>ヒーター容量⇒ヒータータイプ名(_single_38_E)</summary>
    Private _heaterCapacity As Decimal = 0
    ''' <summary>
    ''' Creates the address, fan speed detail and controller list up front. LoadXml writes into
    ''' _address, RefreshAddresses writes through Address, and both Import and LoadXml clear the
    ''' list, all without null checks.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As ERVKits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        _address = New ControllerAddressItem(Nothing, 0)
        _fanSpeedDetail = New FanSpeedcoefficient(Nothing)

        _rmControllers = New List(Of FixedRemoteController)
        _isNew = True
    End Sub

    ''' <summary>
    ''' A first non-Nothing assignment on a new kit applies the document's default fan speed.
    ''' Example: new kit, Master = A sets FanSpeed from the document; a later Master = B, or Nothing
    ''' followed by C, leaves FanSpeed as it is.
    ''' </summary>
    Public Property Master() As FixedERVKit
        Get
            Return _master
        End Get
        Set(value As FixedERVKit)
            Dim dataChangedFlag As Boolean = False
            Dim projectDefaultFlag As Boolean = False
            If _master Is Nothing AndAlso value IsNot Nothing Then
                dataChangedFlag = True
                If _isNew Then
                    projectDefaultFlag = True
                    _isNew = False
                End If

            ElseIf _master IsNot value Then
                dataChangedFlag = True
            End If

            ' Must be stored before SetProjectDefaultFanSpeed runs, because that method reads
            ' _master.FanSpeeds.
            _master = value
            ' If the kit has no owner collection at this point, _isNew has already been cleared,
            ' so the default is never applied by a later assignment either.
            If projectDefaultFlag AndAlso _ownerCollection IsNot Nothing Then
                SetProjectDefaultFanSpeed(_ownerCollection.Document)
            End If
        End Set
    End Property

    Public Property MasterDivision() As FixedERVKitDivision
        Get
            Return _masterDivision
        End Get
        Set(value As FixedERVKitDivision)
            _masterDivision = value
        End Set
    End Property

    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(value As SdoImageShape)
            ' Only replaces the reference. DisposeItems uses this setter to drop the shape before
            ' disposing the kit.
            _shape = value
        End Set
    End Property

    Public Property Order() As Integer
        Get
            Return _order
        End Get
        Set(value As Integer)
            _order = value
        End Set
    End Property

    '▼2012/10/22 到達距離NG交換---------------------------------------------
    '空調機識別名
    Public Property UnitName() As String
        Get
            Return _unitName
        End Get
        Set(value As String)
            _unitName = value
        End Set
    End Property

    '2014/06/20----------------------------------------------------------
    '通り芯
    Public Property DrawingNumber() As String
        Get
            ' DrawingNumber and UnitName share one value in both directions.
            Return UnitName
        End Get
        Set(value As String)
            UnitName = value
        End Set
    End Property
    '------------------------------------------------------------------------------------
    Public Property Room() As Room
        Get
            ' Re-validates the cached room against the owning tubing system on every read. If the
            ' key is gone, the cache is cleared; if another object now holds the key, the cache is
            ' rebound to it. Example: room key 5 replaced by a new Room with key 5 makes this
            ' return the new object. Without an owner or a tubing system, the stored reference is
            ' returned unchecked.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing AndAlso _room IsNot Nothing Then
                If Not _ownerCollection.TubingSystem.Rooms.Contains(_room.Key) Then
                    _room = Nothing
                ElseIf _ownerCollection.TubingSystem.Rooms(_room.Key) IsNot _room Then
                    _room = _ownerCollection.TubingSystem.Rooms(_room.Key)
                End If
            End If
            Return _room
        End Get
        Set(value As Room)
            _room = value
        End Set
    End Property
    '▲------------------------------------------------------------------------------------
    Public ReadOnly Property FloorName() As String
        Get
            ' This and RoomName read through the Room getter, so they get its re-check.
            If Room IsNot Nothing AndAlso Room.Floor IsNot Nothing Then
                Return Room.Floor.FloorName
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns "" rather than Nothing when there is no room, which matches FloorName.
    ''' </summary>
    Public ReadOnly Property RoomName() As String
        Get
            If Room IsNot Nothing Then
                Return Room.RoomName
            End If
            Return ""
        End Get
    End Property

    Public Property FanSpeed() As FanSpeeds
        Get
            Return _fanSpeed
        End Get
        Set(value As FanSpeeds)
            _fanSpeed = value
        End Set
    End Property

    Public Property FanSpeedDetail() As FanSpeedcoefficient
        Get
            Return _fanSpeedDetail
        End Get
        Set(value As FanSpeedcoefficient)
            _fanSpeedDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only only as a reference. Callers receive the live list and can change it, as LoadXml
    ''' does through this property.
    ''' </summary>
    Public ReadOnly Property RemoteControllers() As List(Of FixedRemoteController)
        Get
            Return _rmControllers
        End Get
    End Property

    Public Property ScheduleTimer As FixedCentralController
        Get
            Return _scheduleTimer
        End Get
        Set(value As FixedCentralController)
            _scheduleTimer = value
        End Set
    End Property

    Public Property IsGroupParent() As Boolean
        Get
            Return _isGroupParent
        End Get
        Set(value As Boolean)
            _isGroupParent = value
        End Set
    End Property

    '2013/04/15 追加-----------------------------------------------------------------------ここから
    Public Property GroupControl() As GroupControlStats
        Get
            Return _groupControl
        End Get
        Set(value As GroupControlStats)
            _groupControl = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------------ここまで

    Public Property GroupName() As String
        Get
            Return _groupName
        End Get
        Set(value As String)
            _groupName = value
        End Set
    End Property

    ''' <summary>実能力</summary>
    Public Property ActCapa As Decimal ' not set by this program's data

    ''' <summary>吹出風量</summary>
    Public Property AirVolume() As Decimal
        Get
            Return _airVolume
        End Get
        Set(value As Decimal)
            _airVolume = value
        End Set
    End Property
    ''' <summary>ヒーター接続可否</summary>
    Public Property HeaterConnectable() As Boolean
        Get
            Return _heaterConnectable
        End Get
        Set(ByVal value As Boolean)
            _heaterConnectable = value
        End Set
    End Property
    ''' <summary>ヒーター容量⇒ヒータータイプ名(_single_38_E)</summary>
    Public Property HeaterCapacity() As Decimal
        Get
            Return _heaterCapacity
        End Get
        Set(ByVal value As Decimal)
            _heaterCapacity = value
        End Set
    End Property

    Public Property Elevation() As Decimal
        Get
            Return _elevation
        End Get
        Set(value As Decimal)
            _elevation = value
        End Set
    End Property

    '2015/11/26 連動アドレス設定＆吹出風量追加-----------------------------------------------
    Public Property Address() As ControllerAddressItem
        Get
            Return _address
        End Get
        Set(value As ControllerAddressItem)
            _address = value
        End Set
    End Property

    ''' <summary>
    ''' One-based position in the owner collection, computed from IndexOf. Returns 0 when the kit is
    ''' detached or not yet added, as during ERVKits.LoadXml.
    ''' </summary>
    Public ReadOnly Property UnitNumber() As Integer
        Get
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.Contains(Me) Then
                Return IndexOf + 1
            Else
                Return 0
            End If
        End Get
    End Property


    ''' <summary>
    ''' Does nothing without a master or document. It writes through the FanSpeed property, using
    ''' the document's default for the master's FanSpeeds.
    ''' </summary>
    Public Sub SetProjectDefaultFanSpeed(ByVal doc As Document)
        If _master IsNot Nothing AndAlso doc IsNot Nothing Then
            FanSpeed = doc.GetProjectDefaultFanSpeed(_master.FanSpeeds)
        End If
    End Sub

    ''' <summary>
    ''' Copies state from another kit. Remote controllers and the schedule timer are re-resolved by
    ''' key from FixedDatas. Address and ActCapa are not copied. The shape is handled only when
    ''' shapeImport is set and this kit has an owner collection.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As ERVKit, Optional ByVal shapeImport As Boolean = False)
        MyBase.Import(item)
        '▼2013/4/11 12-63 追加------------------------------------------------------------ここから
        _master = item.Master
        _masterDivision = item.MasterDivision
        '▲------------------------------------------------------------------------------ここまで

        '▼2014/03/14 テンプレート読み込み用-----------------------------------------
        If shapeImport Then
            If item.Shape IsNot Nothing Then
                If _ownerCollection IsNot Nothing Then
                    If _shape Is Nothing Then
                        ' Creates a shape on the owner tubing system's page only if this kit has
                        ' none yet, using the source's pin, image and layer. The following Import
                        ' then copies the source shape's state in either case.
                        _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                    End If
                    _shape.Import(item.Shape)
                    _shape.Refresh()
                    ' Points the shape back to its kit, as LoadXml does, so the drawing side can
                    ' find the kit from the shape.
                    _shape.Tag = Me
                End If
            End If
        End If
        '▲---------------------------------------------------------------------------

        '2013/5/29 番号システム変更-----------------------------------------
        _order = item.Order
        '--------------------------------------------------------------------

        '▼2013/05/13 追加--------------------------------------------------------------- ここから
        _unitName = item.UnitName              '表題を識別名に変更
        ' item.DrawingNumber returns the source's UnitName, so the unit name is stored here, not
        ' the source's _drawingNumber.
        _drawingNumber = item.DrawingNumber     '2014/06/19（表題を通り芯に変更）
        '▲--------------------------------------------------------------------------------------- ここまで

        _room = item.Room
        ' Also copies the source's stored fan speed directly, so no project default is applied
        ' here.
        _fanSpeed = item.FanSpeed
        _fanSpeedDetail = item.FanSpeedDetail
        '2012/12/27--------------------------------------------------
        _rmControllers.Clear()
        Dim rmController As FixedRemoteController
        For Each rmController In item.RemoteControllers
            ' Looks each controller up again by key so the list holds the FixedDatas instances.
            _rmControllers.Add(FixedDatas.RemoteControllers(rmController.Key))
        Next
        '--------------------------------------------------------------------
        If item.ScheduleTimer IsNot Nothing Then
            ' When the source has no timer, the current _scheduleTimer is kept rather than
            ' cleared.
            _scheduleTimer = FixedDatas.CentralControllers(item.ScheduleTimer.Key)
        End If

        _isGroupParent = item.IsGroupParent
        '2013/04/15 追加-----ここから
        _groupControl = item.GroupControl
        '----------------------------------ここまで
        _groupName = item.GroupName
        '吹出風量 追加
        _airVolume = item.AirVolume
        'ヒーター関連 追加
        _heaterConnectable = item.HeaterConnectable
        _heaterCapacity = item.HeaterCapacity
        _elevation = item.Elevation
        '設置イメージファイル名移行処理 20170623
        Me.Image = item.Image
        '--------------------------------------------------------------------
    End Sub

    '2013/3/28付け変更点 start
    Public Overridable Sub RefreshAddresses()
        ' All three fields are reset on each call, so a kit that leaves its group or loses its
        ' name ends up with parent "-" and group address "0".
        Address.LinkedObject = Me
        Address.ParentIndoorUnitNumber = "-"
        Address.GroupAddress = "0"
        If _groupName <> "" Then
            If _groupControl = GroupControlStats.Header Then
                Address.GroupAddress = "1"
            ElseIf _groupControl = GroupControlStats.Follwer Then
                ' Example: group "G1" as Follwer, header ERV kit in this system with Order 3, and
                ' system Text "A". This gives GroupAddress "2" and ParentIndoorUnitNumber "A-3".
                ' If no header is found anywhere, the parent stays "-".
                Address.GroupAddress = "2"
                Dim hasParent As Boolean = False
                'まずは同一系統でグループの親を探す
                For Each item As ERVKit In _ownerCollection
                    If item.GroupName = _groupName AndAlso item IsNot Me AndAlso _
                        item.GroupControl = GroupControlStats.Header Then
                        Address.ParentIndoorUnitNumber = _ownerCollection.TubingSystem.Text & "-" & item.Order.ToString
                        hasParent = True
                        Exit For
                    End If
                Next

                '見つからない場合は他の系統を探す
                If Not hasParent Then
                    ' The fallback covers only the indoor units of the other systems. It skips
                    ' ERV kits there and the indoor units of this system. The first matching
                    ' header found wins.
                    For Each tubingSystem As TubingSystem In _ownerCollection.TubingSystem.OwnerCollection
                        If tubingSystem IsNot _ownerCollection.TubingSystem Then
                            For Each item As IndoorUnit In tubingSystem.IndoorUnits
                                If item.GroupName = _groupName AndAlso item.GroupControl = GroupControlStats.Header Then
                                    ' Built from the matching unit's own tubing system text and
                                    ' order, in the same "system-order" form as the first pass.
                                    Address.ParentIndoorUnitNumber = item.TubingSystem.Text & "-" & item.Order.ToString
                                    hasParent = True
                                    Exit For
                                End If
                            Next
                            ' Stops scanning the remaining systems once a header has been found in
                            ' the inner loop.
                            If hasParent Then Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    '2013/3/28付け変更点 end


    ''' <summary>
    ''' XMLFile(parent)を読み込む
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' The base class loads first. A missing, non-positive or unknown MasterKey leaves _master
        ' unchanged, which is Nothing for a new kit, and ERVKits.LoadXml then discards it.
        MyBase.LoadXml(parent)

        '2012/10/10---------------------------------
        Dim masterInt As Integer = XmlTools.GetValue(parent, "MasterKey")
        If masterInt > 0 AndAlso FixedDatas.ERVKits.Contains(masterInt) Then
            _master = FixedDatas.ERVKits(masterInt)
            _masterDivision = _master.Division '2013/4/11 12-63
        End If
        '--------------------------------------------------

        _shape = Nothing

        ' Expects an owner collection; only the tubing system is checked for Nothing here.
        If parent.Item("Shape") IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
            _shape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)

            Dim imageName As String
            If _master IsNot Nothing Then
                ' The document's ShowTopView setting selects which view name is requested. An
                ' empty master name falls back to the division's name, and a missing master uses
                ' the "exclamation" image.
                imageName = _master.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                If imageName.Length <= 0 AndAlso _masterDivision IsNot Nothing Then
                    imageName = _masterDivision.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                End If

            Else
                imageName = "exclamation"
            End If

            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
            _shape.Tag = Me
        End If

        '2013/5/29 番号システム変更-----------------------------------------
        _order = XmlTools.GetValue(parent, "Order")
        '▼2013/05/13 追加--------------------------------------------------------------- ここから
        _unitName = XmlTools.GetAttributeValue(parent, "UnitName", UnitName)
        '▲--------------------------------------------------------------------------------------- ここまで

        '2014/06/18-----------------------------------------------------
        _drawingNumber = XmlTools.GetValue(parent, "DrawingNumber") '通り芯
        '--------------------------------------------------------------------

        '2013/2/8 start
        Dim roomKey As Integer = XmlTools.GetAttributeValue(parent, "RoomKey", 0)
        ' The room is bound only when the key is positive and found in this tubing system.
        ' Otherwise _room keeps its previous value.
        If roomKey > 0 AndAlso _ownerCollection.TubingSystem.Rooms.Contains(roomKey) Then
            _room = _ownerCollection.TubingSystem.Rooms(roomKey)
        End If
        '2013/2/8 end

        _fanSpeed = XmlTools.GetAttributeValue(parent, "FanSpeed", CInt(FanSpeed))
        '2013/04/05 71_14_01_タスク追加_項目114-------------------------------- start
        If parent.Item("FanSpeedDetail") IsNot Nothing Then
            ' A fresh instance replaces the current one only when the element exists. Otherwise
            ' the instance created in the constructor, or the current one, stays.
            _fanSpeedDetail = New FanSpeedcoefficient(Nothing)
            _fanSpeedDetail.LoadXml(parent.Item("FanSpeedDetail"))
        End If
        '---------------------------------------------------------------------- end
        _isGroupParent = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsGroupParent"))
        '2013/04/15 追加-----------------------------------------------------------------------ここから
        _groupControl = XmlTools.GetAttributeValue(parent, "GroupControl", CInt(GroupControl))
        '----------------------------------------------------------------------------------------------ここまで
        _groupName = XmlTools.GetAttributeValue(parent, "GroupName", GroupName)
        '2012/10/18--------------------------------------------------
        RemoteControllers.Clear()
        ' The list was just cleared, so keys that are not found in FixedDatas.RemoteControllers
        ' are simply dropped.
        Dim item As System.Xml.XmlElement = parent.Item("RemoteControllers")
        If item IsNot Nothing Then
            For Each e As XmlElement In item.ChildNodes
                ' Each child is expected to be an element with a Key value written by AppendXml.
                Dim key As Integer = ConvertValue.ToInt(XmlTools.GetValue(CType(e, XmlElement), "Key"))
                If FixedDatas.RemoteControllers.Contains(key) Then
                    _rmControllers.Add(FixedDatas.RemoteControllers(key))
                End If
            Next
        End If
        '--------------------------------------------------------------------
        Dim keyTemp As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "ScheduleTimerKey"))
        ' Key 0, which AppendXml writes when there is no timer, leaves _scheduleTimer unchanged.
        If keyTemp > 0 Then
            _scheduleTimer = FixedDatas.CentralControllers(keyTemp)
        End If
        '吹出風量 追加
        _airVolume = XmlTools.GetValue(parent, "AirVolume")
        'ヒーター関連 追加
        _heaterConnectable = XmlTools.GetValue(parent, "HeaterConnectable")
        _heaterCapacity = XmlTools.GetValue(parent, "HeaterCapacity")
        _elevation = XmlTools.GetValue(parent, "Elevation")


        ' Only these three address values are persisted. LinkedObject, ParentIndoorUnitNumber and
        ' GroupAddress are rebuilt by RefreshAddresses.
        _address.IndoorUnitAddress = XmlTools.GetValue(parent, "IndoorUnitAddress")
        _address.CentralizationAddress = XmlTools.GetValue(parent, "CentralizationAddress")
        _address.TenantName = XmlTools.GetValue(parent, "TenantName")
    End Sub

    '▼2013/05/13 追加--------------------------------------------------------------- ここから
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        ' Writes the same element names that LoadXml reads, after the base class has written its
        ' part.
        MyBase.AppendXml(parent)
        '▼2012/10/10-------------------------------------------------
        If _master IsNot Nothing Then
            ' A kit without a master writes no MasterKey, so ERVKits.LoadXml will drop it on the
            ' next load.
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If
        '▲------------------------------------------------------------------

        If _shape IsNot Nothing Then
            Dim itemElement As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(itemElement)
        End If

        '2013/5/29 番号システム変更-----------------------------------------
        XmlTools.AppendValue(parent, "Order", _order.ToString)
        '--------------------------------------------------------------------
        XmlTools.AppendValue(parent, "UnitName", _unitName)
        '2014/06/18-----------------------------------------------------
        XmlTools.AppendValue(parent, "DrawingNumber", _drawingNumber) '通り芯
        '--------------------------------------------------------------------

        If _room IsNot Nothing Then
            ' Uses _room directly, not the Room getter, so the re-check against the tubing system
            ' is not applied before saving.
            XmlTools.AppendValue(parent, "RoomKey", _room.Key.ToString)
        End If
        ' Enums are saved as integers, and LoadXml reads them back with the current value as the
        ' fallback.
        XmlTools.AppendValue(parent, "FanSpeed", CInt(_fanSpeed).ToString)
        '2013/04/05 71_14_01_タスク追加_項目114-------------------------------- start
        If _fanSpeedDetail IsNot Nothing Then
            Dim itemElement As XmlElement = XmlTools.AppendElement(parent, "FanSpeedDetail")
            _fanSpeedDetail.AppendXml(itemElement)
        End If
        '---------------------------------------------------------------------- end
        XmlTools.AppendValue(parent, "IsGroupParent", _isGroupParent.ToString)
        XmlTools.AppendValue(parent, "GroupControl", CInt(_groupControl).ToString)
        XmlTools.AppendValue(parent, "GroupName", _groupName)
        '2012/10/18--------------------------------------------------
        Dim itemElement2 As XmlElement = XmlTools.AppendElement(parent, "RemoteControllers")
        ' The RemoteControllers element is always written, even when empty, so a reload ends with
        ' an empty list rather than leftover entries.
        For Each item As FixedRemoteController In _rmControllers
            Dim e As XmlElement = XmlTools.AppendElement(itemElement2, "Item")
            XmlTools.AppendValue(e, "Key", item.Key.ToString)
        Next
        '--------------------------------------------------------------------
        If _scheduleTimer IsNot Nothing Then
            XmlTools.AppendValue(parent, "ScheduleTimerKey", _scheduleTimer.Key.ToString)
        Else
            ' Writes "0" instead of omitting the value, which LoadXml's positive-key check then
            ' skips.
            XmlTools.AppendValue(parent, "ScheduleTimerKey", "0")
        End If
        '吹出風量 追加
        XmlTools.AppendValue(parent, "AirVolume", CStr(_airVolume))
        'ヒーター関連 追加
        XmlTools.AppendValue(parent, "HeaterConnectable", CStr(_heaterConnectable))
        XmlTools.AppendValue(parent, "HeaterCapacity", CStr(_heaterCapacity))
        XmlTools.AppendValue(parent, "Elevation", CStr(_elevation))

        XmlTools.AppendValue(parent, "IndoorUnitAddress", _address.IndoorUnitAddress.ToString)
        XmlTools.AppendValue(parent, "CentralizationAddress", _address.CentralizationAddress.ToString)
        XmlTools.AppendValue(parent, "TenantName", _address.TenantName)
    End Sub
    '▲------------------------------------------------------------------------------------
End Class

''' <summary>
''' The collection of ERV kits for one tubing system. It creates kits bound to itself and gives them
''' access to the document and the tubing system.
''' </summary>
<Serializable> _
Public Class ERVKits
    Inherits SpgDocumentCountKeyCollectionBase(Of ERVKits, ERVKit)

    ''' <summary>
    ''' Not serialized, so after binary deserialization it is Nothing and the Room getter returns
    ''' rooms without re-checking them.
    ''' </summary>
    <NonSerialized()> Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.ERVKit
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Each kit receives this collection as its owner, so its Document and TubingSystem are
        ' available during its own LoadXml, before it is added.
        Return New ERVKit(Me, key)
    End Function

    ''' <summary>
    ''' Clears the collection and builds one kit per child element with key 0. Each kit loads itself
    ''' and is added only if its master resolved. Example: three children, one with an unknown
    ''' MasterKey, gives two kits.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        Clear()

        For Each item As System.Xml.XmlElement In parent.ChildNodes
            Dim kitItem As ERVKit = DirectCast(CreateItem(0), ERVKit)
            kitItem.LoadXml(item)
            If kitItem.Master IsNot Nothing Then
                Add(kitItem)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Skips all work when the collection is already disposed. For each kit, the shape reference is
    ''' dropped first, so the disposed kit no longer holds its drawing shape.
    ''' </summary>
    Public Sub DisposeItems()
        If Not disposed Then
            For Each item As ERVKit In Me.items
                item.Shape = Nothing
                item.Dispose()
            Next
        End If
    End Sub

End Class
