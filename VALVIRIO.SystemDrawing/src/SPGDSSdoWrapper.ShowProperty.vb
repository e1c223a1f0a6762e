' Shows the settings dialog for one kind of drawing element and writes the result back into the
' active tubing system. The element kind comes from the passed item, from the passed editShape, or
' from the page selection after non-unit and non-piping shapes are stripped from it. For units,
' the dialog edits the collected unit list. OK copies the input into the units. Cancel rolls it
' back. Either way the unit images are redrawn and the _refresh* flags are raised for later
' recomputation. For LC or RAC systems, a change to one unit's master, room, fan speed or remote
' controller is carried over to the other units of the system. Document.NowShowProperty is True
' only while a dialog is open. The closing block runs AfterEditProcedure, refreshes the wiring
' decorations and redraws the page.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "ユニット情報を表示"

    ''' <summary>
    ''' オブジェクトの設定ダイアログを表示する
    ''' </summary>
    ''' <returns>True=プロパティを変更された/False=変更しなかった</returns>
    ''' <remarks></remarks>
    Public Function ShowProperty(Optional ByVal editShape As SdoShape = Nothing, Optional ByVal item As Object = Nothing) As Boolean
        ' Becomes True only when a dialog closes with OK, and that is the value the function
        ' returns.
        Dim _result As Boolean = False
        ' Starts as Cancel, so element kinds that open no dialog (the empty FLEXAIR/ENUM_PAC case,
        ' or a riser with no inlet tube) fall into the non-OK branch at the end.
        Dim dlgStatus As DialogResult = Windows.Forms.DialogResult.Cancel
        ' Nothing gives the enum's default value; the selection scan below treats
        ' ObjectTypeKeys.NONE as "no type seen yet".
        Dim objtype As ObjectTypeKeys = Nothing
        Dim objtypeSame As ObjectTypeKeys = Nothing
        ' Set only by the unit dialogs (outdoor, indoor, ventilator) on OK; it decides whether
        ' RefreshToolBox is raised at the end.
        Dim isUpdateToolBox As Boolean = False

        ' True means the system has no outdoor-side unit yet. For a large PAC system only the
        ' units in the Horizontal position are checked; otherwise the OutdoorUnits collection is
        ' checked.
        Dim m_isOutdoorUnitAllow As Boolean = True
        If _activeSystem.isLargePAC Then
            m_isOutdoorUnitAllow = Not _activeSystem.LargePACUnits(GlobalModule.LargePACSysPos.Horizontal).Units.Any
        Else
            m_isOutdoorUnitAllow = Not _activeSystem.OutdoorUnits.Any
        End If

        ' A system with no outdoor unit, no ventilator and no ERV kit gets a warning and no
        ' dialog. This check runs before the selection is touched, so the selection stays as it
        ' was.
        If m_isOutdoorUnitAllow AndAlso _activeSystem.Ventilators.Count = 0 AndAlso _activeSystem.ERVKits.Count = 0 Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0014"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Without an item, the element kind comes from the selection or from editShape. With an
        ' item, only OutdoorUnit and IndoorUnit are recognised; any other item leaves objtypeSame
        ' at its default, and no Case below matches it.
        If item Is Nothing Then
            If editShape Is Nothing Then
                Dim isRemovePiping As Boolean = False
                ' Strips every shape whose kind has no dialog here. Each pass removes at most one
                ' shape, then Exit For leaves the enumeration of the collection it just changed
                ' and the scan restarts. The loop ends after a pass that removes nothing.
                Do
                    isRemovePiping = False
                    For Each shape In _sdoActivePage.Selection
                        If shape.ShapeType = SdoShapeTypes.イメージ Then
                            ' The empty Case lines keep those kinds in the selection; only the
                            ' Case Else kinds are removed.
                            Select Case GlobalModule.GetObjectType(shape.Tag)
                                Case ObjectTypeKeys.室外機
                                Case ObjectTypeKeys.室内機
                                Case ObjectTypeKeys.全熱交換ユニット
                                Case ObjectTypeKeys.FLEXAIR内部室内機
                                Case ObjectTypeKeys.分岐菅
                                Case ObjectTypeKeys.ヘッダー
                                Case ObjectTypeKeys.電磁弁
                                Case ObjectTypeKeys.配管
                                Case ObjectTypeKeys.ELBOW
                                Case ObjectTypeKeys.立ち管
                                Case Else
                                    '配管・ダクトを削除
                                    _sdoActivePage.Selection.Remove(shape)
                                    ' Forces another pass of the outer Do loop, because the For
                                    ' Each was abandoned after the removal.
                                    isRemovePiping = True
                                    Exit For
                            End Select
                        Else
                            '配管を削除
                            _sdoActivePage.Selection.Remove(shape)
                            ' Non-image shapes are removed the same way, one per pass, with a
                            ' rescan afterwards.
                            isRemovePiping = True
                            Exit For
                        End If
                    Next
                Loop Until isRemovePiping = False

                '選択タイプが全て同一なら、objtypeは同一のタイプ
                For Each shape In _sdoActivePage.Selection
                    If shape.ShapeType = SdoShapeTypes.イメージ Then
                        If _activeSystem.GetShapeGroupUnitList(shape).Count > 1 Then
                            'ユニットグループの場合
                            objtypeSame = ObjectTypeKeys.Merge
                            Exit For
                        End If
                        objtype = GlobalModule.GetObjectType(shape.Tag)
                        ' The first image fixes the reference kind; a later image of the same kind
                        ' keeps it.
                        If objtypeSame = ObjectTypeKeys.NONE Then
                            objtypeSame = objtype
                        ElseIf objtype = objtypeSame Then
                        Else
                            '同一じゃない=複数選択している
                            objtypeSame = ObjectTypeKeys.Merge
                            Exit For
                        End If
                    Else
                        '基本入らないはず
                        _sdoActivePage.Selection.Remove(shape)
                    End If
                Next
            Else
                ' With editShape given, its Tag alone decides the kind and the selection is not
                ' examined.
                objtypeSame = GlobalModule.GetObjectType(editShape.Tag)
            End If

            ' Merge means a mixed or grouped selection, and no dialog is shown for it.
            If objtypeSame = ObjectTypeKeys.Merge Then
                '複数選択している、プロパティは表示しない。
                Return False
            ElseIf objtypeSame = ObjectTypeKeys.NONE And editShape Is Nothing Then
                _sdoActivePage.Draw()
                Return False
            Else
            End If
        ElseIf TypeOf item Is OutdoorUnit Then
            objtypeSame = ObjectTypeKeys.室外機
        ElseIf TypeOf item Is IndoorUnit Then
            objtypeSame = ObjectTypeKeys.室内機
        End If

        ' Picks the top-view or the other image variant each time ImageViewName is called below.
        Dim isTopView As Boolean = _activeSystem.Document.Properties.ShowTopView
        ' Set only by the piping dialogs (branch, header, valve, riser, tube). It drives the four
        ' refresh flags after the Select.
        Dim pipeDlgStatus As DialogResult = Windows.Forms.DialogResult.Cancel

        Select Case objtypeSame
            Case ObjectTypeKeys.室外機
                '室外機
                Dim imageShape As SdoImageShape =
                    CType(editShape, SdoImageShape)

                ' Filled only when editShape is Nothing. With editShape, the list stays empty and
                ' _aOutdoorUnitDialog must already hold a dialog, because only the editShape-less
                ' path creates one here.
                Dim ouList As New List(Of OutdoorUnit)
                If editShape Is Nothing Then
                    If item Is Nothing Then
                        ' Takes only the first unit of each selected shape's group. The check that
                        ' it is an OutdoorUnit skips any shape whose group is empty or holds a
                        ' different unit type.
                        For index As Integer = 0 To _sdoActivePage.Selection.Count - 1
                            Dim shape As SdoShape = _sdoActivePage.Selection.ItemAt(index)
                            Dim unitList As ArrayList = _activeSystem.GetShapeGroupUnitList(shape)
                            If unitList.Count > 0 AndAlso TypeOf unitList.Item(0) Is OutdoorUnit Then
                                '1ユニットのみ処理(ユニットグループの性質上処理する必要がない)
                                Dim ou As OutdoorUnit = DirectCast(unitList.Item(0), OutdoorUnit)
                                ouList.Add(ou)
                            End If
                        Next
                    Else
                        ouList.Add(CType(item, OutdoorUnit))
                    End If

                    ' Raised before the dialog is built and lowered after it is disposed; each
                    ' dialog branch below follows the same pairing.
                    Document.NowShowProperty = True

                    _aOutdoorUnitDialog = New OutdoorUnitProperty(_root, ouList, False)
                End If

                '元の室外機を保存
                Dim oldOutdoorUnit As FixedOutdoorUnit = Nothing

                ' Master before the edit. After OK it is compared by reference with the system
                ' master to detect a model change. With an empty list it stays Nothing, and the
                ' follow-up work for LC/RAC is skipped.
                If ouList.Any Then oldOutdoorUnit = ouList.Item(0).Master
                _aOutdoorUnitDialog.StartPosition = FormStartPosition.CenterParent
                ' Modal call owned by the main window; control returns here only after the dialog
                ' closes.
                dlgStatus = _aOutdoorUnitDialog.ShowDialog(_root.MainWindow)
                If dlgStatus = Windows.Forms.DialogResult.OK Then
                    isUpdateToolBox = True

                    ' Only the selection or item path writes data back. With editShape, OK just
                    ' leads to the closing refresh.
                    If editShape Is Nothing Then
                        _aOutdoorUnitDialog.ReflectionInputData(ouList)

                        'ユニットグループキーをセットする
                        If ouList.Count > 0 AndAlso ouList(0).ShapeGroupKey.Length > 0 Then
                            ouList(0).TubingSystem.SetShapeGroupUnit(ouList(0))
                        End If

                        If ouList.Item(0).Shape IsNot Nothing Then
                            'SystemMasterシェイプを取得
                            Dim systemMaster As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
                            If systemMaster IsNot Nothing Then
                                'ダクトOFFの時にImageをViewに応じて更新
                                RefreshImageShapeImageOutdoorUnit(ouList.Item(0).Shape, systemMaster.ImageViewName(isTopView), _activeSystem.OutdoorUnitZoom)
                                ' Carries an outdoor model change into the indoor units, for LC or
                                ' RAC systems only, and only when a master existed before the
                                ' edit.
                                If (_activeSystem.IsLC OrElse _activeSystem.IsRAC) AndAlso oldOutdoorUnit IsNot Nothing Then
                                    ' Custom systems look up the indoor model paired with the new
                                    ' outdoor master through GetLCDetailData with -1. Every indoor
                                    ' unit is then switched to that model and its division.
                                    ' Accessories, remote controllers, schedule timer and wireless
                                    ' sender are dropped, because they belonged to the previous
                                    ' model.
                                    If _activeSystem.IsCustom Then
                                        If systemMaster IsNot oldOutdoorUnit Then
                                            Dim detail As LCDetailData = Nothing
                                            If _activeSystem.GetLCDetailData(detail, CType(ouList(0).Master, FixedOutdoorUnit).Key, -1) Then
                                                Dim indoorUnitMaster As FixedIndoorUnit = FixedDatas.IndoorUnits.Where(Function(indoor) indoor.Key = detail.IndoorKey).FirstOrDefault
                                                Dim rcType As GlobalModule.LCType = _activeSystem.LcType
                                                For Each iu In _activeSystem.IndoorUnits
                                                    iu.Master(False) = indoorUnitMaster
                                                    iu.MasterDivision = indoorUnitMaster.Division
                                                    iu.Accessories.Clear()
                                                    iu.RemoteControllers.Clear()
                                                    iu.ScheduleTimer = Nothing
                                                    iu.WirelessSender = Nothing
                                                    RefreshImageShapeImage(iu.Shape, indoorUnitMaster.ImageViewName(isTopView), _activeSystem.IndoorUnitZoom)

                                                    'SMPTの場所がSmartCompliantが入っているSoftware Managerの場所と異なっている場合は削除する
                                                    CentralControl.RemoveThisTCCLinkFromSmartCompliantManagers(_activeSystem)

                                                Next
                                            End If
                                        End If
                                    ElseIf systemMaster IsNot oldOutdoorUnit AndAlso _activeSystem.IndoorUnits.Any AndAlso System.Linq.Enumerable.First(_activeSystem.IndoorUnits).MasterDivision IsNot Nothing Then
                                        'SystemDivisionに連動
                                        For Each iu In _activeSystem.IndoorUnits
                                            iu.Master(False) = FixedDatas.IndoorUnits.Item(0)
                                            iu.MasterDivision = Nothing
                                            iu.Accessories.Clear()
                                            iu.RemoteControllers.Clear()
                                            iu.ScheduleTimer = Nothing
                                            iu.WirelessSender = Nothing
                                            RefreshImageShapeImage(iu.Shape, iu.Master(False).ImageViewName(isTopView), _activeSystem.IndoorUnitZoom)

                                            'SMPTの場所がSmartCompliantが入っているSoftware Managerの場所と異なっている場合は削除する
                                            CentralControl.RemoveThisTCCLinkFromSmartCompliantManagers(_activeSystem)

                                        Next
                                        MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0160"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Else
                                'SystemDivisionのShapeを削除して再描画
                                RefreshImageShapeImageOutdoorUnit(ouList.Item(0).Shape, _activeSystem.SystemDivision.ImageViewName(isTopView), _activeSystem.OutdoorUnitZoom)
                            End If
                        End If

                        ' These flags only mark connection, model name, error list, result and
                        ' accessories for recomputation. The recalculation itself happens outside
                        ' this method.
                        _refreshConnection = True

                        _refreshModelName = True

                        _refreshErrorList = True

                        _refreshResult = True

                        _refreshGenerateAccessories = True

                        ' Refreshes the selected-unit info with Nothing as the argument once the
                        ' data has changed.
                        printSelectedUnitInfos(Nothing)
                    End If
                Else
                    ' Cancel restores the units from the dialog's saved state against the active
                    ' system. The group registration and the outdoor image are then rebuilt, so
                    ' the drawing matches the restored data.
                    _aOutdoorUnitDialog.RollbackInputData(_activeSystem)
                    'ユニットグループキーをセットする
                    If ouList.Count > 0 AndAlso ouList(0).ShapeGroupKey.Length > 0 Then
                        ouList(0).TubingSystem.SetShapeGroupUnit(ouList(0))
                    End If

                    If ouList.Count > 0 AndAlso ouList.Item(0).Shape IsNot Nothing Then
                        Dim systemMaster As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
                        Dim imageName As String
                        ' Same image choice as the OK path: the system master's image when there
                        ' is one, otherwise the system division's image.
                        If systemMaster IsNot Nothing Then
                            'ダクトOFFの時にImageをViewに応じて更新
                            imageName = systemMaster.ImageViewName(isTopView)
                        Else
                            'SystemDivisionのShapeを削除して再描画
                            imageName = _activeSystem.SystemDivision.ImageViewName(isTopView)
                        End If
                        RefreshImageShapeImageOutdoorUnit(ouList.Item(0).Shape, imageName, _activeSystem.OutdoorUnitZoom)
                    End If

                    ' The flags are raised on cancel too, because the rollback may have changed
                    ' the data compared with what the dialog showed.
                    _refreshConnection = True
                    _refreshModelName = True
                    _refreshErrorList = True
                    _refreshResult = True
                    _refreshGenerateAccessories = True

                    printSelectedUnitInfos(Nothing)
                End If

                ' Disposes the dialog and clears the field. The next call without editShape then
                ' builds a fresh dialog.
                If _aOutdoorUnitDialog IsNot Nothing Then _aOutdoorUnitDialog.Dispose() : _aOutdoorUnitDialog = Nothing
                Document.NowShowProperty = False

            Case ObjectTypeKeys.室内機
                '室内機
                Dim imageShape As SdoImageShape =
                    CType(editShape, SdoImageShape)

                ' Built the same way as the outdoor list. With editShape it stays empty, and
                ' _aIndoorUnitDialog must already exist.
                Dim iuList As New List(Of IndoorUnit)
                ' Snapshot of the master before the edit, taken only when exactly one unit is
                ' edited. It is used later to tell whether the model changed.
                Dim masterIu As FixedIndoorUnit = Nothing '室内ユニットのマスタ

                ' Room of the single edited unit before the edit; the room cases after OK compare
                ' against it.
                Dim protectedRoom As Room = Nothing '部屋
                Dim groupIuList As New List(Of IndoorUnit) 'エアコングループに属する室内ユニットのリスト

                If editShape Is Nothing Then
                    If item Is Nothing Then
                        For index As Integer = 0 To _sdoActivePage.Selection.Count - 1
                            Dim shape As SdoShape = _sdoActivePage.Selection.ItemAt(index)
                            Dim unitList As ArrayList = _activeSystem.GetShapeGroupUnitList(shape)
                            If unitList.Count > 0 AndAlso TypeOf unitList.Item(0) Is IndoorUnit Then
                                '1ユニットのみ処理(ユニットグループの性質上処理する必要がない)
                                Dim iu As IndoorUnit = DirectCast(unitList.Item(0), IndoorUnit)
                                iuList.Add(iu)
                            End If
                        Next
                    Else
                        iuList.Add(CType(item, IndoorUnit))
                    End If

                    ' The snapshots are taken only for a single unit. A dummy unit returns False
                    ' before any dialog opens, so NowShowProperty is left untouched.
                    If iuList.Count = 1 Then
                        If iuList(0).isDummy Then
                            Return False
                        End If

                        masterIu = iuList.Item(0).Master(False)
                        protectedRoom = iuList(0).Room
                        ' For a group-controlled unit, the indoor units of its group are
                        ' collected, by group name with 0 as the second argument, before the
                        ' dialog opens.
                        If iuList(0).GroupControl = GlobalModule.GroupControlStats.GroupControl Then
                            groupIuList.AddRange(_root.ActiveDocument.IndoorUnitGroups.GetIndoorUnitList(iuList(0).GroupName, 0))
                        End If
                    End If

                    Document.NowShowProperty = True

                    _aIndoorUnitDialog = New IndoorUnitProperty(_root, iuList, False)
                End If

                'SPG_PanelノードとTCC_panelのリンクを調べる
                Dim hadTCCLink As Boolean = False
                If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                    If iuList.Count > 0 Then
                        hadTCCLink = IsExistTCCLink(iuList.Item(0))
                    End If
                End If


                _aIndoorUnitDialog.StartPosition = FormStartPosition.CenterParent
                dlgStatus = _aIndoorUnitDialog.ShowDialog(_root.MainWindow)
                If dlgStatus = Windows.Forms.DialogResult.OK Then
                    isUpdateToolBox = True

                    If editShape Is Nothing Then

                        Dim doc As Document = _root.ActiveDocument
                        ' Writes the dialog input into the units before any icon, group or
                        ' propagation work reads from them.
                        _aIndoorUnitDialog.SaveData(iuList, True)

                        If iuList.Count > 0 AndAlso iuList.Item(0).ShapeGroupKey.Length > 0 Then
                            iuList.Item(0).TubingSystem.SetShapeGroupUnit(iuList.Item(0))
                        End If

                        'アイコンを変更する
                        For Each iu As IndoorUnit In iuList
                            Dim image As SdoImageShape = Nothing
                            If iu.Shape IsNot Nothing Then
                                image = iu.Shape
                            Else
                                image = iu.TubingSystem.GetShapeForShapeGroup(iu)
                            End If
                            If image IsNot Nothing Then
                                Dim imageName As String = ""
                                If iu.Master(False) IsNot Nothing Then
                                    imageName = iu.Master(False).ImageViewName(isTopView)
                                End If
                                If imageName.Length <= 0 Then
                                    If iu.MasterDivision IsNot Nothing Then
                                        imageName = iu.MasterDivision.ImageViewName(isTopView)
                                    End If
                                End If

                                RefreshImageShapeImage(image, imageName, _activeSystem.IndoorUnitZoom)
                            End If
                            ' The unit order in the system is re-sorted only when exactly one
                            ' shape is selected.
                            If _sdoActivePage.Selection.Count = 1 Then
                                _activeSystem.IndoorUnits.SortByOrder(iu)
                            End If
                        Next

                        ' Propagation to the other units runs only for LC or RAC systems that do
                        ' not allow differing combinations, and only when there is more than one
                        ' indoor unit.
                        If (_activeSystem.IsLC OrElse _activeSystem.IsRAC) And _activeSystem.IsAvailableDifferCombi = False Then
                            If _activeSystem.IndoorUnits.Count > 1 Then
                                'エアコングループ
                                If masterIu IsNot Nothing Then
                                    Dim nowMaterIu As FixedIndoorUnit = iuList(0).Master(False)
                                    ' Reference comparison: a different FixedIndoorUnit object
                                    ' means the model was changed in the dialog. The other units
                                    ' then take the new master, its division and the edited unit's
                                    ' ceiling panel.
                                    If nowMaterIu IsNot masterIu Then
                                        'マスタ変更済み
                                        'SDのリモコンが全て変わる
                                        Dim rc As FixedRemoteController = nowMaterIu.IncludeRemoteController
                                        For Each iu In _activeSystem.IndoorUnits
                                            If iu IsNot iuList(0) Then
                                                iu.Master(False) = nowMaterIu
                                                iu.MasterDivision = nowMaterIu.Division
                                                iu.CeilingPanel = iuList(0).CeilingPanel
                                                ' When the new model includes a remote controller,
                                                ' units with Disconnect or GroupControl status have
                                                ' their controllers, timer and wireless sender
                                                ' replaced by that single controller. Other statuses
                                                ' keep their devices.
                                                If rc IsNot Nothing Then
                                                    Select Case iu.GroupControl
                                                        Case GlobalModule.GroupControlStats.Disconnect, _
                                                             GlobalModule.GroupControlStats.GroupControl

                                                            iu.RemoteControllers.Clear()
                                                            iu.ScheduleTimer = Nothing
                                                            iu.WirelessSender = Nothing
                                                            iu.RemoteControllers.Add(rc)
                                                    End Select
                                                End If
                                                RefreshImageShapeImage(iu.Shape, iu.Master(False).ImageViewName(isTopView), _activeSystem.IndoorUnitZoom)
                                            End If
                                        Next
                                    End If
                                End If


                                ' Copies the fan speed of a group-controlled unit to its group
                                ' members that have a master with the same number of speed steps.
                                ' Members with a different step count are left alone.
                                If iuList.First.GroupControl = GlobalModule.GroupControlStats.GroupControl Then
                                    If iuList.First.Master(False) IsNot Nothing Then
                                        For Each groupiu In _activeSystem.Document.IndoorUnitGroups.GetIndoorUnitList(iuList.First.GroupName, -1)
                                            If groupiu.Master(False) IsNot Nothing Then   '[RedMine.No.728]グループ内に3つ目独立したユニットがある(マスタがないとだめ)
                                                If iuList.First.Master(False).FanSpeeds = groupiu.Master(False).FanSpeeds Then
                                                    '1個前のユニットの風量数と同じ
                                                    Select Case groupiu.Master(False).FanSpeeds
                                                        ' Two steps: MediumHigh or High becomes High, and
                                                        ' anything else becomes Low.
                                                        Case 2
                                                            '2段の場合
                                                            Select Case iuList.First.FanSpeed
                                                                Case GlobalModule.FanSpeeds.MediumHigh, GlobalModule.FanSpeeds.High
                                                                    groupiu.FanSpeed = GlobalModule.FanSpeeds.High
                                                                Case Else
                                                                    groupiu.FanSpeed = GlobalModule.FanSpeeds.Low
                                                            End Select
                                                        ' Three steps: LowMedium becomes Low, MediumHigh
                                                        ' becomes Medium, and Low, Medium or High is copied
                                                        ' as it is. For example, a MediumHigh setting makes
                                                        ' the member Medium.
                                                        Case 3
                                                            '3段の場合
                                                            Select Case iuList.First.FanSpeed
                                                                Case GlobalModule.FanSpeeds.LowMedium
                                                                    groupiu.FanSpeed = GlobalModule.FanSpeeds.Low
                                                                Case GlobalModule.FanSpeeds.MediumHigh
                                                                    groupiu.FanSpeed = GlobalModule.FanSpeeds.Medium
                                                                Case Else
                                                                    groupiu.FanSpeed = iuList.First.FanSpeed
                                                            End Select

                                                        ' Five steps copy the setting directly. Any other
                                                        ' step count leaves FanSpeed unchanged, but the
                                                        ' detail import below still runs.
                                                        Case 5
                                                            '多段の場合
                                                            groupiu.FanSpeed = iuList.First.FanSpeed
                                                    End Select
                                                    groupiu.FanSpeedDetail.Import(iuList.First.FanSpeedDetail)
                                                Else
                                                    '1個前のユニットの風量数と異なる
                                                End If
                                            End If    'グループ内の３つ目
                                        Next
                                    End If
                                End If

                                'Roomはシェイプグループで処理するようにする
                                Dim refreshRoom2 As Boolean = False
                                'マルチテナント対応 室内機の部屋変更処理追加
                                '前は部屋に設定されているか
                                '後は部屋に設定されているか
                                Dim next_iu = iuList.First
                                ' Select Case True takes the first case whose condition holds, so
                                ' the order of the three room cases matters.
                                Select Case True
                                    ' The room was cleared in the dialog, so the other units also
                                    ' lose their room and their required loads drop to zero.
                                    Case next_iu.Room Is Nothing AndAlso protectedRoom IsNot Nothing
                                        '後はnothing、前は設定されていたため、設定を解除
                                        For Each iu In _activeSystem.IndoorUnits
                                            If iu IsNot next_iu Then
                                                iu.Room = Nothing
                                                iu.RequiredCooling = 0 : iu.RequiredSensible = 0 : iu.RequiredHeating = 0
                                            End If
                                        Next
                                    ' No room before or after: the other units are detached from
                                    ' any room and copy the edited unit's required cooling,
                                    ' sensible and heating values.
                                    Case next_iu.Room Is Nothing AndAlso protectedRoom Is Nothing
                                        '前後ともnothing
                                        For Each iu In _activeSystem.IndoorUnits
                                            If iu IsNot next_iu Then
                                                If iu.Room IsNot Nothing Then
                                                    iu.Room = Nothing
                                                End If
                                                iu.RequiredCooling = next_iu.RequiredCooling
                                                iu.RequiredSensible = next_iu.RequiredSensible
                                                iu.RequiredHeating = next_iu.RequiredHeating
                                            End If
                                        Next

                                    ' A room is set now: the others are updated only if the unit
                                    ' had no room before, or if the room key changed.
                                    ' Re-confirming the same room changes nothing.
                                    Case next_iu.Room IsNot Nothing
                                        '後はnothingでない
                                        '部屋紐づけ
                                        '未設定から設定される時は常に更新
                                        If protectedRoom Is Nothing Then
                                            refreshRoom2 = True
                                        ElseIf protectedRoom.Key <> next_iu.RoomKey Then
                                            '部屋が変わった
                                            refreshRoom2 = True
                                        End If

                                End Select
                                ' The other units take the new room and its cooling, sensible and
                                ' heating loads. Their elevation follows the room's floor only
                                ' when the floor exists and the unit uses automatic elevation.
                                If refreshRoom2 Then
                                    Dim next_room As Room = next_iu.Room
                                    For Each iu In _activeSystem.IndoorUnits
                                        If iu IsNot next_iu Then
                                            iu.Room = next_room
                                            iu.RequiredCooling = next_room.LoadCooling : iu.RequiredSensible = next_room.LoadSensible : iu.RequiredHeating = next_room.LoadHeating
                                            If next_room.Floor IsNot Nothing AndAlso iu.IsAutomaticElevation Then
                                                iu.Elevation = next_room.Floor.Elevation
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If iuList.Count > 0 Then
                                Dim nowTCCLink As Boolean = IsExistTCCLink(iuList.Item(0))
                                ' Refreshes the central-control image only when a link existed
                                ' before the edit and is gone now. A newly added link does not
                                ' trigger this refresh.
                                If hadTCCLink And nowTCCLink = False Then
                                    'TCC_operation_panelもしくはTCC_UI_panelのリンクが無くなった場合
                                    CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)
                                End If
                            End If
                        End If

                        _refreshConnection = True

                        _refreshModelName = True

                        _refreshErrorList = True

                        _refreshResult = True

                        _refreshGenerateAccessories = True

                        printSelectedUnitInfos(Nothing)
                    End If
                Else
                    'キャンセル時
                    _aIndoorUnitDialog.RollbackData(iuList)
                    'ユニットグループキーをセットする
                    If iuList.Count > 0 AndAlso iuList.Item(0).ShapeGroupKey.Length > 0 Then
                        iuList.Item(0).TubingSystem.SetShapeGroupUnit(iuList.Item(0))
                    End If

                    'アイコンを変更する
                    For Each iu As IndoorUnit In iuList
                        Dim image As SdoImageShape = Nothing
                        If iu.Shape IsNot Nothing Then
                            image = iu.Shape
                        Else
                            image = iu.TubingSystem.GetShapeForShapeGroup(iu)
                        End If
                        If image IsNot Nothing Then
                            Dim imageName As String = ""
                            If iu.Master(False) IsNot Nothing Then
                                imageName = iu.Master(False).ImageViewName(isTopView)
                            End If
                            If imageName.Length <= 0 Then
                                If iu.MasterDivision IsNot Nothing Then
                                    imageName = iu.MasterDivision.ImageViewName(isTopView)
                                End If
                            End If
                            RefreshImageShapeImage(image, imageName, _activeSystem.IndoorUnitZoom)
                        End If
                        If _sdoActivePage.Selection.Count = 1 Then
                            _activeSystem.IndoorUnits.SortByOrder(iu)
                        End If
                    Next

                    _refreshConnection = True

                    _refreshModelName = True

                    _refreshErrorList = True

                    _refreshResult = True

                    _refreshGenerateAccessories = True

                    printSelectedUnitInfos(Nothing)
                End If
                ' Unlike the outdoor dialog field, this field keeps its reference after Dispose.
                If _aIndoorUnitDialog IsNot Nothing Then _aIndoorUnitDialog.Dispose()
                Document.NowShowProperty = False

            ' These kinds open no dialog. dlgStatus stays Cancel, and only the final Else refresh
            ' runs.
            Case ObjectTypeKeys.FLEXAIR内部室内機, ObjectTypeKeys.ENUM_PAC

            Case ObjectTypeKeys.全熱交換ユニット
                Dim imageShape As SdoImageShape =
                    CType(editShape, SdoImageShape)

                Dim ventList As New List(Of Ventilator)
                Dim dlg As VentilatorProperty = Nothing

                ' With editShape given, the dialog is made for the shape's ventilator.
                If editShape Is Nothing Then
                    If item Is Nothing Then
                        For index As Integer = 0 To _sdoActivePage.Selection.Count - 1
                            Dim shape As SdoShape = _sdoActivePage.Selection.ItemAt(index)
                            Dim unitList As ArrayList = _activeSystem.GetShapeGroupUnitList(shape)
                            If unitList.Count > 0 AndAlso TypeOf unitList.Item(0) Is Ventilator Then
                                '1ユニットのみ処理(ユニットグループの性質上処理する必要がない)
                                Dim oneVent As Ventilator = DirectCast(unitList.Item(0), Ventilator)
                                ventList.Add(oneVent)
                            End If
                        Next
                    Else
                        ventList.Add(CType(item, Ventilator))
                    End If
                Else
                    ' For ventilators the dialog is built in every path; with editShape it edits
                    ' just the ventilator held in the shape's Tag.
                    ventList.Add(CType(editShape.Tag, Ventilator))
                End If

                Document.NowShowProperty = True

                dlg = New VentilatorProperty(_root, ventList, False)

                dlg.StartPosition = FormStartPosition.CenterParent

                dlgStatus = dlg.ShowDialog(_root.MainWindow)
                If dlgStatus = Windows.Forms.DialogResult.OK Then
                    isUpdateToolBox = True
                    ' Icons are redrawn only for the selection or item path, and only from each
                    ' ventilator's own shape. The image name comes from the master, then from the
                    ' division, and the indoor-unit zoom is used.
                    If editShape Is Nothing Then
                        For Each vent As Ventilator In ventList
                            Dim image As SdoImageShape = Nothing
                            If vent.Shape IsNot Nothing Then
                                image = vent.Shape
                            End If
                            If image IsNot Nothing Then
                                Dim imageName As String = ""
                                If vent.Master IsNot Nothing Then
                                    imageName = vent.Master.ImageViewName(isTopView)
                                End If
                                If imageName.Length <= 0 Then
                                    If vent.MasterDivision IsNot Nothing Then
                                        imageName = vent.MasterDivision.ImageViewName(isTopView)
                                    End If
                                End If
                                RefreshImageShapeImage(image, imageName, _activeSystem.IndoorUnitZoom)
                            End If
                        Next

                        _refreshConnection = True

                        _refreshModelName = True

                        _refreshErrorList = True

                        _refreshResult = True

                        _refreshGenerateAccessories = True

                        printSelectedUnitInfos(Nothing)
                    End If
                Else
                End If
                If dlg IsNot Nothing Then dlg.Dispose()
                Document.NowShowProperty = False

            Case ObjectTypeKeys.分岐菅
                ' The piping cases read only the first selected shape. The selection pass above
                ' guarantees at least one shape of this kind when the case is reached through the
                ' selection.
                Dim branchItem As Branch = CType(_sdoActivePage.Selection.ItemAt(0).Tag, Branch)

                Document.NowShowProperty = True

                Dim dlg As New BranchProperty(_root, branchItem)
                dlgStatus = dlg.ShowDialog(_root.MainWindow)
                ' Mirrored into pipeDlgStatus, so piping OK raises the four refresh flags after
                ' the Select without the accessories flag.
                pipeDlgStatus = dlgStatus
                dlg.Dispose()
                Document.NowShowProperty = False

            Case ObjectTypeKeys.ヘッダー
                Dim joint As HeaderJoint = CType(_sdoActivePage.Selection.ItemAt(0).Tag, HeaderJoint)

                Document.NowShowProperty = True

                Dim dlg As New BranchProperty(_root, joint)
                dlgStatus = dlg.ShowDialog(_root.MainWindow)
                pipeDlgStatus = dlgStatus
                dlg.Dispose()

                Document.NowShowProperty = False

            Case ObjectTypeKeys.電磁弁
                Dim selector As FlowSelector = _
                    CType(_sdoActivePage.Selection.ItemAt(0).Tag, FlowSelector)

                Document.NowShowProperty = True

                Dim dlg As New BranchProperty(_root, selector)
                dlgStatus = dlg.ShowDialog(_root.MainWindow)
                pipeDlgStatus = dlgStatus
                dlg.Dispose()
                Document.NowShowProperty = False

            Case ObjectTypeKeys.立ち管
                Dim riserItem As Riser = CType(_sdoActivePage.Selection.ItemAt(0).Tag, Riser)
                'Vv管の場合
                If riserItem.GetInTube() IsNot Nothing Then

                    Document.NowShowProperty = True

                    Dim dlg As New BranchProperty(_root, riserItem)
                    dlgStatus = dlg.ShowDialog(_root.MainWindow)
                    pipeDlgStatus = dlgStatus
                    dlg.Dispose()
                    Document.NowShowProperty = False
                End If

            Case ObjectTypeKeys.配管
                Dim tubeItem As Tube = CType(_sdoActivePage.Selection.ItemAt(0).Tag, Tube)

                Document.NowShowProperty = True

                Dim dlg As New BranchProperty(_root, tubeItem)
                dlgStatus = dlg.ShowDialog(_root.MainWindow)
                pipeDlgStatus = dlgStatus
                dlg.Dispose()
                Document.NowShowProperty = False
        End Select

        ' Accessory regeneration is not requested for piping edits; only connection, model name,
        ' error list and result are marked.
        If pipeDlgStatus = Windows.Forms.DialogResult.OK Then
            _refreshConnection = True
            _refreshModelName = True
            _refreshErrorList = True
            _refreshResult = True
        End If

        ' Any OK, from unit or piping dialogs, makes the function return True and runs the full
        ' refresh. The wiring decoration is redrawn for tubing systems whose Text is "Ventilators"
        ' or "ERV", and then the control wiring and central-control image are refreshed.
        If dlgStatus = Windows.Forms.DialogResult.OK Then
            'TCC中枢制御装置表示処理
            _result = True
            AfterEditProcedure(False)
            'ワイヤー表示
            Dim allSystems As TubingSystems = _activeSystem.Document.TubingSystems
            For Each wiringSystem2 As TubingSystem In allSystems.Where(Function(ts As TubingSystem) ts.Text = "Ventilators" OrElse ts.Text = "ERV")
                wiringSystem2.DrawWiringDecoration(False)
            Next
            'UC制御配線
            _activeSystem.Drawing.RefreshControlWiringDecoration()
            CentralControlImage.RefreshImage(_activeSystem.Document, Nothing)

            _sdoActivePage.Draw()
        ElseIf objtypeSame = ObjectTypeKeys.室内機 OrElse objtypeSame = ObjectTypeKeys.全熱交換ユニット Then
            _activeSystem.Drawing.RefreshInformationLayer(False, False)
            _activeSystem.Drawing.RefreshControlWiringDecoration()
            AfterEditProcedure(False)
            _sdoActivePage.Draw()
        Else
            _refreshErrorList = True
            _activeSystem.Drawing.RefreshControlWiringDecoration()

            AfterEditProcedure(False)
            _sdoActivePage.Draw()
        End If

        ' The toolbox is refreshed only after OK on a unit dialog; piping dialogs never set this
        ' flag.
        If isUpdateToolBox Then
            RaiseEvent RefreshToolBox()
        End If

        ' Runs on every path that gets this far. The early returns above leave before it.
        _activeSystem.OwnerCollection.DisposeDummySystemSave()
        Return _result

    End Function

#End Region

End Class
