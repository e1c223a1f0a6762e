' Represents one flow selector in a tubing system: it links a catalogue entry (Master) to an image
' shape on the system's drawing page, an optional room, and two lists of catalogue options.
' Assigning Master for the first time may seed default battery kits and leak detectors, while
' Import copies another selector and rebuilds both lists from the catalogue by key. LoadXml and
' AppendXml persist the same state to XML. LoadXml also rebuilds the shape, picks its image from
' branch count, series and direction, then sizes it through SetImageSize. The floor is derived
' from the shape's layer key, and the room is re-resolved against the tubing system on every read.
Imports Belnedex.DrawingObjects
Imports System.Xml

<Serializable()>
Public Class FlowSelector
    Inherits SpgDocumentCountKeyObjectItemBase(Of FlowSelectors, FlowSelector)

#Region "インスタンス変数"

    ''' <summary>
    ''' Catalogue entry for this selector; its SeriesKey, BranchCount and IsMulti drive image
    ''' choice, sizing, default options and the downstream lookup.
    ''' </summary>
    Private _master As FixedFlowSelector = Nothing
    Private _shape As SdoImageShape = Nothing
    Private _name As String = ""
    Private _isLongPipe As Boolean = False

    ''' <summary>
    ''' Options taken from FixedDatas.IndoorUnit_Options; a kit may appear more than once, since the
    ''' Master setter can add the same battery kit up to four times.
    ''' </summary>
    Private _options As List(Of FixedIndoorUnit_Option)
    ''' <summary>
    ''' Excluded from binary serialization, so a deserialized copy has no name label until one is
    ''' assigned again.
    ''' </summary>
    <NonSerialized()>
    Private _nameText As Comment = Nothing

    ''' <summary>
    ''' Orientation used for the image suffix and to decide which side of the shape gets the long
    ''' dimension; down is also the fallback when XML holds no numeric direction.
    ''' </summary>
    Private _direction As FlowSelectorDirectionKeys = FlowSelectorDirectionKeys.down

    Private _room As Room = Nothing
    Private _roomNameText As Comment = Nothing
    ''' <summary>
    ''' Filled only by LoadXml, from RoomShapeKey; AppendXml writes RoomNameText.Key under that name
    ''' instead of this field.
    ''' </summary>
    Private _roomNameShapeKey As Integer = 0
    Private _roomWithin710mofLD As Boolean = False
    Private _roomUnoccupied As Boolean = False
    ''' <summary>
    ''' Key of the assigned room, or 0 when there is none; the Room setter, Import and LoadXml keep
    ''' it in step with _room.
    ''' </summary>
    Public RoomKey As Integer = 0

    ''' <summary>
    ''' Leak detector and related options, resolved by key from FixedDatas.IndoorUnit_Options in the
    ''' same way as _options.
    ''' </summary>
    Private _leakDetectors As List(Of FixedIndoorUnit_Option)

#End Region

#Region "コンストラクタ"

    Public Sub New(ownerCollection As FlowSelectors, key As Integer)
        MyBase.New(ownerCollection, key)
        ' Both lists are created here so Import, LoadXml and the Master setter can clear or append
        ' to them without null checks.
        _options = New List(Of FixedIndoorUnit_Option)
        _leakDetectors = New List(Of FixedIndoorUnit_Option)
    End Sub

