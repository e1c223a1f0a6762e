' Writes an indoor unit's state into XML and provides a few values derived from its shape and
' master data. AppendXml runs the base class's serialization first and then adds this unit's own
' values directly under the same parent element. Links to other objects are stored only as their
' Key. Tube and flex-air collections go into nested elements. Before the tube data is written,
' SetDxInnerTubes and SetFlexAirInnerTubes are called, so the saved tubes are whatever those calls
' leave in the dictionaries. The nested FlexAirUnit, DxInnerTube and FlexAirTube types are the
' value types of the keyed collections that AppendXml walks.
Imports System.Xml
Imports VALVIRIO.Common

Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing


Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

    ''' <summary>
    ''' The output is a flat list of named values under parent, plus a few child elements. Optional
    ''' links such as MasterKey, RoomKey, ScheduleTimer and CellingPanelKey are left out entirely
    ''' when the object is Nothing, so a reader must treat a missing element as "not set" rather
    ''' than as an error.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)

        XmlTools.AppendValue(parent, "Order", _order.ToString())
        XmlTools.AppendValue(parent, "DrawingNumber", _drawingNumber)
        XmlTools.AppendValue(parent, "Elevation", _elevation.ToString())
        XmlTools.AppendValue(parent, "IsAutomaticElevation", IsAutomaticElevation.ToString())
        XmlTools.AppendValue(parent, "Timer", _timer.ToString())
        XmlTools.AppendValue(parent, "RelayBoard", _relayBoard.ToString())
        XmlTools.AppendValue(parent, "RemoteControllerCount", _remoteControllerCount.ToString())
        XmlTools.AppendValue(parent, "ControlWiringGroupKey", _controlWiringGroupKey.ToString())

        ' The temperature object writes its values straight into parent, not into a child element.
        ' Its element names therefore sit beside the ones written here and must not collide with
        ' them.
        _temperature.AppendXml(parent)

        ' MasterKey and isIMS both come from the master object, so they are written together or
        ' not at all.
        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString())
            XmlTools.AppendValue(parent, "isIMS", _master.isIMS.ToString)
        End If

        XmlTools.AppendValue(parent, "TemporaryModelName", TemporaryModelName)

        ' The address values are flattened onto parent rather than grouped under their own
        ' element.
        XmlTools.AppendValue(parent, "IndoorUnitAddress", Address.IndoorUnitAddress.ToString())
        XmlTools.AppendValue(parent, "CentralizationAddress", Address.CentralizationAddress.ToString())
        XmlTools.AppendValue(parent, "TenantName", Address.TenantName)

        ' The RemoteControllers element is always created, even when there are no controllers.
        ' Each controller becomes an Item holding only its Key, and Accessories below follows the
        ' same pattern.
        Dim childElement1 As XmlElement = XmlTools.AppendElement(parent, "RemoteControllers")
        For Each rmc As FixedRemoteController In RemoteControllers
            XmlTools.AppendValue(XmlTools.AppendElement(childElement1, "Item"), "Key", rmc.Key.ToString)
        Next


        ' Each of these two links is written only when it is set.
        If ScheduleTimer IsNot Nothing Then XmlTools.AppendValue(parent, "ScheduleTimer", ScheduleTimer.Key.ToString) 'パレットタイマー対応
        If WirelessSender IsNot Nothing Then XmlTools.AppendValue(parent, "WirelessSender", WirelessSender.Key.ToString)

        Dim childElement As XmlElement = XmlTools.AppendElement(parent, "Accessories")
        For Each _accessor As FixedIndoorUnit_Option In Accessories
            XmlTools.AppendValue(XmlTools.AppendElement(childElement, "Item"), "Key", _accessor.Key.ToString)
        Next

        ' TD 時に shape もセーブする

        If _shape IsNot Nothing Then
            ' The shape gets its own child element, because _shape.AppendXml writes into whatever
            ' element it is handed.
            Dim shape As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(shape)
        End If

        XmlTools.AppendValue(parent, "IsControlWiringParent", IsControlWiringParent.ToString())

        XmlTools.AppendValue(parent, "ShapeGroupKey", ShapeGroupKey)

        XmlTools.AppendValue(parent, "WindVolume", WindVolume.ToString)

        XmlTools.AppendValue(parent, "RequiredCooling", RequiredCooling.ToString)
        XmlTools.AppendValue(parent, "RequiredSensible", RequiredSensible.ToString)
        XmlTools.AppendValue(parent, "RequiredHeating", RequiredHeating.ToString())
        XmlTools.AppendValue(parent, "CoolingError", CoolingError.ToString)
        XmlTools.AppendValue(parent, "SensibleError", SensibleError.ToString)
        XmlTools.AppendValue(parent, "HeatingError", HeatingError.ToString)
        XmlTools.AppendValue(parent, "UnitName", UnitName)

        If Me.Room IsNot Nothing Then XmlTools.AppendValue(parent, "RoomKey", Me.Room.Key.ToString())

        ' This reads the FloorKey property, not _floorKey. When a shape exists, the saved value is
        ' derived from the shape's layer rather than taken from the stored field.
        XmlTools.AppendValue(parent, "FloorKey", FloorKey.ToString())

        ' The enum is cast to Integer, so the numeric code is stored instead of the member name.
        ' GroupControl, FlexAirUseBranch and TCCPosition are handled the same way.
        XmlTools.AppendValue(parent, "FanSpeed", DirectCast(FanSpeed, Integer).ToString())

        If FanSpeedDetail IsNot Nothing Then
            Dim chld As XmlElement = XmlTools.AppendElement(parent, "FanSpeedDetail")
            FanSpeedDetail.AppendXml(chld)
        End If

        XmlTools.AppendValue(parent, "GroupControl", DirectCast(GroupControl, Integer).ToString())
        XmlTools.AppendValue(parent, "GroupName", GroupName)
        XmlTools.AppendValue(parent, "ExclideAutoSize", ExclideAutoSize.ToString())
        XmlTools.AppendValue(parent, "PMVConnect", PMVConnect.ToString())
        XmlTools.AppendValue(parent, "PMVElevation", PMVElevation.ToString())
        XmlTools.AppendValue(parent, "PMVtoIULength", PMVtoIULength.ToString())
        If PMVRoom IsNot Nothing Then XmlTools.AppendValue(parent, "PMVRoomKey", PMVRoom.Key.ToString)
        If PMVRoomNameText IsNot Nothing Then XmlTools.AppendValue(parent, "PMVRoomShapeKey", PMVRoomNameText.Key.ToString)
        ' This Boolean is written as "1"/"0", while most other Booleans in this method use
        ' ToString ("True"/"False"). A reader has to parse each element in the form it was
        ' written.
        XmlTools.AppendValue(parent, "PMVRoomUnoccupied", If(PMVRoomUnoccupied, "1", "0"))
        XmlTools.AppendValue(parent, "ForDesignPipeLength", ForDesignPipeLength.ToString)
        XmlTools.AppendValue(parent, "ForDesignEquivalentRatio", ForDesignEquivalentRatio.ToString)
        XmlTools.AppendValue(parent, "ForDesignBendCount", ForDesignBendCount.ToString)
        XmlTools.AppendValue(parent, "ForDesignLongBendCount", ForDesignLongBendCount.ToString)
        XmlTools.AppendValue(parent, "ForDesignEquivalentLength", ForDesignEquivalentLength.ToString)
        If CeilingPanel IsNot Nothing Then
            ' The element name is spelled "CellingPanelKey", so a reader must look it up under
            ' exactly this name.
            XmlTools.AppendValue(parent, "CellingPanelKey", CeilingPanel.Key.ToString)
        End If
        XmlTools.AppendValue(parent, "RotateAngle", _rotateAngle.ToString)

        XmlTools.AppendValue(parent, "RoomWithin710mofLD", If(RoomWithin710mofLD, "1", "0"))

        ' This runs before _dxDetailTubes is read, so whatever it changes in that dictionary is
        ' what gets saved. The DxDetailTubes element is written only when the dictionary holds at
        ' least one entry.
        Me.SetDxInnerTubes(False, 0)
        If _dxDetailTubes.Any Then
            Dim child As XmlElement = XmlTools.AppendElement(parent, "DxDetailTubes")
            For Each tb As KeyValuePair(Of DxInnerMark, DxInnerTube) In _dxDetailTubes
                Dim itm As XmlElement = XmlTools.AppendElement(child, "Item")
                ' The enum keys and WayType are stored as integers, one Item per dictionary entry.
                XmlTools.AppendValue(itm, "Key", CInt(tb.Key).ToString)
                XmlTools.AppendValue(itm, "Length", tb.Value.Length.ToString)
                XmlTools.AppendValue(itm, "LiquidSize", tb.Value.LiquidSize.ToString)
                XmlTools.AppendValue(itm, "SuctionSize", tb.Value.SuctionSize.ToString)
                XmlTools.AppendValue(itm, "DischargeSize", tb.Value.DischargeSize.ToString)
                XmlTools.AppendValue(itm, "WayType", CInt(tb.Value.WayType).ToString)
            Next
        End If

        'パレットタイマー対応
        XmlTools.AppendValue(parent, "DxControlName_1", DxControlName_1)
        XmlTools.AppendValue(parent, "DxControlName_2", DxControlName_2)
        XmlTools.AppendValue(parent, "DxControlName_3", DxControlName_3)
        XmlTools.AppendValue(parent, "DxControlName_4", DxControlName_4)
        XmlTools.AppendValue(parent, "DxControlName_5", DxControlName_5)
        XmlTools.AppendValue(parent, "DxControlName_6", DxControlName_6)
        XmlTools.AppendValue(parent, "DxControlElevation_1", DxControlElevation_1.ToString)
        XmlTools.AppendValue(parent, "DxControlElevation_2", DxControlElevation_2.ToString)
        XmlTools.AppendValue(parent, "DxControlElevation_3", DxControlElevation_3.ToString)
        XmlTools.AppendValue(parent, "DxControlElevation_4", DxControlElevation_4.ToString)
        XmlTools.AppendValue(parent, "DxControlElevation_5", DxControlElevation_5.ToString)
        XmlTools.AppendValue(parent, "DxControlElevation_6", DxControlElevation_6.ToString)

        ' The flex-air tubes can only be recomputed when the unit belongs to a collection with a
        ' document. Otherwise the current contents of _flexAirInnerTubes are written unchanged.
        If _ownerCollection IsNot Nothing Then
            Me.SetFlexAirInnerTubes(_ownerCollection.Document)
        End If

        XmlTools.AppendValue(parent, "FlexAirUseBranch", DirectCast(_flexAirUseBranch, Integer).ToString)
        ' フレックスエアーユニット
        If _flexAirUnits.Any Then
            Dim nd As XmlElement = XmlTools.AppendElement(parent, "FlexAirUnits")
            ' Each flex-air unit is stored by its position key. Rmc1 and Rmc2 appear only when
            ' that remote controller is assigned.
            For Each unit As KeyValuePair(Of FlexAirUnitPos, FlexAirUnit) In _flexAirUnits
                Dim itm As XmlElement = XmlTools.AppendElement(nd, "Unit")
                XmlTools.AppendValue(itm, "Key", CInt(unit.Key).ToString)

                XmlTools.AppendValue(itm, "Name", unit.Value.Name)
                XmlTools.AppendValue(itm, "GroupState", CInt(unit.Value.GroupState).ToString)
                XmlTools.AppendValue(itm, "GroupName", unit.Value.GroupName)

                If unit.Value.Remocon1st IsNot Nothing Then XmlTools.AppendValue(itm, "Rmc1", unit.Value.Remocon1st.Key)
                If unit.Value.Remocon2nd IsNot Nothing Then XmlTools.AppendValue(itm, "Rmc2", unit.Value.Remocon2nd.Key)
            Next
        End If
        ' フレックスエアー配管
        If _flexAirInnerTubes.Any Then
            Dim child As XmlElement = XmlTools.AppendElement(parent, "FlexAirTubes")
            ' Unlike DX tubes, flex-air tubes carry no discharge size or way type, matching the
            ' FlexAirTube structure.
            For Each tb As KeyValuePair(Of FlexAirTubePos, FlexAirTube) In _flexAirInnerTubes
                Dim itm As XmlElement = XmlTools.AppendElement(child, "Item")
                XmlTools.AppendValue(itm, "Key", CInt(tb.Key).ToString)
                XmlTools.AppendValue(itm, "Length", tb.Value.Length.ToString)
                XmlTools.AppendValue(itm, "LiquidSize", tb.Value.LiquidSize.ToString)
                XmlTools.AppendValue(itm, "SuctionSize", tb.Value.SuctionSize.ToString)
            Next
        End If

        ' Branches and the header are stored as keys only, and each is skipped when absent or
        ' empty.
        If _flexAirInnerBranch.Any Then
            Dim nd As XmlElement = XmlTools.AppendElement(parent, "FlexAirBranch")
            For Each br As FixedBranch In _flexAirInnerBranch
                Dim itm As XmlElement = XmlTools.AppendElement(nd, "Item")
                XmlTools.AppendValue(itm, "Key", br.Key.ToString)
            Next
        End If
        If _flexAirInnerHeader IsNot Nothing Then
            XmlTools.AppendValue(parent, "FlexAirHeader", _flexAirInnerHeader.Key.ToString)
        End If

        XmlTools.AppendValue(parent, "DxCorrect_Cool", _dxCorrect_Cool.ToString)
        XmlTools.AppendValue(parent, "DxCorrect_Heat", _dxCorrect_Heat.ToString)

        XmlTools.AppendValue(parent, "TCCPosition", DirectCast(_tccPosition, Integer).ToString)
        XmlTools.AppendValue(parent, "AhuImageName", AhuImageName)
        XmlTools.AppendValue(parent, "AhuWidth", AhuWidth)
        XmlTools.AppendValue(parent, "AhuHeight", AhuHeight)
        XmlTools.AppendValue(parent, "ShowBlowoff", ShowBlowoff.ToString)
        XmlTools.AppendValue(parent, "Highsensible", Highsensible.ToString)
        XmlTools.AppendValue(parent, "RequireAirVolume", RequireAirVolume.ToString)
        XmlTools.AppendValue(parent, "RequireStaticPressure", RequireStaticPressure.ToString)
        XmlTools.AppendValue(parent, "SensibleMargin", SensibleMargin.ToString)  'sensiblemargin保存
        XmlTools.AppendValue(parent, "CoolingCapacityMargin", CoolingCapasityMargin.ToString)

    End Sub

    ''' <summary>
    ''' The setter always stores into _floorKey, but the getter returns that field only while there
    ''' is no shape. With a shape, the result is the layer key integer-divided by 1000; for example,
    ''' LayerKey 3012 gives 3. A value set while a shape exists is therefore not visible until the
    ''' shape is removed.
    ''' </summary>
    Public Property FloorKey As Integer
        Set(value As Integer)
            Me._floorKey = value
        End Set
        Get
            If Me._shape Is Nothing Then
                Return Me._floorKey
            Else
                Return Me._shape.LayerKey \ 1000
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns True only when a shape exists and its pin is not identical to the block center that
    ''' GetBlockCenter computes from that same pin. With no shape, the result is False.
    ''' </summary>
    Public ReadOnly Property IsFineTuned() As Boolean
        Get
            If _shape Is Nothing = False Then
                Dim pinTemp = Me._shape.Pin
                If (pinTemp.Identical(GetBlockCenter(_shape.Pin)) = False) Then _
                    Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when a master exists and its SpecialActionKey equals 8. Without a master,
    ''' the result is False.
    ''' </summary>
    Public Function IsSmartCassete4way() As Boolean
        Dim ret As Boolean = False
        If _master IsNot Nothing Then
            Dim spiKey As Integer = -999

            spiKey = 8

            If _master.SpecialActionKey = spiKey Then ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' None means no error; the other two members carry the Japanese names described by their
    ''' comments.
    ''' </summary>
    Public Enum RemoteControllerErrorState
        None
        'リモコン台数オーバー
        リモコン台数エラー
        'グループ配線不足
        グループ配線エラー
    End Enum

    ''' <summary>
    ''' Holds one flex-air unit as stored in _flexAirUnits, keyed by FlexAirUnitPos. The constructor
    ''' sets the system key, owner key and position, and resets every other field to its default.
    ''' </summary>
    <Serializable()>
    Public Class FlexAirUnit

        Public SystemKey As Integer = 0
        Public OwnerKey As Integer = 0
        Public pos As FlexAirUnitPos = FlexAirUnitPos.none
        Public Name As String = String.Empty
        Public GroupState As GroupControlStats = GroupControlStats.Individual
        Public GroupName As String = String.Empty
        Public Remocon1st As FixedRemoteController = Nothing
        Public Remocon2nd As FixedRemoteController = Nothing
        Public Sub New(sysKey As Integer, unitOwnerKey As Integer, pos As FlexAirUnitPos)
            SystemKey = sysKey
            OwnerKey = unitOwnerKey
            Me.pos = pos
            Name = String.Empty
            GroupState = GroupControlStats.Individual
            GroupName = String.Empty
            Remocon1st = Nothing
            Remocon2nd = Nothing
        End Sub

        ''' <summary>
        ''' Copies position, name and group settings from item. The remote controllers are looked up
        ''' again in FixedDatas.RemoteControllers by key, so this instance holds the entries from
        ''' that table rather than item's objects. SystemKey and OwnerKey are not copied. When item
        ''' has no controller in a slot, this instance keeps its existing value instead of clearing
        ''' it.
        ''' </summary>
        Public Sub import(item As FlexAirUnit)
            Me.pos = item.pos
            Me.Name = item.Name
            Me.GroupState = item.GroupState
            Me.GroupName = item.GroupName
            If item.Remocon1st IsNot Nothing Then
                Me.Remocon1st = FixedDatas.RemoteControllers(item.Remocon1st.Key)
            End If
            If item.Remocon2nd IsNot Nothing Then
                Me.Remocon2nd = FixedDatas.RemoteControllers(item.Remocon2nd.Key)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The value type of _dxDetailTubes; AppendXml writes all five fields for each entry. As a
    ''' Structure it is copied on assignment, so changing a copy does not alter the dictionary
    ''' entry.
    ''' </summary>
    <Serializable()>
    Public Structure DxInnerTube
        Public Length As Decimal
        Public SuctionSize As Decimal
        Public DischargeSize As Decimal
        Public LiquidSize As Decimal
        Public WayType As TubeTypes
    End Structure

    ''' <summary>
    ''' The value type of _flexAirInnerTubes, which carries only length, suction size and liquid
    ''' size.
    ''' </summary>
    <Serializable()>
    Public Structure FlexAirTube
        Public Length As Decimal
        Public SuctionSize As Decimal
        Public LiquidSize As Decimal
    End Structure

End Class
