' Deletes the tab's tubing system and rotates selected unit shapes, both driven from menu clicks
' on the main window. Deletion runs in a fixed order: confirm, remove the tab, dissolve indoor
' unit groups of the deleted system, strip links that point at it from other systems, and redraw
' and recheck the affected systems. It then drops its central control thumbnail, removes and
' disposes the system, renumbers links, reruns error checks and checks central controller
' addresses. Every rotation menu item calls RotatedUnitBranch with a direction key and an angle
' key. ConsistencyAllCCAdrs checks addresses once per distinct top-level central controller across
' the document.
Option Explicit On
Option Strict Off

Imports System
Imports System.Xml.Serialization
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Runtime.Serialization.Formatters.Binary

Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.NotifyObject
Imports Belnedex.DrawingObjects.ConnectionObject


Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Windows.Forms.CheckedListBox
Imports System.Windows.Forms.DataVisualization.Charting

Imports System.Math
Imports System.Linq

Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility


Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "Fields"

#End Region

#Region "Properties"

#End Region

    ''' <summary>
    ''' Several tubing systems can return the same top-level central controller, so the list of
    ''' already checked controllers makes ConsistencyTsCCAdrs run once per distinct controller
    ''' instead of once per system.
    ''' </summary>
    Private Sub ConsistencyAllCCAdrs()
        Dim hasCheckedDeviceList As New List(Of CentralControllerImage)
        Dim ctTopMngr As CentralControllerImage

        For Each tubingSys As TubingSystem In _root.ActiveDocument.TubingSystems
            ctTopMngr = tubingSys.GetCtlCtrlTopMngr

            'If the address from CT exists in checked list, not check again.
            If hasCheckedDeviceList.Contains(ctTopMngr) = False Then
                ConsistencyTsCCAdrs(ctTopMngr)
                hasCheckedDeviceList.Add(ctTopMngr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The sender is tested against _addSystemQuotationMenuItem, so a call passing that item
    ''' deletes without the confirmation prompt. Any other sender must confirm first.
    ''' </summary>
    Private Sub _deleteSystemMenuItemm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteSystemMenuItem.Click
        ' The top manager is read before anything is removed, because the system it comes from is
        ' disposed further down. The captured controller is still needed for the address check at
        ' the end.
        Dim ctTopMngr As CentralControllerImage = _activeSystem.GetCtlCtrlTopMngr

        ' Deletion goes ahead only while WithoutFixedCount is above one. Otherwise the user gets
        ' the message in the Else branch and nothing changes.
        If _activeSystem.OwnerCollection.WithoutFixedCount > 1 Then
            ' The key comes from the selected tab's Tag, not from _activeSystem. All later removal
            ' steps work on that tab's system and compare other systems against this key.
            Dim tubinkKey As Integer = DirectCast(DirectCast(_systemC1DockingTab.SelectedTab, C1.Win.C1Command.C1DockingTabPage).Tag, Model.TubingSystem).Key

            If _activeSystem.Document.TubingSystems.Contains(tubinkKey) = True Then
                ' The prompt uses Button2 as its default, so pressing Enter answers No and keeps
                ' the system.
                If (sender Is _addSystemQuotationMenuItem) OrElse (MessageBox.Show(String.Format(getString("D0017M0000"), _activeSystem.Document.TubingSystems.Item(tubinkKey).Text),
                                "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then

                    ' Tab repainting stays suspended until EndUpdate near the end, while pages are
                    ' removed and the selection is moved.
                    _systemC1DockingTab.BeginUpdate()

                    Dim index As Integer = 0
                    ' The new selection is the tab to the left of the deleted one, or 0 when the
                    ' first tab is deleted. For example, deleting tab 3 selects tab 2, and
                    ' deleting tab 0 selects what was tab 1, now at index 0.
                    If _systemC1DockingTab.SelectedIndex > 0 Then index = _systemC1DockingTab.SelectedIndex - 1

                    Dim deleteTub As TubingSystem = CType(_systemC1DockingTab.SelectedTab.Tag, TubingSystem)
                    _systemC1DockingTab.TabPages.Remove(deleteTub.TabPage)
                    ' The index is applied only if it still falls inside the remaining tab range.
                    ' Clearing SelectedTab first makes the assignment a change of selection.
                    If index >= 0 And index <= _systemC1DockingTab.TabPages.Count - 1 Then
                        _systemC1DockingTab.SelectedTab = Nothing
                        _systemC1DockingTab.SelectedIndex = index
                    End If

                    'Remove indoor unit group.
                    Dim indoorUnitGroupNames As New List(Of String)
                    ' Only units with GroupControl = 1 add their group name, and the Contains test
                    ' stores each name once even when many units share it.
                    For Each indoorU As IndoorUnit In deleteTub.IndoorUnits
                        If indoorU.GroupControl = 1 Then
                            If indoorUnitGroupNames.Contains(indoorU.GroupName) = False Then
                                indoorUnitGroupNames.Add(indoorU.GroupName)
                            End If
                        End If
                    Next

                    Dim reErrorCheckTube As New List(Of TubingSystem)
                    For Each itemGroupName As String In indoorUnitGroupNames
                        ' Every system holding a unit returned for this group name and the deleted
                        ' key is queued for redrawing and rechecking. Removing the group changes
                        ' those units too.
                        For Each iduCheck As IndoorUnit In _activeDocument.IndoorUnitGroups.GetIndoorUnitList(itemGroupName, deleteTub.Key)
                            If reErrorCheckTube.Contains(iduCheck.TubingSystem) = False Then
                                reErrorCheckTube.Add(iduCheck.TubingSystem)
                            End If
                        Next

                        ' Group control is reset before the group entry is removed, because the
                        ' reset looks the group up by the same name.
                        _activeDocument.IndoorUnitGroups.ResetGroupControl(itemGroupName)
                        _activeDocument.IndoorUnitGroups.Remove(itemGroupName)
                    Next

                    'Remove lines that is connected to deleting system.
                    'Check if need error check in the other system.
                    For Each tairTubSys As TubingSystem In deleteTub.Document.TubingSystems
                        ' Only the other systems are scanned. The deleted system's own links go
                        ' away with it.
                        If tairTubSys.Key <> tubinkKey Then
                            Dim removed As Boolean = False
                            Dim hasreError As Boolean = False

                            ' Removing an item from LinkSystems inside its own For Each would
                            ' break the enumeration. So each pass removes at most one matching
                            ' link and exits, and the scan restarts until a full pass finds none.
                            ' Two links to the deleted key therefore take three passes.
                            Do
                                removed = False

                                For Each link As LinkSystem In tairTubSys.LinkSystems
                                    If link.TubingSystemKey = tubinkKey Then
                                        If Not link.Shape Is Nothing Then
                                            ' The link's shape is taken off this system's page
                                            ' before the link itself is dropped, so no drawn line
                                            ' is left pointing at the deleted system.
                                            If tairTubSys.SdoPage.Shapes.Contains(link.Shape) Then tairTubSys.SdoPage.Shapes.Remove(link.Shape, True)
                                        End If

                                        tairTubSys.LinkSystems.Remove(link)
                                        removed = True
                                        hasreError = True

                                        Exit For
                                    End If
                                Next
                            Loop While removed = True

                            ' A system that lost a link is queued once, even if it was already
                            ' queued by a group above.
                            If hasreError AndAlso reErrorCheckTube.Contains(tairTubSys) = False Then
                                reErrorCheckTube.Add(tairTubSys)
                            End If
                        End If
                    Next

                    '2012/04/10 ×配管系統の削除⇒その削除した系統にGL接続されたIDUが存在し、その系統でもGL設定⇒エラーが検出されずエラー解除される
                    For Each etc In reErrorCheckTube
                        ' Each queued system rebuilds its control wiring and decorations and
                        ' reorders its page shapes through deleteTub.CollectShapeOrder. This works
                        ' because deleteTub is not disposed until later. The page is then drawn
                        ' again.
                        etc.Drawing.RefreshControlWire()
                        etc.Drawing.RefreshControlWiringDecoration()
                        deleteTub.CollectShapeOrder(etc.SdoPage.Shapes)

                        etc.SdoPage.Draw()
                    Next

                    ' The group error check runs once, after all queued systems are redrawn, and
                    ' only when at least one system was affected.
                    If reErrorCheckTube.Any = True Then
                        _activeDocument.IndoorUnitGroups.ErrorCheck()
                    End If

                    ' TCC link cleanup and the system information refresh happen only when the
                    ' deleted system has both outdoor and indoor units. Note that the IsLC test
                    ' reads _activeSystem, not deleteTub.
                    If deleteTub.OutdoorUnits.Count > 0 AndAlso deleteTub.IndoorUnits.Count > 0 Then
                        If _activeSystem.IsLC = True Then
                            For Each iduItem As IndoorUnit In deleteTub.IndoorUnits
                                'This place change to delete all TCCTemp and TCCLink,
                                'if they are still in the list without controller.Shape is nothing.
                                'So delete only last elementis not completed.
                                iduItem.RemoveTCCLinkFromSmartCompliantManagers()
                            Next
                        End If

                        RefreshSystemInformation(False)
                    End If

                    ' The system's thumbnail leaves the Central Controls page, and a group it leaves empty takes its controllers.
                    Dim central As CentralControl = GlobalModule.GetInstanceCC(deleteTub)
                    ' The central control and its thumbnail group are both looked up by the
                    ' deleted system's key as a string. A missing central control or group skips
                    ' thumbnail removal.
                    Dim thumbnailGroup As ThumbnailImageGroup = If(central Is Nothing, Nothing, CentralControl.GetThumbnailImageGroup(deleteTub.Key.ToString))
                    If thumbnailGroup IsNot Nothing Then
                        ' First expects the group to hold an item whose SystemKey matches. If none
                        ' does, First throws InvalidOperationException.
                        Dim thumbnail As SdoImageShape = thumbnailGroup.Items.First(Function(t) t.SystemKey = deleteTub.Key.ToString).tagetObject
                        ' The thumbnail is removed from the central control first and then from
                        ' the shape collection that owns it, so neither keeps a reference to a
                        ' removed shape.
                        central.RemoveThumbnail(thumbnail)
                        thumbnail.OwnerCollection.Remove(thumbnail, True)
                    End If

                    ' The document is kept in a local variable because deleteTub is disposed on
                    ' the next lines, but the document is still needed for renumbering, error
                    ' checks and SPC cleanup.
                    Dim ownerDocument As Document = deleteTub.Document
                    ownerDocument.TubingSystems.Remove(tubinkKey)
                    deleteTub.Dispose()
                    ' The new active system is taken at the same index as the newly selected tab.
                    ' This relies on the tab order matching the order of the TubingSystems
                    ' collection.
                    _activeSystem = _activeDocument.TubingSystems.ItemAt(index)

                    ' Link numbers are recomputed only after the system has left the collection,
                    ' so the numbering covers the remaining systems only.
                    ownerDocument.RefreshLinkSystemNumbers()

                    ' The whole collection is checked before the new active system is checked
                    ' individually.
                    ownerDocument.TubingSystems.ErrorCheck()
                    _activeSystem.ErrorCheck(False)

                    _systemC1DockingTab.EndUpdate()
                    _systemC1DockingTab.ScrollToSelectedTab()

                    ' Seasonal power data is removed by the integer key captured earlier, so it
                    ' does not touch the disposed system object.
                    ownerDocument.SeasonalPowerConsumption.DeleteSystemSPC(tubinkKey)

                    'AnsText 全てのシステムが VRF の場合のみ立ち上げ設計を呼び出すことが可能である
                    _designRibbonButton.Enabled = isAllVRF()

                    'AnsText CT のアドレス不整合を確認する
                    ConsistencyTsCCAdrs(ctTopMngr)
                End If
            End If
        Else
            'D0055=System {0} is one and deletion cannot be done.
            MessageBox.Show(String.Format(getString("D0055M0000"), _systemC1DockingTab.SelectedTab.Text), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

#Region "Rotated Unit Branch"
    ''' <summary>
    ''' The Default handler passes UnitDirection_Default with Angl_Default. RotatedUnitBranch
    ''' applies that angle unchanged, the same way it treats a Left rotation.
    ''' </summary>
    Private Sub _RotationDefarutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _RotationDefaultToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Default, Model.GlobalModule.AnglKeys.Angl_Default)
    End Sub
    ''' <summary>
    ''' All the Left handlers pass their angle key as is, so the stored angle is the enum's positive
    ''' integer value.
    ''' </summary>
    Private Sub _RotationLeft15ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft15ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_15)
    End Sub

    Private Sub _RotationLeft30ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft30ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_30)
    End Sub

    Private Sub _RotationLeft45ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft45ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_45)
    End Sub

    Private Sub _RotationLeft60ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft60ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_60)
    End Sub

    Private Sub _RotationLeft75ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft75ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_75)
    End Sub

    Private Sub _RotationLeft90ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft90ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_90)
    End Sub

    Private Sub _RotationLeft105ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft105ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_105)
    End Sub

    Private Sub _RotationLeft120ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft120ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_120)
    End Sub

    Private Sub _RotationLeft135ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft135ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_135)
    End Sub

    Private Sub _RotationLeft150ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft150ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_150)
    End Sub

    Private Sub _RotationLeft165ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft165ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_165)
    End Sub

    Private Sub _RotationLeft180ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationLeft180ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left, Model.GlobalModule.AnglKeys.Angl_180)
    End Sub

    ''' <summary>
    ''' All the Right handlers pass UnitDirection_Right, so RotatedUnitBranch stores the negated
    ''' value of the same angle key that the matching Left item uses.
    ''' </summary>
    Private Sub _RotationRight15ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight15ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_15)
    End Sub

    Private Sub _RotationRight30ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight30ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_30)
    End Sub

    Private Sub _RotationRight45ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight45ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_45)
    End Sub

    Private Sub _RotationRight60ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight60ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_60)
    End Sub

    Private Sub _RotationRight75ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight75ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_75)
    End Sub

    Private Sub _RotationRight90ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight90ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_90)
    End Sub

    Private Sub _RotationRight105ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight105ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_105)
    End Sub

    Private Sub _RotationRight120ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight120ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_120)
    End Sub

    Private Sub _RotationRight135ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight135ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_135)
    End Sub

    Private Sub _RotationRight150ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight150ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_150)
    End Sub

    Private Sub _RotationRight165ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight165ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_165)
    End Sub

    Private Sub _RotationRight180ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _RotationRight180ToolStripMenuItem.Click
        RotatedUnitBranch(Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right, Model.GlobalModule.AnglKeys.Angl_180)
    End Sub
#End Region 'Rotated Unit Branch

#Region "Rotated Unit Branch"
    ''' <summary>
    ''' Which units rotate depends on _viewKbn. In outdoor mode only the first selected shape is
    ''' used, cast with CType, so a selection whose first tag is not an OutdoorUnit throws. In
    ''' indoor modes every selected shape is visited, and TryCast skips shapes that are not indoor
    ''' units. The model's RotateAngle and the shape's Angle always receive the same value.
    ''' </summary>
    Private Sub RotatedUnitBranch(ByVal direction As Model.GlobalModule.UnitDirectionKeys, ByVal angl As Model.GlobalModule.AnglKeys)
        Select Case _viewKbn
            Case contextMenuKbn.OutdoorUnit
                Dim checkOU As OutdoorUnit = CType(_sdoActivePage.Selection(0).Tag, OutdoorUnit)

                If direction = Model.GlobalModule.UnitDirectionKeys.UnitDirection_Left Then
                    ' The model angle and the drawn shape angle are set together, so saved data
                    ' and the display cannot disagree.
                    checkOU.RotateAngle = CInt(angl)
                    checkOU.Shape.Angle = CInt(angl)
                ElseIf direction = Model.GlobalModule.UnitDirectionKeys.UnitDirection_Right Then
                    ' Negating the angle's integer value turns a Right choice into the mirror
                    ' image of the Left choice with the same angle key.
                    checkOU.RotateAngle = CInt(angl) * -1
                    checkOU.Shape.Angle = CInt(angl) * -1
                Else
                    'Default
                    checkOU.RotateAngle = CInt(angl)
                    checkOU.Shape.Angle = CInt(angl)
                End If
            Case contextMenuKbn.IndoorUnit, contextMenuKbn.IndoorUnits
                Dim checkIU As IndoorUnit

                For Each sh As SdoShape In _sdoActivePage.Shapes.Selection
                    checkIU = TryCast(sh.Tag, IndoorUnit)

                    If Not checkIU Is Nothing Then
                        If direction = UnitDirectionKeys.UnitDirection_Left Then
                            checkIU.RotateAngle = CInt(angl)
                            checkIU.Shape.Angle = CInt(angl)
                        ElseIf direction = UnitDirectionKeys.UnitDirection_Right Then
                            checkIU.RotateAngle = CInt(angl) * -1
                            checkIU.Shape.Angle = CInt(angl) * -1
                        Else
                            'Default
                            checkIU.RotateAngle = CInt(angl)
                            checkIU.Shape.Angle = CInt(angl)
                        End If

                        ' Only units whose tubing system is LC or RAC get an immediate shape
                        ' refresh and page draw. The page is drawn once for each such unit in the
                        ' selection.
                        If Not checkIU.TubingSystem Is Nothing Then
                            If checkIU.TubingSystem.IsLC = True OrElse checkIU.TubingSystem.IsRAC Then
                                checkIU.Shape.Refresh()
                                _sdoActivePage.Draw()
                            End If
                        End If
                    End If
                Next
            ' Any other view mode rotates nothing, but it still falls through to the refresh and
            ' after-edit steps below.
            Case Else

        End Select

        ' Refresh flags and the after-edit procedure run once after all selected units have been
        ' rotated, whatever branch was taken above.
        _sdoWrapper.SetRefreshFlg_All(False)
        _sdoWrapper.AfterEditProcedure(False)
    End Sub
#End Region 'Rotated Unit Branch

#Region "Branch Manager"

    ''' <summary>
    ''' Despite its name, this handler answers the wrapper's ShowContextMenu event. It opens the
    ''' edit menu at the event's location, relative to the active page's window.
    ''' </summary>
    Private Sub _sdoWrapper_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _sdoWrapper.ShowContextMenu
        _editContextMenuStrip.Show(_sdoActivePage.Window, e.Location.X, e.Location.Y)
    End Sub

#End Region

End Class
