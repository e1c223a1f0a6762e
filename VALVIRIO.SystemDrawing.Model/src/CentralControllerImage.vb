' Models one central-controller device placed on a system drawing. It holds the device's master
' record, its drawn image shape, its place in a parent/child tree of keys kept in the owner
' collection, and its grouping and RS485 links. LoadXml and AppendXml round-trip the persisted
' fields under matching element names, while the master record is resolved separately through
' RefreshMaster and through the shape's tag. CheckControllerType derives a device kind from master
' data, RefreshIsFlag caches that kind in read-only flags, and Rank maps it to a generation order
' for sorting. GetAddressType, ResetShapeY and SetGroupKey walk the tree by resolving child keys
' through the owner collection and recursing downward.
Imports System.Xml
Imports Belnedex.DrawingObjects

<Serializable()> _
Public Class CentralControllerImage
    Inherits SpgDocumentCountKeyObjectItemBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Key of the FixedCentralController master record; it is persisted, but Master is only
    ''' resolved from it when RefreshMaster is called.
    ''' </summary>
    Private _masterKey As Integer = 0
    ''' <summary>
    ''' Cached key of ImageShape; LoadXml refreshes it only when a shape element is loaded,
    ''' otherwise it keeps its previous value.
    ''' </summary>
    Private _imageShapeKey As Integer = 0
    ''' <summary>
    ''' Group id that SetGroupKey writes across a subtree whose Rank does not exceed the source
    ''' rank.
    ''' </summary>
    Private _groupKey As Integer = 0
    ''' <summary>
    ''' Nothing is persisted as an empty string, and LoadXml turns an empty string back into
    ''' Nothing.
    ''' </summary>
    Private _groupKeyLineSetting As Nullable(Of Integer) = Nothing
    ''' <summary>
    ''' Parent and child keys refer to other images in the same owner collection; the tree walks
    ''' below resolve each key through OwnerCollection.
    ''' </summary>
    Private _parentKeys As List(Of Integer) = New List(Of Integer)
    Private _childKeys As List(Of Integer) = New List(Of Integer)
    Private _parentConnectWireType As GlobalModule.ControlWireTypeKeys
    ''' <summary>
    ''' On a child image, the schedule-timer horizon flag makes GetAddressType skip that child and
    ''' makes ResetShapeY place it before its parent.
    ''' </summary>
    Private _isInterfaceDrawHorizon As Boolean = False
    Private _isScheduleTimerDrawHorizon As Boolean = False
    Private _netRelayName As String
    ''' <summary>
    ''' Defaults to 1, the same value LoadXml falls back to when NetRelayAddress is missing or not
    ''' an integer.
    ''' </summary>
    Private _netRelatAddress As Integer = 1

#Region "LoadXML/AppendXml用内部変数"
    ''' <summary>
    ''' Master record, set only through RefreshMaster or the Master setter; LoadXml and AppendXml
    ''' read and write MasterKey, not this field.
    ''' </summary>
    Protected _master As FixedCentralController
#End Region

