' Restores an indoor unit from its saved XML element, and separately lines its elevation up with
' its floor. LoadXml first reads a few plain values, then resolves the master model from the
' FixedDatas catalogue. Every later step runs only when that master is found: address,
' controllers, accessories, drawing shape, fan speed, design pipe figures, Dx and flex-air
' details, and the duct calculation. Catalogue items are looked up by key and kept only when the
' key exists, and for several lists a document whose AgeNumber is 0 accepts only items whose own
' AgeNumber is 0. Many of these steps reach the document, rooms and drawing page through the owner
' collection. ResetLoadXmlElevation copies a floor's elevation onto a unit flagged for automatic
' elevation.
Imports System.Xml
Imports Belnedex.DrawingObjects

Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

#Region "読込・書込"
    ''' <summary>
    ''' Xml要素を読み込む
    ''' </summary>
    ''' <param name="parent">要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(parent As XmlElement)
        ' Runs the base class load before any field of this class is read.
        MyBase.LoadXml(parent)

        _order = XmlTools.GetValue(parent, "Order")

        _drawingNumber = XmlTools.GetValue(parent, "DrawingNumber")

        ' Elevation is read here even when no master is found; ResetLoadXmlElevation can later
        ' replace it with the floor's elevation.
        _elevation = ConvertValue.ToDecimal(XmlTools.GetValue(parent, "Elevation"))
        ' The current flag value is passed as the default, so the flag keeps its prior setting
        ' when the attribute is absent.
        _isAutomaticElevation = XmlTools.GetAttributeValue(parent, "IsAutomaticElevation", _isAutomaticElevation)

        _timer = ConvertValue.ToBool(XmlTools.GetValue(parent, "Timer"))
        _relayBoard = ConvertValue.ToBool(XmlTools.GetValue(parent, "RelayBoard"))
        _remoteControllerCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "RemoteControllerCount"))
        _controlWiringGroupKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "ControlWiringGroupKey"))
        ' The temperature settings read from the same element as the unit itself, not from a child
        ' element.
        _temperature.LoadXml(parent)

        ' -1 marks "no master key"; the lookups below run only for keys of 0 or more.
        Dim masterKey As Integer = -1
        ' The key is read only when the element carries a MasterKey attribute, so a unit saved
        ' without one keeps -1 and gets no master.
        If (parent.HasAttribute("MasterKey") = True) Then
            masterKey = XmlTools.GetValue(parent, "MasterKey")
        End If

        ' The isIMS flag decides which catalogue the master key is resolved against, because the
        ' same number can mean different units in each.
        Dim isIMS As Boolean = ConvertValue.ToBool(XmlTools.GetValue(parent, "isIMS"))

        'マスターなし（警告）IMS Unitを考慮するように変更(2025/7/25)
        If (masterKey >= 0) Then
            ' IMS units come from GetIMSUnit, and a Nothing result leaves the master unset.
            ' Ordinary units must be present in the IndoorUnits collection. In both cases the
            ' master's division is stored with it.
            If (isIMS = True) Then
                Dim imsUnit As FixedIndoorUnit = FixedDatas.IndoorUnits.GetIMSUnit(masterKey)
                If (imsUnit IsNot Nothing) Then
                    _master = imsUnit
                    _masterDivision = imsUnit.Division
                End If
            Else
                If (FixedDatas.IndoorUnits.Contains(masterKey) = True) Then
                    _master = FixedDatas.IndoorUnits(masterKey)
                    _masterDivision = _master.Division
                End If
            End If

        End If
        ' _master is not reset above, so this test sees either the model just resolved or whatever
        ' the field already held. With no master, every remaining value in the element is ignored.
        If (_master IsNot Nothing) Then
            TemporaryModelName = XmlTools.GetValue(parent, "TemporaryModelName")

            Address.IndoorUnitAddress = XmlTools.GetValue(parent, "IndoorUnitAddress")
            Address.CentralizationAddress = XmlTools.GetValue(parent, "CentralizationAddress")
            Address.TenantName = XmlTools.GetValue(parent, "TenantName")

            ' The list is emptied first so a repeated load replaces the controllers instead of
            ' adding to them.
            RemoteControllers.Clear()
            Dim rmElement As XmlElement = parent.Item("RemoteControllers")
            If (rmElement IsNot Nothing) Then
                For Each item As XmlElement In rmElement.ChildNodes
                    Dim rmkey As Integer = ConvertValue.ToInt(XmlTools.GetValue(item, "Key"))
                    ' A controller key is used only when it exists in the catalogue and the unit
                    ' has an owner collection with a document, since the document's age number is
                    ' needed next.
                    If (FixedDatas.RemoteControllers.Contains(rmkey) = True AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.Document IsNot Nothing) Then
                        ' Age filter. A document with a non-zero AgeNumber accepts any controller;
                        ' a document with AgeNumber 0 accepts only controllers whose AgeNumber is
                        ' 0. For example, document 0 with controller 2 is skipped, and document 3
                        ' with controller 2 is kept.
                        If (_ownerCollection.Document.AgeNumber <> 0 OrElse FixedDatas.RemoteControllers(rmkey).AgeNumber = 0) Then
                            RemoteControllers.Add(FixedDatas.RemoteControllers(rmkey))
                        End If
                    End If
                Next
            End If

            ' The schedule timer is resolved against the central controller catalogue, not the
            ' remote controller one, and it gets the same age filter as the remote controllers.
            Dim scheduleTimer As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "ScheduleTimer"))
            If (FixedDatas.CentralControllers.Contains(scheduleTimer) = True) Then
                Dim add As Boolean = True
                If (_ownerCollection.Document.AgeNumber = 0 AndAlso FixedDatas.CentralControllers(scheduleTimer).AgeNumber <> 0) Then
                    'デフォルト世代でかつ対象世代ではない
                    add = False
                End If
                ' When the key is unknown or the item is filtered out, _scheduleTimer keeps its
                ' previous value instead of being cleared.
                If (add = True) Then
                    _scheduleTimer = FixedDatas.CentralControllers(scheduleTimer)
                End If
            End If

            ' The wireless sender is resolved from the remote controller catalogue with the same
            ' age filter, and it also keeps its previous value when nothing is accepted.
            Dim wirelessDender As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "WirelessSender"))
            If (FixedDatas.RemoteControllers.Contains(wirelessDender) = True) Then
                Dim add As Boolean = True
                If (_ownerCollection.Document.AgeNumber = 0 AndAlso FixedDatas.RemoteControllers(wirelessDender).AgeNumber <> 0) Then
                    'デフォルト世代でかつ対象世代ではない
                    add = False
                End If
                If (add = True) Then
                    _wirelessSender = FixedDatas.RemoteControllers(wirelessDender)
                End If
            End If

            ' Accessories are cleared and rebuilt from the Accessories children. The ceiling panel
            ' step further down may add one more entry, so it has to run after this list is built.
            _accessories.Clear()
            Dim accElement As XmlElement = parent.Item("Accessories")
            If (accElement IsNot Nothing) Then
                For Each item As XmlElement In accElement.ChildNodes
                    Dim key As Integer = ConvertValue.ToInt(XmlTools.GetValue(item, "Key"))
                    If (FixedDatas.IndoorUnit_Options.Contains(key) = True) Then
                        ' Same age rule as for remote controllers: a default-age document accepts
                        ' only options whose AgeNumber is 0.
                        If (_ownerCollection.Document.AgeNumber <> 0 OrElse FixedDatas.IndoorUnit_Options(key).AgeNumber = 0) Then
                            _accessories.Add(FixedDatas.IndoorUnit_Options(key))
                        End If
                    End If
                Next
            End If

            ' The shape is dropped before it is rebuilt, so a unit saved without a Shape element
            ' ends up with no drawing shape.
            _shape = Nothing
            If (parent.Item("Shape") IsNot Nothing) Then
                ' The Shape element is handed to the tubing system's drawing page, which creates
                ' the shape. The result is cast to SdoImageShape because the steps below set its
                ' Image.
                _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
                If (_master IsNot Nothing) Then
                    ' The image name depends on whether the document shows the top view. When the
                    ' master gives an empty name, the division's image for the same view is used
                    ' instead.
                    Dim imageName As String = _master.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                    If (imageName.Length <= 0 AndAlso _masterDivision IsNot Nothing) Then
                        imageName = _masterDivision.ImageViewName(_ownerCollection.Document.Properties.ShowTopView)
                    End If
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imageName)
                    ' A flex-air stand shown in side view is sized from the tubing system's zoom.
                    ' Height is 80 + 10 × zoom, and width follows the image's aspect ratio. For
                    ' example, zoom 2 gives height 100, and a 50×100 image then gives width 50.
                    If (_master.IsFlexAirStand = True AndAlso _ownerCollection.Document.Properties.ShowTopView = False) Then
                        '着エリに整列に設定を変更(2023/5/30) ------------------------------------------------------ START
                        Dim scale As Double = (80 + (10 * _ownerCollection.TubingSystem.IndoorUnitZoom))
                        Dim width As Double = scale * _shape.Image.Width / _shape.Image.Height
                        _shape.Height = scale
                        _shape.Width = width
                        '着エリに整列に設定を変更(2023/5/30) ------------------------------------------------------ E N D
                    End If
                Else
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage("exclamation")
                End If
                ' Tag points the shape back at this unit, so code that starts from a shape can
                ' reach its indoor unit.
                _shape.Tag = Me
            End If
            IsControlWiringParent = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsControlWiringParent"))
            ShapeGroupKey = XmlTools.GetValue(parent, "ShapeGroupKey")
            WindVolume = ConvertValue.ToInt(XmlTools.GetValue(parent, "WindVolume"))
            ' The required capacities pass their current values as strings for the default, so an
            ' absent attribute leaves them unchanged.
            RequiredCooling = XmlTools.GetAttributeValue(parent, "RequiredCooling", RequiredCooling.ToString())
            RequiredSensible = XmlTools.GetAttributeValue(parent, "RequiredSensible", RequiredSensible.ToString())
            RequiredHeating = XmlTools.GetAttributeValue(parent, "RequiredHeating", RequiredHeating.ToString())
            _coolingError = XmlTools.GetAttributeValue(parent, "CoolingError", _coolingError)
            _sensibleError = XmlTools.GetAttributeValue(parent, "SensibleError", _sensibleError)
            _heatingError = XmlTools.GetAttributeValue(parent, "HeatingError", _heatingError)
            UnitName = XmlTools.GetAttributeValue(parent, "UnitName", UnitName)
            ' Room key 0 means "no room". A positive key is attached only when the tubing system's
            ' rooms contain it; otherwise Room is left untouched.
            RoomKey = XmlTools.GetAttributeValue(parent, "RoomKey", 0)
            If (RoomKey > 0 AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.Document IsNot Nothing) Then
                If (_ownerCollection.TubingSystem.Rooms.Contains(RoomKey) = True) Then
                    Room = _ownerCollection.TubingSystem.Rooms.Item(RoomKey)
                End If
            End If
            FloorKey = XmlTools.GetAttributeValue(parent, "FloorKey", 0)

            ' FanSpeed is read first, then adjusted to the number of fan speed steps the master
            ' supports. alternativeFanSpeed records whether the saved value had to be replaced.
            FanSpeed = XmlTools.GetAttributeValue(parent, "FanSpeed", FanSpeed)
            Dim alternativeFanSpeed As Boolean = False
            If (_master IsNot Nothing) Then
                Select Case _master.FanSpeeds
                    ' Five steps accept any saved speed, so nothing is changed.
                    Case 5
                        '風速5段階
                        '以前は親の機種切替時にマスタの設定段数が増える自由度があったので数により選択不能な風速があれば選択可能な値に変更、という動きをしていた
                        '現在はできない動作（親機種切替時に実動作）なのでコード上問題ないが、zipファイルへのアップグレードにより取出しは可能なので念のため残す
                    Case 1
                        '風速1段階
                        If (FanSpeed <> GlobalModule.FanSpeeds.High) Then
                            FanSpeed = GlobalModule.FanSpeeds.High
                            alternativeFanSpeed = True
                        End If
                    Case 2
                        '風速2段階
                        If (FanSpeed = GlobalModule.FanSpeeds.High) Then
                        ElseIf (FanSpeed = GlobalModule.FanSpeeds.Low) Then
                        Else
                            alternativeFanSpeed = True
                            FanSpeed = GlobalModule.FanSpeeds.High
                        End If
                    Case 3
                        '風速3段階
                        If (FanSpeed = GlobalModule.FanSpeeds.MediumPlus) Then
                            alternativeFanSpeed = True
                            FanSpeed = GlobalModule.FanSpeeds.High
                        ElseIf (FanSpeed = GlobalModule.FanSpeeds.LowPlus) Then
                            alternativeFanSpeed = True
                            FanSpeed = GlobalModule.FanSpeeds.Medium
                        End If
                    ' An unrecognised step count forces High but does not set alternativeFanSpeed,
                    ' so the saved speed detail is still loaded below.
                    Case Else
                        '不明
                        FanSpeed = GlobalModule.FanSpeeds.High
                End Select
            End If
            ' The speed detail is rebuilt only when the element has a FanSpeedDetail child. If the
            ' speed was replaced above, the saved coefficients belong to a different speed, so
            ' default values are used instead.
            If (parent.Item("FanSpeedDetail") IsNot Nothing) Then
                FanSpeedDetail = New FanSpeedcoefficient(Nothing)
                If (alternativeFanSpeed = True) Then
                    'マスタの設定だけ変更された場合には、デフォルト値をセットする
                    FanSpeedDetail.GetDefaultValues()
                Else
                    FanSpeedDetail.LoadXml(parent.Item("FanSpeedDetail"))
                End If
            End If

            ' The group settings are read here but may be reset further down for flex-air stands.
            GroupControl = XmlTools.GetAttributeValue(parent, "GroupControl", GroupControl)
            GroupName = XmlTools.GetAttributeValue(parent, "GroupName", GroupName)


            ExclideAutoSize = XmlTools.GetAttributeValue(parent, "ExclideAutoSize")

            'V1.5.3追加
            PMVConnect = XmlTools.GetAttributeValue(parent, "PMVConnect")
            ' The PMV distances take their current values as defaults, as the required capacities
            ' do.
            PMVElevation = XmlTools.GetAttributeValue(parent, "PMVElevation", PMVElevation.ToString())
            PMVtoIULength = XmlTools.GetAttributeValue(parent, "PMVtoIULength", PMVtoIULength.ToString())
            ' The PMV room uses the same lookup as Room: 0 means none, and a positive key must
            ' exist in the tubing system's rooms.
            PMVRoomKey = XmlTools.GetAttributeValue(parent, "PMVRoomKey", 0)
            If (PMVRoomKey > 0 AndAlso _ownerCollection IsNot Nothing AndAlso _ownerCollection.Document IsNot Nothing) Then
                If (_ownerCollection.TubingSystem.Rooms.Contains(PMVRoomKey) = True) Then
                    _pmvRoom = _ownerCollection.TubingSystem.Rooms(PMVRoomKey)
                End If
            End If
            ' The PMV room name shape key is read only when a PMV room was resolved, so it never
            ' refers to a room that is missing.
            If (_pmvRoom IsNot Nothing) Then
                _pmvRoomNameShapeKey = XmlTools.GetAttributeValue(parent, "PMVRoomShapeKey", 0)
            End If
            ' The default 0 makes a missing attribute read as "not unoccupied"; only the text "1"
            ' sets the flag.
            _pmvRoomUnoccupied = XmlTools.GetAttributeValue(parent, "PMVRoomUnoccupied", 0) = "1"
            'V3.0.0追加
            Dim forDesignPipeLength_string As String = XmlTools.GetAttributeValue(parent, "ForDesignPipeLength")
            ' Each design figure is assigned only when its text is numeric, so a missing or empty
            ' attribute keeps the property's current value instead of zeroing it. The same string
            ' variable is reused for each attribute.
            If (IsNumeric(forDesignPipeLength_string) = True) Then
                ForDesignPipeLength = CDec(forDesignPipeLength_string)
            End If
            forDesignPipeLength_string = ""
            forDesignPipeLength_string = XmlTools.GetAttributeValue(parent, "ForDesignEquivalentRatio")
            If (IsNumeric(forDesignPipeLength_string) = True) Then
                ForDesignEquivalentRatio = CDec(forDesignPipeLength_string)
            End If
            forDesignPipeLength_string = ""
            forDesignPipeLength_string = XmlTools.GetAttributeValue(parent, "ForDesignBendCount")
            If (IsNumeric(forDesignPipeLength_string) = True) Then
                ForDesignBendCount = CInt(forDesignPipeLength_string)
            End If
            forDesignPipeLength_string = ""
            forDesignPipeLength_string = XmlTools.GetAttributeValue(parent, "ForDesignLongBendCount")
            If (IsNumeric(forDesignPipeLength_string) = True) Then
                ForDesignLongBendCount = CInt(forDesignPipeLength_string)
            End If
            forDesignPipeLength_string = ""
            forDesignPipeLength_string = XmlTools.GetAttributeValue(parent, "ForDesignEquivalentLength")
            If (IsNumeric(forDesignPipeLength_string) = True) Then
                ForDesignEquivalentLength = CDec(forDesignPipeLength_string)
            End If

            ' A positive panel key that exists in the options catalogue is placed according to the
            ' tubing system. A panel that counts as a JP custom accessory panel goes into the
            ' accessory list without duplicates; any other panel becomes CeilingPanel.
            Dim ceilingPanelKey As Integer = XmlTools.GetAttributeValue(parent, "CellingPanelKey", 0)
            If (ceilingPanelKey > 0) Then
                If (FixedDatas.IndoorUnit_Options.Contains(ceilingPanelKey) = True) Then
                    Dim panelOption As FixedIndoorUnit_Option = FixedDatas.IndoorUnit_Options(ceilingPanelKey)
                    If panelOption.IsJpCustomAccPanel(Me.TubingSystem) Then
                        If (_accessories.Contains(panelOption) = False) Then
                            _accessories.Add(panelOption)
                        End If
                    Else
                        CeilingPanel = panelOption
                    End If
                End If
            Else
                ' With no saved panel key, a custom tubing system whose LC_DifferCombi is False
                ' takes the panel key from its LCDetailsJP. That panel is added as an accessory
                ' only if it is a JP custom accessory panel and not already listed.
                If Me.TubingSystem IsNot Nothing _
                   AndAlso Me.TubingSystem.IsCustom _
                   AndAlso Me.TubingSystem.LC_DifferCombi = False _
                   AndAlso Me.TubingSystem.LCDetailsJP IsNot Nothing Then
                    ceilingPanelKey = Me.TubingSystem.LCDetailsJP.PanelKey
                    If FixedDatas.IndoorUnit_Options.Contains(ceilingPanelKey) Then
                        Dim jpUsePanel As FixedIndoorUnit_Option = FixedDatas.IndoorUnit_Options(ceilingPanelKey)
                        If _accessories.Contains(jpUsePanel) = False AndAlso jpUsePanel.IsJpCustomAccPanel(Me.TubingSystem) Then
                            _accessories.Add(jpUsePanel)
                        End If
                    End If
                End If
            End If

            ' The rotation angle is read for every unit that has a master, whether or not a shape
            ' was loaded.
            _rotateAngle = ConvertValue.ToInt(XmlTools.GetValue(parent, "RotateAngle"))

            'V1.5.5追加
            'Z形配管の配管接続禁止フラグ情報を読み込む
            _roomWithin710mofLD = XmlTools.GetAttributeValue(parent, "RoomWithin710mofLD", 0) = "1"
            'V1.6.0
            If (_dxDetailTubes IsNot Nothing) Then
                ' Dx detail tubes are reloaded only when the collection exists. Each child needs a
                ' Key that parses to a non-zero integer, and any other child is skipped.
                _dxDetailTubes.Clear()
                Dim dxtubesElement As XmlElement = parent.Item("DxDetailTubes")
                If (dxtubesElement IsNot Nothing) Then
                    For Each item As XmlElement In dxtubesElement.ChildNodes
                        Dim tubeKeyStr As String = XmlTools.GetValue(item, "Key")
                        Dim tubeKey As Integer = 0
                        If (Integer.TryParse(tubeKeyStr, tubeKey) = True AndAlso tubeKey <> 0) Then
                            Dim tube As DxInnerTube = New DxInnerTube()
                            ' Decimal.TryParse writes 0 when the text does not parse, so a missing
                            ' size is stored as 0, not left at the tube's initial value.
                            Decimal.TryParse(XmlTools.GetValue(item, "Length"), tube.Length)
                            Decimal.TryParse(XmlTools.GetValue(item, "LiquidSize"), tube.LiquidSize)
                            Decimal.TryParse(XmlTools.GetValue(item, "SuctionSize"), tube.SuctionSize)
                            Decimal.TryParse(XmlTools.GetValue(item, "DischargeSize"), tube.DischargeSize)

                            Dim wayTypeStr As String = XmlTools.GetValue(item, "WayType")
                            Dim wayTypeInt As Integer = 0
                            ' WayType is set only when it parses as an integer; otherwise the new
                            ' tube keeps its initial way type.
                            If (Integer.TryParse(wayTypeStr, wayTypeInt) = True) Then
                                tube.WayType = wayTypeInt
                            End If

                            _dxDetailTubes.Add(tubeKey, tube)
                        End If
                    Next
                End If
            End If
            ' The six control names are read straight into their fields, with no check on the
            ' text.
            _dxControlName_1 = XmlTools.GetValue(parent, "DxControlName_1")
            _dxControlName_2 = XmlTools.GetValue(parent, "DxControlName_2")
            _dxControlName_3 = XmlTools.GetValue(parent, "DxControlName_3")
            _dxControlName_4 = XmlTools.GetValue(parent, "DxControlName_4")
            _dxControlName_5 = XmlTools.GetValue(parent, "DxControlName_5")
            _dxControlName_6 = XmlTools.GetValue(parent, "DxControlName_6")

            Dim dxcontrolStr As String = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_1")
            ' Each control elevation is assigned only when its text is numeric, so absent values
            ' keep what the field already held.
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_1 = CDec(dxcontrolStr)
            End If
            dxcontrolStr = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_2")
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_2 = CDec(dxcontrolStr)
            End If
            dxcontrolStr = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_3")
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_3 = CDec(dxcontrolStr)
            End If
            dxcontrolStr = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_4")
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_4 = CDec(dxcontrolStr)
            End If
            dxcontrolStr = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_5")
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_5 = CDec(dxcontrolStr)
            End If
            dxcontrolStr = String.Empty
            dxcontrolStr = XmlTools.GetValue(parent, "DxControlElevation_6")
            If (IsNumeric(dxcontrolStr) = True) Then
                _dxControlElevation_6 = CDec(dxcontrolStr)
            End If

            ' Flex-air data is read only when the unit has a flex-air unit collection. The branch
            ' setting is stored only when its text parses as an integer.
            If (_flexAirUnits IsNot Nothing) Then
                Dim flexUseBranchStr As String = XmlTools.GetAttributeValue(parent, "FlexAirUseBranch")
                Dim flexUseBranchInt As Integer = 0
                If (Integer.TryParse(flexUseBranchStr, flexUseBranchInt) = True) Then
                    _flexAirUseBranch = CType(flexUseBranchInt, FlexAirInternalBranch)
                End If

                _flexAirUnits.Clear()
                Dim flexAirUnitElement As XmlElement = parent.Item("FlexAirUnits")
                If (flexAirUnitElement IsNot Nothing) Then
                    For Each item As XmlElement In flexAirUnitElement.ChildNodes
                        Dim posStr As String = XmlTools.GetValue(item, "Key")
                        Dim posInt As Integer = 0
                        If (Integer.TryParse(posStr, posInt) = True) Then
                            ' The key text is cast to a position, and the None position is
                            ' skipped, so only real positions create units.
                            Dim pos As FlexAirUnitPos = CType(posInt, FlexAirUnitPos)
                            If (pos <> FlexAirUnitPos.None) Then
                                ' Each flex-air unit is built with the tubing system's key, this
                                ' unit's key and the position. It is then stored by position.
                                Dim unit As FlexAirUnit = New FlexAirUnit(Me.TubingSystem.Key, Key, pos)
                                unit.Name = XmlTools.GetValue(item, "Name")
                                unit.GroupName = XmlTools.GetValue(item, "GroupName")
                                Dim unitParam As Integer = 0
                                ' unitParam is reused for GroupState, Rmc1 and Rmc2. TryParse
                                ' overwrites it each time, so an earlier value does not carry
                                ' over.
                                If (Integer.TryParse(XmlTools.GetValue(item, "GroupState"), unitParam) = True) Then
                                    unit.GroupState = CType(unitParam, GroupControlStats)
                                End If
                                ' A remote controller is attached only when its key exists in the
                                ' remote controller catalogue. Unlike the unit's own controllers,
                                ' no age filter applies here.
                                If (Integer.TryParse(XmlTools.GetValue(item, "Rmc1"), unitParam) = True) Then
                                    If (FixedDatas.RemoteControllers.Contains(unitParam) = True) Then
                                        unit.Remocon1st = FixedDatas.RemoteControllers(unitParam)
                                    End If
                                End If
                                If (Integer.TryParse(XmlTools.GetValue(item, "Rmc2"), unitParam) = True) Then
                                    If (FixedDatas.RemoteControllers.Contains(unitParam) = True) Then
                                        unit.Remocon2nd = FixedDatas.RemoteControllers(unitParam)
                                    End If
                                End If

                                _flexAirUnits.Add(pos, unit)
                            End If
                        End If
                    Next
                End If
            End If

            If (_flexAirInnerTubes IsNot Nothing) Then
                _flexAirInnerTubes.Clear()
                Dim flexAirTubeElement As XmlElement = parent.Item("FlexAirTubes")
                If (flexAirTubeElement IsNot Nothing) Then
                    For Each item As XmlElement In flexAirTubeElement.ChildNodes
                        Dim tubeKeyStr As String = XmlTools.GetValue(item, "Key")
                        Dim tubeKey As Integer = 0
                        ' Flex-air tubes follow the Dx tube rules: the key must be a non-zero
                        ' integer, and sizes that fail to parse become 0.
                        If (Integer.TryParse(tubeKeyStr, tubeKey) = True AndAlso tubeKey <> 0) Then
                            Dim tube As FlexAirTube = New FlexAirTube()
                            Decimal.TryParse(XmlTools.GetValue(item, "Length"), tube.Length)
                            Decimal.TryParse(XmlTools.GetValue(item, "LiquidSize"), tube.LiquidSize)
                            Decimal.TryParse(XmlTools.GetValue(item, "SuctionSize"), tube.SuctionSize)

                            _flexAirInnerTubes.Add(tubeKey, tube)
                        End If
                    Next
                End If
            End If
            If (_flexAirInnerBranch IsNot Nothing) Then
                Dim flexBigElement As XmlElement = parent.Item("FlexAirBranch")
                If (flexBigElement IsNot Nothing) Then
                    For Each item As XmlElement In flexBigElement.ChildNodes
                        Dim branchKeyStr As String = XmlTools.GetValue(item, "Key")
                        Dim branchKey As Integer = 0
                        ' Branch keys are kept only when they parse and exist in the Branches
                        ' catalogue, and each match is added to the branch list.
                        If (Integer.TryParse(branchKeyStr, branchKey) = True) Then
                            If (FixedDatas.Branches.Contains(branchKey) = True) Then
                                _flexAirInnerBranch.Add(FixedDatas.Branches(branchKey))
                            End If
                        End If
                    Next
                End If
            End If
            ' The header is replaced only when its key exists in HeaderBranches; otherwise the
            ' previous header stays.
            Dim headerKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "FlexAirHeader"))
            If (FixedDatas.HeaderBranches.Contains(headerKey) = True) Then
                _flexAirInnerHeader = FixedDatas.HeaderBranches(headerKey)
            End If
            ' A flex-air stand always ends up with individual group control and no remote
            ' controllers. When no flex-air units were loaded, the inner tubes are set up from
            ' scratch.
            If (IsFlexAirStand = True) Then
                If (_flexAirUnits.Count = 0) Then
                    SetFlexAirInnerTubes(Nothing)
                End If
                If (GroupControl = GroupControlStats.Header) Then
                    ' A stand that was a group header removes its group from the document by name.
                    ' This must happen before GroupName is cleared on the next lines.
                    _ownerCollection.Document.IndoorUnitGroups.Remove(GroupName)
                End If
                GroupControl = GroupControlStats.Individual
                GroupName = String.Empty
                _rmControllers.Clear()
            End If

            Dim strValue As String = XmlTools.GetAttributeValue(parent, "DxCorrect_Cool")
            ' The cooling and heating corrections are changed only for non-empty text, which CBool
            ' then converts.
            If (strValue <> String.Empty) Then
                _dxCorrect_Cool = CBool(strValue)
            End If
            strValue = XmlTools.GetAttributeValue(parent, "DxCorrect_Heat")
            If (strValue <> String.Empty) Then
                _dxCorrect_Heat = CBool(strValue)
            End If

            'V2.7.0
            strValue = XmlTools.GetAttributeValue(parent, "TCCPosition")
            Dim positionInt As Integer = 0
            ' The TCC position is stored as the enum value whose number was saved, and only when
            ' that number parses.
            If (Integer.TryParse(strValue, positionInt) = True) Then
                _tccPosition = CType(positionInt, TCC_Positions)
            End If

            'V2.14.0
            _ahuImageName = XmlTools.GetAttributeValue(parent, "AhuImageName")

            'V2.18.0
            strValue = XmlTools.GetAttributeValue(parent, "AhuWidth")
            ' Single.TryParse writes 0 on failure, so a missing AHU size becomes 0, not the
            ' previous value. The Boolean reads below likewise become False.
            Single.TryParse(strValue, _ahuWidth)

            strValue = XmlTools.GetAttributeValue(parent, "AhuHeight")
            Single.TryParse(strValue, _ahuHeight)

            Boolean.TryParse(XmlTools.GetAttributeValue(parent, "ShowBlowoff"), _showBlowoff)
            Boolean.TryParse(XmlTools.GetAttributeValue(parent, "HighSensiblee"), _highSensible)

            strValue = XmlTools.GetAttributeValue(parent, "RequireAirVolume")
            Decimal.TryParse(strValue, _requireAirVolume)
            strValue = XmlTools.GetAttributeValue(parent, "RequireStaticPressure")
            Decimal.TryParse(strValue, _requireStaticPressure)

            ' A fresh duct result is created on every load. The calculation runs only for duct
            ' units, using the master's factor with the fan speed, sensible flag, air volume and
            ' static pressure. All of these are adjusted or read above, so this step must stay
            ' after them.
            _ductResult = New DuctCalcResult()
            If Me.DuctCalc = True Then
                _ductResult.DoCalc(_master.DuctCalcFactor, _FanSpeed, _highSensible, _requireAirVolume, _requireStaticPressure)
            End If

            Dim val As Decimal = 0
            strValue = XmlTools.GetAttributeValue(parent, "SensibleMargin")
            ' An empty margin leaves the field unchanged. Non-empty text is parsed as a decimal
            ' and rounded by Convert.ToInt32 to the nearest integer, with halves going to the even
            ' integer: "12.5" gives 12 and "13.5" gives 14. Text that does not parse gives 0.
            If Not String.IsNullOrEmpty(strValue) Then
                Decimal.TryParse(strValue, val)
                _sensibleMargin = Convert.ToInt32(val)
            End If

            strValue = XmlTools.GetAttributeValue(parent, "CoolingCapacityMargin")
            If Not String.IsNullOrEmpty(strValue) Then
                ' val still holds the previous margin, but TryParse overwrites it, with 0 on
                ' failure, so the earlier value never leaks into this margin.
                Decimal.TryParse(strValue, val)
                _coolMargin = Convert.ToInt32(val)
            End If

        End If

    End Sub

#End Region


    ''' <summary>
    ''' 室内機の高さを再設定する
    ''' </summary>
    ''' <param name="ownerfloors"></param>
    Public Sub ResetLoadXmlElevation(ownerfloors As Floors)
        ' Only units flagged for automatic elevation are changed, and only when the given floors
        ' contain the unit's FloorKey. Other units keep the elevation they were loaded with.
        If _isAutomaticElevation = True _
        AndAlso ownerfloors.Contains(FloorKey) Then

            ' The floor's elevation is copied only when it differs from the current Elevation, so
            ' a matching unit is not written again.
            If (Elevation <> ownerfloors.Item(FloorKey).Elevation) Then
                _elevation = ownerfloors.Item(FloorKey).Elevation
            End If
        End If
    End Sub

End Class