#End Region

    ''' <summary>
    ''' 値をコピーする
    ''' </summary>
    ''' <param name="item"></param>
    Public Overloads Sub Import(item As FlowSelector)
        ' Shorthand that always copies the shape as well.
        Import(item, True)
    End Sub


    ''' <summary>
    ''' Copies another selector; with shapeImport False only the data is copied and this selector's
    ''' shape is left untouched.
    ''' </summary>
    Public Overloads Sub Import(item As FlowSelector, shapeImport As Boolean)
        MyBase.Import(item)

        ' Goes through the Master setter, so a first assignment can seed defaults; the option
        ' loops below then clear those lists and replace them with the source's lists.
        Master = item.Master
        _name = item.Name
        _direction = item.Direction
        _room = item.Room
        ' RoomKey follows the source's resolved Room, so a source whose room was removed from the
        ' tubing system copies 0.
        If item.Room IsNot Nothing Then
            RoomKey = item.Room.Key
        Else
            RoomKey = 0
        End If
        _roomWithin710mofLD = item.RoomWithin710mofLD
        _roomUnoccupied = item.RoomUnoccupied

        ' Each option is looked up again by key; keys missing from the catalogue are dropped, so
        ' the copy can be shorter than the source list.
        _options.Clear()
        For Each ioi In item.Options
            If FixedDatas.IndoorUnit_Options.Contains(ioi.Key) Then
                _options.Add(FixedDatas.IndoorUnit_Options(ioi.Key))
            End If
        Next
        _leakDetectors.Clear()
        For Each piol As FixedIndoorUnit_Option In item.LeakDetectors
            If FixedDatas.IndoorUnit_Options.Contains(piol.Key) Then
                _leakDetectors.Add(FixedDatas.IndoorUnit_Options(piol.Key))
            End If
        Next

        ' item.Shape is dereferenced here, so shapeImport True needs a source that has a shape.
        If shapeImport Then
            If _shape Is Nothing Then
                ' A new image shape is added to the tubing system's page only when this selector
                ' has none yet, at the source's pin, image and layer; an existing shape is reused
                ' and just overwritten by Import.
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' The tag points the shape back to this selector; SetImageSize ignores any shape whose
            ' tag is not a FlowSelector.
            _shape.Tag = Me
        End If
    End Sub

    ''' <summary>
    ''' Sets the shape's size from unit type, function point count and _direction; UseFsUnits.none
    ''' matches no case and leaves the size unchanged.
    ''' </summary>
    Public Sub SetImageSize(shape As SdoShape, type As UseFsUnits)
        If shape.Tag Is Nothing OrElse Not TypeOf shape.Tag Is FlowSelector Then Exit Sub
        Select Case type
            Case UseFsUnits.Multiport
                ' Thresholds are checked from largest to smallest, for example 10 function points
                ' skip the first test, pass "> 8", and with direction left give width 30 and
                ' height 90.
                If shape.FunctionPoints.Count > 12 Then
                    Select Case _direction
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.up, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.down
                            shape.Height = 30
                            shape.Width = 130
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.left, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.right
                            shape.Width = 30
                            shape.Height = 130
                    End Select
                ElseIf shape.FunctionPoints.Count > 8 Then
                    Select Case _direction
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.up, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.down
                            shape.Height = 30
                            shape.Width = 90
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.left, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.right
                            shape.Width = 30
                            shape.Height = 90
                    End Select
                ElseIf shape.FunctionPoints.Count > 6 Then
                    Select Case _direction
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.up, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.down
                            shape.Height = 30
                            shape.Width = 70
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.left, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.right
                            shape.Width = 30
                            shape.Height = 70
                    End Select
                Else
                    Select Case _direction
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.up, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.down
                            shape.Height = 30
                            shape.Width = 50
                        Case Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.left, Global.VALVIRIO.SystemDrawing.Model.FlowSelectorDirectionKeys.right
                            shape.Width = 30
                            shape.Height = 50
                    End Select
                End If
            ' Single-port units get a fixed 12 by 12 size whatever the direction.
            Case UseFsUnits.Singleport_3series, UseFsUnits.Singleport_UVseries
                shape.Height = 12
                shape.Width = 12
        End Select
    End Sub