#Region "Properties"
    Public Property MasterKey() As Integer
        Get
            Return _masterKey
        End Get
        Set(ByVal value As Integer)
            _masterKey = value
        End Set
    End Property

    Public Property ImageShapeKey() As Integer
        Get
            Return _imageShapeKey
        End Get
        Set(ByVal value As Integer)
            _imageShapeKey = value
        End Set
    End Property

    Public Property GroupKey() As Integer
        Get
            Return _groupKey
        End Get
        Set(ByVal value As Integer)
            _groupKey = value
        End Set
    End Property

    Public Property GroupKeyLineSetting() As Nullable(Of Integer)
        Get
            Return _groupKeyLineSetting
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _groupKeyLineSetting = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the given list reference itself, so the caller's list and this image then
    ''' share one list; the same holds for ChildKeys.
    ''' </summary>
    Public Property ParentKeys() As List(Of Integer)
        Get
            Return _parentKeys
        End Get
        Set(ByVal value As List(Of Integer))
            _parentKeys = value
        End Set
    End Property

    Public Property ChildKeys() As List(Of Integer)
        Get
            Return _childKeys
        End Get
        Set(ByVal value As List(Of Integer))
            _childKeys = value
        End Set
    End Property

    Public Property ParentConnectWireType() As GlobalModule.ControlWireTypeKeys
        Get
            Return _parentConnectWireType
        End Get
        Set(ByVal value As GlobalModule.ControlWireTypeKeys)
            _parentConnectWireType = value
        End Set
    End Property

    Public Property IsInterfaceDrawHorizon() As Boolean
        Get
            Return _isInterfaceDrawHorizon
        End Get
        Set(ByVal value As Boolean)
            _isInterfaceDrawHorizon = value
        End Set
    End Property

    Public Property IsScheduleTimerDrawHorizon() As Boolean
        Get
            Return _isScheduleTimerDrawHorizon
        End Get
        Set(ByVal value As Boolean)
            _isScheduleTimerDrawHorizon = value


        End Set
    End Property

    Public Property NetRelayName() As String
        Get
            Return _netRelayName
        End Get
        Set(ByVal value As String)
            _netRelayName = value
        End Set
    End Property

    Public Property NetRelayAddress() As Integer
        Get
            Return _netRelatAddress
        End Get
        Set(ByVal value As Integer)
            _netRelatAddress = value
        End Set
    End Property

    Public Property AddressKey() As Integer
        Get
            Return _AddressKey
        End Get
        Set(ByVal value As Integer)
            _AddressKey = value
        End Set
    End Property
    Private _AddressKey As Integer

    Public Property Master() As FixedCentralController
        Get
            Return _master
        End Get
        Set(ByVal value As FixedCentralController)
            _master = value
        End Set
    End Property

    Public Property ImageShape() As SdoImageShape
        Get
            Return _imageShape
        End Get
        Set(ByVal value As SdoImageShape)
            _imageShape = value
        End Set
    End Property
    ''' <summary>
    ''' Drawn shape for this image; its Tag carries the FixedCentralController that RefreshIsFlag
    ''' classifies, and LoadXml rebuilds it on the owner's page.
    ''' </summary>
    Private _imageShape As SdoImageShape
    ''' <summary> 削除対象 </summary>
    Private _isDelete As Boolean
    ''' <summary> 時間帯スケジュールタイマー </summary>
    Private _isScheduleTimer As Boolean
    ''' <summary> コントローラー区別 TRUE:コントローラー FALSE:コントローラー以外 </summary>
    Private _isController As Boolean
    ''' <summary> マネージャー区別 TRUE:ManagerシリーズTRUE FALSE:Managerシリーズ以外 </summary>
    Private _isManager As Boolean
    ''' <summary> インターフェース区別</summary>
    Private _isInterface As Boolean
    ''' <summary> NetRelayインターフェース区別</summary>
    Private _isNetRelayInterface As Boolean
    ''' <summary> Touth ScreenかどうかBACｎ区用 </summary>
    Private _isTouchScreen As Boolean
    ''' <summary> ハブスイッチ区別</summary>
    Private _isHubSwitch As Boolean
    ''' <summary> PC区別</summary>
    Private _isPc As Boolean
    ''' <summary> BACnet用</summary>
    Private _isBACNet As Boolean
    ''' <summary> 不明なコントローラ用</summary>
    Private _isUnknownController As Boolean
    ''' <summary> 旧BACnet用</summary>
    Protected _isOldBacNet As Boolean = False
    ''' <summary> 削除対象 </summary>
    Public ReadOnly Property IsDelete() As Boolean
        Get
            Return _isDelete
        End Get
    End Property
    ''' <summary> 時間帯スケジュールタイマー </summary>
    Public ReadOnly Property IsScheduleTimer() As Boolean
        Get
            Return _isScheduleTimer
        End Get
    End Property
    ''' <summary> コントローラー区別 TRUE:コントローラー FALSE:コントローラー以外 </summary>
    Public ReadOnly Property IsController() As Boolean
        Get
            Return _isController
        End Get
    End Property
    ''' <summary> マネージャー区別 TRUE:ManagerシリーズTRUE FALSE:Managerシリーズ以外 </summary>
    Public ReadOnly Property IsManager() As Boolean
        Get
            Return _isManager
        End Get
    End Property
    ''' <summary> インターフェース区別</summary>
    Public ReadOnly Property IsInterface() As Boolean
        Get
            Return _isInterface
        End Get
    End Property
    ''' <summary> NetRelayインターフェース区別</summary>
    Public ReadOnly Property IsNetRelayInterface() As Boolean
        Get
            Return _isNetRelayInterface
        End Get
    End Property
    ''' <summary> Touth ScreenかどうかBACｎ区用 </summary>
    Public ReadOnly Property IsTouchScreen() As Boolean
        Get
            Return _isTouchScreen
        End Get
    End Property
    ''' <summary> 旧BACｎ区用 </summary>
    Public ReadOnly Property IsOldBacNet() As Boolean
        Get
            Return _isOldBacNet
        End Get
    End Property
    ''' <summary> ハブスイッチ区別</summary>
    Public ReadOnly Property IsHubSwitch() As Boolean
        Get
            Return _isHubSwitch
        End Get
    End Property
    ''' <summary> PC区別</summary>
    Public ReadOnly Property IsPC() As Boolean
        Get
            Return _isPc
        End Get
    End Property
    ''' <summary> BACnet用</summary>
    Public ReadOnly Property IsBACNet() As Boolean
        Get
            Return _isBACNet
        End Get
    End Property
    ''' <summary> 不明なコントローラ用</summary>
    Public ReadOnly Property IsUnknownController() As Boolean
        Get
            Return _isUnknownController
        End Get
    End Property
    ''' <summary> アドレス上にエラーがあるか </summary>
    Public Property IsError() As Boolean
        Get
            Return _IsError
        End Get
        Set(ByVal value As Boolean)
            _IsError = value
        End Set
    End Property
    Private _IsError As Boolean
    ''' <summary> TCCラインのコントローラーか </summary>
    Public Property IsTccLine As Boolean ' not set by this program's data
    ''' <summary> グループの子か </summary>
    Public Property IsGroupChild As Boolean ' not set by this program's data
    ''' <summary> コマンド選択IDか </summary>
    Public Property IsCommandSelectId As Boolean ' not set by this program's data

    ''' <summary> インターフェース本体の高さ(端子台は除く) </summary>
    Public Property InterfaceHeight() As Double
        Get
            Return _InterfaceHeight
        End Get
        Set(ByVal value As Double)
            _InterfaceHeight = value
        End Set
    End Property
    Private _InterfaceHeight As Double
#End Region

    ''' <summary>
    ''' Starts with AddressKey -1, no address error and zero interface height; the kind flags stay
    ''' False until RefreshIsFlag runs.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As CentralControllerImages, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        Me.AddressKey = -1
        Me.IsError = False
        Me.InterfaceHeight = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' ScheduleTimer, Manager and Interfaces share Controller's value 10, TouchScreen is 30 - 5 =
    ''' 25, RelayIForOpenNW is 30 and Etc is 0; SetGroupKey compares these values numerically.
    ''' </summary>
    Public Enum RankValues
        Controller = 10
        ScheduleTimer = Controller
        Manager = Controller
        Interfaces = Controller
        TouchScreen = RelayIForOpenNW - 5
        RelayIForOpenNW = 30
        Etc = 0
    End Enum

    ''' <summary> Master.Category kinds; their numbers appear nowhere in the code or master data. </summary>
    Public Enum MasterCategory
        SignalReceiver
        Wire
    End Enum

    ''' <summary> 系図順ソートの世代順位 </summary>
    Public ReadOnly Property Rank() As Integer
        Get
            ' Classifies Master.Key afresh on every read instead of using the cached flags, so
            ' Master must be set; OldBACNet ranks with TouchScreen at 25, while Pc and HubSwitch
            ' fall to Etc at 0.
            Select Case CheckControllerType(Master.Key)
                Case CONTROLLER_TYPE_ENUM.Controller
                    Return RankValues.Controller
                Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                    Return RankValues.ScheduleTimer
                Case CONTROLLER_TYPE_ENUM.Manager
                    Return RankValues.Manager
                Case CONTROLLER_TYPE_ENUM.Interfaces
                    Return RankValues.Interfaces
                Case CONTROLLER_TYPE_ENUM.TouchScreen, CONTROLLER_TYPE_ENUM.OldBACNet
                    Return RankValues.TouchScreen
                Case CONTROLLER_TYPE_ENUM.UnknownController, CONTROLLER_TYPE_ENUM.BACNet, CONTROLLER_TYPE_ENUM.Other, CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                    Return RankValues.RelayIForOpenNW
                Case Else
                    Return RankValues.Etc
            End Select
        End Get
    End Property

    Public Property SystemName() As String
        Get
            Return _SystemName
        End Get
        Set(ByVal value As String)
            _SystemName = value
        End Set
    End Property
    Private _SystemName As String

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

