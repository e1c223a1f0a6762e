' Models the outdoor units of one tubing system and the collection that owns them. Each
' OutdoorUnit holds design values, a fixed master model and division, option board and option
' selections, an address item that links back to the unit, and an optional image shape on the
' system's drawing page. Several read-only properties derive values from that shape's pin and
' layer key or from the owning TubingSystem. Units are saved by AppendXml and restored by LoadXml
' using the same element names, and Import copies one unit's state into another. OutdoorUnits
' builds items through CreateItem, drops loaded units whose master cannot be resolved, and answers
' system-wide questions such as the typical unit, total horsepower and largest compressor
' capacity.
Imports System.Drawing
Imports Belnedex.DrawingObjects

''' <summary>
''' Keyed document item for one outdoor unit. Most state lives in private fields that Import,
''' LoadXml and AppendXml read or write directly, so a new field has to be handled in all three for
''' copying and saving to stay consistent.
''' </summary>
<Serializable()> Public Class OutdoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of OutdoorUnits, OutdoorUnit)

    Private _FloorName As String = ""
    Private _TemporaryModelName As String = ""


    Public Property FloorName As String
        Set(value As String)
            _FloorName = value
        End Set
        Get
            Return _FloorName
        End Get
    End Property

    Public Property TemporaryModelName As String
        Set(value As String)
            _TemporaryModelName = value
        End Set
        Get
            Return _TemporaryModelName
        End Get
    End Property

    ''' <summary>
    ''' Constant 0; GetSystemGroupOutdoorUnits treats group key 0 as every unit in the collection.
    ''' </summary>
    Public ReadOnly Property SystemGroupKey As Integer
        Get
            Return 0
        End Get
    End Property

    Private _ShapeGroupKey As String = ""

    Public Property ShapeGroupKey As String
        Set(value As String)
            _ShapeGroupKey = value
        End Set
        Get
            Return _ShapeGroupKey
        End Get
    End Property

    ''' <summary>
    ''' Protected, so derived classes can set it without the property.
    ''' OutdoorUnits.SetPrimaryOutdoorUnit sets it on the passed unit and clears it on every other,
    ''' and Typical prefers the unit that has it.
    ''' </summary>
    Protected _isPrimary As Boolean = False

    Public Property IsPrimary As Boolean
        Set(value As Boolean)
            _isPrimary = value
        End Set
        Get
            Return _isPrimary
        End Get
    End Property
    ''' <summary>
    ''' Each constructor creates this with no owner and key 0 and points its LinkedObject back at
    ''' this unit. RefreshAddresses fills OutdoorUnitName, and the XML methods carry SystemAddress.
    ''' </summary>
    Public Address As ControllerAddressItem = Nothing

    Private _DetailName As String = ""

    Public Property DetailName As String
        Set(value As String)
            _DetailName = value
        End Set
        Get
            Return _DetailName
        End Get
    End Property

    ''' <summary>
    ''' Without an owner collection, TubingSystem is Nothing, AntiCorrosion and HeavyAntiCorrosion
    ''' are False, and Import cannot create a shape.
    ''' </summary>
    Sub New()
        MyBase.New(Nothing, 0)
        Address = New ControllerAddressItem(Nothing, 0)
        Address.LinkedObject = Me
    End Sub

    ''' <summary>
    ''' Used by OutdoorUnits.CreateItem; the owner collection gives access to the TubingSystem and
    ''' its drawing page.
    ''' </summary>
    Sub New(ByVal ownerCollection As OutdoorUnits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        Address = New ControllerAddressItem(Nothing, 0)
        Address.LinkedObject = Me
    End Sub

    ''' <summary>
    ''' Copies another unit's state into this one after the base import. The shape is copied only on
    ''' request, and option dictionaries are rebuilt entry by entry, so this unit keeps its own
    ''' outer dictionaries.
    ''' </summary>
    Public Sub Import(ByVal item As OutdoorUnit, Optional ByVal shapeImport As Boolean = False)
        MyBase.Import(item)
        _waterFlow = item.WaterFlow
        _ballvalve = item.Ballvalve
        _drawingNumber = item.DrawingNumber
        _relayBoard = item.RelayBoard
        ' The shape is copied only when the caller asks, the source has a shape and this unit has
        ' an owner to reach the page through.
        If shapeImport AndAlso item.Shape IsNot Nothing AndAlso _ownerCollection IsNot Nothing Then
            ' A new image shape is added at the source's pin, image and layer only if this unit
            ' has none yet; either way the source shape's state is imported afterwards.
            If _shape Is Nothing Then
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            ' The tag lets code working from the shape find this unit again.
            _shape.Tag = Me
        End If
        _master = item.Master
        _masterDivision = item.MasterDivision
        _FloorName = item.FloorName
        ' Reads the source's Elevation property, so a primary source or a source at index 0 yields
        ' 0 here.
        _elevation = item.Elevation
        TemporaryModelName = item.TemporaryModelName

        ' Cleared first so keys from this unit's earlier state do not remain and Add cannot meet
        ' an existing key.
        _optionBords.Clear()
        For Each m In item.OptionBords
            _optionBords.Add(m.Key, m.Value)
        Next
        ' Each inner count dictionary is added by reference, so after Import both units share
        ' those inner dictionaries.
        _options.Clear()
        For Each m In item.Options
            _options.Add(m.Key, m.Value)
        Next

        IsPrimary = item.IsPrimary
        ShapeGroupKey = item.ShapeGroupKey
        DetailName = item.DetailName
        _rotateAngle = item.RotateAngle

        _installPosition = item.InstallPosition
        _installArea = item.InstallArea
    End Sub

    '----------------------------------------------------------------------------------------