#Region "Property"

    ''' <summary>
    ''' Assigning a master for the first time seeds default options and leak detectors when the
    ''' catalogue entry and tubing system call for them; later assignments only replace the
    ''' reference.
    ''' </summary>
    Public Property Master As FixedFlowSelector
        Get
            Return _master
        End Get
        Set(value As FixedFlowSelector)
            ' Captured before the assignment, because after it _master no longer shows whether
            ' this was the first set.
            Dim isFirstSet As Boolean = _master Is Nothing
            _master = value
            If isFirstSet AndAlso _master IsNot Nothing Then
                ' Only series keys 1 and 5 seed defaults, and the options list is cleared for them
                ' even when no battery kit is added.
                If _master.SeriesKey = 1 OrElse _master.SeriesKey = 5 Then
                    _options.Clear()
                    If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                        ' The first visible battery kit in the catalogue is added once, plus extra
                        ' copies for multi units: BranchCount 8 gives 2 entries in total, 12 gives
                        ' 4, and any other count gives 1.
                        If _ownerCollection.TubingSystem.isR32VRF AndAlso _ownerCollection.TubingSystem.DefaultSet_BattryKit Then
                            Dim batteryKits As IEnumerable(Of FixedIndoorUnit_Option) = FixedDatas.IndoorUnit_Options.Where(Function(op As FixedIndoorUnit_Option) Not op.HideFlag AndAlso op.IsBatteryKit)
                            If batteryKits.Any() Then
                                _options.Add(batteryKits.First())
                                If _master.IsMulti Then
                                    Select Case _master.BranchCount
                                        Case 8
                                            _options.Add(batteryKits.First())
                                        Case 12
                                            _options.Add(batteryKits.First())
                                            _options.Add(batteryKits.First())
                                            _options.Add(batteryKits.First())
                                    End Select
                                End If
                            End If
                        End If

                        ' Leak detector seeding is a separate switch, so it runs whether or not
                        ' battery kits were added.
                        If _master IsNot Nothing AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing AndAlso _ownerCollection.TubingSystem.isR32VRF AndAlso _ownerCollection.TubingSystem.DefaultSet_LeakDetector Then
                            Dim ldCandidates As IEnumerable(Of FixedIndoorUnit_Option) = FixedDatas.IndoorUnit_Options.Where(Function(op As FixedIndoorUnit_Option) Not op.HideFlag AndAlso op.IsLeakDetector)
                            If ldCandidates.Any() Then
                                Dim product As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None
                                Dim secondRegion As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None
                                Dim systemDivisionKey As Integer = 0
                                If _ownerCollection.Document IsNot Nothing Then
                                    secondRegion = _ownerCollection.Document.Properties.SecondRegion
                                    product = _ownerCollection.TubingSystem.Product
                                    systemDivisionKey = _ownerCollection.TubingSystem.SystemDivisionKey
                                End If
                                Dim selectedLd As FixedIndoorUnit_Option = Nothing
                                For Each candidate As FixedIndoorUnit_Option In ldCandidates
                                    ' A candidate must pass the product, region and system
                                    ' division check, be listed in the master's LDs, and pass the
                                    ' EN378 leak detector option check.
                                    If candidate.CheckCombined(product, secondRegion, systemDivisionKey, False) AndAlso _master.LDs.ContainsKey(candidate.Key) AndAlso candidate.CheckLeakDetectorOption(_ownerCollection.TubingSystem.LegislCompEN378, True) Then
                                        ' Plain leak detectors are kept only if nothing is
                                        ' selected yet, so the first qualifying one in catalogue
                                        ' order wins among them.
                                        If candidate.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetector Then
                                            If selectedLd Is Nothing Then
                                                selectedLd = candidate
                                            End If
                                        ElseIf candidate.SpecificUse = GlobalModule.IuOp_Specifics.LeakDetectorViaIF Then
                                            selectedLd = candidate
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' The chosen detector is appended first, then each of its use-with
                                ' options that the master lists and that pass the same two checks.
                                If selectedLd IsNot Nothing Then
                                    _leakDetectors.Add(selectedLd)
                                    For Each useWith As KeyValuePair(Of Integer, FixedIndoorUnit_Option) In selectedLd.UseWithOptions
                                        If _master.LDs.ContainsKey(useWith.Key) AndAlso useWith.Value IsNot Nothing AndAlso useWith.Value.CheckCombined(product, secondRegion, systemDivisionKey, False) AndAlso useWith.Value.CheckLeakDetectorOption(_ownerCollection.TubingSystem.LegislCompEN378, True) Then
                                            _leakDetectors.Add(useWith.Value)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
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

    Public Property NameText As Comment
        Get
            Return _nameText
        End Get
        Set(value As Comment)
            _nameText = value
        End Set
    End Property

    ''' <summary>
    ''' Number of branches from the master, or 0 without a master.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            If Master IsNot Nothing Then
                Return Master.BranchCount
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read from the master's series key, 1 or 4; the cached field is
    ''' overwritten each time.
    ''' </summary>
    Public ReadOnly Property IsLongPipe As Boolean
        Get
            _isLongPipe = False
            If Master IsNot Nothing Then
                _isLongPipe = Master.SeriesKey = 4 OrElse Master.SeriesKey = 1
            End If
            Return _isLongPipe
        End Get
    End Property

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Alias of Name; both read and write the same _name field.
    ''' </summary>
    Public Property Text As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public ReadOnly Property ModelName As String
        Get
            If _master IsNot Nothing Then
                Return _master.Model
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Direction As FlowSelectorDirectionKeys
        Get
            Return _direction
        End Get
        Set(value As FlowSelectorDirectionKeys)
            _direction = value
        End Set
    End Property

    Public Property Options As List(Of FixedIndoorUnit_Option)
        Get
            Return _options
        End Get
        Set(value As List(Of FixedIndoorUnit_Option))
            _options = value
        End Set
    End Property

    ''' <summary>
    ''' Floor number from the layer key by integer division, for example layer key 3012 gives floor
    ''' 3; 0 when there is no shape.
    ''' </summary>
    Public ReadOnly Property FloorKey As Integer
        Get
            If _shape Is Nothing Then
                Return 0
            Else
                Return _shape.LayerKey \ 1000
            End If
        End Get
    End Property

    ''' <summary>所属階(FloorKey の階、無ければ Nothing)</summary>
    Public ReadOnly Property MasterFloor As Floor
        Get
            ' Nothing when the owner, tubing system or floor collection is missing, or when no
            ' floor has this FloorKey.
            If _ownerCollection Is Nothing OrElse _ownerCollection.TubingSystem Is Nothing OrElse _ownerCollection.TubingSystem.Floors Is Nothing OrElse
                Not _ownerCollection.TubingSystem.Floors.Contains(Me.FloorKey) Then Return Nothing
            Return _ownerCollection.TubingSystem.Floors.Item(Me.FloorKey)
        End Get
    End Property

    Public Property Room As Room
        Get
            ' Each read re-resolves the stored room against the tubing system's Rooms by key.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing AndAlso _room IsNot Nothing Then
                ' A room that has been removed from the tubing system is dropped, so the getter
                ' returns Nothing.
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
            If _room IsNot Nothing Then
                RoomKey = _room.Key
            Else
                RoomKey = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Goes through Room, so a room removed from the tubing system yields an empty name.
    ''' </summary>
    Public ReadOnly Property RoomName As String
        Get
            If Me.Room IsNot Nothing Then
                Return Me.Room.RoomName
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Property RoomNameText As Comment
        Get
            Return _roomNameText
        End Get
        Set(value As Comment)
            _roomNameText = value
        End Set
    End Property

    Public Property RoomNameShapeKey As Integer
        Get
            Return _roomNameShapeKey
        End Get
        Set(value As Integer)
            _roomNameShapeKey = value
        End Set
    End Property

    Public Property RoomWithin710mofLD As Boolean
        Get
            Return _roomWithin710mofLD
        End Get
        Set(value As Boolean)
            _roomWithin710mofLD = value
        End Set
    End Property

    Public Property RoomUnoccupied As Boolean
        Get
            Return _roomUnoccupied
        End Get
        Set(value As Boolean)
            _roomUnoccupied = value
        End Set
    End Property

    Public Property LeakDetectors As List(Of FixedIndoorUnit_Option)
        Get
            Return _leakDetectors
        End Get
        Set(value As List(Of FixedIndoorUnit_Option))
            _leakDetectors = value
        End Set
    End Property

    ''' <summary>
    ''' These three flags search only the leak detector list, not Options; HasLDIFBatteryKit, for
    ''' example, ignores battery kits held in Options.
    ''' </summary>
    Public ReadOnly Property HasLeakDetector As Boolean
        Get
            Return _leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsLeakDetector).Any()
        End Get
    End Property

    Public ReadOnly Property HasLeakDetectorInterface As Boolean
        Get
            Return _leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsLeakDetectorInterface).Any()
        End Get
    End Property

    Public ReadOnly Property HasLDIFBatteryKit As Boolean
        Get
            Return _leakDetectors.Where(Function(ac As FixedIndoorUnit_Option) ac.IsBatteryKit).Any()
        End Get
    End Property

