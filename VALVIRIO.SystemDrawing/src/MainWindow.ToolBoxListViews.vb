' Builds the toolbox list views for central controllers, ERV kits and heat exchangers, and handles
' two menu items that open dialogs for the current selection. Each Refresh method returns early
' unless a system tab is selected and its own category check passes. It then rebuilds a
' single-column list and two 48x36 image lists, and adds items whose Tag is the fixed-data record
' and whose ImageKey names an image added under the same key. Clicking an item hands that Tag to
' _sdoWrapper's drag-drop mode. Each ItemDrag handler first calls a click member, and only when
' the page is in "ToolBoxInput" mode does it run a WinForms drag and then tear the mode down.
Imports System.ComponentModel
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Drawing.Point
Imports System.Runtime.InteropServices
Partial Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow
#Region "Property"

#End Region

#Region "Event"
    ''' <summary> Click event of FS_SV_Graph menu </summary>
    Private Sub _fssvGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fssv_GraphMenu.Click

        ' Holds the object the dialog is opened for: the ObjectTypeKeys.電磁弁 or
        ' ObjectTypeKeys.シャットオフバルブ object itself, and never the Comment that points to it.
        Dim checkTag As Object = Nothing
        ' This takes the first selected shape that is a flow selector, a shutoff valve, or a
        ' comment owned by one of them. Other shapes are passed over. If nothing qualifies, no
        ' dialog opens.
        For Each shape As SdoShape In _sdoActivePage.Selection
            Select Case GetObjectType(shape.Tag)
                Case ObjectTypeKeys.電磁弁
                    checkTag = shape.Tag
                Case ObjectTypeKeys.テキスト
                    Dim tmpComment As Comment = TryCast(shape.Tag, Comment)
                    ' A shape typed as ObjectTypeKeys.テキスト whose Tag is not a Comment is skipped,
                    ' so the loop moves on to the next shape.
                    If tmpComment Is Nothing Then Continue For
                    Dim checkTagForComment As ObjectTypeKeys = GetObjectType(tmpComment.OwnerObject)
                    If checkTagForComment = ObjectTypeKeys.電磁弁 OrElse checkTagForComment = ObjectTypeKeys.シャットオフバルブ Then
                        checkTag = tmpComment.OwnerObject
                    End If
                Case ObjectTypeKeys.シャットオフバルブ
                    checkTag = shape.Tag
            End Select

            If Not checkTag Is Nothing Then
                Exit For
            End If
        Next

        If Not checkTag Is Nothing Then
            ' When a comment was selected, the dialog receives the comment's OwnerObject, so it
            ' always works on the valve-type object.
            Dim dialog As New FS_SV_PipeLimitDialog(_root, checkTag)
            dialog.ShowDialog()
        End If

    End Sub
#End Region

#Region "  Method  "
    ''' <summary>
    ''' Reads the selection of _sdoWrapper.ActivePage and acts on the first IndoorUnit found. It
    ''' sums pressure loss over the main tubes, then over the tubes between that indoor unit and the
    ''' typical outdoor unit that are not main tubes, and shows the totals in PressureLostDialog.
    ''' </summary>
    Private Sub PressureLostMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pressureLostMenuItem.Click
        For Each shape As SdoShape In _sdoWrapper.ActivePage.Selection
            If TypeOf shape.Tag Is IndoorUnit Then
                ' With no outdoor or no indoor units in the active system, no dialog opens, and
                ' the loop still ends at the first IndoorUnit.
                If _activeSystem.OutdoorUnits.Any AndAlso _activeSystem.IndoorUnits.Any Then
                    Dim outdoor As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
                    Dim tmpIndoor As IndoorUnit = CType(shape.Tag, IndoorUnit)
                    Dim tmpPressELGasMain As Decimal = 0
                    Dim tmpPressLostMain As Decimal = 0
                    Dim tmpPressLostBranch As Decimal = 0
                    Dim tmpMainTubeB As List(Of Tube) = New List(Of Tube)
                    ' tmpMainTubeB starts empty and is filled by this call. It serves as the
                    ' gas-main sum source and also as the exclusion list for the branch loop
                    ' below.
                    _activeSystem.Connection.GetMainTubeLength(_activeSystem.MainTube, False, Nothing, tmpMainTubeB)
                    For Each item As Tube In tmpMainTubeB
                        ' Each main tube is passed as both tube arguments and summed with the Main
                        ' position. The sum starts at zero, so no main tubes gives 0.
                        tmpPressELGasMain = tmpPressELGasMain + FixedDatas.PressureLosts.GetLostValue(item, item, GlobalModule.CalcPressureLostPos.Main)
                    Next

                    For Each item As Tube In _activeSystem.Connection.GetTopConnectedTubes(tmpIndoor, outdoor, Nothing)
                        ' Only tubes off the main path are treated as branches. Each one is passed
                        ' to GetPressureLossValue together with the main-tube list and both
                        ' running totals.
                        If Not tmpMainTubeB.Contains(item) Then
                            _activeSystem.ErrorCheckClass.GetPressureLossValue(item, tmpMainTubeB, tmpPressLostBranch, tmpPressLostMain)
                        End If
                    Next
                    ' The dialog receives the totals exactly as they stand after both loops.
                    Dim tmpForm As New PressureLostDialog(_activeSystem, tmpPressELGasMain, tmpPressLostBranch, tmpPressLostMain)
                    tmpForm.StartPosition = FormStartPosition.CenterScreen
                    tmpForm.ShowDialog()
                End If
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "  Control  "

