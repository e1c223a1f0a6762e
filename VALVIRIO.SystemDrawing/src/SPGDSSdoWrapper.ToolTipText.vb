' Builds and shows the hover tooltip for the system drawing as the mouse moves over shapes. A
' single handler hit-tests both the page shapes and the front-view shapes under the cursor and
' decides which hit to describe. It reuses one lazily created ToolTip whose Tag remembers the
' shape currently shown, so the text is rebuilt only when the hovered shape's key changes. Error
' records on front-view shapes give a load-information message. Otherwise the shape's Tag is
' classified by object type, and per-type text is assembled from localized resource strings and
' the active system's model data. Moving off every tagged shape hides the tooltip and clears the
' remembered shape.
Imports Belnedex.DrawingObjects
Imports Microsoft.VisualBasic
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "Drawing Object"

#Region "OuterShape Setting"


#Region "Visibility"

    ''' <summary>
    ''' System用の各オブジェクトの表示を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub setToolTipTextSystem(ByVal sender As Object, ByVal e As SdoMouseEventArgs)

        ' Mouse movement is ignored entirely while either of the two pipe input modes below is
        ' active, so a tooltip that is already visible is neither updated nor hidden in those
        ' modes.
        Select Case SdoWrapperActionMode
            Case SdoWrapperActionModeKeys.配管長入力, SdoWrapperActionModeKeys.配管径入力
                Exit Sub
            Case Else
                ' Both hit tests use the same world point, converted from the mouse's device
                ' location through the active page's screen device.
                Dim page As SdoPage = _sdoActivePage
                Dim dev As SdoDevice = _sdoActivePage.ScreenDevice
                ' The page hit test is given the reserved measurement-layer key, so shapes on that
                ' layer are passed over and never get a tooltip from this hit.
                Dim shape As SdoShape = SearchOtherThanSpecifiedLayer(page, dev.GetWorldPoint(e.Location), GlobalModule.ReservedLayerKeys.MeasurementLayer)
                ' A second hit test runs against the front-view shape collection, whose Tags are
                ' either error records or model objects.
                Dim shape3D As SdoShape = _sdoActivePage.ViewFrontShapes.Search(_sdoActivePage.ScreenDevice.GetWorldPoint(e.Location))

                ' A tooltip is considered only when at least one hit carries a Tag; otherwise
                ' control drops to the final branch, which hides any tooltip already shown.
                If (shape IsNot Nothing AndAlso shape.Tag IsNot Nothing) OrElse (shape3D IsNot Nothing AndAlso shape3D.Tag IsNot Nothing) Then

                    ' These two localized strings are read once per event and used below as
                    ' suffixes when capacity text is assembled for the branch, flow-selector,
                    ' header and shut-off valve cases.
                    Dim ItemName = ResourceUtility.GetInstance().GetString("D0014F0033")
                    Dim tonName = ResourceUtility.GetInstance().GetString("D0001F0254")

                    ' The ToolTip is created on the first qualifying hover and kept in the field
                    ' afterwards, so its display settings are applied only once.
                    If _toolTip Is Nothing Then
                        _toolTip = New ToolTip
                        _toolTip.UseFading = True
                        _toolTip.ToolTipIcon = ToolTipIcon.None
                        _toolTip.UseAnimation = True
                        ' With OwnerDraw set, the ToolTip raises its Draw event for rendering
                        ' instead of painting its default appearance.
                        _toolTip.OwnerDraw = True
                    End If

                    ' Assigning Nothing to an Integer gives 0; both branches below overwrite it
                    ' before the comparison.
                    Dim shapekey As Integer = Nothing

                    ' The ToolTip's Tag records the shape whose text is currently shown, so a
                    ' non-empty Tag means a tooltip is up and must be checked against the new hit.
                    If _toolTip.Tag IsNot Nothing Then
                        ' The front-view shape takes precedence over the page shape when both
                        ' are hit and its Tag is an error record.
                        If shape3D IsNot Nothing AndAlso (TypeOf (shape3D.Tag) Is GlobalModule.ERROR_INFORMATION OrElse shape Is Nothing) Then
                            ' This key is compared only with the remembered shape's key and is not
                            ' stored.
                            shapekey = shape3D.Key
                        Else
                            shapekey = shape.Key
                        End If
                        ' When the keys match, nothing more happens and the tooltip stays in place
                        ' without being re-shown; a different key hides it and clears Tag so the
                        ' block below rebuilds the text.
                        If DirectCast(_toolTip.Tag, SdoShape).Key <> shapekey Then
                            _toolTip.Hide(_sdoActivePage.Window)
                            _toolTip.Tag = Nothing
                        End If
                    End If

                    ' Text is built only when no shape is remembered: on the first hover, after a
                    ' key change above, or after the final branch cleared it.
                    If _toolTip.Tag Is Nothing Then
                        Dim msg As String = String.Empty
                        'パーティクルオブジェクト用中心座標
                        Dim location As Point
                        ' The same precedence test used for the key comparison picks which hit
                        ' anchors the tooltip.
                        If shape3D IsNot Nothing AndAlso (TypeOf (shape3D.Tag) Is GlobalModule.ERROR_INFORMATION OrElse shape Is Nothing) Then
                            ' The anchor is the horizontal midpoint of the shape's bounding
                            ' rectangle at its Y1 edge, converted to device coordinates; for
                            ' example, X1 = 100 and X2 = 300 give a world X of 200.
                            location = _sdoActivePage.ScreenDevice.GetDevicePoint(((shape3D.RectRegion.X1 + shape3D.RectRegion.X2) / 2), shape3D.RectRegion.Y1)
                        Else
                            location = _sdoActivePage.ScreenDevice.GetDevicePoint(((shape.RectRegion.X1 + shape.RectRegion.X2) / 2), shape.RectRegion.Y1)
                        End If
                        ' The anchor is shifted 15 pixels right and 15 pixels down from that
                        ' point.
                        location.Offset(15, 15)
                        Dim info1 As String = ""
                        ' Only an error record on the front-view shape takes this branch; every
                        ' other hit, including front-view shapes with other Tags, is described
                        ' through the page shape.
                        If shape3D IsNot Nothing AndAlso TypeOf (shape3D.Tag) Is GlobalModule.ERROR_INFORMATION Then
                            _toolTip.Tag = shape3D
                            Dim eInfo As GlobalModule.ERROR_INFORMATION = CType(shape3D.Tag, GlobalModule.ERROR_INFORMATION)
                            info1 = String.Empty
                            ' Only load-information errors produce text; any other error type
                            ' leaves info1 empty, so msg stays empty.
                            If eInfo.ErrorType = GlobalModule.ERROR_INFORMATION.ERROR_TYPE.LoadInfomation Then
                                Dim format06 As String = ResourceUtility.GetInstance().GetString("D0077M0013")
                                Dim tStr As String = String.Empty
                                ' tStr joins the localized names of the flagged load items with ",
                                ' "; for example, if only the required-cooling and heating-loads
                                ' flags are set, it holds the first and third names separated by
                                ' one comma.
                                If eInfo.LS_RequiredCooling Then tStr += ResourceUtility.GetInstance().GetString("D0024F0007")
                                If eInfo.LS_Sensible Then
                                    If tStr <> String.Empty Then tStr += ", "
                                    tStr += ResourceUtility.GetInstance().GetString("D0005F0076")
                                End If
                                If eInfo.LS_HeatingLoads Then
                                    If tStr <> String.Empty Then tStr += ", "
                                    tStr += ResourceUtility.GetInstance().GetString("D0024F0008")
                                End If
                                ' The format string receives a line break as argument 0 and the
                                ' joined item list as argument 1.
                                info1 = String.Format(format06, vbCrLf, tStr)
                            End If
                            ' Unlike the object branch, this text is appended without removing a
                            ' leading line break.
                            msg = msg & info1
                        Else
                            ' Tag is set before the text is built, so even when a case below exits
                            ' early the shape counts as shown and is not examined again until the
                            ' pointer leaves it or moves to another key.
                            _toolTip.Tag = shape
                            ' The connection helper is built from the active system and is used by
                            ' several cases to total the capacity of indoor units connected below
                            ' a fitting.
                            Dim systemConnection As New TubingSystemConnection(_activeSystem)
                            Dim objectType As ObjectTypeKeys = 0
                            ' Tag was just set to shape, so this guard leaves objectType at 0 when
                            ' the page hit is Nothing.
                            If _toolTip.Tag IsNot Nothing Then objectType = GlobalModule.GetObjectType(shape.Tag)

                            ' The flag is read once, so every capacity case below applies the same
                            ' combined-format choice.
                            Dim isCNC As Boolean = _activeSystem.IsEur_SD_CNC

                            ' Each case appends lines that begin with vbCrLf, and the Finally
                            ' block strips the first two characters so the finished text has no
                            ' leading blank line.
                            info1 = String.Empty
                            ' Any exception raised while a case reads model data is swallowed by
                            ' the empty Catch, and whatever text was gathered before it is still
                            ' appended in Finally.
                            Try
                                Select Case objectType
                                    ' Outdoor units produce text only when the hovered unit has a
                                    ' master record.
                                    Case ObjectTypeKeys.室外機
                                        Dim no As OutdoorUnit = CType(shape.Tag, OutdoorUnit)
                                        If no IsNot Nothing AndAlso no.Master IsNot Nothing Then
                                            ' Without a set outdoor unit, only the hovered unit's
                                            ' own model name is shown. With one, the set's model
                                            ' name (which depends on the anti-corrosion setting)
                                            ' is followed by a heading line and one line for each
                                            ' outdoor unit that has a master.
                                            If _activeSystem.SetOutdoorUnit Is Nothing Then
                                                Dim info = String.Empty
                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & no.GetModelName()

                                                info1 += info
                                            Else
                                                Dim olModel = String.Empty
                                                olModel = _activeSystem.SetOutdoorUnit.ModelName(_activeSystem.AntiCorrosion)
                                                ' This line puts ":" directly before the model name
                                                ' with no space, unlike the single-unit form above.
                                                Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ":" & olModel
                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("DO001O0007")
                                                For Each ou As OutdoorUnit In _activeSystem.OutdoorUnits
                                                    If ou.Master IsNot Nothing Then
                                                        Dim unitText = _activeSystem.Document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
                                                        ' Elevations are stored in base units and are
                                                        ' converted to the document's display length unit
                                                        ' before formatting.
                                                        Dim ouElevation = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, ou.Elevation)

                                                        ' Each unit line gives the model name, then the
                                                        ' elevation with up to two decimals and the unit
                                                        ' text in parentheses; for example, an elevation of
                                                        ' 1.5 gives "(1.5" followed by the unit text and
                                                        ' ")".
                                                        info += vbCrLf & ou.GetModelName() & "(" & ouElevation.ToString("0.##") & unitText & ")"
                                                    End If
                                                Next
                                                info1 += info
                                            End If

                                        End If

                                    ' For indoor units, the model-name line is followed by
                                    ' rated-capacity lines whose source depends on the system
                                    ' kind, and then by the elevation.
                                    Case ObjectTypeKeys.室内機
                                        Dim io As IndoorUnit = CType(shape.Tag, IndoorUnit)
                                        If io IsNot Nothing AndAlso io.Master IsNot Nothing Then
                                            Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & io.Master.ModelName
                                            ' This starting value from the master's cooling
                                            ' capacity is replaced in each branch below before
                                            ' anything is printed.
                                            Dim value = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Refrigerant_Capacity, io.Master.CoolCapacity)
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                                Dim lcData As FixedDatas.LCDetailData = Nothing
                                                ' GetLCDetailData fills lcData by reference and
                                                ' returns whether a record was found for the
                                                ' master's key; when it returns False, no capacity
                                                ' line is added.
                                                If _activeSystem.GetLCDetailData(lcData, -1, io.Master.Key) Then
                                                    value = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Refrigerant_Capacity, lcData.CoolRated)
                                                    info += vbCrLf & ResourceUtility.GetInstance().GetString("D0005F0086") & ": " & value.ToString("0.00")
                                                End If
                                            ElseIf _activeSystem.IsIMS Then
                                                If _activeSystem.IMSCombination IsNot Nothing Then
                                                    ' For IMS systems the rated cooling value is looked
                                                    ' up by the indoor unit's own key rather than its
                                                    ' master's key, and only when a combination exists.
                                                    value = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Refrigerant_Capacity, _activeSystem.IMSCombination.IuRatedCools(io.Key))
                                                    info += vbCrLf & ResourceUtility.GetInstance().GetString("D0005F0086") & ": " & value.ToString("0.00")
                                                End If
                                            Else
                                                value = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Refrigerant_Capacity, io.Master.CoolCapacity)
                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0005F0086") & ": " & value.ToString("0.00")
                                                ' Only this last branch also shows the capacity
                                                ' code, with one or two decimals; for example, 2
                                                ' prints as "2.0" and 2.5 as "2.5".
                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0020F0078") & ": " & io.Master.CapacityCode.ToString("0.0#")
                                            End If
                                            ' The elevation is formatted with at most two
                                            ' decimals, so 3 prints as "3" and 2.5 as "2.5".
                                            value = _activeSystem.Document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, io.Elevation)
                                            info += vbCrLf & ResourceUtility.GetInstance().GetString("D0081F0022") & ": " & value.ToString("0.##")
                                            info1 += info
                                        End If
                                    ' For pipes, the tooltip is anchored at the mouse position
                                    ' plus 15 pixels on each axis, replacing the midpoint anchor
                                    ' computed above.
                                    Case ObjectTypeKeys.配管
                                        location = New Point(e.Location.X + 15, e.Location.Y + 15)
                                        Dim [to] As Tube = CType(shape.Tag, Tube)
                                        ' Diameters come from the tube's base pipe sizes: the
                                        ' liquid and gas lines are listed whenever base pipes
                                        ' exist, and the discharge line is inserted between them
                                        ' only for discharge-line tubes.
                                        If [to] IsNot Nothing AndAlso [to].BasePipes IsNot Nothing Then
                                            Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0048F0000") & " " & FixedDatas.GetPipeDiameterText(_activeSystem.Document, [to].BasePipes.Liquid, False)
                                            If [to].Type = GlobalModule.TubeTypes.DischargeLine Then
                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0048F0002") & " " & FixedDatas.GetPipeDiameterText(_activeSystem.Document, [to].BasePipes.Discharge, False)
                                            End If
                                            info += vbCrLf & ResourceUtility.GetInstance().GetString("D0048F0001") & " " & FixedDatas.GetPipeDiameterText(_activeSystem.Document, [to].BasePipes.Gaz, False)
                                            info1 += info
                                        End If

                                    ' For branches, the connected capacity is computed and shown
                                    ' only for VRF or FlexAir systems; the model-name line needs
                                    ' only a master.
                                    Case ObjectTypeKeys.分岐菅
                                        Dim branch As Branch = CType(shape.Tag, Branch)
                                        If branch IsNot Nothing AndAlso branch.Master IsNot Nothing Then
                                            Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & branch.Master.ModelName

                                            If _activeSystem.IsVRF OrElse _activeSystem.isFlexAir Then
                                                'VRFの場合、1mode File取得後に再計算を行わないためここで計算する必要がある。
                                                Dim cap As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(branch, Model.GlobalModule.CapacityKinds.Coll, Model.GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0#")

                                                ' The capacity text defaults to the Coll total
                                                ' formatted "0.0#" followed by ItemName. With CNC it
                                                ' becomes, for example, "12.5" & ItemName & "(3.6" &
                                                ' tonName & ")" using the Load_Cooling total. A kW
                                                ' master instead shows only the Load_Cooling total
                                                ' formatted "0.0" followed by tonName.
                                                If isCNC Then
                                                    Dim cncCapacity As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(branch, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                    cap = String.Format("{0}{1}({2}{3})", cap, ItemName, cncCapacity, tonName)
                                                Else
                                                    If branch.Master.IskW Then
                                                        cap = systemConnection.GetBottomConnectedIndoorUnitsCapacity(branch, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                        cap = cap & tonName
                                                    Else
                                                        cap += ItemName
                                                    End If
                                                End If

                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0085F0001") & cap
                                            End If

                                            info1 += info
                                        End If

                                        ' In LC and RAC systems whose first indoor unit is not a
                                        ' dummy, a branch without a master gets a fixed English
                                        ' hint line instead of model data.
                                        If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                            If _activeSystem.IndoorUnits.Any AndAlso Not _activeSystem.IndoorUnits.First.isDummy Then
                                                If branch IsNot Nothing AndAlso branch.Master Is Nothing Then
                                                    info1 &= vbCrLf & "Branchdata not found, please check [LCDetails] master."
                                                End If
                                            End If
                                        End If
                                    ' For flow selectors, multi-type masters show the model name
                                    ' and a connected-capacity line built as in the branch case;
                                    ' other masters show a single line under a different label.
                                    Case ObjectTypeKeys.電磁弁
                                        Dim flows As FlowSelector = CType(shape.Tag, FlowSelector)
                                        If flows IsNot Nothing AndAlso flows.Master IsNot Nothing Then
                                            If flows.Master.IsMulti Then
                                                info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & flows.Master.ModelName

                                                Dim cap As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(flows, Model.GlobalModule.CapacityKinds.Coll, Model.GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0#")
                                                If isCNC Then
                                                    Dim cncCapacity As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(flows, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                    cap = String.Format("{0}{1}({2}{3})", cap, ItemName, cncCapacity, tonName)
                                                Else
                                                    If flows.Master.IskW Then
                                                        cap = systemConnection.GetBottomConnectedIndoorUnitsCapacity(flows, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                        cap &= tonName
                                                    Else
                                                        cap &= ItemName
                                                    End If
                                                End If

                                                info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0085F0001") & cap
                                            Else
                                                info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0232") & ": " & flows.Master.ModelName
                                            End If

                                            ' Room details follow for any flow selector with a
                                            ' master: an unoccupied marker when no room is
                                            ' assigned and the flag is set, otherwise the room
                                            ' name with its R32 graph-area and area texts.
                                            If flows.Room Is Nothing Then
                                                If flows.RoomUnoccupied Then
                                                    info1 &= vbCrLf & "Room : Unoccupied"
                                                End If
                                            Else
                                                Dim Room = flows.Room.RoomName
                                                info1 += vbCrLf & Room & " GraphArea : " & flows.Room.R32Information.GraphAreaText
                                                info1 += vbCrLf & "Area(a) : " & flows.Room.R32Information.AreaText_A
                                                info1 += vbCrLf & "Area(b) : " & flows.Room.R32Information.AreaText_B
                                            End If
                                        End If

                                    ' Headers follow the branch case, except that capacity is
                                    ' computed only for VRF systems and not for FlexAir.
                                    Case ObjectTypeKeys.ヘッダー
                                        Dim header As HeaderJoint = CType(shape.Tag, HeaderJoint)
                                        If header IsNot Nothing AndAlso header.Master IsNot Nothing Then
                                            Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & header.Master.ModelName

                                            If _activeSystem.IsVRF Then
                                                'VRFの場合、1mode 再計算を行わないためここで計算する必要がある。
                                                Dim cap As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(header, Model.GlobalModule.CapacityKinds.Coll, Model.GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0#")

                                                If isCNC Then
                                                    Dim cncCapacity As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(header, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                    cap = String.Format("{0}{1}({2}{3})", cap, ItemName, cncCapacity, tonName)
                                                Else
                                                    If header.Master.IskW Then
                                                        cap = systemConnection.GetBottomConnectedIndoorUnitsCapacity(header, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                        cap = cap & tonName
                                                    Else
                                                        cap = cap & ItemName
                                                    End If
                                                End If

                                                info += vbCrLf & ResourceUtility.GetInstance().GetString("D0085F0001") & cap
                                            End If

                                            info1 += info
                                        End If
                                        ' This is the same LC/RAC missing-master hint as in the
                                        ' branch case.
                                        If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                            If _activeSystem.IndoorUnits.Any AndAlso Not _activeSystem.IndoorUnits.First.isDummy Then
                                                If header IsNot Nothing AndAlso header.Master Is Nothing Then
                                                    info1 &= vbCrLf & "Branchdata not found, please check [LCDetails] master."
                                                End If
                                            End If
                                        End If
                                    ' This type, and the two single-line types below, show one
                                    ' fixed localized line with no model data.
                                    Case ObjectTypeKeys.BpMpi
                                        info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0077M0014")
                                    Case ObjectTypeKeys.PMVキット
                                        ' PMV kits show the master's model name directly after the
                                        ' label, with no colon separator added.
                                        Dim Pmv As PmvKit = CType(shape.Tag, PmvKit)
                                        If Pmv IsNot Nothing AndAlso Pmv.Master IsNot Nothing Then
                                            info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0033F0045") & Pmv.Master.ModelName
                                        End If
                                    Case ObjectTypeKeys.ドレン
                                        info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0230")
                                    Case ObjectTypeKeys.Room
                                        info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("DO001O0008")

                                    Case ObjectTypeKeys.シャットオフバルブ
                                        ' TryCast yields Nothing when the Tag is not a
                                        ' ShutoffValve, so this case skips quietly, whereas the
                                        ' CType casts in other cases throw into the Catch.
                                        Dim Box As ShutoffValve = TryCast(shape.Tag, ShutoffValve)
                                        If Box IsNot Nothing AndAlso Box.Master IsNot Nothing Then
                                            Dim info = vbCrLf & ResourceUtility.GetInstance().GetString("D0001F0219") & ": " & Box.Master.Model
                                            ' The capacity text is built as in the branch case but
                                            ' regardless of system kind, and the room block then
                                            ' goes into the same info string.
                                            Dim cap As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(Box, Model.GlobalModule.CapacityKinds.Coll, Model.GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0#")
                                            If isCNC Then
                                                Dim cncCapacity As String = systemConnection.GetBottomConnectedIndoorUnitsCapacity(Box, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                cap = String.Format("{0}{1}({2}{3})", cap, ItemName, cncCapacity, tonName)
                                            Else
                                                If Box.Master.IskW Then
                                                    cap = systemConnection.GetBottomConnectedIndoorUnitsCapacity(Box, GlobalModule.CapacityKinds.Load_Cooling, GlobalModule.CoolHeatKeys.Notdef, Nothing).ToString("0.0")
                                                    cap = cap & tonName
                                                Else
                                                    cap = cap & ItemName
                                                End If
                                            End If

                                            info += vbCrLf & ResourceUtility.GetInstance().GetString("D0085F0001") & cap

                                            If Box.Room Is Nothing Then
                                                If Box.RoomUnoccupied Then
                                                    info &= vbCrLf & "Room : Unoccupied"
                                                End If
                                            Else
                                                Dim Room = Box.Room.RoomName
                                                info &= vbCrLf & Room & " GraphArea : " & Box.Room.R32Information.GraphAreaText
                                                info &= vbCrLf & "Area(a) : " & Box.Room.R32Information.AreaText_A
                                                info &= vbCrLf & "Area(b) : " & Box.Room.R32Information.AreaText_B
                                            End If

                                            info1 += info
                                        End If
                                    ' Text shapes are described only when they are grouped under a
                                    ' parent group shape whose Tag is a comment.
                                    Case ObjectTypeKeys.テキスト
                                        If shape.ParentShape IsNot Nothing AndAlso TypeOf (shape.ParentShape) Is SdoGroupShape Then
                                            ' In LC or RAC systems, comments owned by an indoor
                                            ' unit return at once; Tag stays set and no tooltip is
                                            ' shown for them.
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                                Dim comment As Model.Comment = TryCast(shape.ParentShape.Tag, Model.Comment)
                                                If (comment IsNot Nothing AndAlso TypeOf (comment.OwnerObject) Is Model.IndoorUnit) Then
                                                    Return
                                                End If
                                            End If
                                            If shape.ParentShape.Tag IsNot Nothing AndAlso TypeOf (shape.ParentShape.Tag) Is Model.Comment Then
                                                Dim com As Model.Comment = CType(shape.ParentShape.Tag, Model.Comment)
                                                ' Only corrected or rearranged-on-pipe comments list
                                                ' lines, one for each display option enabled in the
                                                ' document properties; the capabilities line also
                                                ' requires the Corrected status.
                                                If com.Status = CommentStatusKeys.Corrected OrElse
                                                    com.Status = CommentStatusKeys.RearrangedUnitOnPipe Then

                                                    Dim isShowCorrectedCapacity As Boolean = _activeSystem.OwnerCollection.Document.Properties.ShowCorrectedCapacity
                                                    Dim isShowRequiredCapacity As Boolean = _activeSystem.OwnerCollection.Document.Properties.ShowRquiredCapacity
                                                    Dim isShowCapabillities As Boolean = _activeSystem.OwnerCollection.Document.Properties.ShowCapabillities
                                                    Dim isShowRatedCapacity As Boolean = _activeSystem.OwnerCollection.Document.Properties.ShowRatedCapacity

                                                    If isShowCorrectedCapacity Then info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("D0039F0039")
                                                    If isShowRequiredCapacity Then info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("DO001O0009")
                                                    If isShowCapabillities AndAlso com.Status = CommentStatusKeys.Corrected Then info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("DO001O0010")
                                                    If isShowRatedCapacity Then info1 &= vbCrLf & ResourceUtility.GetInstance().GetString("DO001O0011")
                                                End If
                                            End If
                                        End If
                                    ' For risers, a label line gets a suffix for rise, middle or
                                    ' descent; any other riser type keeps only the label.
                                    Case ObjectTypeKeys.立ち管
                                        Dim Riser As Model.Riser = CType(shape.Tag, Model.Riser)
                                        If Riser IsNot Nothing Then
                                            info1 = info1 & vbCrLf & ResourceUtility.GetInstance().GetString("D0077M0015")
                                            Select Case Riser.Type
                                                Case Model.RISER_TYPE_ENUM.Rise
                                                    info1 = info1 & " " & ResourceUtility.GetInstance().GetString("D0077M0016")
                                                Case Model.RISER_TYPE_ENUM.Middle
                                                    info1 = info1 & " " & ResourceUtility.GetInstance().GetString("D0077M0017")
                                                Case Model.RISER_TYPE_ENUM.Descent
                                                    info1 = info1 & " " & ResourceUtility.GetInstance().GetString("D0077M0018")
                                            End Select
                                        End If
                                    ' Unrecognized types exit without showing anything; Finally
                                    ' still runs and appends to msg, but that text is then
                                    ' discarded.
                                    Case Else
                                        info1 += vbCrLf & "unknown"
                                        Exit Sub

                                End Select
                            Catch ex As Exception
                            Finally
                                ' The first two characters are the leading vbCrLf. The length
                                ' check skips text that is empty or only that line break, so for
                                ' example vbCrLf & "Model: X" becomes "Model: X".
                                If info1.Length > 2 Then
                                    msg += info1.Substring(2)
                                End If
                            End Try

                        End If

                        ' The shown text is kept in a field so that other members of the class can
                        ' read it.
                        _toolTipText = msg

                        ' The tooltip is shown on the page window at the anchor for
                        ' _toolTipShowTime milliseconds; when it hides on its own, Tag still
                        ' remembers the shape.
                        _toolTip.Show(msg, _sdoActivePage.Window, location, _toolTipShowTime)
                    End If
                Else
                    ' No tagged shape is under the pointer, so any tooltip is hidden and the shape
                    ' is forgotten, letting the next tagged hover build fresh text.
                    If _toolTip IsNot Nothing Then
                        _toolTip.Hide(_sdoActivePage.Window)
                        _toolTip.Tag = Nothing
                    End If
                End If

        End Select

    End Sub

#End Region

#End Region

#End Region

End Class