#End Region

#Region "Method："

    ''' <summary>
    ''' 保留
    ''' </summary>
    ''' <returns></returns>
    Public Function GetInTube() As Tube
        ' Returns a tube only when there is exactly one incoming item and it is a Tube; otherwise
        ' Nothing.
        If InItems.Count <> 1 Then Return Nothing
        Return TryCast(_inItems(0), Tube)
    End Function


    ''' <summary>
    ''' Finds an onboard Dx kit indoor unit directly behind a single-port selector, reached through
    ''' exactly one outgoing tube.
    ''' </summary>
    Public Function GetDownStreamDx() As IndoorUnit
        ' Multi-port selectors and selectors without a master never return a unit.
        If _master Is Nothing OrElse _master.IsMulti Then Return Nothing
        If _outItems.Count <> 1 Then Return Nothing
        Dim tube As Tube = TryCast(_outItems(0), Tube)
        ' Only the first item after the tube is inspected, and only when the tube has at least
        ' one.
        If tube Is Nothing OrElse tube.OutItems.Count <= 0 Then Return Nothing
        Dim dx As IndoorUnit = TryCast(tube.OutItems(0), IndoorUnit)
        ' The unit must be a Dx kit of the onboard type; other indoor units give Nothing.
        If dx Is Nothing OrElse Not dx.IsDxKit OrElse dx.DxType <> GlobalModule.DxKitTypeKeys.OnboardKit Then Return Nothing
        ' Even a matching unit is returned only for series keys 3, 1 and 5.
        If _master.SeriesKey = 3 OrElse _master.SeriesKey = 1 OrElse _master.SeriesKey = 5 Then Return dx

        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Restores the selector from XML; _master is set directly here, so the Master setter's default
    ''' seeding does not run on load.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        Dim masterKey As String = XmlTools.GetValue(parent, "MasterKey")
        ' An empty or non-positive MasterKey leaves _master unchanged; a non-numeric value makes
        ' CInt throw.
        If masterKey.Length > 0 Then
            Dim iMasterKey As Integer = CInt(masterKey)
            If iMasterKey > 0 Then _master = FixedDatas.FlowSelectors(iMasterKey)
        End If
        _name = XmlTools.GetValue(parent, "Name")
        ' A missing or non-numeric Direction falls back to down, and it must be read before the
        ' image is chosen below.
        If IsNumeric(XmlTools.GetValue(parent, "Direction")) Then
            _direction = CType(CInt(XmlTools.GetValue(parent, "Direction")), FlowSelectorDirectionKeys)
        Else
            _direction = FlowSelectorDirectionKeys.down
        End If

        ' The room is resolved only when the owner collection has a document and the key exists in
        ' the tubing system's Rooms; otherwise _room stays unset while RoomKey keeps the loaded
        ' value.
        RoomKey = CInt(XmlTools.GetAttributeValue(parent, "RoomKey", 0))
        If RoomKey > 0 AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.Document IsNot Nothing Then
            If _ownerCollection.TubingSystem.Rooms.Contains(RoomKey) Then
                _room = _ownerCollection.TubingSystem.Rooms(RoomKey)
            End If
        End If
        ' RoomShapeKey is read only when a room was resolved.
        If _room IsNot Nothing Then
            _roomNameShapeKey = CInt(XmlTools.GetAttributeValue(parent, "RoomShapeKey", 0))
        End If
        ' Flags are true only for the exact text "1".
        _roomWithin710mofLD = XmlTools.GetAttributeValue(parent, "RoomWithin710mofLD", 0) = "1"
        _roomUnoccupied = XmlTools.GetAttributeValue(parent, "RoomUnoccupied", 0) = "1"

        ' Reads the numbered option elements, Options1 onwards, and skips values that are
        ' not integers or are unknown keys.
        For i As Integer = 1 To parent.Attributes.Count
            Dim elementName As String = "Options" + i.ToString + ""
            Dim value As String = XmlTools.GetValue(parent, elementName)
            Dim pioi As Integer = 0
            If Int32.TryParse(value, pioi) AndAlso FixedDatas.IndoorUnit_Options.Contains(pioi) Then
                _options.Add(FixedDatas.IndoorUnit_Options(pioi))
            End If
        Next

        ' The leak detector list is rebuilt from the Key of each child element, and keys unknown
        ' to the catalogue are skipped.
        _leakDetectors.Clear()
        Dim parentElement As XmlElement = parent.Item("LeakDetectors")
        If parentElement IsNot Nothing Then
            For Each e As XmlElement In parentElement.ChildNodes
                Dim key As Integer = ConvertValue.ToInt(XmlTools.GetValue(e, "Key"))
                If FixedDatas.IndoorUnit_Options.Contains(key) Then
                    _leakDetectors.Add(FixedDatas.IndoorUnit_Options(key))
                End If
            Next
        End If

        ' The shape is cleared first, so XML without a Shape element leaves the selector with no
        ' shape.
        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            ' The shape is rebuilt from its own XML on the tubing system's page before its image
            ' is replaced below.
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
            Dim fsUnitType As UseFsUnits = UseFsUnits.none
            If _master IsNot Nothing Then
                ' Multi-port images are chosen by branch count with a direction suffix; down keeps
                ' the base name, for example 8 branches facing left use "tc_mfs-8_l".
                If _master.BranchCount = 4 Then
                    Dim imageName As String = "tc_mfs-4"
                    Select Case _direction
                        Case FlowSelectorDirectionKeys.up
                            imageName = "tc_mfs-4_U"
                        Case FlowSelectorDirectionKeys.left
                            imageName = "tc_mfs-4_l"
                        Case FlowSelectorDirectionKeys.right
                            imageName = "tc_mfs-4_r"
                    End Select
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
                    fsUnitType = UseFsUnits.Multiport
                ElseIf _master.BranchCount = 6 Then
                    Dim imageName As String = "tc_mfs-6"
                    Select Case _direction
                        Case FlowSelectorDirectionKeys.up
                            imageName = "tc_mfs-6_u"
                        Case FlowSelectorDirectionKeys.left
                            imageName = "tc_mfs-6_l"
                        Case FlowSelectorDirectionKeys.right
                            imageName = "tc_mfs-6_r"
                    End Select
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
                    fsUnitType = UseFsUnits.Multiport
                ElseIf _master.BranchCount = 8 Then
                    Dim imageName As String = "tc_mfs-8"
                    Select Case _direction
                        Case FlowSelectorDirectionKeys.up
                            imageName = "tc_mfs-8_U"
                        Case FlowSelectorDirectionKeys.left
                            imageName = "tc_mfs-8_l"
                        Case FlowSelectorDirectionKeys.right
                            imageName = "tc_mfs-8_r"
                    End Select
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
                    fsUnitType = UseFsUnits.Multiport
                ElseIf _master.BranchCount = 12 Then
                    Dim imageName As String = "tc_mfs-12"
                    Select Case _direction
                        Case FlowSelectorDirectionKeys.up
                            imageName = "tc_mfs-12_u"
                        Case FlowSelectorDirectionKeys.left
                            imageName = "tc_mfs-12_l"
                        Case FlowSelectorDirectionKeys.right
                            imageName = "tc_mfs-12_r"
                    End Select
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
                    fsUnitType = UseFsUnits.Multiport
                ElseIf _master.SeriesKey = 3 Then
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage("tc_singlefs_3")
                    fsUnitType = UseFsUnits.Singleport_3series
                ElseIf _master.SeriesKey = 4 Then
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage("tc_singlefs_4")
                    fsUnitType = UseFsUnits.Singleport_3series
                ElseIf _master.SeriesKey = 1 Then
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage("tc_singlefs_3")
                    fsUnitType = UseFsUnits.Singleport_3series
                ElseIf _master.SeriesKey = 5 Then
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage("tc_singlefs_3")
                    fsUnitType = UseFsUnits.Singleport_UVseries
                End If
            End If

            ' The tag must be set before SetImageSize, which exits when the shape's tag is not a
            ' FlowSelector.
            _shape.Tag = Me
            ' Sizing runs after the image and function points are in place, because the multi-port
            ' size depends on the function point count.
            SetImageSize(_shape, fsUnitType)
            ' For multi-port series 1 and 5 with more than two function points, the point at index
            ' 1 is hidden.
            If _master IsNot Nothing AndAlso _master.IsMulti Then
                If _master.SeriesKey = 1 OrElse _master.SeriesKey = 5 Then
                    If _shape.FunctionPoints.Count > 2 Then
                        _shape.FunctionPoints(1).IsVisible = False
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the state that LoadXml reads back: master key, name, direction, room data, numbered
    ''' options, leak detectors and shape.
    ''' </summary>
    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        ' MasterKey is omitted without a master, which LoadXml reads as empty and leaves the
        ' master unset.
        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)

        End If
        XmlTools.AppendValue(parent, "Name", Name)
        XmlTools.AppendValue(parent, "Direction", CInt(_direction).ToString)


        If Room IsNot Nothing Then
            XmlTools.AppendValue(parent, "RoomKey", Room.Key.ToString)
        End If
        ' The label's key is stored as RoomShapeKey, the value LoadXml reads into
        ' _roomNameShapeKey.
        If RoomNameText IsNot Nothing Then
            XmlTools.AppendValue(parent, "RoomShapeKey", RoomNameText.Key.ToString)
        End If
        XmlTools.AppendValue(parent, "RoomWithin710mofLD", If(RoomWithin710mofLD, "1", "0"))
        XmlTools.AppendValue(parent, "RoomUnoccupied", If(RoomUnoccupied, "1", "0"))

        ' Options are numbered from 1 in list order, giving Options1, Options2 and so on, the
        ' names LoadXml looks up.
        Dim i As Integer = 0
        For Each ioi In _options
            i = i + 1
            Dim elementName As String = "Options" & i.ToString
            XmlTools.AppendValue(parent, elementName, ioi.Key.ToString)
        Next

        ' The LeakDetectors element is always written, even when the list is empty, with one Item
        ' per entry holding its Key.
        Dim lds As XmlElement = XmlTools.AppendElement(parent, "LeakDetectors")
        For Each ld As FixedIndoorUnit_Option In _leakDetectors
            Dim e As XmlElement = XmlTools.AppendElement(lds, "Item")
            XmlTools.AppendValue(e, "Key", ld.Key.ToString)
        Next

        ' The shape goes into its own Shape child, which LoadXml passes to the page's Shapes.Add.
        If _shape IsNot Nothing Then
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(element)
        End If

    End Sub

End Class
