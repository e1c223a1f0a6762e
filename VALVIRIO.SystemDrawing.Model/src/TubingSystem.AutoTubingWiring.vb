' Builds refrigerant tubing and control wiring for a tubing system, and groups the image shapes
' selected on the page into a control group or dissolves such groups. Indoor units and ventilators
' are read from the Tag of each selected image shape, wrapped as wiring targets and given one
' shared group name with a single Header and the rest as Follwer. Every group change ends with a
' redraw: SetControlWiringGroupKey redraws the wiring decoration, and ResetControlWiringGroupKey
' refreshes the wire and decoration of each tubing system it touched. The remaining helpers test
' whether a control wire's ends land on a multi controller, choose a wire colour by wire type, and
' unlink a branch from its tubes.
Imports System.Drawing.Drawing2D

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "プロパティ"
#End Region

#Region "自動配管"
    ''' <summary>
    ''' 自動配管
    ''' </summary>
    Public Sub AutoTubing(Optional FlwOptNoReset As Boolean = False)

        Dim atb As New AutoTubing(Me)

        ' Polygon shapes on the refrigerant tubing layer are collected only when Create reports
        ' success.
        If atb.Create(FlwOptNoReset) Then CollectPolygonShapes(_sdoPage.Shapes, GlobalModule.ReservedLayerKeys.RefrigerantTubing, Nothing, GlobalModule.InputModeTypes.冷媒配管)

        ' The wiring step does not depend on the tubing result: it runs even when Create returned
        ' False, and is skipped only when SeparateFloorManualWiringFlag is True.
        If SeparateFloorManualWiringFlag = True Then
        Else
            AutoControlWiring()
        End If

    End Sub
    ''' <summary>
    ''' 自動配線（個別制御を含む）
    ''' </summary>
    Public Sub AutoControlWiring()
        ' Any exception raised by the wiring is caught and discarded, so AutoTubing always returns
        ' normally and callers get no sign that wiring stopped partway.
        Try
            AutoControlWiringForMulti()
        Catch ex As Exception

        End Try
    End Sub


    Public Sub DrawWiringDecoration(Optional ByVal isReport As Boolean = False)
        ' A new AutoWiring is built for each call, and -1 is passed as the second argument, the
        ' same value AutoControlWiringForMulti gives to Create.
        Dim acw As New AutoWiring(Me)
        acw.DrawWiringDecoration(isReport, -1)
    End Sub
    ''' <summary>
    ''' 自動配線（複数）
    ''' </summary>
    Public Sub AutoControlWiringForMulti()
        Dim acw As New AutoWiring(Me)
        acw.Create(False, -1)

    End Sub
    ''' <summary>
    ''' 制御配線登録
    ''' </summary>
    Public Sub SetControlWiringGroupKey(Optional FlwOptNoReset As Boolean = False)

        'リスト取得
        Dim lstACW As New List(Of IAutoWiringTarget)
        ' Indoor units are held apart from the ventilators because the HWM branch below decides
        ' how they become wiring targets.
        Dim lstIU As New List(Of IndoorUnit)
        Dim sdoSelection As Belnedex.DrawingObjects.SdoShapeSelection = _sdoPage.Selection

        ' Only image shapes count; any other shape type in the selection is ignored, whatever its
        ' Tag holds.
        For Each shp As Belnedex.DrawingObjects.SdoShape In sdoSelection
            If shp.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf shp.Tag Is IndoorUnit Then
                Dim poIU As IndoorUnit = shp.Tag
                lstIU.Add(poIU)
            End If

            If shp.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf shp.Tag Is Ventilator Then
                Dim poVentilator As Ventilator = shp.Tag
                lstACW.Add(New AutoWiringTarget(Of Ventilator)(poVentilator))
            End If
        Next

        ' In the HWM case both lists go to SetControlWiringGroupKey_ForHWM, and the indoor units
        ' are not wrapped here; otherwise each indoor unit is wrapped directly as a target.
        If ErrorCheckClass.IsHWMTargetRegion() AndAlso IsExistHWM() Then
            SetControlWiringGroupKey_ForHWM(lstACW, lstIU)
        Else
            For Each indoorUnit As IndoorUnit In lstIU
                lstACW.Add(New AutoWiringTarget(Of IndoorUnit)(indoorUnit))
            Next indoorUnit
        End If


        'Master、Slave取得

        Dim strGpNAme As String = String.Empty

        If lstACW.Any Then

            ' Existing headers are visited by Pin.Y descending, then Pin.X ascending, and the
            ' first header with a non-empty GroupName supplies the group name while every later
            ' header is demoted to Follwer. For headers at (10,50), (30,50) and (5,20), the one at
            ' (10,50) keeps its role and name. A header with an empty name does not set strGpNAme,
            ' so it stays Header and the next header supplies the name.
            For Each autoWiringTarget In lstACW.Where(Function(item) item.GroupControl = GroupControlStats.Header).OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X)
                If String.IsNullOrEmpty(strGpNAme) Then
                    strGpNAme = autoWiringTarget.GroupName
                Else
                    autoWiringTarget.GroupControl = GroupControlStats.Follwer
                End If

            Next autoWiringTarget

            ' When no header supplied a name, a new group name is requested and a fresh header is
            ' chosen by Pin.X ascending, then Pin.Y descending, which is a different order from
            ' the header search. Of (5,20), (5,40) and (8,10), the target at (5,40) is chosen.
            If String.IsNullOrEmpty(strGpNAme) Then
                strGpNAme = Document.IndoorUnitGroups.AddNewName(String.Empty)
                Dim autoWiringTarget = (From item In lstACW Order By item.Shape.Pin.X, item.Shape.Pin.Y Descending).First
                autoWiringTarget.GroupControl = GroupControlStats.Header
                autoWiringTarget.GroupName = strGpNAme
            End If
            ' With FlwOptNoReset True, non-header targets keep their current name, role and
            ' devices, and only surplus headers were changed above. Otherwise every non-header
            ' joins the group as Follwer and loses its remote controllers, schedule timer and, for
            ' indoor units, its wireless sender.
            If FlwOptNoReset = False Then
                For Each autoWiringTarget As IAutoWiringTarget In lstACW.Where(Function(item) item.GroupControl <> GroupControlStats.Header)
                    autoWiringTarget.GroupControl = GroupControlStats.Follwer
                    autoWiringTarget.GroupName = strGpNAme
                    autoWiringTarget.RemoteControllers.Clear()

                    Dim poU As IndoorUnit = TryCast(autoWiringTarget.Shape.Tag, IndoorUnit)
                    If poU IsNot Nothing Then
                        poU.ScheduleTimer = Nothing
                        poU.WirelessSender = Nothing
                    End If
                    Dim poV As Ventilator = TryCast(autoWiringTarget.Shape.Tag, Ventilator)
                    If poV IsNot Nothing Then
                        poV.ScheduleTimer = Nothing
                    End If
                    Dim poE As ERVKit = TryCast(autoWiringTarget.Shape.Tag, ERVKit)
                    If poE IsNot Nothing Then
                        poE.ScheduleTimer = Nothing
                    End If

                Next autoWiringTarget

            End If
            ' Called only when indoor units were selected, even on the HWM path.
            If lstIU.Any Then AutoRoomWithin710mofLD(lstIU, Nothing)
        End If

        ' The decoration is redrawn even when nothing suitable was selected.
        DrawWiringDecoration()

    End Sub

    ''' <summary>
    ''' 制御配線登録解除
    ''' </summary>
    Public Sub ResetControlWiringGroupKey()
        'グループボス取得
        Dim lstTB As New List(Of TubingSystem)

        ' lstTB gathers each tubing system whose members change, without duplicates, so that each
        ' one is refreshed once at the end.
        Dim enumIU = (From item In _sdoPage.Selection Where item Is Nothing = False)
        Dim enum2 = (From item In enumIU Where item.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf item.Tag Is IndoorUnit)
        Dim enumMaster = (From item In enum2 Where DirectCast(item.Tag, IndoorUnit).GroupControl = GroupControlStats.Header)

        Dim autoGroupNameList As New List(Of String)

        ' A selected indoor unit that is a Header dissolves its whole group. Its indoor units,
        ' ventilators and ERV kits are fetched by group name, then filtered again on an exact
        ' GroupName match.
        If enumMaster.Any Then

            For Each shp As Belnedex.DrawingObjects.SdoShape In enumMaster

                Dim indoorUnit As IndoorUnit = CType(shp.Tag, IndoorUnit)

                If lstTB.Contains(indoorUnit.TubingSystem) = False Then
                    lstTB.Add(indoorUnit.TubingSystem)
                End If


                Dim enumerIU = (From item In Document.IndoorUnitGroups.GetIndoorUnitList(indoorUnit.GroupName, -1) Where item.GroupName = indoorUnit.GroupName).ToList()
                Dim enumerVT = (From item In Document.IndoorUnitGroups.GetVentilatorList(indoorUnit.GroupName, -1) Where item.GroupName = indoorUnit.GroupName).ToList()
                Dim enumerEV = (From item In Document.IndoorUnitGroups.GetERVKitList(indoorUnit.GroupName, -1) Where item.GroupName = indoorUnit.GroupName).ToList()

                'グループナンバーをクリア
                For Each indoorUnitFollower As IndoorUnit In enumerIU

                    ' Only followers lose their remote controllers, wireless sender and schedule
                    ' timer. The header keeps them, although it is turned Individual below like
                    ' every member.
                    If indoorUnitFollower.GroupControl = GroupControlStats.Follwer Then
                        '登録済のリモコンをクリア
                        indoorUnitFollower.RemoteControllers.Clear()
                        indoorUnitFollower.WirelessSender = Nothing
                        indoorUnitFollower.ScheduleTimer = Nothing
                    End If

                    ' Clearing the centralised address is followed by UpdateControllerAddress so
                    ' the cleared address is applied for that unit.
                    indoorUnitFollower.GroupName = String.Empty
                    indoorUnitFollower.GroupControl = GroupControlStats.Individual
                    indoorUnitFollower.Address.CentralizationAddress = String.Empty
                    CentralControl.UpdateControllerAddress(indoorUnitFollower)

                    ' A DX kit's included remote controller is added back after the reset. When
                    ' the document's AgeNumber is 0, it is added only if the controller's
                    ' AgeNumber is also 0; when Document is Nothing or its AgeNumber is non-zero,
                    ' it is always added.
                    Dim ia As FixedIndoorUnit = indoorUnitFollower.Master(False)
                    If ia IsNot Nothing AndAlso ia.IncludeRemoteController IsNot Nothing AndAlso ia.IsDxKit Then
                        Dim fRCtr As FixedRemoteController = ia.IncludeRemoteController

                        If fRCtr IsNot Nothing Then
                            If (Me.Document IsNot Nothing) AndAlso (Me.Document.AgeNumber = 0) Then
                                If (fRCtr.AgeNumber = 0) Then
                                    indoorUnitFollower.RemoteControllers.Add(fRCtr)
                                End If
                            Else
                                indoorUnitFollower.RemoteControllers.Add(fRCtr)
                            End If
                        End If
                    End If

                    If lstTB.Contains(indoorUnitFollower.TubingSystem) = False Then
                        lstTB.Add(indoorUnitFollower.TubingSystem)
                    End If

                Next indoorUnitFollower
                For Each ventilator As Ventilator In enumerVT
                    ventilator.GroupName = String.Empty
                    ventilator.GroupControl = GroupControlStats.Individual
                    ventilator.Address.CentralizationAddress = String.Empty
                    CentralControl.UpdateControllerAddress(ventilator)
                    If lstTB.Contains(ventilator.OwnerCollection.TubingSystem) = False Then
                        lstTB.Add(ventilator.OwnerCollection.TubingSystem)
                    End If
                Next ventilator

                For Each erv As ERVKit In enumerEV
                    erv.GroupName = String.Empty
                    erv.GroupControl = GroupControlStats.Individual
                    erv.Address.CentralizationAddress = String.Empty
                    CentralControl.UpdateControllerAddress(erv)
                    If lstTB.Contains(erv.OwnerCollection.TubingSystem) = False Then
                        lstTB.Add(erv.OwnerCollection.TubingSystem)
                    End If
                Next erv

            Next shp
        Else
            'リモコン以外は解除
            For Each shp In _sdoPage.Selection.Where(Function(item) item.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso
                                                         item.Tag IsNot Nothing AndAlso
                                                         TypeOf (item.Tag) Is IndoorUnit)

                ' Without a selected header, selected indoor units keep their group name and role
                ' here and lose only their devices and centralised address. The final loop below
                ' clears group membership for those that are not Individual.
                Dim indoorUnit As IndoorUnit = CType(shp.Tag, IndoorUnit)

                indoorUnit.RemoteControllers.Clear()
                indoorUnit.WirelessSender = Nothing
                indoorUnit.ScheduleTimer = Nothing
                indoorUnit.Address.CentralizationAddress = String.Empty
                CentralControl.UpdateControllerAddress(indoorUnit)

                Dim ia As FixedIndoorUnit = indoorUnit.Master(False)
                If ia IsNot Nothing AndAlso ia.IncludeRemoteController IsNot Nothing AndAlso ia.IsDxKit Then
                    Dim fRCtr As FixedRemoteController = ia.IncludeRemoteController

                    If fRCtr IsNot Nothing Then
                        If (Me.Document IsNot Nothing) AndAlso (Me.Document.AgeNumber = 0) Then
                            If (fRCtr.AgeNumber = 0) Then
                                indoorUnit.RemoteControllers.Add(fRCtr)
                            End If
                        Else
                            indoorUnit.RemoteControllers.Add(fRCtr)
                        End If
                    End If
                End If

            Next shp
        End If

        ' A selected ventilator header dissolves only its ventilator group; indoor units and ERV
        ' kits sharing the name are not fetched here.
        Dim enum3 = (From item In _sdoPage.Selection Where item.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf item.Tag Is Ventilator)
        Dim enum4 = (From item In enum3 Where DirectCast(item.Tag, Ventilator).GroupControl = GroupControlStats.Header)
        If enum4.Any Then
            For Each shp As Belnedex.DrawingObjects.SdoShape In enum4

                Dim ventilator As Ventilator = CType(shp.Tag, Ventilator)

                Dim enumerVT = (From item In Document.IndoorUnitGroups.GetVentilatorList(ventilator.GroupName, -1) Where item.GroupName = ventilator.GroupName).ToList()

                For Each v As Ventilator In enumerVT
                    v.GroupName = String.Empty
                    v.GroupControl = GroupControlStats.Individual
                    v.Address.CentralizationAddress = String.Empty
                    CentralControl.UpdateControllerAddress(v)
                    If lstTB.Contains(v.OwnerCollection.TubingSystem) = False Then
                        lstTB.Add(v.OwnerCollection.TubingSystem)
                    End If
                Next v

            Next shp
        End If

        ' This final pass resets any selected indoor unit or ventilator still grouped, which
        ' covers followers selected without their header. Members already reset above are skipped
        ' by the Individual check.
        For Each shp As Belnedex.DrawingObjects.SdoShape In _sdoPage.Selection
            If shp.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf shp.Tag Is IndoorUnit Then

                Dim indoorUnit As IndoorUnit = CType(shp.Tag, IndoorUnit)

                If indoorUnit.GroupControl = GroupControlStats.Individual Then Continue For


                indoorUnit.GroupName = String.Empty
                indoorUnit.GroupControl = GroupControlStats.Individual
                indoorUnit.Address.CentralizationAddress = String.Empty
                CentralControl.UpdateControllerAddress(indoorUnit)
                If lstTB.Contains(indoorUnit.TubingSystem) = False Then
                    lstTB.Add(indoorUnit.TubingSystem)
                End If

            End If

            If shp.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso TypeOf shp.Tag Is Ventilator Then

                Dim ventilator As Ventilator = CType(shp.Tag, Ventilator)

                If ventilator.GroupControl = GroupControlStats.Individual Then Continue For

                ventilator.GroupName = String.Empty
                ventilator.GroupControl = GroupControlStats.Individual
                ventilator.Address.CentralizationAddress = String.Empty
                CentralControl.UpdateControllerAddress(ventilator)
                If lstTB.Contains(ventilator.OwnerCollection.TubingSystem) = False Then
                    lstTB.Add(ventilator.OwnerCollection.TubingSystem)
                End If
            End If


        Next shp

        'グループ番号を機内に再登録
        AutoWiring.RemoveNousedGroupNames(Document, False)

        ' Refreshing comes after RemoveNousedGroupNames, so it runs once all names have been
        ' cleared and each affected tubing system is redrawn once.
        For Each tb As TubingSystem In lstTB
            tb.Drawing.RefreshControlWire()
            tb.Drawing.RefreshControlWiringDecoration()
        Next tb

    End Sub

    ''' <summary>
    ''' 制御配線登録解除（1件）
    ''' </summary>
    ''' <param name="indoorUnit"></param>
    Private Sub ResetControlWiringGroupKeySetDefaultRemoteContoller(ByRef indoorUnit As IndoorUnit)

    End Sub


#End Region

#Region "制御配線接続系データ取得"
    ''' <summary>
    ''' 制御線（派生）がインドアユニットに接続されているかを判断する関数
    ''' </summary>
    ''' <param name="wire"></param>
    ''' <returns></returns>
    Public Function IsConnectedControler(wire As ControlWire) As Boolean

        ' Both ends of the wire are tested: the first vertex, then the last. A wire with a single
        ' vertex tests the same point twice.
        Dim isCon As Boolean = False

        For i = 0 To 1

            Dim pos As Belnedex.DrawingObjects.SdoPoint

            If i = 0 Then
                pos = wire.Shape.Vertexes.Item(0)
            Else
                pos = wire.Shape.Vertexes.Item(wire.Shape.Vertexes.Count - 1)
            End If

            ' The lookup searches image shapes on any layer at the end point, passing 1.0 as the
            ' last argument.
            Dim shp As Belnedex.DrawingObjects.SdoShape = SearchSdoShapeEx(SdoPage, pos, GlobalModule.ReservedLayerKeys.None, Belnedex.DrawingObjects.SdoShapeTypes.イメージ, Nothing, 1.0)

            If shp IsNot Nothing AndAlso shp.Tag IsNot Nothing Then
                Dim oType As ObjectTypeKeys = GetObjectType(shp.Tag)
                '内機への配線の場合
                If oType = ObjectTypeKeys.マルチコントローラ Then
                    ' One matching end is enough, so the loop stops at the first multi controller
                    ' found.
                    isCon = True
                    Exit For
                End If
            End If
        Next i

        Return isCon

    End Function

    ''' <summary>
    ''' 制御線の色取得
    ''' </summary>
    ''' <param name="wire"></param>
    ''' <returns></returns>
    Public Function GetControlWireColor(wire As ControlWire) As System.Drawing.Color

        Dim result As System.Drawing.Color

        ' Each wire type maps to its colour in SpgDrawingConfig; unlisted types get the same
        ' colour as U1U2.
        Select Case wire.Type
            Case GlobalModule.ControlWireTypeKeys.U1U2
                result = GlobalModule.SpgDrawingConfig.ControlWire

            Case GlobalModule.ControlWireTypeKeys.U3U4
                result = GlobalModule.SpgDrawingConfig.ControlWire_U3U4

            Case GlobalModule.ControlWireTypeKeys.U5U6
                result = GlobalModule.SpgDrawingConfig.ControlWire_U5U6

            Case GlobalModule.ControlWireTypeKeys.RS485
                result = GlobalModule.SpgDrawingConfig.ControlWire_RS485

            Case GlobalModule.ControlWireTypeKeys.シリアル

                ' Besides choosing a colour, a serial wire is restyled to a dashed line, but only
                ' when its shape carries a Tag.
                If wire.Shape.Tag IsNot Nothing Then
                    wire.Shape.LineStyle = DashStyle.Dash
                End If
                result = GlobalModule.SpgDrawingConfig.ControlWire_シリアル
            Case Else
                result = GlobalModule.SpgDrawingConfig.ControlWire
        End Select

        Return result

    End Function
#End Region

#Region "接続情報"
    ''' <summary>
    ''' Unlinking is two-sided, and each side is walked before it is cleared, since clearing first
    ''' would leave nothing to walk. For every Tube on the branch's input side the tube's whole
    ''' OutItems list is emptied, not only its link to this branch; likewise the InItems of output
    ''' tubes. Connected items that are not Tube instances keep their own links.
    ''' </summary>
    Public Sub BranchConnectionClear(br As Branch)

        For Each c In br.InItems

            If TypeOf c Is Tube Then
                DirectCast(c, Tube).OutItems.Clear()
            End If

        Next

        br.InItems.Clear()

        For Each c In br.OutItems

            If TypeOf c Is Tube Then
                DirectCast(c, Tube).InItems.Clear()
            End If

        Next
        br.OutItems.Clear()

    End Sub

#End Region

End Class
