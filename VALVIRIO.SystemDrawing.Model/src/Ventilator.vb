' Models ventilation units placed in a tubing system: each Ventilator references fixed catalogue
' records (master model, remote controllers, central controller, accessories), a room and a
' drawing shape, and the owning Ventilators collection ties it to its TubingSystem and Document.
' Data enters through LoadXml, which resolves stored keys against FixedDatas and the system's
' rooms, or through Import, which copies from another ventilator. AppendXml writes the same
' element names back as keys, so the two must stay in step. RefreshAddresses derives group control
' addresses by searching sibling units and other tubing systems for the group header.
' FixedActualCapacityCalculation holds one formula row read from a DataTable, turning its text
' bounds and factors into decimals.
Imports System.Xml
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

'　全熱交換ユニット
<Serializable()> _
Public Class Ventilator
    Inherits SpgDocumentCountKeyObjectItemBase(Of Ventilators, Ventilator)

    ''' <summary>
    ''' Catalogue model record; it must be set for the item to survive Ventilators.LoadXml, and it
    ''' supplies the images, fan speeds and air volumes used below.
    ''' </summary>
    Private _master As FixedVentilator = Nothing
    Private _masterDivision As FixedVentilatorDivision = Nothing
    <NonSerialized()> _
    Private _shape As SdoImageShape = Nothing
    Private _order As Integer
    Private _unitName As String = ""
    ''' <summary>
    ''' Written to XML and copied by Import, while the DrawingNumber property reads and writes
    ''' UnitName rather than this field.
    ''' </summary>
    Private _drawingNumber As String = ""
    Private _room As Room = Nothing
    ''' <summary>
    ''' Starting value only; it is replaced by the project default the first time a master is
    ''' assigned to a freshly constructed item.
    ''' </summary>
    Private _fanSpeed As FanSpeeds = FanSpeeds.High
    Private _fanSpeedDetail As FanSpeedcoefficient = Nothing
    Private _rmControllers As List(Of FixedRemoteController) = Nothing
    Private _isGroupParent As Boolean = False
    Private _groupControl As GroupControlStats = GroupControlStats.Individual '個別制御,親機制御,追従機制御
    ''' <summary>
    ''' Empty means the unit belongs to no group; RefreshAddresses and IsSubUnit both test for that.
    ''' </summary>
    Private _groupName As String = "" '同一グループを識別する"基準名称"
    Private _accessories As List(Of FixedIndoorUnit_Option) = Nothing
    Private _elevation As Decimal = 0
    Private _address As ControllerAddressItem = Nothing
    Private _scheduleTimer As FixedCentralController = Nothing
    ''' <summary>
    ''' Set by the constructor and cleared by the first non-null Master assignment, so the project
    ''' default fan speed is applied at most once.
    ''' </summary>
    Private _isNew As Boolean = False

    ''' <summary>
    ''' Creates the lists, an empty address and a fan speed coefficient up front, so Import, LoadXml
    ''' and RefreshAddresses can use them without null checks.
    ''' </summary>
    Public Sub New(ownerCollection As Ventilators, key As Integer)
        MyBase.New(ownerCollection, key)

        _accessories = New List(Of FixedIndoorUnit_Option)
        _address = New ControllerAddressItem(Nothing, 0)
        _fanSpeedDetail = New FanSpeedcoefficient(Nothing)
        _rmControllers = New List(Of FixedRemoteController)
        _isNew = True
    End Sub

    Public Property Master As FixedVentilator
        Get
            Return _master
        End Get
        Set(value As FixedVentilator)
            ' Tracks whether the master changed; only the mastered flag decides whether the
            ' project default fan speed is applied.
            Dim rejoined As Boolean = False
            Dim mastered As Boolean = False
            If _master Is Nothing AndAlso value IsNot Nothing Then
                rejoined = True
                ' Only the first assignment from Nothing on a new item counts; LoadXml and Import
                ' write _master directly and so never reach this default.
                If _isNew Then
                    mastered = True
                    _isNew = False
                End If
            ElseIf _master IsNot value Then
                rejoined = True
            End If
            _master = value
            ' Needs the owning collection to reach the Document; an item with no owner keeps its
            ' current fan speed.
            If mastered AndAlso _ownerCollection IsNot Nothing Then
                SetProjectDefaultFanSpeed(_ownerCollection.Document)
            End If
        End Set
    End Property

    ''' <summary>全熱交換ユニット親機区分</summary>
    Public Property MasterDivision As FixedVentilatorDivision
        Get
            Return _masterDivision
        End Get
        Set(value As FixedVentilatorDivision)
            _masterDivision = value
        End Set
    End Property

    Public Property Shape As SdoImageShape
        Get
            Return _shape
        End Get
        Set(value As SdoImageShape)
            _shape = value
        End Set
    End Property

    ''' <summary>表示順</summary>
    Public Property Order As Integer
        Get
            Return _order
        End Get
        Set(value As Integer)
            _order = value
        End Set
    End Property

    Public Property UnitName As String
        Get
            Return _unitName
        End Get
        Set(value As String)
            _unitName = value
        End Set
    End Property

    Public Property DrawingNumber As String
        Get
            Return UnitName
        End Get
        Set(value As String)
            UnitName = value
        End Set
    End Property

    Public Property Room As Room
        Get
            ' Rechecks the stored room against the tubing system's current rooms each time it is
            ' read: a key no longer present drops the reference, and a key now held by a different
            ' instance is swapped for that instance.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing _
                AndAlso _room IsNot Nothing Then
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

    ''' <summary>
    ''' Empty string when there is no room or the room has no floor.
    ''' </summary>
    Public ReadOnly Property FloorName As String
        Get
            ' FloorName and RoomName read through Room, so they get the key check above.
            If Room IsNot Nothing AndAlso Room.Floor IsNot Nothing Then
                Return Room.Floor.FloorName
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property RoomName As String
        Get
            If Room IsNot Nothing Then
                Return Room.RoomName
            End If
            Return ""
        End Get
    End Property

    Public Property FanSpeed As FanSpeeds
        Get
            Return _fanSpeed
        End Get
        Set(value As FanSpeeds)
            _fanSpeed = value
        End Set
    End Property

    Public Property FanSpeedDetail As FanSpeedcoefficient
        Get
            Return _fanSpeedDetail
        End Get
        Set(value As FanSpeedcoefficient)
            _fanSpeedDetail = value
        End Set
    End Property

    Public ReadOnly Property RemoteControllers As List(Of FixedRemoteController)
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

    Public Property IsGroupParent As Boolean
        Get
            Return _isGroupParent
        End Get
        Set(value As Boolean)
            _isGroupParent = value
        End Set
    End Property

    ''' <summary>グループ制御区分</summary> 
    Public Property GroupControl As GroupControlStats
        Get
            Return _groupControl
        End Get
        Set(value As GroupControlStats)
            _groupControl = value
        End Set
    End Property

    ''' <summary>
    ''' グループ識別名
    ''' </summary> 
    Public Property GroupName As String
        Get
            Return _groupName
        End Get
        Set(value As String)
            _groupName = value
        End Set
    End Property

    ''' <summary>実能力: the master's largest air volume (0 without a master), so a placed ventilator keeps its group name (AutoWiring.RemoveNousedGroupNames)</summary>
    Public ReadOnly Property ActCapa As Decimal
        Get
            ' Example: a master with AirVolumeMax 250 gives 250, and no master gives 0.
            Return If(Master Is Nothing, 0D, Master.AirVolumeMax)
        End Get
    End Property

    ''' <summary>フレックスエアの床置きか</summary>
    Public ReadOnly Property IsFlexAirStand As Boolean ' not set by this program's data

    ''' <summary>
    ''' True for a member of a remote controller group that is not the group's parent. With
    ''' withRemote True the unit must also carry remote controllers of its own.
    ''' </summary>
    Public ReadOnly Property IsSubUnit(ByVal withRemote As Boolean) As Boolean
        Get
            ' Example: GroupName "G1", not the parent, no remote controllers: withRemote False
            ' gives True, withRemote True gives False. An empty GroupName always gives False.
            Return Not IsGroupParent AndAlso Not String.IsNullOrEmpty(GroupName) AndAlso (Not withRemote OrElse RemoteControllers.Any)
        End Get
    End Property

    ''' <summary>The master's air volume range as given, such as "150-250"; empty without a master.</summary>
    Public ReadOnly Property AirVolumeList As String
        Get
            If Master Is Nothing Then Return ""
            Return String.Format("{0}-{1}", Master.AirVolumeMin, Master.AirVolumeMax)
        End Get
    End Property

    Public ReadOnly Property Accessories As List(Of FixedIndoorUnit_Option)
        Get
            Return _accessories
        End Get
    End Property

    Public Property Elevation As Decimal
        Get
            Return _elevation
        End Get
        Set(value As Decimal)
            _elevation = value
        End Set
    End Property

    Public Property Address As ControllerAddressItem
        Get
            Return _address
        End Get
        Set(value As ControllerAddressItem)
            _address = value
        End Set
    End Property

    ''' <summary>
    ''' One-based position in the owning collection, so the first item is 1; 0 when the item has no
    ''' owner or is not in it.
    ''' </summary>
    Public ReadOnly Property UnitNumber As Integer
        Get
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.Contains(Me) Then
                Return IndexOf + 1
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The project picks a speed from among those the master supports; nothing changes when either
    ''' the master or the document is missing.
    ''' </summary>
    Public Sub SetProjectDefaultFanSpeed(doc As Document)
        If _master IsNot Nothing AndAlso doc IsNot Nothing Then
            FanSpeed = doc.GetProjectDefaultFanSpeed(_master.FanSpeeds)
        End If
    End Sub


    ''' <summary>
    ''' Copies another ventilator's settings into this one; fixed-data references are looked up
    ''' again in FixedDatas by key, not taken from the source, so they point at this process's
    ''' catalogue objects.
    ''' </summary>
    Public Overloads Sub Import(item As Ventilator, Optional shapeImport As Boolean = False)
        MyBase.Import(item)
        _master = item.Master
        _masterDivision = item.MasterDivision
        ' The shape is copied only on request and with an owner; an existing shape is reused,
        ' otherwise a new image shape is added at the source's pin and layer, then refreshed and
        ' tagged back to this item.
        If shapeImport AndAlso item.Shape IsNot Nothing AndAlso _ownerCollection IsNot Nothing Then
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            _shape.Tag = Me
        End If
        _order = item.Order
        _unitName = item.UnitName
        _drawingNumber = item.DrawingNumber
        _room = item.Room
        _fanSpeed = item.FanSpeed
        _fanSpeedDetail = item.FanSpeedDetail
        ' Cleared first so repeated imports replace the lists rather than append to them.
        _rmControllers.Clear()
        For Each rmc In item.RemoteControllers
            _rmControllers.Add(FixedDatas.RemoteControllers(rmc.Key))
        Next
        ' With no schedule timer on the source, the current one is kept.
        If item.ScheduleTimer IsNot Nothing Then _scheduleTimer = FixedDatas.CentralControllers(item.ScheduleTimer.Key)
        _isGroupParent = item.IsGroupParent
        _groupControl = item.GroupControl
        _groupName = item.GroupName
        _accessories.Clear()
        For Each acc In item.Accessories
            _accessories.Add(FixedDatas.IndoorUnit_Options(acc.Key))
        Next
        _elevation = item.Elevation
        Me.Image = item.Image
    End Sub

    ''' <summary>
    ''' Rebuilds the address fields from the group settings each call: group address "0" and parent
    ''' "-" by default, "1" for a header and "2" for a follower, which also gets its header's
    ''' location.
    ''' </summary>
    Public Overridable Sub RefreshAddresses()
        Address.LinkedObject = Me
        Address.ParentIndoorUnitNumber = "-" '「-」のままなら、Ｍ制御ではない
        Address.GroupAddress = "0"
        ' Ungrouped units stop here with the defaults; an Individual unit in a named group also
        ' keeps them, as only Header and Follwer change anything.
        If _groupName = "" Then Exit Sub
        If _groupControl = GroupControlStats.Header Then '親機なら「1」
            Address.GroupAddress = "1"
        ElseIf _groupControl = GroupControlStats.Follwer Then '追従機なら「2」とし、親機のアドレスを表示する
            Address.GroupAddress = "2"
            Dim flag As Boolean = False
            ' Same-system search first; the header's location is the tubing system text, a dash
            ' and its Key, so a header with Key 3 in system "A" gives "A-3".
            For Each item In _ownerCollection
                If item.GroupName = _groupName AndAlso Not item Is Me AndAlso item.GroupControl = GroupControlStats.Header Then
                    ' Requires an owning collection with a tubing system; a follower with none
                    ' would fail here.
                    Address.ParentIndoorUnitNumber = _ownerCollection.TubingSystem.Text + "-" + item.Key.ToString 'IndoorUnit_Addressの親機を求める
                    flag = True
                    Exit For
                End If
            Next
            ' The search across the other tubing systems covers their IndoorUnits only, and it
            ' uses Order rather than Key. The first matching header found wins.
            If flag = False Then '追従機が別の系統に跨っているかもしれないのでさらに他の系統において親機を探す
                ' Visits every other tubing system owned by the same parent collection; the outer
                ' loop stops once a header has been found.
                For Each ts In _ownerCollection.TubingSystem.OwnerCollection
                    If Not ts Is _ownerCollection.TubingSystem Then
                        For Each item In ts.IndoorUnits
                            If item.GroupName = _groupName AndAlso item.GroupControl = GroupControlStats.Header Then
                                Address.ParentIndoorUnitNumber = item.TubingSystem.Text + "-" + item.Order.ToString 'IndoorUnit_Addressの親機を求める
                                flag = True
                                Exit For
                            End If
                        Next
                        If flag Then Exit For
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reading order matters: the master is resolved first because the shape's image depends on it,
    ''' and the base class is read before any of this item's fields.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        ' A missing or unknown MasterKey leaves _master Nothing, and Ventilators.LoadXml then
        ' drops the item.
        Dim mkey As Integer = CInt(XmlTools.GetValue(parent, "MasterKey"))
        If mkey > 0 AndAlso FixedDatas.Ventilators.Contains(mkey) Then
            _master = FixedDatas.Ventilators(mkey)
            ' The division always follows the loaded master; it is not read from XML.
            _masterDivision = _master.Division
        End If

        ' Any shape held before loading is discarded, so an element without "Shape" yields an item
        ' without one.
        _shape = Nothing
        If parent("Shape") IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"), Nothing)

            If _master IsNot Nothing Then
                ' The image name depends on the document's top-view setting; an empty name from
                ' the master falls back to the division's, and with no master the "exclamation"
                ' image is used.
                Dim imagename = _master.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                If imagename.Length <= 0 AndAlso _masterDivision IsNot Nothing Then
                    imagename = _masterDivision.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                End If
                _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imagename)
            Else
                _shape.Image = _ownerCollection.Document.ImageManager.GetImage("exclamation")
            End If
            _shape.Tag = Me
        End If

        _order = CInt(XmlTools.GetValue(parent, "Order"))
        ' Passing the current value as the default keeps it when the attribute is absent;
        ' FanSpeed, GroupControl and GroupName use the same pattern.
        _unitName = XmlTools.GetAttributeValue(parent, "UnitName", UnitName)
        _drawingNumber = XmlTools.GetValue(parent, "DrawingNumber")
        Dim roomKey As Integer = CInt(XmlTools.GetAttributeValue(parent, "RoomKey", 0))
        ' Rooms are looked up only in this item's own tubing system; a key of 0 or one not found
        ' leaves the room unchanged.
        If roomKey > 0 AndAlso _ownerCollection.TubingSystem.Rooms.Contains(roomKey) Then
            _room = _ownerCollection.TubingSystem.Rooms(roomKey)
        End If
        _fanSpeed = CType(CInt(XmlTools.GetAttributeValue(parent, "FanSpeed", CInt(FanSpeed))), FanSpeeds)
        If parent("FanSpeedDetail") IsNot Nothing Then
            ' A fresh coefficient is built only when the element exists, otherwise the one from
            ' the constructor stays.
            _fanSpeedDetail = New FanSpeedcoefficient(Nothing)
            _fanSpeedDetail.LoadXml(parent("FanSpeedDetail"))
        End If
        _isGroupParent = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsGroupParent"))
        _groupControl = CType(CInt(XmlTools.GetAttributeValue(parent, "GroupControl", CInt(GroupControl))), GroupControlStats)
        _groupName = XmlTools.GetAttributeValue(parent, "GroupName", GroupName) 'このグループ名をキーとして同じグループ名の室内機をグループ検索する
        ' Keys not found in FixedDatas are skipped without error, so stale catalogue references
        ' disappear on load; accessories are filtered the same way.
        RemoteControllers.Clear()
        Dim rmcProot As Xml.XmlElement = parent("RemoteControllers")
        If rmcProot IsNot Nothing Then
            For Each e In rmcProot.ChildNodes
                Dim rkey As Integer = ConvertValue.ToInt(XmlTools.GetValue(CType(e, XmlElement), "Key"))
                If FixedDatas.RemoteControllers.Contains(rkey) Then _rmControllers.Add(FixedDatas.RemoteControllers(rkey))
            Next
        End If
        Dim tRootKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "ScheduleTimerKey"))
        ' AppendXml writes "0" when there is no timer, which this test treats as none.
        If tRootKey > 0 Then
            _scheduleTimer = FixedDatas.CentralControllers(tRootKey)
        End If
        Accessories.Clear()
        Dim optRoot As XmlElement = parent("Accessories")
        If optRoot IsNot Nothing Then
            For Each e In optRoot.ChildNodes
                Dim rkey As Integer = ConvertValue.ToInt(XmlTools.GetValue(CType(e, XmlElement), "Key"))
                If FixedDatas.IndoorUnit_Options.Contains(rkey) Then
                    _accessories.Add(FixedDatas.IndoorUnit_Options(rkey))
                End If
            Next
        End If
        _elevation = CType(XmlTools.GetValue(parent, "Elevation"), Decimal)

        ' Only these three address fields are stored; the rest are rebuilt by RefreshAddresses.
        _address.IndoorUnitAddress = XmlTools.GetValue(parent, "IndoorUnitAddress")
        _address.CentralizationAddress = XmlTools.GetValue(parent, "CentralizationAddress")
        _address.TenantName = XmlTools.GetValue(parent, "TenantName")
    End Sub

    ''' <summary>
    ''' Writes fixed-data references as keys only, in the element names LoadXml reads; renaming any
    ''' element breaks loading of saved documents.
    ''' </summary>
    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If
        If _shape IsNot Nothing Then
            Dim elem As Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(elem)
        End If
        XmlTools.AppendValue(parent, "Order", _order.ToString)
        XmlTools.AppendValue(parent, "UnitName", _unitName)
        XmlTools.AppendValue(parent, "DrawingNumber", _drawingNumber)
        If _room IsNot Nothing Then
            XmlTools.AppendValue(parent, "RoomKey", _room.Key.ToString)
        End If
        XmlTools.AppendValue(parent, "FanSpeed", CInt(_fanSpeed).ToString)
        If _fanSpeedDetail IsNot Nothing Then
            Dim elem As Xml.XmlElement = XmlTools.AppendElement(parent, "FanSpeedDetail")
            _fanSpeedDetail.AppendXml(elem)
        End If
        XmlTools.AppendValue(parent, "IsGroupParent", _isGroupParent.ToString)
        XmlTools.AppendValue(parent, "GroupControl", CInt(_groupControl).ToString)
        XmlTools.AppendValue(parent, "GroupName", _groupName)
        ' The container element is written even when the list is empty, giving LoadXml an empty
        ' list rather than a missing one; accessories follow the same pattern.
        Dim elem0 As XmlElement = XmlTools.AppendElement(parent, "RemoteControllers")
        For Each item In _rmControllers
            Dim elem1 As XmlElement = XmlTools.AppendElement(elem0, "Item")
            XmlTools.AppendValue(elem1, "Key", item.Key.ToString)
        Next
        If _scheduleTimer IsNot Nothing Then
            XmlTools.AppendValue(parent, "ScheduleTimerKey", _scheduleTimer.Key.ToString)
        Else
            XmlTools.AppendValue(parent, "ScheduleTimerKey", "0")
        End If

        Dim acrot As Xml.XmlElement = XmlTools.AppendElement(parent, "Accessories")
        For Each item In _accessories
            Dim r As XmlElement = XmlTools.AppendElement(acrot, "Item")
            XmlTools.AppendValue(r, "Key", item.Key.ToString)
        Next
        XmlTools.AppendValue(parent, "Elevation", _elevation)
        XmlTools.AppendValue(parent, "IndoorUnitAddress", _address.IndoorUnitAddress.ToString)
        XmlTools.AppendValue(parent, "CentralizationAddress", _address.CentralizationAddress.ToString)
        XmlTools.AppendValue(parent, "TenantName", _address.TenantName)
    End Sub

