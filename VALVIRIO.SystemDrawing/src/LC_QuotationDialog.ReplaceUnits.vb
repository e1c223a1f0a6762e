' Writes the quotation dialog's choices back to the active tubing system and redraws the affected
' indoor unit shapes. SaveData drives the flow: it settles the change state, stores system
' attributes and pipe lengths, then either rebuilds the indoor units from scratch (split type
' change) or swaps their model in place (indoor unit change). Both paths get the remote
' controllers, wireless sender and ceiling panel or accessory from GetParts. Both give controllers
' only to the independent or master unit. Both use helpers that delete a unit's shape together
' with the comments it owns. The remaining methods fill summary labels from resource keys and
' build a remote controller display string.
Option Explicit On
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.TextTools
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.UnitPropertiesCreator
Imports VALVIRIO.SystemDrawing.Model.ConnectionStatusChecker
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.PhysicalUnitType
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.ReservedLayerKeys
Imports VALVIRIO.SystemDrawing.Model.ObjectTypeKeys
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats
Imports VALVIRIO.SystemDrawing.Model.OutdoorRudeNetworks
Imports VALVIRIO.SystemDrawing.Model.GlobalSettings

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

#Region "Member Variables"

    'データ保持領域(UI用)
    '呼び出し元でのレコード更新状態

    Private Sub RemoveComments(ByVal activeTS As TubingSystem, ByVal comments As List(Of Comment))
        ' An empty or missing list, system or page makes this a no-op; nothing is removed from the
        ' system's comment collection in that case.
        If activeTS Is Nothing OrElse _
            activeTS.SdoPage Is Nothing OrElse _
            comments Is Nothing OrElse _
                (comments IsNot Nothing AndAlso comments.Any = False) Then
            Exit Sub
        End If

        Dim sdoPage = activeTS.SdoPage

        If sdoPage Is Nothing Then : Exit Sub : End If

        ' The loop removes each comment from activeTS.Comments, so callers pass a separate list
        ' built by a query; passing activeTS.Comments itself would modify the list being
        ' enumerated.
        For Each cmnt In comments
            If cmnt.Shape IsNot Nothing Then
                ' The lead line reference is cleared only when its removal succeeds, while the
                ' text and image shapes are removed regardless of the result. A comment without a
                ' shape is still dropped from the system's collection.
                If SafelyRemoveShape(sdoPage.Shapes, cmnt.LeadLine) Then
                    cmnt.LeadLine = Nothing
                End If
                SafelyRemoveShape(sdoPage.Shapes, cmnt.Shape)
                SafelyRemoveShape(sdoPage.Shapes, cmnt.ImageShape)
            End If
            activeTS.Comments.Remove(cmnt)
        Next
    End Sub

    '室外機削除処理
    Private Sub RemoveOduShape(ByVal activeTS As TubingSystem, ByVal odu As OutdoorUnit)
        If activeTS Is Nothing OrElse odu Is Nothing Then : Exit Sub : End If
        Dim sdoPage = activeTS.SdoPage

        If sdoPage Is Nothing Then : Exit Sub : End If

        Dim targetComments As New List(Of Comment)
        ' Owning comments are matched by reference identity and copied into a new list, because
        ' RemoveComments changes activeTS.Comments while it loops.
        targetComments.AddRange(From cmnt In activeTS.Comments Where cmnt.OwnerObject Is odu)
        RemoveComments(activeTS, targetComments)

        SafelyRemoveShape(sdoPage.Shapes, odu.Shape)
    End Sub

    '室内機削除処理
    Private Sub RemoveIduShape(ByVal activeTS As TubingSystem, ByVal idu As IndoorUnit)
        If idu Is Nothing OrElse activeTS Is Nothing Then : Exit Sub : End If

        Dim sdoPage = activeTS.SdoPage

        If sdoPage Is Nothing Then : Exit Sub : End If

        '指定されたIDUに関連するコメントを削除
        Dim targetComments As New List(Of Comment)
        targetComments.AddRange(From cmnt In activeTS.Comments Where cmnt.OwnerObject Is idu)
        RemoveComments(activeTS, targetComments)

        '指定されたIDUの図形を削除
        SafelyRemoveShape(sdoPage.Shapes, idu.Shape)

    End Sub

    '全室内機削除処理
    Private Sub RemoveIduShapes(ByVal activeTS As TubingSystem)
        ' Only units that currently have a shape are visited; the units stay in the collection, so
        ' RemakeIndoorUnits clears them itself afterwards.
        For Each idu In activeTS.IndoorUnits.Where(Function(rowIdu) rowIdu.Shape IsNot Nothing)
            RemoveIduShape(activeTS, idu)
        Next
    End Sub

    '室内機再生成（デフォルト）処理
    Private Sub RemakeIndoorUnits(ByVal dtMngr As DataManeger, ByVal activeTS As TubingSystem, ByVal fxIdu As FixedIndoorUnit, ByVal splitType As LCType)
        If activeTS Is Nothing OrElse fxIdu Is Nothing Then : Exit Sub : End If

        Dim remoteControllers As New List(Of FixedRemoteController)
        Dim scheduleTimer As FixedCentralController = Nothing
        Dim wirelessSender As FixedRemoteController = Nothing
        Dim ceilingPanel As FixedIndoorUnit_Option = Nothing

        ' The four holders are filled by reference; the Boolean result is not checked, so on early
        ' failure they keep an empty list and Nothing values.
        GetParts(dtMngr, activeTS, remoteControllers, scheduleTimer, wirelessSender, ceilingPanel)

        '既存室内機の削除
        RemoveIduShapes(activeTS)
        ' Shapes and owned comments are removed first, while the unit objects are still reachable,
        ' and only then is the collection emptied.
        activeTS.IndoorUnits.Clear()
        ' The numeric value of splitType is used as the unit count, e.g. a value of 3 creates
        ' three units whose Order is 1, 2 and 3, since Order is read from Count right after each
        ' Add.
        For i As Integer = 1 To CInt(splitType)
            Dim idu As IndoorUnit = activeTS.IndoorUnits.Add() 'CustomIduを作成時に室内機が追加されるのでここでは膨らますのみ
            idu.Master(False) = fxIdu
            idu.MasterDivision = fxIdu.Division
            idu.Order = activeTS.IndoorUnits.Count
            idu.IsAutomaticElevation = True
        Next

        '室内機の内、左上の台数を選択する
        Dim masterIdu As IndoorUnit = Nothing
        ' The check guards against splitType converting to zero or less, in which case no unit is
        ' created and none can be chosen as master.
        Dim findIdu As Boolean = (activeTS.IndoorUnits IsNot Nothing AndAlso activeTS.IndoorUnits.Count > 0)

        'リモコンを左上に配置
        Select Case splitType
            ' One unit is marked independent; for twin, triple or quad the first unit becomes
            ' master. Any other LCType leaves masterIdu Nothing, so the loop below turns every
            ' unit into a follower.
            Case LCType.Single
                If findIdu Then
                    masterIdu = activeTS.IndoorUnits.ItemAt(0)
                    masterIdu.GroupControl = GroupControlStats.Independent
                End If

            Case LCType.Twin, LCType.Triple, LCType.Quads
                If findIdu = True Then
                    masterIdu = activeTS.IndoorUnits.ItemAt(0)
                    masterIdu.GroupControl = GroupControlStats.MasterUnit
                End If

        End Select

        If masterIdu IsNot Nothing Then
            ' Controllers are attached only when CheckIncludeRmc allows it, but the schedule timer
            ' and wireless sender are assigned to the master unit either way.
            If Me.CheckIncludeRmc(masterIdu) = True Then

                masterIdu.RemoteControllers.AddRange(remoteControllers)

            End If
            masterIdu.ScheduleTimer = scheduleTimer
            masterIdu.WirelessSender = wirelessSender

            ' The option is routed by category: a ceiling panel goes into the CeilingPanel slot,
            ' while filter and kuchikomi boxes go into the accessory list; other categories are
            ' ignored.
            If ceilingPanel IsNot Nothing Then
                Select ceilingPanel.CategoryKey
                    Case FixedIndoorUnit_Option.IduOptionCategoryKeys.CeilingPanel
                        masterIdu.CeilingPanel = ceilingPanel
                    Case FixedIndoorUnit_Option.IduOptionCategoryKeys.FilterBox, FixedIndoorUnit_Option.IduOptionCategoryKeys.KuchikomiBox
                        masterIdu.Accessories.Add(ceilingPanel)
                End Select
            End If

        End If

        'リモコン、台数、パネル取り付けは左上以外をfollowerに (チェックするか？)
        For Each idu As IndoorUnit In activeTS.IndoorUnits
            ' Every non-master unit is reset to follower with no controllers, timer or sender. The
            ' same panel or accessory is then reapplied, so all units share it but only the master
            ' holds controllers.
            If masterIdu Is Nothing OrElse idu.Key <> masterIdu.Key Then
                idu.GroupControl = GroupControlStats.Follower
                idu.RemoteControllers.Clear()
                idu.ScheduleTimer = Nothing
                idu.WirelessSender = Nothing
                idu.CeilingPanel = Nothing
                idu.Accessories.Clear()
                If ceilingPanel IsNot Nothing Then
                    Select ceilingPanel.CategoryKey
                        Case FixedIndoorUnit_Option.IduOptionCategoryKeys.CeilingPanel
                            idu.CeilingPanel = ceilingPanel
                        Case FixedIndoorUnit_Option.IduOptionCategoryKeys.FilterBox, FixedIndoorUnit_Option.IduOptionCategoryKeys.KuchikomiBox
                            idu.Accessories.Add(ceilingPanel)
                    End Select
                End If
            End If
        Next

        '再描画
        activeTS.SdoPage.Draw()
    End Sub

    ''' <summary>
    ''' Returns False only when the model has a nonzero IncludeRemoteControllerKey, the unit already
    ''' has controllers, and the first one's key equals it. For example, key 12 with a first
    ''' controller keyed 12 gives False; a unit with no controllers gives True.
    ''' </summary>
    Private Function CheckIncludeRmc(ByVal chkIu As IndoorUnit) As Boolean
        CheckIncludeRmc = True
        If chkIu.Master(False) IsNot Nothing AndAlso chkIu.Master(False).IncludeRemoteControllerKey <> 0 AndAlso chkIu.RemoteControllers.Any = True Then
            Dim rmc As FixedRemoteController = chkIu.RemoteControllers.First()

            If chkIu.Master(False).IncludeRemoteControllerKey = rmc.Key Then
                CheckIncludeRmc = False
            End If
        End If

    End Function

    ''' <summary>
    ''' 使用する部品（リモコン、天吊パネル）の取得
    ''' </summary>
    Private Function GetParts(ByVal dtMngr As DataManeger, ByVal activeTS As TubingSystem, ByRef remoteControllers As List(Of FixedRemoteController), ByRef scheduleTimer As FixedCentralController, ByRef wirelessSender As FixedRemoteController, ByRef ceilingPanel As FixedIndoorUnit_Option) As Boolean
        If activeTS Is Nothing Then : Return False : End If
        If dtMngr Is Nothing Then : Return False : End If


        ' Each part is read from the data manager's current selection; sender and receiver are
        ' discarded when they are not flagged as wireless.
        Dim wrrc As FixedRemoteController = dtMngr.GetUsedWiredRMC()
        Dim wlsd As FixedRemoteController = dtMngr.GetUsedWirelessSender()
        If wlsd IsNot Nothing Then
            If wlsd.IsWireless = False Then : wlsd = Nothing : End If
        End If
        Dim wlrc As FixedRemoteController = dtMngr.GetUsedWirelessReceiver()
        If wlrc IsNot Nothing Then
            If wlrc.IsWireless = False Then : wlrc = Nothing : End If
        End If

        Dim ceilPanel As FixedIndoorUnit_Option = dtMngr.GetUsedCeilingPanel()

        Dim masterRmc As FixedRemoteController = Nothing
        Dim subRmc As FixedRemoteController = Nothing '同時制御（両方使用）の場合のSub
        Dim followerRmc As FixedRemoteController = Nothing 'Followerの場合リソースに追加する
        Dim schdlTmr As FixedCentralController = Nothing
        Dim ceilgPnl As FixedIndoorUnit_Option = Nothing
        Dim resourceRmcs As New List(Of FixedRemoteController)

        ' Wireless with a receiver uses the receiver as main controller and the sender as
        ' secondary. Wireless without a receiver uses the sender as main controller only when its
        ' ExceptKey is 0. Wired mode uses the wired controller alone.
        If activeTS.LC_UseWireless = True Then
            If wlrc Is Nothing Then
                '受信機がない場合はリモコンを取得しない
                If wlsd IsNot Nothing AndAlso wlsd.ExceptKey = 0 Then
                    masterRmc = wlsd
                    subRmc = Nothing
                Else
                    masterRmc = Nothing
                    subRmc = Nothing
                End If
            Else
                masterRmc = wlrc
                subRmc = wlsd
                followerRmc = Nothing
            End If
        Else
            masterRmc = wrrc
            subRmc = Nothing
            followerRmc = Nothing
        End If

        ' The returned list holds at most the main controller here, because followerRmc is never
        ' set to anything in this method.
        If masterRmc IsNot Nothing Then
            resourceRmcs.Add(masterRmc)
            If followerRmc IsNot Nothing Then
                resourceRmcs.Add(followerRmc)
            End If
        End If

        ceilgPnl = ceilPanel

        ' A list supplied by the caller is reused: it is cleared and refilled rather than
        ' replaced, so the caller's reference sees the new contents.
        If remoteControllers Is Nothing Then
            remoteControllers = New List(Of FixedRemoteController)
        End If
        remoteControllers.Clear()
        remoteControllers.AddRange(resourceRmcs)
        scheduleTimer = schdlTmr
        wirelessSender = subRmc
        ceilingPanel = ceilgPnl
        Return True
    End Function

    '室内機置換処理
    Private Sub ReplaceIndoorUnits(ByVal activeTS As TubingSystem, ByVal dtMngr As DataManeger)
        ' Updates existing indoor units to the newly selected model, keeping their group roles and
        ' on-page positions.
        If activeTS Is Nothing OrElse dtMngr Is Nothing Then : Exit Sub : End If

        Dim newIdu As FixedIndoorUnit = dtMngr.GetUsedIndoorunit() '新しく選択された室内機モデル

        If Not newIdu Is Nothing Then

            ' With no existing units there is nothing to replace, so the full rebuild runs using
            ' the system's current LcType.
            If activeTS.IndoorUnits.Any() = False Then

                RemakeIndoorUnits(dtMngr, activeTS, newIdu, activeTS.LcType)
                Exit Sub

            End If

            Dim remoteControllers As New List(Of FixedRemoteController)
            Dim scheduleTimer As FixedCentralController = Nothing
            Dim wirelessSender As FixedRemoteController = Nothing
            Dim ceilingPanel As FixedIndoorUnit_Option = Nothing

            GetParts(dtMngr, activeTS, remoteControllers, scheduleTimer, wirelessSender, ceilingPanel)

            'ただし天吊パネルは新ModelのOPに含まれていたら継続適応可
            If ceilingPanel IsNot Nothing Then
                Select Case ceilingPanel.CategoryKey
                    Case FixedIndoorUnit_Option.IduOptionCategoryKeys.CeilingPanel
                        If newIdu.Panels Is Nothing Then
                            ceilingPanel = Nothing
                        ElseIf newIdu.Panels.Count = 0 Then
                            ceilingPanel = Nothing
                        End If
                    Case FixedIndoorUnit_Option.IduOptionCategoryKeys.FilterBox, FixedIndoorUnit_Option.IduOptionCategoryKeys.KuchikomiBox
                        If newIdu.Options.ContainsValue(ceilingPanel) = False Then
                            ceilingPanel = Nothing
                        End If
                End Select
            End If

            'Update前の室内機座標を取得
            Dim updatingUp As New Dictionary(Of IndoorUnit, SdoPoint)
            ' Pins are captured before the loop because RemoveIduShape deletes the shape they come
            ' from; units without a shape have no entry and get no new shape.
            updatingUp = (From idu In activeTS.IndoorUnits.GetIndoorUnits Where idu.Shape IsNot Nothing).ToDictionary(Function(row) row, Function(row) New SdoPoint(row.Shape.Pin.X, row.Shape.Pin.Y))

            For Each idu In activeTS.IndoorUnits

                ' The new model is set before the shape is rebuilt, because the new image name is
                ' read from idu.Master(False).
                idu.Master(False) = newIdu
                idu.MasterDivision = newIdu.Division
                'for Refresh
                '削除
                idu.RemoteControllers.Clear()
                idu.ScheduleTimer = Nothing
                idu.WirelessSender = Nothing
                idu.CeilingPanel = Nothing
                idu.Accessories.Clear()
                '登録
                If ceilingPanel IsNot Nothing Then
                    Select ceilingPanel.CategoryKey
                        Case FixedIndoorUnit_Option.IduOptionCategoryKeys.CeilingPanel
                            idu.CeilingPanel = ceilingPanel
                        Case FixedIndoorUnit_Option.IduOptionCategoryKeys.FilterBox, FixedIndoorUnit_Option.IduOptionCategoryKeys.KuchikomiBox
                            idu.Accessories.Add(ceilingPanel)
                    End Select
                End If
                '登録（図面用）
                If IsInclude(idu.GroupControl, GroupControlStats.Independent, GroupControlStats.MasterUnit) = True Then
                    If Me.CheckIncludeRmc(idu) = True Then
                        idu.RemoteControllers.AddRange(remoteControllers)
                        idu.ScheduleTimer = scheduleTimer
                        idu.WirelessSender = wirelessSender
                    End If
                End If

                ' The old shape and its owned comments are removed, and a new image shape for the
                ' new model is placed at the saved pin. Shape and unit are then linked both ways
                ' through Tag and Shape.
                If updatingUp.ContainsKey(idu) Then
                    Dim updatingPin As SdoPoint = Nothing
                    updatingPin = updatingUp(idu)

                    'remove old shape
                    RemoveIduShape(activeTS, idu)
                    Dim newIduShape = activeTS.SpgAddSdoImageShape(activeTS.SdoPage.Shapes, updatingPin, idu.Master(False).ImageName, ObjectTypeKeys.室内機, ReservedLayerKeys.IndoorUnits, False)
                    newIduShape.Tag() = idu
                    idu.Shape() = newIduShape
                    newIduShape.Refresh()
                End If


            Next

        End If


    End Sub

    '画面情報の保存
    Private Sub SaveData(ByVal btnType As ButtonType)

        'ButtonクリックでDialogが終了する状態を考慮.
        'クリック後は、DialogRecordsは暑くなっているのでそのままでは更新状態の判定が出来ない
        '更新チェックを実施
        Dim calculatedChangeState As ChangeStates = GetChangeState()

        ' The freshly computed state is stored before it is checked, since the dialog's records no
        ' longer show the change once a button has closed it.
        _changeState = calculatedChangeState

        If Me.ChangeState <> ChangeStates.none Then

            'Systemの属性を反映 ReadOnly
            _activeSystem.PipingPattern = PipingPattern.Not
            ' System attributes are written only when something changed; the system is marked
            ' custom with no piping pattern.
            _activeSystem.LcType = _dataManeger.GetUsedSplitType

            _activeSystem.IsCustom = True


            Dim selectAttribute As DataManeger.UCAttribute = _dataManeger.GetUsedAttribute()
            If selectAttribute IsNot Nothing Then
                _activeSystem.LCDetailsJPKey = selectAttribute.CustomIdu.Detail.Key
            End If


            _dataManeger.GetUsedLCDetail()
            '対応No.1 IntelliLC画面で、配管長を変更してもDB保存されない
            _activeSystem.ManualMainPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, GetNumValue(_mainPipeText, False))
            _activeSystem.ManualBranchngPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, GetNumValue(_brabchPipeText, False))
            _activeSystem.ManualIndoorUnitConnectPipeLength = _unitSet.UnitToBaseUnit(PhysicalUnitType.Length, GetNumValue(_indoorPipeText, False))


            '室外機の保存
            If IsOutdoorUnitChanged(_activeSystem, _dataManeger.GetUsedOutdoorunit) Then : RenewOutdoorUnit(_activeSystem, _dataManeger.GetUsedOutdoorunit) : End If

            '室内機モデルの更新処理
            Select Case Me.ChangeState

                ' Only one indoor path runs per save: a split type change rebuilds all units, an
                ' indoor unit change swaps the model in place, and other states leave the units
                ' alone.
                Case ChangeStates.SplitType
                    RemakeIndoorUnits(_dataManeger, _activeSystem, _dataManeger.GetUsedIndoorunit, _dataManeger.GetUsedSplitType)
                Case ChangeStates.IndoorUnit
                    ReplaceIndoorUnits(_activeSystem, _dataManeger)

            End Select

            'システム情報の更新処理
            If _activeSystem.OutdoorUnits.Any = True Then

                ' The property grids are refreshed from the typical outdoor unit's shape and are
                ' skipped when that unit has no shape.
                Dim oduShape As SdoShape = _activeSystem.OutdoorUnits.Typical.Shape
                If oduShape IsNot Nothing Then
                    UnitPropertiesCreator.RefreshSystemInformation(oduShape, _activeSystem, _root.MainWindow._unitPropertiesFlexGrid, _root.AppConfig.FirstRegiron)
                    AccessoriesCreator.RefreshSystemInformation(_activeSystem, _root.MainWindow._accessoriesFlexGrid, oduShape)

                End If

            End If

            '結線状態を最新化してください
            _activeSystem.Connection.RefreshConnections()

            '室外機に関連するコメントを削除
            Dim baseOdu As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
            Dim targetComments As New List(Of Comment)
            ' Comments owned by the typical outdoor unit are collected into a separate list before
            ' removal, for the same enumeration reason as in RemoveComments.
            targetComments.AddRange(From cmnt In _activeSystem.Comments Where cmnt.OwnerObject Is baseOdu)

            RemoveComments(_activeSystem, targetComments)

            _activeSystem.Drawing.RefreshInformationLayer(False, False)

        End If

    End Sub

    Private Sub SetSystemInformations()
        ' Name and division are shortened with SetEllipsis at a length of 30 before display.
        _systemName.Text = SetEllipsis(_activeSystem.SystemName, 30, False)
        _typeName.Text = SetEllipsis(_activeSystem.SystemDivision.DivisionName, 30, False)

        Dim acCode As String = String.Empty
        ' The power label key is chosen by phase; any other phase leaves the key empty.
        Select Case _phase
            Case PhaseKeys.Single

                acCode = "D0081F0035"

            Case PhaseKeys.Triple

                acCode = "D0081F0034"

        End Select

        _acPowerName.Text = getString(acCode)

        Dim cbCode As String = String.Empty

        If _differCombi = True Then
            cbCode = "D0081F0042"
        Else
            cbCode = "D0081F0041"
        End If

        _conbinationName.Text = getString(cbCode)

        Dim rcCode As String = String.Empty

        If _wireless = True Then
            rcCode = "D0081F0044"
        Else
            rcCode = "D0081F0043"
        End If

        _remoteName.Text = getString(rcCode)

        _otherSpec.Text = ""

        ''D0019 HeavyAnti/D0081F0002 COOLER ONLY はDB固定
        Dim coolOnly As Boolean = _coolOnly
        Dim stdrAnti As Boolean = _stdAnti
        Dim heavyAnti As Boolean = _hvyAnti
        Dim otherCode As String = String.Empty
        Dim antiCode As String = String.Empty

        ' Standard anti takes precedence over heavy anti when both flags are set.
        If stdrAnti = True Then
            antiCode = "D0001F0549"
        ElseIf heavyAnti = True Then
            antiCode = "D0019F0027"
        End If

        Dim lnk1 As String = String.Empty

        ' A separator is added only when the text already built is non-empty. For example,
        ' standard anti plus cool-only yields the anti text, then ", ", then the cool-only text;
        ' cool-only alone gets no leading comma.
        If String.IsNullOrEmpty(otherCode) Then
            lnk1 = ""
        Else
            lnk1 = ", "
        End If

        If String.IsNullOrEmpty(antiCode) = False Then
            otherCode += lnk1 + getString(antiCode)
        End If

        Dim ccCode As String = String.Empty

        If coolOnly = True Then : ccCode = "D0081F0002" : End If

        Dim lnk2 As String = String.Empty

        If String.IsNullOrEmpty(otherCode) Then
            lnk2 = ""
        Else
            lnk2 = ", "
        End If

        If String.IsNullOrEmpty(ccCode) = False Then
            otherCode += lnk2 + getString(ccCode)
        End If

        _otherSpec.Text = otherCode

    End Sub

    ''' <summary>
    ''' Returns the controller's model number only when the controller is visible and compatible
    ''' with the model; every other case returns an empty string.
    ''' </summary>
    Private Function GetRMCStatus(ByVal idu As FixedIndoorUnit, ByVal rmcKey As Integer, ByVal rmc As FixedRemoteController) As String
        Const DefRMC As String = "D0020F0045"
        Const RMCDisabledKey As String = "D0001F0037"
        Const RMCNoCompatible As String = "D0063M0226"

        Dim rtnStr As String = String.Empty
        Dim sbRmc As New System.Text.StringBuilder
        If idu Is Nothing Then : Return rtnStr : End If
        If idu.Division Is Nothing Then : Return rtnStr : End If
        If rmc Is Nothing Then
            sbRmc.Append(SetEllipsis(getString(DefRMC), 24, False))
            rtnStr = String.Empty
            Return rtnStr
        End If


        If rmc.HideFlag = True Then
            sbRmc.Append(getString(RMCDisabledKey))
        Else
            '整合性チェック
            '対象のRMCが室内機に関連付けされているか？
            Dim chkDivstn As FixedSystemDivision = Nothing
            If Not Me._activeSystem Is Nothing Then
                chkDivstn = Me._activeSystem.SystemDivision
            End If
            ' Compatibility is checked against the model's controller map for the active system's
            ' division when that map has entries. Otherwise it falls back to the division's
            ' RemoteControllersNew.
            If idu.RemoteControllers(chkDivstn).Count > 0 Then
                If idu.RemoteControllers(chkDivstn).ContainsKey(rmc.Key) = False Then
                    sbRmc.Append(getString(RMCNoCompatible))
                End If
            Else
                If idu.Division.RemoteControllersNew.ContainsKey(rmc.Key) = False Then
                    sbRmc.Append(getString(RMCNoCompatible))
                End If
            End If

        End If


        ' The builder acts only as a failure flag: any appended message turns the result into an
        ' empty string.
        If String.IsNullOrEmpty(sbRmc.ToString) = False Then
            rtnStr = String.Empty
        Else
            rtnStr = rmc.ModelNumber
        End If
        Return rtnStr
    End Function

#End Region

End Class