#Region "依存"

    '最も適合する型選択2.85
    Private _master As FixedOutdoorUnit = Nothing
    Private _masterDivision As FixedSystemDivision = Nothing

    Public Property Master As FixedOutdoorUnit
        Set(value As FixedOutdoorUnit)
            _master = value
        End Set
        Get
            Return _master
        End Get
    End Property

    Public Property MasterDivision As FixedSystemDivision
        Set(value As FixedSystemDivision)
            _masterDivision = value
        End Set
        Get
            Return _masterDivision
        End Get
    End Property

    ''' <summary>
    ''' Nothing for a unit that has no owner collection; RefreshAddresses checks for that before
    ''' using it.
    ''' </summary>
    ReadOnly Property TubingSystem() As TubingSystem
        Get
            If _ownerCollection IsNot Nothing Then
                Return _ownerCollection.TubingSystem
            Else
                Return Nothing
            End If
        End Get
    End Property
    '2010/10/23
    Dim _shape As SdoImageShape = Nothing
    Public Property Shape As SdoImageShape
        Set(value As SdoImageShape)
            _shape = value
        End Set
        Get
            Return _shape
        End Get
    End Property
    '-----------------------------------------------------------------------------
    Private _optionBords As New Dictionary(Of Integer, FixedOutdoorUnit_Option)
    ''' <summary>
    ''' Maps each selected option group to its item counts, keyed by item key.
    ''' </summary>
    Private _options As New Dictionary(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer))

    ''' <summary>
    ''' The setter stores the caller's dictionary itself; Import and LoadXml then fill whichever
    ''' instance is held.
    ''' </summary>
    Public Property OptionBords As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Set(value As Dictionary(Of Integer, FixedOutdoorUnit_Option))
            _optionBords = value
        End Set
        Get
            Return _optionBords
        End Get
    End Property

    Public Property Options As Dictionary(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer))
        Set(value As Dictionary(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)))
            _options = value
        End Set
        Get
            Return _options
        End Get
    End Property
    ''' <summary>
    ''' Grid cell of the shape's pin in 200-unit blocks. The coordinates are rounded with CInt and
    ''' then divided with truncating integer division: a pin at (450, 199.6) gives 450 and 200, so
    ''' the block is (2, 1). Without a shape the block is (0, 0).
    ''' </summary>
    ReadOnly Property BlockIndex As Point
        Get
            Dim x As Integer = 0, y As Integer = 0
            If _shape IsNot Nothing Then
                x = CInt(_shape.Pin.X) \ 200
                y = CInt(_shape.Pin.Y) \ 200
            End If
            Return New Point(x, y)
        End Get
    End Property


    ''' <summary>
    ''' Empty when no master is assigned; otherwise the master's name for the owning system's
    ''' anti-corrosion setting.
    ''' </summary>
    Public Function GetModelName() As String
        Dim result As String = ""

        If Master IsNot Nothing Then
            result = Master.ModelName(AntiCorrosion)
        End If

        Return result
    End Function
    '-----------------------------------------------------------------------------------

    Public ReadOnly Property AntiCorrosion() As Boolean
        Get
            ' False when the unit has no owner or the owner has no tubing system;
            ' HeavyAntiCorrosion below works the same way.
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then Return _ownerCollection.TubingSystem.AntiCorrosion Else Return False
        End Get
    End Property
    Public ReadOnly Property HeavyAntiCorrosion() As Boolean
        Get
            If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then Return _ownerCollection.TubingSystem.HeavyAntiCorrosion Else Return False
        End Get
    End Property

