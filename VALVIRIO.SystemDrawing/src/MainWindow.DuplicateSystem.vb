' Duplicates the active tubing system into a new system of the same document when the
' duplicate-system menu item is clicked, and holds a small helper for central-control addresses.
' The handler first refuses some tabs and the system limit. It then copies the system through
' Import and rebuilds indoor-unit grouping for some system kinds. It keeps only tagged comments of
' chosen statuses and name comments, and strips every other comment from the page and collection.
' Finally it copies the Dx detail tubes by unit index, restores the view mode captured beforehand,
' and resets zoom and scrolling before the editor's refresh steps run.
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' メイン画面クラスの一部です。
''' </summary>
Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "Fields"

#End Region

#Region "Properties"

#Region "現在アクティブのシステムあるいは文書"
#End Region

#End Region

#Region "Methods"
    'システム複製。複製するシステムに既にコメントが存在する場合、実体PageのComment内にTagが付けられているコメントを複製する
    Private Sub _duplicateSystemMenuItem_Click(ByVal sender As Object,
                                               ByVal e As EventArgs) Handles _duplicateSystemMenuItem.Click

        '複写元のシステム情報をrootで持っておく
        Dim SystemOrg_key As Integer = _activeSystem.Key
        ' On these tabs the handler returns at once, with no message and no system created.
        Dim selTabName As String = GetSelEnglishTabName()

        If selTabName = "Central Controls" OrElse
           selTabName = "Ventilators" OrElse
           selTabName = "ERV" OrElse
           selTabName = "3D View" Then
            Exit Sub
        End If

        '30を超えるシステムは作れない
        If _activeDocument.TubingSystems.WithoutFixedCount >= 30 Then
            ' The limit counts only non-fixed systems: with 30 of them already present, a warning
            ' is shown and nothing is inserted.
            System.Windows.Forms.MessageBox.Show(getString("D0001M0130").Replace("30", (30).ToString()),
                                                 "Solvimex Selection Tool",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim orgZoom As Double = _activeSystem.SdoPage.Zoom
        ' The operation mode is captured here and assigned back to the copy after Import and the
        ' group changes, rather than being left to whatever Import sets.
        Dim OperationMode As GlobalModule.OperationModeKeys = _activeSystem.OperationMode

        '現在のモード
        Dim WireMode As Boolean = If(_sdoWrapper.InputMode = GlobalModule.InputModeTypes.wire, True, False)
        ' The view mode is read before any system is inserted, so it can be reapplied afterward;
        ' when both flags are False the pipe view is restored.
        Dim PowerWireMode As Boolean = If(_sdoWrapper.InputMode = GlobalModule.InputModeTypes.PowerWire, True, False)

        'システム複製処理
        Dim DuplicateSystem As TubingSystem = _activeSystem.Document.TubingSystems.Insert(
            _activeSystem.Document.TubingSystems.GetNextIndex, "")

        '既存データを複製先にコピー
        DuplicateSystem.Import(_activeSystem, False, True, True)

        'グループ情報の再設定
        Select Case True
            ' Select Case True runs only the first matching case, so IMS and RAC systems keep
            ' their copied grouping untouched even if a later flag also holds.
            Case _activeSystem.IsIMS, _activeSystem.IsRAC
            Case _activeSystem.IsLC, _activeSystem.IsVRF, _activeSystem.isFlexAir
                ' The warning appears only outside simple mode, but the grouping reset below runs
                ' in both modes.
                If Not RootConstants.IsSimpleMode Then
                    System.Windows.Forms.MessageBox.Show(getString("D0001M0139"),
                                                         System.Windows.Forms.Application.ProductName,
                                                         System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                End If

                ' Every copied unit first loses its group, so the copy never shares a group with
                ' the source.
                For Each idu As IndoorUnit In DuplicateSystem.IndoorUnits
                    idu.GroupControl = GlobalModule.GroupControlStats.None
                    idu.GroupName = String.Empty
                Next

                ' Only LC systems with LcType above 1 get a new group; other systems of this case
                ' stay ungrouped.
                If _activeSystem.IsLC AndAlso _activeSystem.LcType > 1 Then
                    Dim newGroupName As String = _activeDocument.IndoorUnitGroups.AddNewName("")
                    ' Both flags are read from the source system, because the copy's group data
                    ' was just cleared.
                    Dim noHeader As Boolean = Not _activeSystem.IndoorUnits.Where(
                        Function(item) item.GroupControl = GlobalModule.GroupControlStats.Header).Any()
                    Dim hasGroupError As Boolean = _activeSystem.ErrorLists.Where(
                        Function(item) item.ErrorTypeKey = ErrorListTypeKeys.GroupSetting).Any()

                    ' For custom systems, remote controllers are removed only from copied units
                    ' outside the header's group; the loops match source and copy units by
                    ' position.
                    If _activeSystem.IsCustom Then
                        Dim headerIdu As IndoorUnit = _activeSystem.IndoorUnits.Where(
                            Function(flwIdu) flwIdu.GroupControl = GlobalModule.GroupControlStats.Header).FirstOrDefault()
                        If headerIdu Is Nothing Then
                            For iduIndex As Integer = 0 To DuplicateSystem.IndoorUnits.Count - 1
                                Dim orgIdu As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(iduIndex)
                                Dim dupIdu As IndoorUnit = DuplicateSystem.IndoorUnits.ItemAt(iduIndex)
                                dupIdu.RemoteControllers.Clear()
                                dupIdu.WirelessSender = Nothing
                            Next
                        Else
                            ' The header and units sharing its group name keep their copied remote
                            ' controllers.
                            Dim headerGroupName As String = headerIdu.GroupName
                            For iduIndex As Integer = 0 To DuplicateSystem.IndoorUnits.Count - 1
                                Dim orgIdu As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(iduIndex)
                                If orgIdu.GroupControl <> GlobalModule.GroupControlStats.Header AndAlso
                                   orgIdu.GroupName <> headerGroupName Then
                                    Dim dupIdu As IndoorUnit = DuplicateSystem.IndoorUnits.ItemAt(iduIndex)
                                    dupIdu.RemoteControllers.Clear()
                                    dupIdu.WirelessSender = Nothing
                                End If
                            Next
                        End If
                    End If

                    ' If the source had no header or had a group-setting error, the copy gets a
                    ' fresh group led by its first unit.
                    If noHeader OrElse hasGroupError Then
                        For Each idu As IndoorUnit In DuplicateSystem.IndoorUnits
                            idu.GroupName = newGroupName
                            ' The unit with IndexOf 0 becomes header and gets a default remote
                            ' controller if it has none.
                            If idu.IndexOf = 0 Then
                                idu.GroupControl = GlobalModule.GroupControlStats.Header
                                If idu.RemoteControllers.Count = 0 Then
                                    idu.SetIndoorunitDefaultRemoteController(False)
                                End If
                            Else
                                ' Followers in custom systems were already handled above, so only
                                ' non-custom followers lose their controllers here.
                                If Not _activeSystem.IsCustom Then
                                    idu.RemoteControllers.Clear()
                                    idu.WirelessSender = Nothing
                                End If
                                idu.ScheduleTimer = Nothing
                                If idu.TCC_LinkConnected Then
                                    idu.RemoveTCCLinks()
                                End If
                                idu.GroupControl = GlobalModule.GroupControlStats.Follower
                            End If
                        Next
                    Else
                        ' Otherwise each copied unit joins the new group with the same
                        ' header/follower role as the source unit at the same index.
                        For iduIndex As Integer = 0 To DuplicateSystem.IndoorUnits.Count - 1
                            Dim orgIdu As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(iduIndex)
                            Dim dupIdu As IndoorUnit = DuplicateSystem.IndoorUnits.ItemAt(iduIndex)
                            dupIdu.GroupName = newGroupName
                            dupIdu.GroupControl = orgIdu.GroupControl
                            If dupIdu.GroupControl = GlobalModule.GroupControlStats.Header AndAlso
                               dupIdu.RemoteControllers.Count = 0 Then
                                dupIdu.SetIndoorunitDefaultRemoteController(False)
                            End If
                        Next
                    End If
                End If
        End Select

        DuplicateSystem.OperationMode = OperationMode
        ' The copy's name is derived from the text that Import placed on it.
        DuplicateSystem.Text = DuplicateSystem.OwnerCollection.GetSystemCopyName(DuplicateSystem.Text)

        '***** コメント違更処理 *****
        Dim Comments As New List(Of Comment)()
        ' Only comments whose shape has a Tag are kept; the status ranges rely on the order of
        ' CommentStatusKeys values.
        For Each cmt As Comment In DuplicateSystem.Comments.Where(Function(comment) comment.Shape.Tag IsNot Nothing)
            Select Case cmt.Status
                Case CommentStatusKeys.Normal,
                    CommentStatusKeys.AutoPipeSize To CommentStatusKeys.ManualHeaderJointName,
                    CommentStatusKeys.ManualBranchName,
                    CommentStatusKeys.ManualSelectorName To CommentStatusKeys.UnRefOfTagRemoved,
                    CommentStatusKeys.ATWModeFreeNumberOfAttach
                    ' Comments serves as the keep-list: every comment of the copy not in it is
                    ' removed further down.
                    If Not Comments.Contains(cmt) Then
                        Comments.Add(cmt)
                    End If
            End Select
        Next

        ' 配管サイズ・分岐管・切替ユニット・ヘッダージョイントの名称コメント
        Dim addedName = From tube In DuplicateSystem.Tubes
                        Where tube.SizeText IsNot Nothing
                        Select tube.SizeText
        Dim branchName = From branch In DuplicateSystem.Branches
                         Where branch.NameText IsNot Nothing
                         Select branch.NameText
        Dim selectorName = From selector In DuplicateSystem.FlowSelectors
                           Where selector.NameText IsNot Nothing
                           Select selector.NameText
        Dim headerJointName = From headerJoint In DuplicateSystem.HeaderJoints
                              Where headerJoint.NameText IsNot Nothing
                              Select headerJoint.NameText

        ' Union also drops duplicates, so a name comment shared by several items is kept once.
        For Each nameComment In addedName.Union(branchName) _
            .Union(selectorName).Union(headerJointName)
            If (nameComment IsNot Nothing) AndAlso
                    Not Comments.Contains(nameComment) Then
                Comments.Add(nameComment)
            End If
        Next

        ' System information is refreshed only when the copy has both outdoor and indoor units.
        If DuplicateSystem.OutdoorUnits.Count > 0 AndAlso DuplicateSystem.IndoorUnits.Count > 0 Then
            RefreshSystemInformation(False)
        End If

        ' The tab index is the non-fixed system count minus one, so a count of 5 puts the tab at
        ' index 4.
        _systemC1DockingTab.TabPages.Insert(_activeDocument.TubingSystems.WithoutFixedCount - 1, DuplicateSystem.TabPage)

        ' The copy's page is redrawn before its unwanted comment shapes are removed.
        _sdoWrapper.RefreshDrawArea(DuplicateSystem.SdoPage)

        ' Remove Free, Freeleader comment from duplicated target system
        For Each cmnt As Comment In DuplicateSystem.Comments
            ' This pass removes shapes only: the comment's shape, image, parent shape and lead
            ' line; the comment objects stay in the collection.
            If Not Comments.Contains(cmnt) Then
                DuplicateSystem.SdoPage.Shapes.Remove(cmnt.Shape, True)
                If cmnt.ImageShape IsNot Nothing Then
                    DuplicateSystem.SdoPage.Shapes.Remove(cmnt.ImageShape, True)
                End If

                If cmnt.Shape.ParentShape IsNot Nothing Then
                    DuplicateSystem.SdoPage.Shapes.Remove(cmnt.Shape.ParentShape, True)
                End If

                If cmnt.LeadLine IsNot Nothing Then
                    DuplicateSystem.SdoPage.Shapes.Remove(cmnt.LeadLine, True)
                End If
            End If
        Next

        ' Keys are gathered first, so the collection is not changed while it is being enumerated.
        Dim remove_list As List(Of Integer) = New List(Of Integer)
        For Each cmt As Comment In DuplicateSystem.Comments
            If Not Comments.Contains(cmt) Then
                remove_list.Add(cmt.Key)
            End If
        Next
        For Each idx In remove_list
            ' Comments are looked up by key; a missing one is skipped, and the rest lose their
            ' shapes before being removed from the collection.
            Dim cmnt As Comment = DuplicateSystem.Comments(idx)
            If cmnt IsNot Nothing Then
                If cmnt.Shape IsNot Nothing Then
                    DuplicateSystem.SdoPage.Shapes.Remove(cmnt.Shape, True)
                    If cmnt.ImageShape IsNot Nothing Then
                        DuplicateSystem.SdoPage.Shapes.Remove(cmnt.ImageShape, True)
                    End If
                End If
                DuplicateSystem.Comments.Remove(idx)
            End If
        Next

        ' Each copied unit's Dx detail tubes are cleared and refilled from the source unit at the
        ' same index, found through the saved source key.
        For indoorIndex = 0 To DuplicateSystem.IndoorUnits.Count - 1
            DuplicateSystem.IndoorUnits.ItemAt(indoorIndex).DxDetailTubes.Clear()
            For Each pair As KeyValuePair(Of GlobalModule.DxInnerMark, IndoorUnit.DxInnerTube) In DuplicateSystem.OwnerCollection(SystemOrg_key).
                    IndoorUnits.ItemAt(indoorIndex).DxDetailTubes
                DuplicateSystem.IndoorUnits.ItemAt(indoorIndex).DxDetailTubes.Add(pair.Key, pair.Value)
            Next
        Next

        '複写前のモード
        If WireMode Then
            ' The view captured earlier is reapplied, and the three toggle buttons are set so only
            ' the matching one is pressed.
            WireViewRibbonButtonClickProc(sender, e)
            _pipeViewRibbonToggleButton.Pressed = False
            _wireViewRibbonToggleButton.Pressed = True
            _powerWiringViewRibbonToggleButton.Pressed = False
        Else
            If PowerWireMode Then
                PowerWireViewRibbonButtonClickProc(sender, e)
                _pipeViewRibbonToggleButton.Pressed = False
                _wireViewRibbonToggleButton.Pressed = False
                _powerWiringViewRibbonToggleButton.Pressed = True
            Else
                PipeViewRibbonButtonClickProc(sender, e)
                _pipeViewRibbonToggleButton.Pressed = True
                _wireViewRibbonToggleButton.Pressed = False
                _powerWiringViewRibbonToggleButton.Pressed = False
            End If
        End If
        ' The copy becomes the selected tab, so the following view steps apply to the copy.
        _systemC1DockingTab.SelectedTab = DuplicateSystem.TabPage

        DuplicateSystem.Drawing.UpdateSystemBorder()

        ' Zoom is reset to 100 with both scrollbars at their minimum, instead of reusing the
        ' source page's zoom.
        DuplicateSystem.SdoPage.SetZoom(100, New Point(0, 0))
        DuplicateSystem.SdoPage.WindowVScrollBar.Value = DuplicateSystem.SdoPage.WindowVScrollBar.Minimum
        DuplicateSystem.SdoPage.WindowHScrollBar.Value = DuplicateSystem.SdoPage.WindowHScrollBar.Minimum

        ' Refresh flags are set for everything before AfterEditProcedure runs.
        _sdoWrapper.SetRefreshFlg_All(True)
        '複製されたシステムのアイテムの「参照先ID」IDが、複製もとのシステムの「参照元ID」に存在しないので、「参照先ID」を更新する
        _sdoWrapper.AfterEditProcedure(True)

        _sdoWrapper.SetCanCopy()
    End Sub

    ''' <summary>
    ''' Removes disconnected addresses tied to the given manager image from the active system's
    ''' central control; nothing happens when the image or the central control is Nothing.
    ''' </summary>
    Private Sub ConsistencyTsCCAdrs(ByVal topLevelMngr As CentralControllerImage)
        If Not IsNothing(topLevelMngr) Then
            Dim cc As CentralControl = GlobalModule.GetInstanceCC(_activeSystem)
            If Not IsNothing(cc) Then
                cc.RemoveDisconAdrs(topLevelMngr)
            End If
        End If
    End Sub

#End Region

End Class