End Class

''' <summary>
''' Keyed collection of ventilators for one tubing system, creating items with itself as owner so
''' each can reach the system and document.
''' </summary>
<Serializable()> _
Public Class Ventilators
    Inherits SpgDocumentCountKeyCollectionBase(Of Ventilators, Ventilator)

    ''' <summary>
    ''' Not serialized, so after binary deserialization TubingSystem is Nothing until set again.
    ''' </summary>
    <NonSerialized> Private _ts As TubingSystem = Nothing

    Public Sub New(document As Document, ts As TubingSystem)
        MyBase.New(document)
        ' Marks the collection with the ventilation unit object type key.
        _objectType = ObjectTypeKeys.全熱交換ユニット
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New Ventilator(Me, key)
    End Function


    ''' <summary>
    ''' Replaces the whole contents: each child element becomes an item created with key 0 and then
    ''' loaded, and only items whose master was resolved are added.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        Clear()
        For Each e In parent.ChildNodes
            Dim item = CType(CreateItem(0), Ventilator)
            item.LoadXml(CType(e, Xml.XmlElement))
            If item.Master IsNot Nothing Then
                Add(item)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Detaches each shape before disposing the item; a collection already disposed is left alone.
    ''' </summary>
    Public Sub DisposeItems()
        If disposed Then Exit Sub
        For Each item As Ventilator In items
            item.Shape = Nothing
            item.Dispose()
        Next
    End Sub
End Class

''' <summary>
''' 実能力計算式
''' </summary>
<Serializable()> _
Public Class FixedActualCapacityCalculation
    Inherits DataFixedKeyObjectItemBase(Of FixedActualCapacityCalculations, Integer, FixedActualCapacityCalculation)

    ''' <summary> 登録特定記号 </summary>
    Protected _formulaID As String = ""
    ''' <summary> 床面積下限 </summary>
    Protected _xminEQ As String = ""
    ''' <summary> 床面積上限 </summary>
    Protected _xmaxLESS As String = ""
    ''' <summary> 天井高下限 </summary>
    Protected _yminEQ As String = ""
    ''' <summary> 天井高上限 </summary>
    Protected _ymaxLESS As String = ""
    ''' <summary> 境界値１ </summary>
    Protected _conditionValue1 As String = ""
    ''' <summary> 境界値２ </summary>
    Protected _conditionValue2 As String = ""
    ''' <summary> 種類 </summary>
    Protected _ftype As Integer = 0
    ''' <summary> 計算式 </summary>
    Protected _formulaText As String = ""
    ''' <summary> コメント </summary>
    Protected _formulaComment As String = ""

    ''' <summary>
    ''' Raw factor texts as read; the matching Dec fields hold their numeric values.
    ''' </summary>
    Protected _factor1 As String = ""
    Protected _factor2 As String = ""
    Protected _factor3 As String = ""
    Protected _factor4 As String = ""
    Protected _factor5 As String = ""
    Protected _factor6 As String = ""
    Protected _factor7 As String = ""
    ''' <summary> 床面積下限 </summary>
    Protected _xminEQDec As Decimal = 0
    ''' <summary> 床面積上限 </summary>
    Protected _xmaxLESSDec As Decimal = 0
    ''' <summary> 天井高下限 </summary>
    Protected _yminEQDec As Decimal = 0
    ''' <summary> 天井高上限 </summary>
    Protected _ymaxLESSDec As Decimal = 0
    '修正係数１
    Protected _factor1Dec As Decimal = 0
    '修正係数２
    Protected _factor2Dec As Decimal = 0
    '修正係数３
    Protected _factor3Dec As Decimal = 0
    '修正係数４
    Protected _factor4Dec As Decimal = 0
    '修正係数５
    Protected _factor5Dec As Decimal = 0
    '修正係数６
    Protected _factor6Dec As Decimal = 0
    '修正係数７
    Protected _factor7Dec As Decimal = 0

    Public ReadOnly Property FormulaID As String
        Get
            Return _formulaID
        End Get
    End Property
    ''' <summary> 床面積下限 </summary>
    Public ReadOnly Property XminEQ As String
        Get
            Return _xminEQ
        End Get
    End Property
    ''' <summary> 床面積上限 </summary>
    Public ReadOnly Property XmaxLESS As String
        Get
            Return _xmaxLESS
        End Get
    End Property
    ''' <summary> 天井高下限 </summary>
    Public ReadOnly Property YminEQ As String
        Get
            Return _yminEQ
        End Get
    End Property
    ''' <summary> 天井高上限 </summary>
    Public ReadOnly Property YmaxLESS As String
        Get
            Return _ymaxLESS
        End Get
    End Property
    Public ReadOnly Property ConditionValue1 As String
        Get
            Return _conditionValue1
        End Get
    End Property
    Public ReadOnly Property ConditionValue2 As String
        Get
            Return _conditionValue2
        End Get
    End Property
    Public ReadOnly Property Ftype As Integer
        Get
            Return _ftype
        End Get
    End Property
    Public ReadOnly Property FormulaText As String
        Get
            Return _formulaText
        End Get
    End Property
    Public ReadOnly Property FormulaComment As String
        Get
            Return _formulaComment
        End Get
    End Property
    Public ReadOnly Property Factor1 As String
        Get
            Return _factor1
        End Get
    End Property
    Public ReadOnly Property Factor2 As String
        Get
            Return _factor2
        End Get
    End Property
    Public ReadOnly Property Factor3 As String
        Get
            Return _factor3
        End Get
    End Property
    Public ReadOnly Property Factor4 As String
        Get
            Return _factor4
        End Get
    End Property
    Public ReadOnly Property Factor5 As String
        Get
            Return _factor5
        End Get
    End Property
    Public ReadOnly Property Factor6 As String
        Get
            Return _factor6
        End Get
    End Property
    Public ReadOnly Property Factor7 As String
        Get
            Return _factor7
        End Get
    End Property
    ''' <summary> 床面積下限 </summary>
    Public ReadOnly Property XminEQDec As Decimal
        Get
            Return _xminEQDec
        End Get
    End Property
    ''' <summary> 床面積上限 </summary>
    Public ReadOnly Property XmaxLESSDec As Decimal
        Get
            Return _xmaxLESSDec
        End Get
    End Property
    ''' <summary> 天井高下限 </summary>
    Public ReadOnly Property YminEQDec As Decimal
        Get
            Return _yminEQDec
        End Get
    End Property
    ''' <summary> 天井高上限 </summary>
    Public ReadOnly Property YmaxLESSDec As Decimal
        Get
            Return _ymaxLESSDec
        End Get
    End Property


    Public ReadOnly Property Factor1Dec As Decimal
        Get
            Return _factor1Dec
        End Get
    End Property
    Public ReadOnly Property Factor2Dec As Decimal
        Get
            Return _factor2Dec
        End Get
    End Property
    Public ReadOnly Property Factor3Dec As Decimal
        Get
            Return _factor3Dec
        End Get
    End Property
    Public ReadOnly Property Factor4Dec As Decimal
        Get
            Return _factor4Dec
        End Get
    End Property
    Public ReadOnly Property Factor5Dec As Decimal
        Get
            Return _factor5Dec
        End Get
    End Property
    Public ReadOnly Property Factor6Dec As Decimal
        Get
            Return _factor6Dec
        End Get
    End Property
    Public ReadOnly Property Factor7Dec As Decimal
        Get
            Return _factor7Dec
        End Get
    End Property


    ''' <summary>
    ''' Values are filled in afterwards by ReadFieldXML, not here.
    ''' </summary>
    Public Sub New(ownerCollection As FixedActualCapacityCalculations, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    ''' <summary>
    ''' Reads one formula row by column name, with empty text or 0 when a column gives nothing, then
    ''' derives the numeric bounds and factors from that text.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, dr As DataRow)
        _formulaID = FixedDatas.ReadFixedDataString(dt, dr, "FormulaID", "")
        _xminEQ = FixedDatas.ReadFixedDataString(dt, dr, "XminEQ", "")
        _xmaxLESS = FixedDatas.ReadFixedDataString(dt, dr, "XmaxLESS", "")
        _yminEQ = FixedDatas.ReadFixedDataString(dt, dr, "YminEQ", "")
        _ymaxLESS = FixedDatas.ReadFixedDataString(dt, dr, "YmaxLESS", "")
        _conditionValue1 = FixedDatas.ReadFixedDataString(dt, dr, "ConditionValue1", "")
        _conditionValue2 = FixedDatas.ReadFixedDataString(dt, dr, "ConditionValue2", "")
        _ftype = FixedDatas.ReadFixedDataInteger(dt, dr, "Ftype", 0)
        _formulaText = FixedDatas.ReadFixedDataString(dt, dr, "FormulaText", "")
        _formulaComment = FixedDatas.ReadFixedDataString(dt, dr, "FormulaComment", "")
        _factor1 = FixedDatas.ReadFixedDataString(dt, dr, "Factor1", "")
        _factor2 = FixedDatas.ReadFixedDataString(dt, dr, "Factor2", "")
        _factor3 = FixedDatas.ReadFixedDataString(dt, dr, "Factor3", "")
        _factor4 = FixedDatas.ReadFixedDataString(dt, dr, "Factor4", "")
        _factor5 = FixedDatas.ReadFixedDataString(dt, dr, "Factor5", "")
        _factor6 = FixedDatas.ReadFixedDataString(dt, dr, "Factor6", "")
        _factor7 = FixedDatas.ReadFixedDataString(dt, dr, "Factor7", "")

        ' Each bound starts at Decimal.MaxValue and is parsed only when it is numeric and not
        ' "NAN" in any case with surrounding spaces; for example "nan " or "" stays MaxValue,
        ' while "12.5" becomes 12.5.
        Dim nanString As String = "NAN"
        _xminEQDec = Decimal.MaxValue
        If (Not _xminEQ.ToUpper.Trim = nanString) AndAlso IsNumeric(_xminEQ) = True Then _xminEQDec = Decimal.Parse(_xminEQ)

        _xmaxLESSDec = Decimal.MaxValue
        If (Not _xmaxLESS.ToUpper.Trim = nanString) AndAlso IsNumeric(_xmaxLESS) = True Then _xmaxLESSDec = Decimal.Parse(_xmaxLESS)

        _yminEQDec = Decimal.MaxValue
        If (Not _yminEQ.ToUpper.Trim = nanString) AndAlso IsNumeric(_yminEQ) = True Then _yminEQDec = Decimal.Parse(_yminEQ)

        _ymaxLESSDec = Decimal.MaxValue
        If (Not _ymaxLESS.ToUpper.Trim = nanString) AndAlso IsNumeric(_ymaxLESS) = True Then _ymaxLESSDec = Decimal.Parse(_ymaxLESS)

        ' Factors fall back to 0 rather than MaxValue when the text is blank or not numeric.
        _factor1Dec = GetEDecimal(_factor1)
        _factor2Dec = GetEDecimal(_factor2)
        _factor3Dec = GetEDecimal(_factor3)
        _factor4Dec = GetEDecimal(_factor4)
        _factor5Dec = GetEDecimal(_factor5)
        _factor6Dec = GetEDecimal(_factor6)
        _factor7Dec = GetEDecimal(_factor7)

    End Sub
    Public Sub ReadFieldXML_OLD(ByRef dt As DataTable, dr As DataRow)
    End Sub
    ''' <summary>
    ''' Strips spaces, carriage returns and line feeds before testing the text, so " 1.2" followed
    ''' by a line break gives 1.2; Nothing, empty or non-numeric text gives 0.
    ''' </summary>
    Private Function GetEDecimal(s As String) As Decimal
        If s Is Nothing Then Return 0
        If s = "" Then Return 0
        Dim wDec As Decimal = 0
        Dim s0 As String = s.Replace(" ", "")
        s0 = s0.Replace(vbCr, "")
        s0 = s0.Replace(vbLf, "")
        If IsNumeric(s0) Then
            ' Relies on implicit string-to-Decimal conversion, reached only after IsNumeric
            ' accepted the text.
            wDec = s0
        End If
        Return wDec
    End Function


End Class