#End Region

    '----------------------------------------------------------------------------------------
#Region "室外機設計"

    Private _drawingNumber As String = ""


    ''' <summary>
    ''' 図面口番
    ''' </summary>
    Public Property DrawingNumber() As String
        Get
            Return _drawingNumber
        End Get
        Set(ByVal Value As String)
            _drawingNumber = Value
        End Set
    End Property

    Dim _unitNumber As Integer = 0

    Public Property UnitNumber() As Integer
        Get
            Return _unitNumber
        End Get
        Set(ByVal Value As Integer)
            _unitNumber = Value
        End Set
    End Property

    Dim _waterFlow As Double = 0

    Public Property WaterFlow() As Double
        Get
            Return _waterFlow
        End Get
        Set(ByVal Value As Double)
            _waterFlow = Value
        End Set
    End Property

    Dim _ballvalve As Boolean = False

    Public Property Ballvalve() As Boolean
        Get
            Return _ballvalve
        End Get
        Set(ByVal Value As Boolean)
            _ballvalve = Value
        End Set
    End Property

    Dim _relayBoard As Boolean = False

    Public Property RelayBoard() As Boolean
        Get
            Return _relayBoard
        End Get
        Set(ByVal Value As Boolean)
            _relayBoard = Value
        End Set
    End Property

    Dim _outdoorUnitAddress As Integer = 0

    Public Property OutdoorUnitAddress() As Integer
        Get
            Return _outdoorUnitAddress
        End Get
        Set(ByVal Value As Integer)
            _outdoorUnitAddress = Value
        End Set
    End Property

    Dim _reducerConnected As Boolean = False

    Public Property ReducerConnected() As Boolean
        Get
            Return _reducerConnected
        End Get
        Set(ByVal Value As Boolean)
            _reducerConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading Elevation for a primary unit, or for the unit whose IndexOf is 0, resets this field
    ''' to 0.
    ''' </summary>
    Dim _elevation As Decimal

    Public Property Elevation() As Decimal
        Get
            ' Primary and index-0 units always report 0, and any stored value is overwritten on
            ' that read. Because AppendXml saves through the property, such units also save 0.
            If Me.IsPrimary = True OrElse IndexOf = 0 Then
                Me._elevation = 0
            End If
            Return _elevation
        End Get
        Set(ByVal Value As Decimal)
            _elevation = Value
        End Set
    End Property

    Dim _rotateAngle As Integer = 0
    ''' <summary>
    ''' 立面での表示
    ''' </summary>
    Public Property RotateAngle() As Integer
        Get
            Return _rotateAngle
        End Get
        Set(ByVal Value As Integer)
            _rotateAngle = Value
        End Set
    End Property

    ''' <summary>
    ''' 階Key
    ''' </summary>
    ReadOnly Property FloorKey() As Integer
        Get
            ' The floor key is the thousands part of the shape's layer key: layer 3012 gives 3. A
            ' unit without a shape gives 0.
            If _shape Is Nothing Then Return 0
            Return _shape.LayerKey \ 1000
        End Get
    End Property

    ReadOnly Property IsFineTuned As Boolean
        Get
            If _shape IsNot Nothing Then
                ' True only when a shape exists and its pin is not identical to the block centre
                ' that GlobalModule.GetBlockCenter returns for that pin.
                If Not _shape.Pin.Identical(GlobalModule.GetBlockCenter(_shape.Pin)) Then Return True
            End If
            Return False
        End Get
    End Property

    Private _installPosition As OuInstallPositions = OuInstallPositions.Normal
    Private _installArea As Integer = 0


    Public Property InstallPosition As OuInstallPositions
        Get
            Return _installPosition
        End Get
        Set(value As OuInstallPositions)
            _installPosition = value
        End Set
    End Property

    Public Property InstallArea As Integer
        Get
            Return _installArea
        End Get
        Set(ByVal Value As Integer)
            _installArea = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns zero without a master. The CoolHeatKeys.冷房 key returns the master's cool capacity;
    ''' any other key returns the heat capacity, passing the system's UseHeatMax flag, or False when
    ''' there is no owner or system.
    ''' </summary>
    Public Function GetCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
        ' Assigning the function name sets the default result that is returned when no master
        ' exists.
        GetCapacity = 0
        If _master IsNot Nothing Then
            If reiDan = GlobalModule.CoolHeatKeys.冷房 Then
                Return _master.CoolCapacity
            Else
                Dim useMax As Boolean = False
                If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                    useMax = _ownerCollection.TubingSystem.UseHeatMax
                End If
                Return _master.HeatCapacity(useMax)
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows the same steps as GetCapacity, including the UseHeatMax lookup for the heat side.
    ''' </summary>
    Public Function GetCapacityMax(ByVal reiDan As CoolHeatKeys) As Decimal
        GetCapacityMax = 0
        If _master IsNot Nothing Then
            If reiDan = CoolHeatKeys.冷房 Then
                Return _master.CoolCapacity
            Else
                Dim useMax As Boolean = False
                If _ownerCollection IsNot Nothing AndAlso _ownerCollection.TubingSystem IsNot Nothing Then
                    useMax = _ownerCollection.TubingSystem.UseHeatMax
                End If
                Return _master.HeatCapacity(useMax)
            End If
        End If
    End Function

    Public Function GetConnectTube() As Tube
        GetConnectTube = Nothing
        ' Returns a value only for exactly one outgoing item that is a Tube; no outputs, several
        ' outputs or a non-Tube output give Nothing.
        If OutItems.Count = 1 AndAlso TypeOf OutItems(0) Is Tube Then GetConnectTube = CType(OutItems(0), Tube)
    End Function

    Overridable Sub RefreshAddresses()
        ' For a system flagged isLargePAC, the name comes from the system's LargePACDetail outdoor
        ' unit with both anti-corrosion flags, and this unit's own master is not used.
        If Me.TubingSystem IsNot Nothing AndAlso Me.TubingSystem.isLargePAC Then
            Address.OutdoorUnitName = Me.TubingSystem.LargePACDetail.OutdoorUnit.ModelName(Me.TubingSystem.AntiCorrosion, Me.TubingSystem.HeavyAntiCorrosion)
            Return
        End If
        ' Otherwise the name comes from GetModelName, which is empty when there is no master.
        Address.OutdoorUnitName = GetModelName()
    End Sub
#End Region

    Public ReadOnly Property HasLeakDetector As Boolean
        Get
            ' True when any selected option group has Category 500.
            Return _options.Where(Function(op) op.Key.Category = 500).Any
        End Get
    End Property

    ''' <summary>
    ''' Restores the values AppendXml writes, after the base part of the element.
    ''' </summary>
    Public Overloads Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        _drawingNumber = XmlTools.GetValue(parent, "DrawingNumber")
        _waterFlow = ConvertValue.ToDouble(XmlTools.GetValue(parent, "WaterFlow"))
        _ballvalve = ConvertValue.ToBool(XmlTools.GetValue(parent, "Ballvalve"))
        _relayBoard = ConvertValue.ToBool(XmlTools.GetValue(parent, "RelayBoard"))
        _outdoorUnitAddress = ConvertValue.ToInt(XmlTools.GetValue(parent, "OutdoorUnitAddress"))
        Address.SystemAddress = XmlTools.GetValue(parent, "SystemAddress")
        IsPrimary = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsPrimary"))
        FloorName = XmlTools.GetValue(parent, "FloorName")
        _elevation = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "Elevation"))
        Dim masterKey As Integer = CInt(XmlTools.GetValue(parent, "MasterKey"))
        ' Master and division are reset, so an unknown key leaves both Nothing;
        ' OutdoorUnits.LoadXml then discards the unit.
        _master = Nothing
        _masterDivision = Nothing
        Dim isIMS = ConvertValue.ToBool(XmlTools.GetValue(parent, "isIMS"))
        ' IMS units are looked up through GetIMSUnit, and others by key in the fixed outdoor unit
        ' list. In both cases the division is taken from the found master.
        If isIMS = True Then
            Dim imsunit = FixedDatas.OutdoorUnits.GetIMSUnit(masterKey)
            If imsunit IsNot Nothing Then
                _master = imsunit
                _masterDivision = Master.Division
            End If
        Else
            If FixedDatas.OutdoorUnits.Contains(masterKey) Then
                _master = FixedDatas.OutdoorUnits(masterKey)
                _masterDivision = Master.Division
            End If
        End If
        TemporaryModelName = XmlTools.GetValue(parent, "TemporaryModelName")

        Dim item_parent As System.Xml.XmlElement = Nothing, key As Integer, boadKey As Integer


        ' Boards are added to the current dictionary without clearing it first. Entries whose
        ' board key is missing from the fixed option list are skipped.
        item_parent = parent.Item("OptionBords")
        If item_parent IsNot Nothing Then
            For Each item As System.Xml.XmlElement In item_parent.ChildNodes
                key = ConvertValue.ToInt(XmlTools.GetValue(item, "Key"))
                boadKey = ConvertValue.ToInt(XmlTools.GetValue(item, "BoadKey"))
                If FixedDatas.OutdoorUnit_Options.Contains(boadKey) Then
                    _optionBords.Add(key, FixedDatas.OutdoorUnit_Options(boadKey))
                End If
            Next
        End If


        ' For each option group known to the fixed data, this first keeps the saved counts only
        ' for item keys the group accepts. It then adds every item the group defines that the file
        ' lacks, using the group's default count, or 0 when the fixed option is missing or hidden.
        ' For example, a group defining item keys 10 and 11, with a saved value of 10=2, ends up
        ' as {10: 2, 11: ItemCount(1)}.
        item_parent = parent.Item("Options")
        If item_parent IsNot Nothing Then
            For Each item As System.Xml.XmlElement In item_parent.ChildNodes
                key = ConvertValue.ToInt(XmlTools.GetValue(item, "Key"))
                Dim dic As New Dictionary(Of Integer, Integer)
                If FixedDatas.OutdoorUnit_Options2.Contains(key) Then
                    Dim op2 As FixedOutdoorUnit_Option2 = FixedDatas.OutdoorUnit_Options2.Item(key)
                    For Each v As System.Xml.XmlElement In item.ChildNodes
                        Dim itemKey = ConvertValue.ToInt(XmlTools.GetValue(v, "ItemKey"))
                        Dim Num = ConvertValue.ToInt(XmlTools.GetValue(v, "Num"))
                        If op2(itemKey) Then
                            dic.Add(itemKey, Num)
                        End If
                    Next
                    For i As Integer = 0 To op2.SetItemCount - 1
                        Dim itemKey As Integer = op2.ItemKey(i)
                        If dic.ContainsKey(itemKey) = False Then
                            Dim iCount As Integer = op2.ItemCount(i)
                            Dim fo2 As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(itemKey)
                            If fo2 Is Nothing OrElse fo2.HideFlag Then iCount = 0
                            dic.Add(itemKey, iCount)
                        End If
                    Next
                    ' A group with no resulting items is not selected.
                    If dic.Count > 0 Then
                        _options.Add(FixedDatas.OutdoorUnit_Options2.Item(key), dic)
                    End If
                End If
            Next
        End If

        ' Any earlier shape reference is dropped. A saved shape is added again to the system's
        ' page, and this path requires an owner collection with a tubing system.
        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            _shape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), CType(Nothing, SdoReadXmlIOArgs)), SdoImageShape)
            Dim shapename As String = ""
            Dim showTopView As Boolean = _ownerCollection.Document.Properties.ShowTopView
            ' The image name is chosen in this order: the system's SetOutdoorUnit, then the
            ' LargePACDetail outdoor unit, then the master, then the division if the master's name
            ' is empty. Each one uses the document's current top-view setting.
            If _ownerCollection.TubingSystem.SetOutdoorUnit IsNot Nothing Then
                shapename = _ownerCollection.TubingSystem.SetOutdoorUnit.ImageViewName(showTopView)
            ElseIf _ownerCollection.TubingSystem.LargePACDetail IsNot Nothing AndAlso _ownerCollection.TubingSystem.LargePACDetail.OutdoorUnit IsNot Nothing Then
                shapename = _ownerCollection.TubingSystem.LargePACDetail.OutdoorUnit.ImageViewName(showTopView)
            ElseIf Master IsNot Nothing Then
                shapename = Master.ImageViewName(showTopView)
                If shapename.Length <= 0 AndAlso MasterDivision IsNot Nothing Then shapename = MasterDivision.ImageViewName(showTopView)
            End If
            ' Top-view images take the document's configured back and line colours, which are set
            ' on the image manager before GetImage is called.
            If shapename.EndsWith("@TopView") Then
                _ownerCollection.Document.ImageManager.TopViewBackColor = _ownerCollection.Document.Properties.TopViewBackColor
                _ownerCollection.Document.ImageManager.TopViewLineColor = _ownerCollection.Document.Properties.TopViewLineColor
            End If
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(shapename)
            _shape.Tag = Me
        End If
        ShapeGroupKey = XmlTools.GetValue(parent, "ShapeGroupKey")
        DetailName = XmlTools.GetValue(parent, "DetailName")
        _rotateAngle = ConvertValue.ToInt(XmlTools.GetValue(parent, "RotateAngle"))

        ' Stored as its integer value, matching what AppendXml writes.
        _installPosition = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "InstallPosition")), OuInstallPositions)
        _installArea = ConvertValue.ToInt(XmlTools.GetValue(parent, "InstallArea"))
    End Sub

    ''' <summary>
    ''' Writes the element names LoadXml reads, after the base part.
    ''' </summary>
    Public Overloads Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, "DrawingNumber", _drawingNumber)
        XmlTools.AppendValue(parent, "WaterFlow", _waterFlow.ToString)
        XmlTools.AppendValue(parent, "Ballvalve", _ballvalve.ToString)
        XmlTools.AppendValue(parent, "RelayBoard", _relayBoard.ToString)
        XmlTools.AppendValue(parent, "OutdoorUnitAddress", _outdoorUnitAddress.ToString)
        XmlTools.AppendValue(parent, "SystemAddress", Address.SystemAddress.ToString)
        XmlTools.AppendValue(parent, "IsPrimary", IsPrimary.ToString)
        XmlTools.AppendValue(parent, "FloorName", FloorName)
        ' Written through the property, so primary units and the unit at index 0 save 0.
        XmlTools.AppendValue(parent, "Elevation", Elevation.ToString)
        ' MasterKey and isIMS are written only when a master exists; LoadXml uses isIMS to pick
        ' the lookup.
        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
            XmlTools.AppendValue(parent, "isIMS", _master.IsIMS.ToString)
        End If
        XmlTools.AppendValue(parent, "TemporaryModelName", TemporaryModelName)

        Dim item_parent As System.Xml.XmlElement = Nothing

        item_parent = XmlTools.AppendElement(parent, "OptionBords")
        For Each m In _optionBords
            Dim item As System.Xml.XmlElement = XmlTools.AppendElement(item_parent, "Item")
            XmlTools.AppendValue(item, "Key", m.Key.ToString)
            XmlTools.AppendValue(item, "BoadKey", m.Value.Key.ToString)
        Next

        ' One Item is written per option group, holding the group key and one Value child per item
        ' key and count; LoadXml reads this same layout.
        item_parent = XmlTools.AppendElement(parent, "Options")
        For Each m In _options
            Dim item As System.Xml.XmlElement = XmlTools.AppendElement(item_parent, "Item")
            XmlTools.AppendValue(item, "Key", m.Key.Key.ToString)
            For Each d In m.Value
                Dim s = XmlTools.AppendElement(item, "Value")
                XmlTools.AppendValue(s, "ItemKey", d.Key.ToString)
                XmlTools.AppendValue(s, "Num", d.Value.ToString)
            Next
        Next

        ' The Shape element is written only when a shape exists; without it, LoadXml leaves the
        ' shape Nothing.
        If _shape IsNot Nothing Then
            item_parent = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(item_parent)
        End If
        XmlTools.AppendValue(parent, "ShapeGroupKey", ShapeGroupKey)
        XmlTools.AppendValue(parent, "DetailName", DetailName)
        XmlTools.AppendValue(parent, "RotateAngle", _rotateAngle.ToString)

        ' In VB, CStr of an enum value gives its number as text, so this writes the same integer
        ' that LoadXml reads back.
        XmlTools.AppendValue(parent, "InstallPosition", ConvertValue.ToInt(CStr(_installPosition)).ToString)
        XmlTools.AppendValue(parent, "InstallArea", _installArea.ToString)

    End Sub

End Class

''' <summary>
''' Collection of the outdoor units that belong to one TubingSystem within a document.
''' </summary>
<Serializable()> Public Class OutdoorUnits
    Inherits SpgDocumentCountKeyCollectionBase(Of OutdoorUnits, OutdoorUnit)

    ''' <summary>
    ''' Marked not serialized, so this reference is Nothing after binary deserialization.
    ''' </summary>
    <NonSerialized()> Private _ts As TubingSystem = Nothing

    Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.室外機
        _ts = ts
    End Sub

    ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    ''' <summary>
    ''' Each item gets this collection as its owner; LoadXml creates items with key 0 before loading
    ''' them.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New OutdoorUnit(Me, key)
    End Function

    ''' <summary>
    ''' Clears the collection, then loads each child element into a new unit and adds the unit only
    ''' if its master resolved.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        Me.Clear()
        For Each item As System.Xml.XmlElement In parent.ChildNodes
            Dim m As OutdoorUnit = CType(CreateItem(0), OutdoorUnit)
            m.LoadXml(item)
            '2012/05/04 masterがないものは表示しない
            'Belnedex.Win.Drawing.dll のバグ対応 なくなったモデル名の記述をしないため
            If m.Master IsNot Nothing Then
                Me.Add(m)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first unit flagged IsPrimary; if none is flagged, the first item; Nothing for an empty
    ''' collection.
    ''' </summary>
    ReadOnly Property Typical() As OutdoorUnit
        Get
            Typical = Nothing
            If Me.Count > 0 Then
                For Each m As OutdoorUnit In Me
                    If m.IsPrimary = True Then Return m
                Next
                If Typical Is Nothing Then Return Me.ItemAt(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sum of master horsepower. Units without a master add nothing, and an empty collection gives
    ''' 0.
    ''' </summary>
    ReadOnly Property TotalHorsePower() As Double
        Get
            Dim ret As Double = 0
            For Each m As OutdoorUnit In Me
                If m.Master IsNot Nothing Then ret += m.Master.HorsePower
            Next
            Return ret
        End Get
    End Property




    ''' <summary>
    ''' Flags only the passed unit and clears all the others. Passing Nothing, or a unit outside
    ''' this collection, leaves no unit primary.
    ''' </summary>
    Public Sub SetPrimaryOutdoorUnit(ByVal primaryOutdoorUnit As OutdoorUnit)
        For Each item As OutdoorUnit In Me
            item.IsPrimary = (item Is primaryOutdoorUnit)
        Next
    End Sub

    ''' <summary>
    ''' Key 0 returns every unit. A positive key k takes the k-th indoor unit, ItemAt(k - 1), and
    ''' returns the outdoor units the system connection finds from it. With 3 indoor units, key 2
    ''' uses ItemAt(1) and key 4 returns an empty list.
    ''' </summary>
    Public Function GetSystemGroupOutdoorUnits(Optional ByVal systemGroupKey As Integer = 0) As List(Of OutdoorUnit)
        Dim result As New List(Of OutdoorUnit)
        If systemGroupKey = 0 Then
            '系統０なら全て
            result = Me.ToList
        Else
            If TubingSystem.IndoorUnits.Count >= systemGroupKey Then
                '接続されている室外機を再帰パスで追跡
                result = TubingSystem.Connection.GetTopConnectedOutdoorUnits(TubingSystem.IndoorUnits.ItemAt(systemGroupKey - 1), Nothing)
            End If
        End If
        Return result
    End Function


    ''' <summary>
    ''' Largest MaxCompressorCapa among units that have a master; 0 when no unit has one.
    ''' </summary>
    ReadOnly Property MaxCompressorCapacity() As Double
        Get
            Dim i_capa As Double = 0
            For Each oUnit As OutdoorUnit In Me
                If oUnit.Master IsNot Nothing Then
                    If oUnit.Master.MaxCompressorCapa > i_capa Then i_capa = oUnit.Master.MaxCompressorCapa
                End If
            Next
            Return i_capa
        End Get
    End Property

    ''' <summary>
    ''' Clears each unit's shape reference before disposing the unit, and does nothing once the
    ''' disposed flag is set.
    ''' </summary>
    Public Sub DisposeItems()
        If disposed = False Then
            For Each m In Me.items
                m.Shape = Nothing
                m.Dispose()
            Next
        End If
    End Sub
End Class