#Region "  Central Controller List View  "

    ''' <summary>
    ''' Starts a toolbox drag for the selected controller. The click member is called first so the
    ''' wrapper can enter drag-drop mode before the page mode is checked.
    ''' </summary>
    Private Sub controllersListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        If Me._controllersListView.SelectedItems.Count = 0 Then Exit Sub
        Me._controllersListView_Click(sender, e)
        ' DoDragDrop blocks until the drop finishes or is cancelled. Only after that are the
        ' wrapper's drag mode and guide shape cleared and the page redrawn, so the guide stays
        ' visible during the drag.
        If Me._sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then

            _controllersListView.DoDragDrop(_controllersListView.SelectedItems(0), DragDropEffects.All)
            _sdoWrapper.EndDragDropMode()
            _sdoWrapper.clearGuideShape()
            _sdoActivePage.Draw()
        End If
    End Sub

    ''' <summary>
    ''' Arms the drawing wrapper with the selected controller record: the action mode is set to
    ''' Normal and drag-drop mode starts with the item's Tag.
    ''' </summary>
    Private Sub controllersListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._controllersListView.SelectedItems.Count = 0 Then Exit Sub
        ' sender must be a ListView. The guard above checks _controllersListView, while the item
        ' itself is read from sender.
        Dim controllerlvLocal As ListView = CType(sender, ListView)
        Dim selectedItem As Object = controllerlvLocal.SelectedItems(0).Tag
        ' An ActiveSystem already on the wrapper is kept; the window's _activeSystem is assigned
        ' only when none is set.
        If Me._sdoWrapper.ActiveSystem Is Nothing Then
            Me._sdoWrapper.ActiveSystem = Me._activeSystem
        End If
        ' An item whose Tag is Nothing leaves the wrapper's mode unchanged.
        If controllerlvLocal.SelectedItems.Count > 0 AndAlso selectedItem IsNot Nothing Then
            _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
            _sdoWrapper.StartDragDropMode(selectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the central controller list from FixedDatas.CentralControllers, ordered by category
    ''' and then by each controller's Order.
    ''' </summary>
    Private Sub RefreshListViewItemControllers()
        Dim tmpControllerKeys As New SortedDictionary(Of Long, Object)
        ' Both conditions must hold to skip, so the method continues if either a tab or a
        ' non-negative index is present.
        If _systemC1DockingTab.SelectedTab Is Nothing AndAlso _systemC1DockingTab.SelectedIndex < 0 Then
            Exit Sub
        End If
        If Not IsSelCentralControl() Then
            Exit Sub
        End If
        Dim values As Array
        values = [Enum].GetValues(GetType(GlobalModule.CategoriesEnum_CentralControl))
        Dim imageListController As New ImageList
        Me._controllersListView.Font = New Font("Arial", 8, FontStyle.Regular)
        Me._controllersListView.Items.Clear()
        tmpControllerKeys.Clear()
        Me._controllersListView.View = View.Details
        Me._controllersListView.LabelEdit = False
        Me._controllersListView.HoverSelection = False
        Me._controllersListView.ShowItemToolTips = True
        Me._controllersListView.FullRowSelect = True
        Me._controllersListView.GridLines = False
        Me._controllersListView.HeaderStyle = ColumnHeaderStyle.None
        Me._controllersListView.Columns.Clear()
        ' A width of -2 on the only column makes it fill the list view's remaining width. It is
        ' set again after filling.
        Me._controllersListView.Columns.Add(String.Empty, -2, HorizontalAlignment.Left)
        Me._controllersListView.LargeImageList = New ImageList()
        Me._controllersListView.LargeImageList.ImageSize = New Size(48, 36)
        Me._controllersListView.LargeImageList.ColorDepth = ColorDepth.Depth32Bit

        Me._controllersListView.SmallImageList = New ImageList()
        Me._controllersListView.SmallImageList.ImageSize = New Size(48, 36)
        Me._controllersListView.SmallImageList.ColorDepth = ColorDepth.Depth32Bit

        ' Uses the first three values returned by Enum.GetValues for
        ' CategoriesEnum_CentralControl. cate is both the index into those values and the leading
        ' digit of the sort key.
        For cate As Integer = 0 To 2

            For Each controller As FixedCentralController In FixedDatas.CentralControllers

                ' A controller is skipped only when the document is NEW and the controller is OLD;
                ' every other combination passes.
                If _activeDocument.AgeNumber <> GlobalModule.AgeNumber.NEW OrElse Not controller.AgeNumber = GlobalModule.AgeNumber.OLD Then

                    ' Both filters default to 0 when there is no active system division or no
                    ' document.
                    Dim tmpProductModelKey As GlobalModule.ProductEnum = 0
                    Dim tmpSecondRegion As GlobalModule.SecondRegionKeys = 0
                    If _activeSystem IsNot Nothing AndAlso _activeSystem.SystemDivision IsNot Nothing Then
                        tmpProductModelKey = _activeSystem.SystemDivision.SystemModelKey
                    End If

                    If _activeDocument IsNot Nothing Then
                        tmpSecondRegion = _activeDocument.Properties.SecondRegion
                    End If
                    If controller.CheckCombined(tmpProductModelKey, tmpSecondRegion, False) AndAlso controller.Category = Convert.ToInt32(values.GetValue(cate)) AndAlso Not controller.HideFlag Then
                        ' The key is cate followed by Order zero-padded to ten digits. Example:
                        ' cate 1 and Order 25 give "10000000025", which is 10000000025, so all
                        ' category 1 entries sort after category 0. Two controllers with the same
                        ' category and Order make Add throw.
                        tmpControllerKeys.Add(Convert.ToInt64(cate.ToString & controller.Order.ToString.PadLeft(10, "0"c)), controller)
                    End If
                End If
            Next
        Next

        ' Enumerating the SortedDictionary gives ascending key order, which sets the list order.
        For Each keyvalue As KeyValuePair(Of Long, Object) In tmpControllerKeys
            Dim tmpController As FixedCentralController = keyvalue.Value
            ' Images are keyed by ModelNumber, so ImageKey below finds the matching picture in
            ' both image lists.
            Me._controllersListView.LargeImageList.Images.Add(tmpController.ModelNumber, Me.getImageToolBoxItem(tmpController.ImageName))
            Me._controllersListView.SmallImageList.Images.Add(tmpController.ModelNumber, Me.getImageToolBoxItem(tmpController.ImageName))
            Dim lvi As New System.Windows.Forms.ListViewItem

            lvi.Text = tmpController.Name & " [" & tmpController.ModelNumber & "]"
            lvi.ImageKey = tmpController.ModelNumber
            lvi.ToolTipText = tmpController.ModelNumber
            lvi.Tag = tmpController
            _controllersListView.Items.Add(lvi)
        Next

        Me.SettingToolTip(_controllersListView)
        Me._controllersListView.Columns(0).Width = -2
    End Sub

    ''' <summary>
    ''' Refreshes the central control image for the document of _activeSystem with the given tubing
    ''' system, then looks up the tubing system whose text is "Central Controls".
    ''' </summary>
    Private Sub drawTabImage(ts As TubingSystem)
        Dim tmpTabPageSDO As SdoPage
        Dim tmpTabPageTubingKey As SdoPage
        CentralControlImage.RefreshImage(_activeSystem.Document, ts)

        tmpTabPageTubingKey = _activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage

        tmpTabPageSDO = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Same drag sequence as the controller list, applied to the ERV kit list.
    ''' </summary>
    Private Sub ervKitListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        If Me._ervKitListView.SelectedItems.Count = 0 Then Exit Sub
        Me._ervKitListView_Click(sender, e)

        If Me._sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            _ervKitListView.DoDragDrop(_ervKitListView.SelectedItems(0), DragDropEffects.All)
            _sdoWrapper.EndDragDropMode()
            _sdoWrapper.clearGuideShape()
            _sdoActivePage.Draw()
        End If
    End Sub

    ''' <summary>
    ''' Same arming steps as the controller click, using the ERV kit item's Tag.
    ''' </summary>
    Private Sub ervKitListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._ervKitListView.SelectedItems.Count = 0 Then Exit Sub

        Dim controllerlvLocal As ListView = CType(sender, ListView)
        Dim selectedItem As Object = controllerlvLocal.SelectedItems(0).Tag
        If Me._sdoWrapper.ActiveSystem Is Nothing Then
            Me._sdoWrapper.ActiveSystem = Me._activeSystem
        End If
        If controllerlvLocal.SelectedItems.Count > 0 AndAlso selectedItem IsNot Nothing Then
            _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
            _sdoWrapper.StartDragDropMode(selectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Shows one entry per visible ERV kit division. Each entry uses the division's name and image,
    ''' and its Tag is the first visible kit in that division.
    ''' </summary>
    Private Sub RefreshListViewItemERVKit()
        Dim tmpERVKitKeys As New SortedDictionary(Of Long, Object)
        If _systemC1DockingTab.SelectedTab Is Nothing AndAlso _systemC1DockingTab.SelectedIndex < 0 Then
            Exit Sub
        End If
        If Not IsSelERVKit() Then
            Exit Sub
        End If

        Dim tmpImageListController As New ImageList
        Me._ervKitListView.Font = New Font("Arial", 8!, FontStyle.Regular)
        Me._ervKitListView.Items.Clear()
        tmpERVKitKeys.Clear()
        Me._ervKitListView.View = View.Details
        Me._ervKitListView.LabelEdit = False
        Me._ervKitListView.HoverSelection = False
        Me._ervKitListView.ShowItemToolTips = True
        Me._ervKitListView.FullRowSelect = True
        Me._ervKitListView.GridLines = False
        Me._ervKitListView.HeaderStyle = ColumnHeaderStyle.None
        Me._ervKitListView.Columns.Clear()
        Me._ervKitListView.Columns.Add(String.Empty, -2, HorizontalAlignment.Left)
        Me._ervKitListView.LargeImageList = New ImageList()
        Me._ervKitListView.LargeImageList.ImageSize = New Size(48, 36)
        Me._ervKitListView.LargeImageList.ColorDepth = ColorDepth.Depth32Bit

        Me._ervKitListView.SmallImageList = New ImageList()
        Me._ervKitListView.SmallImageList.ImageSize = New Size(48, 36)
        Me._ervKitListView.SmallImageList.ColorDepth = ColorDepth.Depth32Bit

        Dim tmpDivisionKeys As New List(Of Integer)
        For Each tsss As TubingSystem In _activeDocument.TubingSystems
            If tsss.SystemDivision IsNot Nothing AndAlso Not tmpDivisionKeys.Contains(tsss.SystemDivisionKey) Then
                tmpDivisionKeys.Add(tsss.SystemDivisionKey)
            End If
        Next
        For Each division As FixedERVKitDivision In FixedDatas.ERVKitDivisions
            If division.HideFlag Then
                Continue For
            End If
            ' Hidden kits are passed over. The inner loop stops at the first match, so later kits
            ' of the same division never appear.
            For Each ervkit As FixedERVKit In FixedDatas.ERVKits
                If ervkit.HideFlag Then
                    Continue For
                End If
                If ervkit.DivisionKey = division.Key Then
                    ' The key is the division key, so entries sort by division key. A division key
                    ' that repeats in FixedDatas.ERVKitDivisions makes Add throw.
                    tmpERVKitKeys.Add(division.Key, ervkit)
                    Exit For
                End If
            Next
        Next

        ' The tab is shown only when at least one division produced a kit. Otherwise the list is
        ' disabled, the tab is hidden and it gets a different caption resource.
        If tmpERVKitKeys.Count > 0 Then
            _ervKitListView.Enabled = True
            _ervKitTabPage.TabVisible = True
            _ervKitTabPage.CaptionText = MyBase.getString("DO001O0030")
            For Each keyvalue As KeyValuePair(Of Long, Object) In tmpERVKitKeys
                Dim tmpERVKit As FixedERVKit = keyvalue.Value
                Me._ervKitListView.LargeImageList.Images.Add(tmpERVKit.Division.TypeName, Me.getImageToolBoxItem(tmpERVKit.Division.ImageName))
                Me._ervKitListView.SmallImageList.Images.Add(tmpERVKit.Division.TypeName, Me.getImageToolBoxItem(tmpERVKit.Division.ImageName))
                Dim lvi As New System.Windows.Forms.ListViewItem
                lvi.Text = tmpERVKit.Division.TypeName
                lvi.ImageKey = tmpERVKit.Division.TypeName
                lvi.ToolTipText = tmpERVKit.Division.TypeName
                lvi.Tag = tmpERVKit
                _ervKitListView.Items.Add(lvi)
            Next
            Me.SettingToolTip(_ervKitListView)
            Me._ervKitListView.Columns(0).Width = -2
        Else
            _ervKitListView.Enabled = False
            _ervKitTabPage.TabVisible = False
            _ervKitTabPage.CaptionText = MyBase.getString("D0080M0002")
        End If
    End Sub
#Region "  Heat exchanger List View  "

    ''' <summary>
    ''' Same drag sequence as the controller list, applied to the heat exchanger list.
    ''' </summary>
    Private Sub heatExchangerListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        If Me._heatExchangerListView.SelectedItems.Count = 0 Then Exit Sub
        Me._heatExchangerListView_Click(sender, e)
        If Me._sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            _heatExchangerListView.DoDragDrop(_heatExchangerListView.SelectedItems(0), DragDropEffects.All)
            _sdoWrapper.EndDragDropMode()
            _sdoWrapper.clearGuideShape()
            _sdoActivePage.Draw()

        End If

    End Sub

    ''' <summary>
    ''' Same arming steps as the controller click, using the heat exchanger item's Tag.
    ''' </summary>
    Private Sub heatExchangerListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._heatExchangerListView.SelectedItems.Count = 0 Then Exit Sub

        Dim controllerlvLocal As ListView = CType(sender, ListView)
        Dim selectedItem As Object = controllerlvLocal.SelectedItems(0).Tag
        If Me._sdoWrapper.ActiveSystem Is Nothing Then
            Me._sdoWrapper.ActiveSystem = Me._activeSystem
        End If
        If controllerlvLocal.SelectedItems.Count > 0 AndAlso selectedItem IsNot Nothing Then
            _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
            _sdoWrapper.StartDragDropMode(selectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Lists one ventilator per visible ventilator division, under the same age rule as the
    ''' controllers, keyed and sorted by division key.
    ''' </summary>
    Private Sub RefreshListViewItemHeatExchangers()
        Dim tmpVentilatorKeys As New SortedDictionary(Of Long, Object)
        If _systemC1DockingTab.SelectedTab Is Nothing AndAlso _systemC1DockingTab.SelectedIndex < 0 Then
            Exit Sub
        End If
        If Not IsSelHeatExchange() Then
            Exit Sub
        End If

        Dim tmpImageListController As New ImageList
        Me._heatExchangerListView.Font = New Font("Arial", 8!, FontStyle.Regular)
        Me._heatExchangerListView.Items.Clear()
        tmpVentilatorKeys.Clear()
        Me._heatExchangerListView.View = View.Details
        Me._heatExchangerListView.LabelEdit = False
        Me._heatExchangerListView.HoverSelection = False
        Me._heatExchangerListView.ShowItemToolTips = True
        Me._heatExchangerListView.FullRowSelect = True
        Me._heatExchangerListView.GridLines = False
        Me._heatExchangerListView.HeaderStyle = ColumnHeaderStyle.None
        Me._heatExchangerListView.Columns.Clear()
        Me._heatExchangerListView.Columns.Add(String.Empty, -2, HorizontalAlignment.Left)
        Me._heatExchangerListView.LargeImageList = New ImageList()
        Me._heatExchangerListView.LargeImageList.ImageSize = New Size(48, 36)
        Me._heatExchangerListView.LargeImageList.ColorDepth = ColorDepth.Depth32Bit

        Me._heatExchangerListView.SmallImageList = New ImageList()
        Me._heatExchangerListView.SmallImageList.ImageSize = New Size(48, 36)
        Me._heatExchangerListView.SmallImageList.ColorDepth = ColorDepth.Depth32Bit

        Dim tmpDivisionKeys As New List(Of Integer)
        For Each tsss As TubingSystem In _activeDocument.TubingSystems
            If tsss.SystemDivision IsNot Nothing AndAlso Not tmpDivisionKeys.Contains(tsss.SystemDivisionKey) Then
                tmpDivisionKeys.Add(tsss.SystemDivisionKey)
            End If
        Next
        For Each division As FixedVentilatorDivision In FixedDatas.VentilatorDivisions
            If division.HideFlag Then
                Continue For
            End If
            ' The age rule is applied twice: once to the division and once to each ventilator. For
            ' a NEW document, an OLD division or an OLD ventilator is left out.
            If _activeDocument.AgeNumber <> GlobalModule.AgeNumber.NEW OrElse Not division.AgeNumber = GlobalModule.AgeNumber.OLD Then
                For Each ventilator As FixedVentilator In FixedDatas.Ventilators
                    If ventilator.HideFlag Then
                        Continue For
                    End If
                    If _activeDocument.AgeNumber <> GlobalModule.AgeNumber.NEW OrElse Not ventilator.AgeNumber = GlobalModule.AgeNumber.OLD Then
                        If ventilator.DivisionKey = division.Key Then
                            ' The first ventilator that passes both filters represents its
                            ' division, and the search for that division stops there.
                            tmpVentilatorKeys.Add(division.Key, ventilator)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        ' When no division qualifies, the list is disabled and the tab is hidden with the
        ' D0001M0155 caption instead of DO001O0030.
        If tmpVentilatorKeys.Count > 0 Then
            _heatExchangerListView.Enabled = True
            _heatExchangerTabPage.TabVisible = True
            _heatExchangerTabPage.CaptionText = MyBase.getString("DO001O0030")
            For Each keyvalue As KeyValuePair(Of Long, Object) In tmpVentilatorKeys
                Dim tmpVentilator As FixedVentilator = keyvalue.Value
                Me._heatExchangerListView.LargeImageList.Images.Add(tmpVentilator.Division.TypeName, Me.getImageToolBoxItem(tmpVentilator.Division.ImageName))
                Me._heatExchangerListView.SmallImageList.Images.Add(tmpVentilator.Division.TypeName, Me.getImageToolBoxItem(tmpVentilator.Division.ImageName))
                Dim lvi As New System.Windows.Forms.ListViewItem
                lvi.Text = tmpVentilator.Division.TypeName
                lvi.ImageKey = tmpVentilator.Division.TypeName
                lvi.ToolTipText = tmpVentilator.Division.TypeName
                lvi.Tag = tmpVentilator
                _heatExchangerListView.Items.Add(lvi)
            Next
            Me.SettingToolTip(_heatExchangerListView)

            Me._heatExchangerListView.Columns(0).Width = -2
        Else
            _heatExchangerListView.Enabled = False
            _heatExchangerTabPage.TabVisible = False

            _heatExchangerTabPage.CaptionText = MyBase.getString("D0001M0155")
        End If
    End Sub
#End Region

#End Region

End Class