#Region "LoadXml/AppendXml"
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        MyBase.LoadXml(parent)
        ' Only the master key is read here; RefreshMaster must be called afterwards to resolve
        ' Master.
        Me._masterKey = CInt(XmlTools.GetValue(parent, "MasterKey"))
        _imageShape = Nothing
        If parent("ImageShape") IsNot Nothing Then
            ' The shape is rebuilt on the owner's drawing page from its saved XML, and the new
            ' shape's key is cached.
            _imageShape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("ImageShape"), Nothing), SdoImageShape)
            If _imageShape IsNot Nothing Then
                _imageShapeKey = _imageShape.Key
            End If
        End If
        Me._groupKey = CInt(XmlTools.GetValue(parent, "GroupKey"))
        If XmlTools.GetValue(parent, "GroupKeyLineSetting") = String.Empty Then
            _groupKeyLineSetting = Nothing
        Else
            _groupKeyLineSetting = CInt(XmlTools.GetValue(parent, "GroupKeyLineSetting"))
        End If
        ' The wire type is stored as its integer value under the element name
        ' OwnerConnectWireType.
        Me._parentConnectWireType = CType(CInt(XmlTools.GetValue(parent, "OwnerConnectWireType")), GlobalModule.ControlWireTypeKeys)
        Me._isInterfaceDrawHorizon = CBool(XmlTools.GetValue(parent, "isInterfaceDrawHorizon"))
        Me._isScheduleTimerDrawHorizon = CBool(XmlTools.GetValue(parent, "isScheduleTimerDrawHorizon"))

        Dim parentKey As XmlElement = parent("ParentKey")
        If parentKey IsNot Nothing Then
            ' Every child node of ParentKey is read regardless of its element name, and each key
            ' is added to the current list, which is not cleared first.
            For Each item As XmlElement In parentKey.ChildNodes
                _parentKeys.Add(CInt(XmlTools.GetValue(item, "ParentValue")))
            Next
        End If

        parentKey = parent("ChildKey")
        If parentKey IsNot Nothing Then
            For Each item As XmlElement In parentKey.ChildNodes
                _childKeys.Add(CInt(XmlTools.GetValue(item, "ChildValue")))
            Next
        End If

        Dim netRelayName As String = XmlTools.GetValue(parent, "NetRelayName")
        _netRelayName = netRelayName
        Dim netRelayAddress As Integer
        ' A missing or non-numeric address falls back to 1.
        If Integer.TryParse(XmlTools.GetValue(parent, "NetRelayAddress"), netRelayAddress) Then
            _netRelatAddress = netRelayAddress
        Else
            _netRelatAddress = 1
        End If
        Me.AddressKey = CInt(XmlTools.GetValue(parent, "AddressKey"))
        Me.SystemName = XmlTools.GetValue(parent, "SystemName")
        Me.Name = XmlTools.GetValue(parent, "Name")
        Exit Sub
    End Sub

    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)
        ' Key is written explicitly here, in addition to whatever the base AppendXml writes.
        XmlTools.AppendValue(parent, "Key", CStr(Key))
        XmlTools.AppendValue(parent, "MasterKey", CStr(_masterKey))
        If ImageShape IsNot Nothing Then
            Dim element As XmlElement = XmlTools.AppendElement(parent, "ImageShape")

            ImageShape.AppendXml(element)
        End If
        XmlTools.AppendValue(parent, "GroupKey", CStr(_groupKey))
        If _groupKeyLineSetting.HasValue AndAlso _groupKeyLineSetting.HasValue Then
            XmlTools.AppendValue(parent, "GroupKeyLineSetting", CStr(_groupKeyLineSetting.Value))
        Else
            ' Nothing is written as an empty string so that LoadXml can restore it as Nothing.
            XmlTools.AppendValue(parent, "GroupKeyLineSetting", String.Empty)
        End If
        XmlTools.AppendValue(parent, "OwnerConnectWireType", CStr(CInt(_parentConnectWireType)))
        ' CStr writes the Booleans as True or False, which CBool in LoadXml parses back.
        XmlTools.AppendValue(parent, "isInterfaceDrawHorizon", CStr(_isInterfaceDrawHorizon))
        XmlTools.AppendValue(parent, "isScheduleTimerDrawHorizon", CStr(_isScheduleTimerDrawHorizon))

        ' ParentKey and ChildKey elements are always written, even for empty lists, with each key
        ' in its own Item element.
        Dim parentKey As XmlElement = XmlTools.AppendElement(parent, "ParentKey")
        For Each item As Integer In _parentKeys
            XmlTools.AppendValue(XmlTools.AppendElement(parentKey, "Item"), "ParentValue", CStr(item))
        Next

        parentKey = XmlTools.AppendElement(parent, "ChildKey")
        For Each item As Integer In _childKeys
            XmlTools.AppendValue(XmlTools.AppendElement(parentKey, "Item"), "ChildValue", CStr(item))
        Next
        XmlTools.AppendValue(parent, "NetRelayName", _netRelayName)
        XmlTools.AppendValue(parent, "NetRelayAddress", CStr(_netRelatAddress))
        XmlTools.AppendValue(parent, "AddressKey", CStr(Me.AddressKey))
        XmlTools.AppendValue(parent, "SystemName", Me.SystemName)
        XmlTools.AppendValue(parent, "Name", Me.Name)

        Exit Sub
    End Sub
#End Region

    Public Sub RefreshMaster(ByVal masterkey As Integer)
        Try
            ' Any failed lookup leaves Master as Nothing; this call never changes MasterKey.
            Me._master = FixedDatas.CentralControllers.Item(masterkey)
        Catch ex As Exception
            Me._master = Nothing
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 判定を行う前に必ず呼び出す必要がある。
    ''' </summary>
    Public Sub RefreshIsFlag()
        ' Every flag is cleared first, so at most one kind flag is True after the Select below,
        ' and IsDelete starts as True.
        _isScheduleTimer = False
        _isController = False
        _isManager = False
        _isTouchScreen = False
        _isInterface = False
        _isHubSwitch = False
        _isPc = False
        _isDelete = True
        _isOldBacNet = False
        _isNetRelayInterface = False
        _isBACNet = False
        _isUnknownController = False
        ' Classification uses the master carried in ImageShape.Tag, not Master, so ImageShape must
        ' be set and its Tag must hold a FixedCentralController.
        Dim stExtensionObject As FixedCentralController = CType(Me.ImageShape.Tag, FixedCentralController)
        Dim minorType As CONTROLLER_TYPE_ENUM = CheckControllerType(stExtensionObject.Key)
        Select Case minorType
            Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                _isScheduleTimer = True
            Case CONTROLLER_TYPE_ENUM.Controller
                _isController = True
            Case CONTROLLER_TYPE_ENUM.Manager
                _isManager = True
            Case CONTROLLER_TYPE_ENUM.TouchScreen
                _isTouchScreen = True
            Case CONTROLLER_TYPE_ENUM.Interfaces
                _isInterface = True
            Case CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                _isNetRelayInterface = True
            Case CONTROLLER_TYPE_ENUM.HubSwitch
                _isHubSwitch = True
            Case CONTROLLER_TYPE_ENUM.Pc
                _isPc = True
            Case CONTROLLER_TYPE_ENUM.BACNet
                _isBACNet = True
            Case CONTROLLER_TYPE_ENUM.OldBACNet
                _isOldBacNet = True
            Case CONTROLLER_TYPE_ENUM.UnknownController
                _isUnknownController = True
        End Select
        ' アドレス上にNetRelayを接続できないコントローラーを加える.
        Select Case stExtensionObject.Category
            ' Only for category 35004 does IsDelete depend on the kind: it is True for a NetRelay
            ' interface and False otherwise, while every other category keeps True.
            Case 35004
                _isDelete = _isNetRelayInterface
        End Select
    End Sub

    ''' <summary>コントローラー単体のタイプを返す</summary>
    ''' <param name="controllerKey">コントローラーのキー</param>
    ''' <returns>単体のタイプ</returns>
    Public Shared Function CheckControllerType(ByVal controllerKey As Integer) As CONTROLLER_TYPE_ENUM
        ' Other is the result when no rule matches, including when no master is found.
        Dim controllerType As CONTROLLER_TYPE_ENUM = CONTROLLER_TYPE_ENUM.Other

        Dim con As FixedCentralController = FixedDatas.CentralControllers(controllerKey)
        If con IsNot Nothing Then
            ' Rules are tried in order and the first match wins: schedule timer, then relay flag,
            ' then the category 35003 with OutObj1 key 5001 pair, then the OutComLine 2 branch,
            ' then TCC link counts.
            If con.IsScheduleTimer Then
                controllerType = CONTROLLER_TYPE_ENUM.ScheduleTimer
            Else
                If con.RelayFlag Then
                    controllerType = CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                ElseIf con.Category = 35003 AndAlso con.OutObj1.Key = 5001 Then
                    ' Within that category and key pair, an inside interface separates OldBACNet
                    ' from BACNet.
                    If con.InsideIF Is Nothing Then
                        controllerType = CONTROLLER_TYPE_ENUM.BACNet
                    Else
                        controllerType = CONTROLLER_TYPE_ENUM.OldBACNet
                    End If
                Else
                    ' With OutComLine 2 and an OutObj1 present, no kind is set here, so the
                    ' fallback at the end decides.
                    If con.OutComLine = 2 Then
                        If con.OutObj1 Is Nothing Then
                            If con.InsideIF Is Nothing Then
                                controllerType = CONTROLLER_TYPE_ENUM.Interfaces
                            Else
                                controllerType = CONTROLLER_TYPE_ENUM.TouchScreen
                            End If
                        End If
                    Else
                        ' 2009/08/14 追加.
                        If con.TccLinkUnits > 1 Then
                            controllerType = CONTROLLER_TYPE_ENUM.Manager
                        Else
                            ' Example: a category 35001 master that is not a schedule timer, with
                            ' TccLinkUnits 1, gives Controller; the same master with TccLinkUnits
                            ' 3 has already become Manager above, whatever its category.
                            If con.Category = 35001 AndAlso _
                               Not con.IsScheduleTimer AndAlso _
                               con.TccLinkUnits = 1 Then
                                controllerType = CONTROLLER_TYPE_ENUM.Controller
                            Else
                                ' Otherwise the whole master table is scanned for masters that
                                ' point at this key: a match through OutObj1Key gives Pc and one
                                ' through OutObj2Key gives HubSwitch; the scan never stops early,
                                ' so the last matching master decides.
                                For Each fixedContoller As FixedCentralController In FixedDatas.CentralControllers
                                    If fixedContoller.OutObj1Key = controllerKey Then
                                        controllerType = CONTROLLER_TYPE_ENUM.Pc
                                    ElseIf fixedContoller.OutObj2Key = controllerKey Then
                                        controllerType = CONTROLLER_TYPE_ENUM.HubSwitch
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' A found controller still unclassified becomes UnknownController, except categories 35004 and
        ' 35003, which stay Other.
        If controllerType = CONTROLLER_TYPE_ENUM.Other AndAlso con IsNot Nothing Then
            Select Case con.Category
                Case 35004, 35003
                Case Else
                    ' 旧BACnetへの対応.
                    controllerType = CONTROLLER_TYPE_ENUM.UnknownController
            End Select
        End If

        Return controllerType
    End Function

    ''' <summary>
    ''' False when Master is unset; True for a fixed set of TextIDs, or for any image whose cached
    ''' IsManager flag is set, which requires RefreshIsFlag to have run.
    ''' </summary>
    Public Function IsOneLegManage() As Boolean
        Dim result As Boolean = False
        If Master Is Nothing Then
            Return result
        End If

        Select Case Master.TextID
            Case 50206, 50208, 50212, 50211, 50213, 50224, 50225, 50226, 50227
                result = True
            Case Else
                If IsManager Then
                    result = True
                End If
        End Select

        Return result
    End Function

    ''' <summary> 図形のY座標が指定値より大きいか </summary>
    Public Function IsYBigger(ByVal y As Double) As Boolean
        ' False when there is no shape.
        Return ImageShape IsNot Nothing AndAlso ImageShape.Pin.Y > y
    End Function

    ''' <summary> 指定点が図形の範囲内にあるか </summary>
    Public Function IsSdoPointOccupied(ByVal point As SdoPoint) As Boolean
        Return ImageShape IsNot Nothing AndAlso SdoTools.PointInRect(ImageShape.RectRegion, point)
    End Function

    ''' <summary> 指定機器を自身の下に接続できるか(CanDropToolBoxItem と同じ接続可否) </summary>
    Public Function CanBeMe(ByVal fixedItem As FixedCentralController) As Boolean
        If Master Is Nothing OrElse fixedItem Is Nothing Then Return False
        ' IsAllConnectControllerKeys accepts any device; otherwise the device's key must be in
        ' this master's ConnectControllers.
        Return Master.IsAllConnectControllerKeys OrElse Master.ConnectControllers.ContainsKey(fixedItem.Key)
    End Function

    ''' <summary> 指定区分(Category)の機器の親になれるか </summary>
    Public Function CanBeParent(ByVal category As Integer) As Boolean
        If Master Is Nothing Then Return False
        ' Unlike CanBeMe, this matches by category over the values of ConnectControllers, skipping
        ' Nothing entries, instead of by key.
        Return Master.IsAllConnectControllerKeys OrElse Master.ConnectControllers.Values.Any(Function(item) item IsNot Nothing AndAlso item.Category = category)
    End Function

    ''' <summary> 指定キーが自身または自身の子か </summary>
    Public Function KeyBelongsToMe(ByVal key As Integer) As Boolean
        ' Only direct children count; grandchildren are not searched.
        Return key = Me.Key OrElse ChildKeys.Contains(key)
    End Function

    ''' <summary> RS485で自身と連結された他の図形のキー(連結が無ければNothing) </summary>
    Public ReadOnly Property JoinRs485Keys() As List(Of Integer)
        Get
            ' JoinRs485Setting maps an image key to a link group value, and images that share a
            ' value are joined.
            Dim joinRs485 As Dictionary(Of Integer, Integer) = OwnerCollection.JoinRs485Setting
            If Not joinRs485.ContainsKey(Me.Key) Then Return Nothing
            ' Example: settings {3:1, 5:1, 7:2} with Key 3 give [5]; an image alone in its group
            ' gets an empty list, while one absent from the map gets Nothing.
            Return (From keyValue In joinRs485 Where keyValue.Value = joinRs485(Me.Key) AndAlso keyValue.Key <> Me.Key Select keyValue.Key).ToList
        End Get
    End Property

    ''変換前  GlobalModule.GetAddressType
    ''' <summary> アドレス, DDC番号表示フラグ(True:表示すべき Fasle:表示すべきではない) </summary>
    ''' <param name="checkChildren">子以下を確認するかどうか（子以下を確認すると遅くなる）</param>
    ''' <returns>ControllerTypeKeys</returns>
    Public Function GetAddressType(Optional ByVal checkChildren As Boolean = True) As ControllerTypeKeys
        ' Master must be set. The TextID and flag tests are tried in order, so, for example, a
        ' TouchScreen whose SettingFileName is empty stays None.
        Dim result As ControllerTypeKeys = ControllerTypeKeys.None
        If Master.TextID = 50211 Then
            result = ControllerTypeKeys.LNインターフェース
        ElseIf Master.TextID = 50227 Then
            result = ControllerTypeKeys.WiFiコントローラ
        ElseIf Master.TextID = 50212 Then
            result = ControllerTypeKeys.Modbusインターフェース
        ElseIf IsManager AndAlso Master.TextID = 50203 Then
            result = ControllerTypeKeys.一発節電集中コントローラー
        ElseIf IsManager AndAlso Master.TextID = 50205 Then
            result = ControllerTypeKeys.省エネシーマス
        ElseIf IsManager AndAlso Master.TextID = 50204 Then
            result = ControllerTypeKeys.Web対応集中コントローラー
        ElseIf IsManager AndAlso Master.TextID = 50206 Then
            result = ControllerTypeKeys.省エネシーマス
        ElseIf IsTouchScreen Then
            If Not Me.Master Is Nothing AndAlso Not String.IsNullOrEmpty(Me.Master.SettingFileName) Then
                result = ControllerTypeKeys.空調管理コントローラー
            End If
        ElseIf IsBACNet OrElse Master.Category = 35003 Then
            result = ControllerTypeKeys.BACnetローカルサーバー
        End If

        ' An address error overrides any type found above.
        If IsError Then Return ControllerTypeKeys.None

        ' This image keeps its type only if none of the examined children or grandchildren reports
        ' one, so the address is shown at a single level of the tree.
        If checkChildren Then
            Dim collection = OwnerCollection
            For Each item As CentralControllerImage In collection.Where(Function(child) ChildKeys.Contains(child.Key))
                ' Skipped children are not descended into, so nothing beneath them can clear this
                ' image's type.
                If item.IsInterface OrElse 'インターフェイスが繋がっていればＯＫ
                item.IsScheduleTimerDrawHorizon OrElse 'スケジュールタイマーが接続されていればＯＫ
                (item.Master.Category = 35004 AndAlso item.Master.TextID <> 50229) Then
                    Continue For
                End If
                ' checkChildren False limits this check to the child itself; the child's own
                ' children are checked at the end of the loop.
                If item.GetAddressType(False) <> ControllerTypeKeys.None Then Return ControllerTypeKeys.None
                If item.IsNetRelayInterface Then
                    Dim joinRs485 As Dictionary(Of Integer, Integer) = collection.JoinRs485Setting
                    If joinRs485.ContainsKey(item.Key) Then
                        ' Unlike JoinRs485Keys, this set includes the child itself, so its own
                        ' children are tested here as well.
                        Dim rs485Keys = From keyValue As KeyValuePair(Of Integer, Integer) In joinRs485
                                        Where keyValue.Value = joinRs485(item.Key)
                                        Select keyValue.Key
                        Dim sameRelayChildren = collection.Where(Function(item2) rs485Keys.Contains(item2.Key))
                        For Each item2 In sameRelayChildren
                            If item2.ChildKeys.Where(Function(item3) collection(item3).GetAddressType(False) <> ControllerTypeKeys.None).Any Then Return ControllerTypeKeys.None
                        Next
                    End If
                End If
                ' Each grandchild is evaluated with the default checkChildren True, so a
                ' grandchild whose own descendants hold a type counts as None here.
                If item.ChildKeys.Where(Function(item2) collection(item2).GetAddressType <> ControllerTypeKeys.None).Any Then Return ControllerTypeKeys.None
            Next
        End If
        Return result
    End Function

    ''' <summary> Y座標再設定 </summary>
    ''' <remarks>スケジュールタイマーの縦並び防止</remarks>
    Public Sub ResetShapeY(ByVal targetKeys As List(Of Integer), ByVal baseY As Double, ByVal addingY As Boolean)
        ' targetKeys is shared across the recursion and each visited key is removed from it, so
        ' each image is moved at most once and images not in the list are left alone.
        If targetKeys.Contains(Me.Key) Then
            Dim childSchedule = From childKey In ChildKeys
                                Where targetKeys.Contains(childKey)
                                Select OwnerCollection.Item(childKey)

            ' The first horizontally drawn schedule-timer child is placed before this image, at
            ' the incoming baseY.
            Dim scheduleChild = (From child In childSchedule
                                 Where child.IsScheduleTimerDrawHorizon).
                                        FirstOrDefault
            If Not scheduleChild Is Nothing Then
                scheduleChild.ResetShapeY(targetKeys, baseY, addingY)
                If addingY Then
                    ' baseY is passed ByVal, so increments made inside recursive calls do not come
                    ' back here. Example with baseY 1000 and addingY True: the schedule timer goes
                    ' to 1000, this image to 1200, and each remaining child starts at 1400.
                    baseY += 200
                End If
            End If

            Me.ImageShape.Pin = New SdoPoint(Me.ImageShape.Pin.X, baseY)
            targetKeys.Remove(Me.Key)

            If addingY Then
                baseY += 200
            End If

            ' The query runs as the loop enumerates, so children already removed from targetKeys,
            ' such as the schedule timer above, are skipped.
            For Each childKey In (From key In Me.ChildKeys
                                    Where targetKeys.Contains(key))
                OwnerCollection.Item(childKey).ResetShapeY(targetKeys, baseY, addingY)
            Next
        End If
        Exit Sub
    End Sub

    ''' <summary>グループキーを再設定</summary>
    ''' <remarks></remarks>
    Public Sub SetGroupKey(ByVal srcRank As Integer,
                           ByVal groupKey As Integer)
        ' Only images whose Rank is at most srcRank take the key, and recursion stops at
        ' higher-ranked children. Example: srcRank 10 updates a Controller (10) and its children
        ' of rank 10 or 0, but a TouchScreen child (25) and everything under it keep their keys.
        If Me.Rank <= srcRank Then
            Me._groupKey = groupKey
            For Each childKey As Integer In Me.ChildKeys.Where(Function(key) Me.OwnerCollection(key).Rank <= srcRank)
                OwnerCollection.Item(childKey).SetGroupKey(srcRank, groupKey)
            Next
        End If
    End Sub
End Class

''' <summary> Control wire route kinds; not set by this program's data. </summary>
Public Enum ControlWireType
    Horizon
End Enum

''' <summary> FixedCentralController.Category kinds; their numbers appear nowhere in the code or master data. </summary>
Public Enum FixedCentralControllerCategory
    ''' <summary>
    ''' Members take the default values 0, 1, 2 and 3 in declaration order, so they differ from
    ''' Category numbers such as 35001 tested in CheckControllerType.
    ''' </summary>
    PC
    [Interface]
    Manager
    CommandCommonSelectId
End Enum

''' <summary> FixedCentralController.Category kinds; their numbers appear nowhere in the code or master data. </summary>
Public Enum enumACET_MASTER_CATEGORY
    ''' <summary>
    ''' As above, these members take the default values 0 to 3 in declaration order.
    ''' </summary>
    CATEGORY_SMART_COMPLIANT_SERVER
    CATEGORY_CC_SERVER
    CATEGORY_SMART_TOUCH_INTERFACE
    CATEGORY_UNKNOWN_CONTROLLER
End Enum

''' <summary> FixedCentralController.Category kinds; their numbers appear nowhere in the code or master data. </summary>
Public Enum ControllerCategory
    NetRelay
End Enum
