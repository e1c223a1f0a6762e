' Handles the main window's events for the toolbox list views, the IMS bulk selection dialog,
' drawing action-mode changes, ribbon quick-access text, the license and update check, and the
' recent-file history. Action-mode changes keep the function-point display, the ribbon check boxes
' and the IMS or large PAC pipe marks in step with the current drawing mode. The recent-file list
' lives in _fileAccessHistries, is loaded from and saved to the application config, and is redrawn
' as link-label rows on the start panel by RefreshDocumentFileAccessHistries. Load reads the
' history, and Shown then runs the license check and, after a LoadAfter boot, builds the system
' pages and ribbon state in a fixed order.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility
Imports ST.Common
Imports C1.Win.C1Ribbon

Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "Method"
#Region "Scroll Bar Show"

    ''' <summary>
    ''' Layoutイベントでスクロールバーを表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lv_ShowScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles _
        _unitListView.Layout, _accessoryListView.Layout, _controllersListView.Layout, _heatExchangerListView.Layout, _
        _ervKitListView.Layout
        ' The scroll bar is hidden on every layout pass of each handled list view, before any
        ' other check.
        ShowScrollBar(CType(sender, ListView).Handle, 0, False)

        If Not TypeOf sender Is ListView Then
            Return
        End If

        Dim senderListView As ListView = CType(sender, ListView)
        ' Only the unit list view gets the extra refresh, and an empty list returns early.
        If senderListView.Name = "_unitListView" Then
            If _unitListView.Items.Count < 1 Then
                Return
            End If

            ' マスタデータのスクロールバーが表示されなくさせるため、Refreshさせる
            Dim sTopItemIndex As Integer = If(_unitListView.TopItem Is Nothing, -1, _unitListView.TopItem.Index)
            ' _listViewMaxScroll holds the highest top-item index seen so far, so the refresh runs
            ' only when the list has scrolled further than before. For example, with 5 stored, a
            ' top index of 8 stores 8 and refreshes, while a top index of 3 returns. A missing
            ' TopItem gives -1, which returns unless the stored value is below -1.
            If sTopItemIndex <= _listViewMaxScroll Then
                Return
            End If
            _listViewMaxScroll = sTopItemIndex
            _unitListView.Refresh()
        End If
    End Sub


#End Region

#Region "IMS"

    ''' <summary>
    ''' 部材一括選択ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _callIMSButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _callIMSButton.Click
        ' The dialog only opens for an IMS system.
        If Not (_activeSystem.Product = GlobalModule.ProductEnum.IMS) Then
            Return
        End If
        ' Using disposes the dialog whether or not it returns OK.
        Using dg As New IMS_Selection(_activeSystem)
        If dg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' After OK, the selection is cleared before the combination is redrawn. Clearing the
            ' undo buffers means earlier edits cannot be undone past this bulk change. The steps
            ' then mark everything for refresh, draw, and end in selection mode.
            _sdoActivePage.Selection.Clear()
            _sdoWrapper.DrawCombinationIMS()
            _activeSystem.AutoTubing(False)
            _activeSystem.SdoPage.UndoBuffers.Clear()
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()
            _sdoActivePage.ActionMode = SdoActionModes.選択
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Reuses the button handler, which reads neither sender nor e.
    ''' </summary>
    Private Sub _IMSLabel_Click(sender As Object, e As EventArgs) Handles _IMSLabel.Click
        _callIMSButton_Click(_callIMSButton, Nothing)
    End Sub

#End Region

#Region "Sdo Wrapper"

    Private Sub _sdoWrapper_ActionModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        _sdoWrapper.ActionModeChanged
        ' flg is True for arc mode and for any mode whose enum value lies between ポリライン and
        ' 直角ポリライン inclusive.
        Dim flg As Boolean = False
        Select Case _sdoActivePage.ActionMode
            Case SdoActionModes.円弧, SdoActionModes.ポリライン To SdoActionModes.直角ポリライン
                flg = True
        End Select

        For Each layer As SdoLayer In _sdoActivePage.Layers
            ' Function points show only on layers that are visible and only while one of those
            ' drawing modes is active.
            layer.FunctionPointsVisible = (layer.Visible And flg)
        Next

        _sdoActivePage.Draw()

        ' Each ribbon check box stays checked only while the mode it stands for is active. Leaving
        ' that mode unchecks it.
        If _pipeViewRibbonToggleButton.Pressed Then
            If _pipingNormalCheck.Checked AndAlso
               Not _sdoActivePage.ActionMode = SdoActionModes.直角ポリライン Then _pipingNormalCheck.Checked = False
            If _pipingSlantCheck.Checked AndAlso
               Not _sdoActivePage.ActionMode = SdoActionModes.ポリライン Then _pipingSlantCheck.Checked = False
        End If
        If _wireViewRibbonToggleButton.Pressed Then
            If _wiringEnterCheck.Checked AndAlso
               Not _sdoActivePage.ActionMode = SdoActionModes.ポリライン Then _wiringEnterCheck.Checked = False
            If _wireAddNameCheck.Checked AndAlso Not _sdoActivePage.ActionMode = SdoActionModes.選択 Then _wireAddNameCheck.Checked = False
        End If
        If _powerWiringViewRibbonToggleButton.Pressed AndAlso _powerEnterCheck.Checked AndAlso _
            Not _sdoActivePage.ActionMode = SdoActionModes.ポリライン Then _powerEnterCheck.Checked = False

        ' The mode is captured once so that both mark branches below test the same value.
        Dim mode As SdoActionModes = _sdoActivePage.ActionMode
        If _activeSystem IsNot Nothing Then
            If _activeSystem.IsIMS Then
                If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Pipe Then
                    If mode = SdoActionModes.直角ポリライン OrElse mode = SdoActionModes.ポリライン Then
                        _sdoWrapper.CreateIMSPipesMark(_sdoActivePage)
                        ' The jump skips only the IMS mark deletion. The large PAC mark logic
                        ' after the label still runs.
                        GoTo LABEL_UPDATEINPUTTYPEBUTTON
                    End If
                End If
                If _sdoActivePage.ActionMode = SdoActionModes.選択 Then
                    _sdoWrapper.DeleteIMSPipesMark()
                End If
            End If
LABEL_UPDATEINPUTTYPEBUTTON:
            ' When the system is not a large PAC, this goes straight to the input-type button
            ' update.
            If Not _activeSystem.isLargePAC Then GoTo LABEL_UPDATEINPUTTYPEBUTTON_ACTUALLY
            If _sdoWrapper.InputMode = GlobalModule.InputModeTypes.Pipe Then
                If mode = SdoActionModes.直角ポリライン OrElse mode = SdoActionModes.ポリライン Then
                    ' Marks are created when pipe input is used with either polyline mode. In
                    ' selection mode they are deleted instead, and in other modes they are left as
                    ' they are.
                    _sdoWrapper.CreateLargePAC_PipeMarks(_sdoActivePage)
                    GoTo LABEL_UPDATEINPUTTYPEBUTTON_ACTUALLY
                End If
            End If
            If _sdoActivePage.ActionMode = SdoActionModes.選択 Then
                _sdoWrapper.DeleteLargePAC_PipeMarks()
            End If
        End If
LABEL_UPDATEINPUTTYPEBUTTON_ACTUALLY:

        UpdateInputTypeButton()
    End Sub

#End Region

    ''' <summary>
    ''' Sdo Wrapper Refresh Tool Box
    ''' </summary>
    Private Sub _sdoWrapper_RefreshToolBox() Handles _sdoWrapper.RefreshToolBox
        ' Rebuilds the toolbox list items whenever the wrapper asks for it.
        RefreshListViewItem()
    End Sub


    ''' <summary>
    ''' RibbonClick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _c1Ribbon_RibbonEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        _c1Ribbon.MouseClick
        ' Any click on the ribbon clears the wrapper's text box.
        _sdoWrapper.ClearTextBox()
    End Sub

    ''' <summary>
    ''' ファイルをドロップ ダウンした際
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _ribbonMenu_File_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _ribbonMenu_File.DropDown
        _sdoWrapper.ClearTextBox()
        ' While the File menu is open, the quick-access menus show no sub-item text.
        For Each ctrl As Object In RibbonQat1.Items
            setSubMenuText(ctrl, False)
        Next
    End Sub

    ''' <summary>
    ''' ファイルのドロップ ダウンを閉じた際
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _ribbonMenu_File_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _ribbonMenu_File.DropDownClosed
        ' When the File menu closes, the sub-item text is restored from each item's Description.
        For Each ctrl As Object In RibbonQat1.Items
            setSubMenuText(ctrl, True)

        Next
    End Sub

    ''' <summary>
    ''' アイテムが追加された際にテキストを表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RibbonQat1_ItemsChanged(sender As Object, e As C1.Win.C1Ribbon.QatItemsChangedEventArgs) Handles RibbonQat1.ItemsChanged
        ' An item added to the quick-access bar has its sub-item text blanked, and an item removed
        ' from it has the text restored. Other actions are ignored.
        If e.Action = QatItemAction.Add Then
            setSubMenuText(e.Item, False)
        ElseIf e.Action = QatItemAction.Remove Then
            setSubMenuText(e.Item, True)
        End If
    End Sub

    ''' <summary>
    ''' アイテムのテキストプロパティをセット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="setText"></param>
    ''' <remarks></remarks>
    Private Sub setSubMenuText(sender As Object, setText As Boolean)

        ' Only RibbonMenu items are processed, and only one level of their child menus and
        ' buttons. The & sign is doubled so it shows literally instead of acting as a mnemonic.
        If TypeOf sender Is RibbonMenu Then
            For Each ctrl As Object In CType(sender, RibbonMenu).Items
                If TypeOf ctrl Is RibbonMenu Then
                    CType(ctrl, C1.Win.C1Ribbon.RibbonMenu).Text = If(setText, CType(ctrl, RibbonMenu).Description.Replace("&", "&&"), "")
                ElseIf TypeOf ctrl Is RibbonButton Then
                    CType(ctrl, C1.Win.C1Ribbon.RibbonButton).Text = If(setText, CType(ctrl, RibbonButton).Description.Replace("&", "&&"), "")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' サーバライセンス検証
    ''' </summary>
    ''' <param name="hasParentShow"></param>
    ''' <remarks></remarks>
    Private Sub TryServerProcess(ByVal hasParentShow As Boolean)

        ' Runs only for a registered license whose user config DataStatusFlg equals 2.
        If Root.LicenseManager.IsRegist = True Then
            If Root.LicenseManager.UserConfig.DataStatusFlg = 2 Then
                ' The version info file is written before the server is asked for the latest
                ' version.
                createVersionInfoFile()

                'アップデートがあるかどうか確認する
                Root.LicenseManager.TryServerLicenseVersion()

                If hasParentShow = True Then
                    ' The update dialog opens only for a call from a shown parent and only when
                    ' the license manager is not waiting for a result.
                    If Not Root.LicenseManager.UserConfig.WaitForResultFlg Then
                        checkSelectionToolUpdater(hasParentShow)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    '''  バージョン情報ファイル作成(IniFileBase継承クラス以外のパッケージマスタデータバージョン更新処理用)
    ''' </summary>
    Private Sub createVersionInfoFile()

        'アプリケーションの現在のバージョンを確認する
        Dim ver() As String = Split(Application.ProductVersion.ToString, ".")
        Dim appverstr As String = ""
        If ver.Length >= 3 Then
            appverstr = ver(0) & "." & ver(1) & "." & ver(2)
        End If
        'マスタデータの現在のバージョンを確認する
        Dim masterstr As String = FixedDatas.GetLatestVersion(Root.AppDeclare.MasterRegionDataRootPath, FixedDatas.DataType.Production)
        '現在のバージョンを書き込むファイルを作成する
        Dim verinfo As ST.Common.VersionInfoClass = New ST.Common.VersionInfoClass(Root.AppDeclare)
        ' Records the application and master data versions under the same kind value 2 and the
        ' "Default" key.
        verinfo.SetVersion(AppDeclare.downloadfilekinds.Application, 2, "Default", appverstr)
        verinfo.SetVersion(AppDeclare.downloadfilekinds.MasterFiles, 2, "Default", masterstr)
        Dim filename As String = ""
        verinfo.SetVersionInfoFile(filename)

    End Sub

    ''' <summary>
    ''' 最新セレクションツールのチェックとダウンロード(Update)
    ''' </summary>
    ''' <param name="hasParentShow"></param>
    ''' <remarks></remarks>
    Private Sub checkSelectionToolUpdater(ByVal hasParentShow As Boolean)

        Dim CheckFilesCount As Integer

        ' Counts the pending application, master and distribution files. If the total is zero, no
        ' dialog is shown.
        CheckFilesCount = Root.LicenseManager.latestVersionUpdaterInfo.applications.Count + Root.LicenseManager.latestVersionUpdaterInfo.masterfiles.Count + Root.LicenseManager.latestVersionUpdaterInfo.distfiles.Count

        ' 更新するものが無ければ
        If CheckFilesCount = 0 Then Return

        Using update As New SelectionToolUpdater(_root)
            Dim res As DialogResult = update.ShowDialog

            ' マスタデータ・ライセンスの更新

            If res = DialogResult.OK Then
                'アプリケーション更新の場合、アプリケーションを終了する
                If update.MustAppEnd Then
                    ' Close does not leave this method, so the master data reload below still runs
                    ' after it.
                    Me.Close()
                End If


                ' Reloads the data type list and the fixed data in this order, LoadFrst before
                ' Load.
                FixedDatas.DataTypeList = (New MasterDataTypeClass(Root.AppDeclare)).GetDataTypes()

                Dim lang As GlobalModule.LanguageKeys
                ' Reads the language from the user region data directory. A value that does not
                ' parse as a LanguageKeys name falls back to English.
                If Not System.Enum.TryParse(Of GlobalModule.LanguageKeys)(ResourceUtility.GetInstance().ReadLanguageFile(Root.AppDeclare.UserRegionDataDirectory.ToString), lang) Then
                    lang = GlobalModule.LanguageKeys.English
                End If
                FixedDatas.LoadFrst(Application.StartupPath)
                FixedDatas.Load(Application.StartupPath, lang)
                'マスタデータの現在のバージョンを確認する
                Dim masterstr As String = FixedDatas.GetLatestVersion(Root.AppDeclare.MasterRegionDataRootPath, FixedDatas.DataType.Production)
                Dim verinfo As ST.Common.VersionInfoClass = New ST.Common.VersionInfoClass(Root.AppDeclare)
                ' Unlike createVersionInfoFile, only the master files entry is written here.
                verinfo.SetVersion(AppDeclare.downloadfilekinds.MasterFiles, 2, "Default", masterstr)
                Dim filename As String = ""
                verinfo.SetVersionInfoFile(filename)

                ' When no default frequency is set and no region model lists Hz60 in a non-empty
                ' Cycle list, the default becomes Hz60.
                If _root.AppConfig.DefaultFrequency.Equals(GlobalModule.FrequencyKeys.None) AndAlso (From item As KeyValuePair(Of Integer, FixedRegion_ModelEnum) In FixedDatas.Region_ModelEnums Where item.Value.Cycle.Count > 0 AndAlso item.Value.Cycle.Contains(CycleKeys.Hz60)).Any = False Then
                    _root.AppConfig.DefaultFrequency = GlobalModule.FrequencyKeys.Hz60
                End If

            End If
        End Using

    End Sub

    ''' <summary>
    ''' Forwards the drag to the shared controllers handler.
    ''' </summary>
    Private Sub _controllersListView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
        Handles _controllersListView.ItemDrag
        controllersListView_ItemDrag(sender, e)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when it is attached with AddHandler.
    ''' </summary>
    Private Sub _controllersListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        controllersListView_Click(sender, e)
    End Sub

    Private Sub _heatExchangerListView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
        Handles _heatExchangerListView.ItemDrag
        heatExchangerListView_ItemDrag(sender, e)
    End Sub

    Private Sub _heatExchangerListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        heatExchangerListView_Click(sender, e)
    End Sub

    Private Sub _ervKitListView_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
        Handles _ervKitListView.ItemDrag
        ervKitListView_ItemDrag(sender, e)
    End Sub

    Private Sub _ervKitListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ervKitListView_Click(sender, e)
    End Sub

    ''' <summary>
    '''  Toolboxの表示変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectedToolBoxVisible()
        ' Returns only when no tab is selected and the selected index is negative.
        If _systemC1DockingTab.SelectedTab Is Nothing AndAlso _systemC1DockingTab.SelectedIndex < 0 Then
            Return
        End If

        ' The toolbox is emptied and then gets the page set that matches the selected tab's
        ' English name, so localized tab text does not affect the choice.
        _toolBoxC1DockingTab.TabPages.Clear()

        Select Case GetSelEnglishTabName()
            Case "Central Controls"
                RefreshListViewItemControllers()
                _toolBoxC1DockingTab.TabPages.Add(_controllersTabPage)

            Case "Ventilators"
                RefreshListViewItemHeatExchangers()
                _toolBoxC1DockingTab.TabPages.Add(_heatExchangerTabPage)

            Case "ERV"
                RefreshListViewItemERVKit()
                _toolBoxC1DockingTab.TabPages.Add(_ervKitTabPage)

            Case "3D View"

                RefreshListViewItemIsometric()
                _toolBoxC1DockingTab.TabPages.Add(_isometricViewTabPage)

            Case Else
                RefreshListViewItem()
                Dim tubingSys As TubingSystem = GetSelTubingSystem()
                ' The unit page is left out for IMS, custom and large PAC systems, but the
                ' accessory page is always added in this branch.
                If Not (tubingSys.Product = GlobalModule.ProductEnum.IMS) AndAlso Not tubingSys.IsCustom AndAlso Not tubingSys.isLargePAC Then
                    _toolBoxC1DockingTab.TabPages.Add(_unitTabPage)
                End If
                _toolBoxC1DockingTab.TabPages.Add(_accessoryTabPage)
                _unitTabPage.Show()
        End Select
    End Sub

    ''' <summary>
    ''' アイテムのImage取得  
    ''' </summary>
    ''' <param name="imageName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getImageToolBoxItem(ByVal imageName As String) As Image

        ' Pads the toolbox image to a 4:3 shape.
        Return getImageChangeAspect(imageName, 4, 3)

    End Function

    ''' <summary>
    ''' 指定したサイズでImage返す
    ''' </summary>
    ''' <param name="imageName"></param>
    ''' <param name="aspectX"></param>
    ''' <param name="aspectY"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getImageChangeAspect(ByVal imageName As String, ByVal aspectX As Integer, ByVal aspectY As Integer) As Image
        ' The image name is looked up in lower case.
        Dim img As Image = _root.ImageManager.GetImage(imageName.ToLower)
        Dim baseAspectX As Double = img.Width / aspectX
        Dim baseAspectY As Double = img.Height / aspectY
        Dim posX As Integer = 0
        Dim posY As Integer = 0
        Dim retWidth As Integer = 0
        Dim retheight As Integer = 0

        ' Compares width and height per aspect unit to pick the side to pad, then centers the
        ' image on a larger canvas whose new area is transparent. For example, a 200x100 image at
        ' 4:3 gives 50 against 33.3, so the canvas becomes 200x150 with the image drawn at y 25.
        If baseAspectX > baseAspectY Then
            retWidth = img.Width
            retheight = CType(baseAspectX * aspectY, Integer)
            posX = 0
            posY = CType(((retheight - img.Height) / 2), Integer)
        ElseIf baseAspectX < baseAspectY Then
            retWidth = CType(baseAspectY * aspectX, Integer)
            retheight = img.Height
            posX = CType(((retWidth - img.Width) / 2), Integer)
            posY = 0
        Else
            ' When the ratio already matches, the source image is returned as is, not a new
            ' bitmap.
            Return img
        End If

        Dim bf As New Bitmap(retWidth, retheight)
        Dim gc As Graphics = Graphics.FromImage(bf)
        gc.DrawImage(img, posX, posY, img.Width, img.Height)
        gc.Dispose()
        Return bf
    End Function

    ''' <summary>
    ''' ツールコンポーネントへのツールチップ表示設定
    ''' </summary>
    ''' <param name="control">ツールチップを設定するコンポーネント</param>
    ''' <remarks></remarks>
    Private Sub SettingToolTip(ByVal control As System.Windows.Forms.ListView)
        ' Each call creates a new ToolTip that shows the control's Name. The delays are in
        ' milliseconds.
        Dim cToolTip As New ToolTip
        cToolTip.InitialDelay = 10
        cToolTip.ReshowDelay = 10
        cToolTip.AutoPopDelay = 10000
        cToolTip.ShowAlways = True
        cToolTip.UseAnimation = False
        cToolTip.UseFading = False
        cToolTip.SetToolTip(control, control.Name)
    End Sub
#End Region

#Region "FileAccessHistry"
    Public Event FileAccessHistryChanged As EventHandler

    Protected Sub LoadFileAccessHistries()
        _fileAccessHistries.Clear()
        ' Config entries are numbered from 1. Reading stops at the first empty entry, so entries
        ' after a gap are not loaded.
        For idx As Integer = 1 To _fileAccessHistryMaxCount
            Dim histry As String = _root.AppConfig.GetFileAccessHistry(idx)
            If histry.Length = 0 Then Exit For
            _fileAccessHistries.Add(histry)
        Next
    End Sub

    Protected Sub SaveFileAccessHistries()
        ' The stored entries are cleared first, so the config holds only the current list. With a
        ' maximum of 3, entries 1 to 3 are written and the loop then exits.
        _root.AppConfig.ClearFileAccessHistrys()
        Dim idx As Integer = 1
        For Each histry As String In _fileAccessHistries
            _root.AppConfig.SetFileAccessHistry(idx, histry)
            idx = idx + 1
            If idx > _fileAccessHistryMaxCount Then Exit For
        Next
    End Sub

    Public ReadOnly Property FileAccessHistries() As String()
        Get
            ' Returns a new array, so callers cannot change the internal list.
            Return _fileAccessHistries.ToArray
        End Get
    End Property

    Public Sub AddFileAccessHistry(ByVal addfilePath As String)
        ' Walks backwards so that RemoveAt does not skip entries. Full paths are compared, so
        ' relative and absolute forms of the same file count as duplicates.
        For idx As Integer = _fileAccessHistries.Count - 1 To 0 Step -1
            If System.IO.Path.GetFullPath(_fileAccessHistries(idx)) = System.IO.Path.GetFullPath(addfilePath) Then
                _fileAccessHistries.RemoveAt(idx)
            End If
        Next

        ' The newest file goes first. Because at most one entry is added, dropping the last one
        ' keeps the list within the maximum.
        _fileAccessHistries.Insert(0, addfilePath)
        If _fileAccessHistries.Count > _fileAccessHistryMaxCount Then
            _fileAccessHistries.RemoveAt(_fileAccessHistries.Count - 1)
        End If
        ' Saves before raising the event, so listeners read the persisted list.
        SaveFileAccessHistries()
        OnFileAccessHistryChanged(New EventArgs())
    End Sub

    Public Sub ClearFileAccessHistries()
        _fileAccessHistries.Clear()
        SaveFileAccessHistries()
        OnFileAccessHistryChanged(New EventArgs())
    End Sub

    Public Sub OnFileAccessHistryChanged(ByVal e As EventArgs)
        RaiseEvent FileAccessHistryChanged(Me, e)
    End Sub

    Public Sub RefreshDocumentFileAccessHistries()
        ' Tears down the rows from the previous build. The label, remove-label and panel lists run
        ' in parallel, so index 0 of each belongs to the same row, and handlers are detached
        ' before each control is disposed.
        While _histryFileNameLinkLabels.Count > 0
            ''Dispose コントロールを片付ける
            Dim CPpanel As Panel = _histryFileNamePanels(0)
            CPpanel.Visible = False
            Dim CPlabel As Label = _histryFileNameLinkLabels(0)
            RemoveHandler DirectCast(CPlabel, LinkLabel).LinkClicked, AddressOf _baseHistryFileNameLinkLabel_LinkClicked
            _histryFileNameLinkLabels.Remove(CPlabel)
            CPlabel.Dispose()
            CPlabel = _histryFileNameLinkRemoveLabels(0)
            RemoveHandler DirectCast(CPlabel, LinkLabel).LinkClicked, AddressOf _baseHistryFileNameLinkRemoveLabel_LinkClicked
            _histryFileNameLinkRemoveLabels.Remove(CPlabel)
            CPlabel.Dispose()
            _startPanel.Controls.Remove(CPpanel)
            _histryFileNamePanels.Remove(CPpanel)
            CPpanel.Dispose()

        End While

        If _fileAccessHistries.Count = 0 Then
            Return
        End If
        Dim idx As Integer = 0
        For Each histry As String In _fileAccessHistries
            ' Only the first _histryFileShowCount entries are shown, even when more are stored.
            If idx >= _histryFileShowCount Then Return
            ' Copies the look of the designer's template label. The text is the file name only,
            ' and Tag keeps the full path for the click handler.
            Dim llbl As New LinkLabel
            With llbl
                .ActiveLinkColor = _baseHistryFileNameLinkLabel.ActiveLinkColor
                .AutoSize = False
                .Height = _baseHistryFileNameLinkLabel.Height
                .Width = _baseHistryFileNameLinkLabel.Width
                .BackColor = _baseHistryFileNameLinkLabel.BackColor
                .DisabledLinkColor = _baseHistryFileNameLinkLabel.DisabledLinkColor
                .LinkBehavior = _baseHistryFileNameLinkLabel.LinkBehavior
                .LinkColor = _baseHistryFileNameLinkLabel.LinkColor
                .ForeColor = _baseHistryFileNameLinkLabel.ForeColor
                .Font = _baseHistryFileNameLinkLabel.Font
                .Padding = _baseHistryFileNameLinkLabel.Padding
                .TabStop = _baseHistryFileNameLinkLabel.TabStop
                .Text = System.IO.Path.GetFileName(histry)
                .Tag = histry
                .AutoEllipsis = True
            End With

            ' The "×" remove link starts hidden and uses the fore color as its link color, so it
            ' does not look like a link.
            Dim lblremove As New LinkLabel
            With lblremove
                .ActiveLinkColor = _baseHistryFileNameLinkLabel.ActiveLinkColor
                .AutoSize = True
                .BackColor = _baseHistryFileNameLinkLabel.BackColor
                .DisabledLinkColor = _baseHistryFileNameLinkLabel.DisabledLinkColor
                .LinkBehavior = Windows.Forms.LinkBehavior.NeverUnderline
                .LinkColor = _baseHistryFileNameLinkLabel.ForeColor
                .ForeColor = _baseHistryFileNameLinkLabel.ForeColor
                .Font = _baseHistryFileNameLinkLabel.Font
                .Padding = _baseHistryFileNameLinkLabel.Padding
                .TabStop = _baseHistryFileNameLinkLabel.TabStop
                .Text = "×"
                .Tag = histry
                .Visible = False
            End With

            Dim pan As New Panel
            pan.Controls.Add(llbl)
            pan.Controls.Add(lblremove)
            ' Places the remove link just to the right of the name label.
            lblremove.Left = llbl.Margin.Left + llbl.Width + llbl.Margin.Right
            ' The panel starts at height 0 and then auto-sizes to fit its two labels.
            pan.Height = 0
            pan.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
            pan.AutoSize = True
            pan.BackColor = _baseHistryFileNameLinkLabel.BackColor
            pan.Margin = _baseHistryFileNameLinkLabel.Margin
            _startPanel.Controls.Add(pan)

            ' Moves the new panel to the front of the start panel's z-order.
            _startPanel.Controls.SetChildIndex(pan, 0)
            pan.Dock = DockStyle.None
            ' Rows stack down from the template's location. For example, with a row height of 20
            ' and margins of 3 and 3, the row at idx 2 sits 52 pixels below the template.
            If idx = 0 Then
                pan.Location = _baseHistryFileNameLinkLabel.Location
            Else
                pan.Location = New System.Drawing.Point(_baseHistryFileNameLinkLabel.Location.X, _baseHistryFileNameLinkLabel.Location.Y + (pan.Height + pan.Margin.Top + pan.Margin.Bottom) * idx)
            End If
            ' The tooltip shows the full path that the label text leaves out.
            _toolTip.SetToolTip(llbl, histry)
            AddHandler llbl.LinkClicked, AddressOf _baseHistryFileNameLinkLabel_LinkClicked
            llbl.ContextMenuStrip = _recentRemoveContextMenuStrip
            AddHandler lblremove.LinkClicked, AddressOf _baseHistryFileNameLinkRemoveLabel_LinkClicked

            ' Recording the controls here is what lets the next rebuild find and dispose them.
            _histryFileNameLinkLabels.Add(llbl)
            _histryFileNameLinkRemoveLabels.Add(lblremove)
            _histryFileNamePanels.Add(pan)
            idx += 1
        Next
    End Sub

    Private Sub _activeDocument_AddFileHistry(ByVal doc As Document, ByVal path As System.String) Handles _activeDocument.AddFileHistry
        ' The history is updated and saved before the start panel rows are rebuilt from it.
        Me.AddFileAccessHistry(path)
        Me.RefreshDocumentFileAccessHistries()
    End Sub

    Private Sub MainWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The history rows are built on load, before the window is shown.
        LoadFileAccessHistries()
        RefreshDocumentFileAccessHistries()
        _c1Ribbon.TabPopupWidth = -1
        _c1Ribbon.Minimized = True
    End Sub

    Private Sub MainWindow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Where Shown comes before Activated (Mono), the command-line file is opened here first; that handler runs once.
        MainWindow_Activated(sender, e)

        ' The information display and the license check run on every show. The rest runs only when
        ' the boot status is LoadAfter.
        UpdateInfomationDisplay(_startPanel, Label5, Label6, Label7)

        Me.TryServerProcess(True)

        If _bootLoadStatus = BootStatus.LoadAfter Then
            ' Layout is suspended to batch the changes below and is resumed once they are done.
            _mainPanel.SuspendLayout()
            _startPanel.SuspendLayout()
            ' Pipe view is pressed first, so the view procedure further down takes the pipe branch
            ' unless LoadDisplayOption changes the toggles.
            _pipeViewRibbonToggleButton.Pressed = True
            _wireViewRibbonToggleButton.Pressed = False
            _powerWiringViewRibbonToggleButton.Pressed = False
            ' _loadDispOpt is True only while LoadDisplayOption runs.
            _loadDispOpt = True
            LoadDisplayOption()
            _loadDispOpt = False
            RefreshSystemTabAndSdoPages(False)
            _sdoActivePage.Activate()
            For Each tab As RibbonTab In _c1Ribbon.Tabs
                tab.Visible = True
            Next
            RefreshListViewItem()
            RefreshSystemInformation(False)
            For Each tubingSys As TubingSystem In _activeDocument.TubingSystems
                ' The pages of the Central Controls, Ventilators and ERV tabs are skipped. Every
                ' other page is reset to 100% zoom with both scroll bars at their minimum.
                If Not (tubingSys.Text = "Central Controls") AndAlso
                    Not (tubingSys.Text = "Ventilators") AndAlso Not (tubingSys.Text = "ERV") Then

                    'start windowでズーム値を100%にしておく
                    tubingSys.SdoPage.SetZoom(100, New System.Drawing.Point(0, 0))
                    'スクロールバーの最小にする
                    tubingSys.SdoPage.WindowVScrollBar.Value = tubingSys.SdoPage.WindowVScrollBar.Minimum
                    tubingSys.SdoPage.WindowHScrollBar.Value = tubingSys.SdoPage.WindowHScrollBar.Minimum
                End If
            Next
            VisibleMainPanel(True)

            If _c1Ribbon.Minimized Then
                ' Expands the ribbon if it is still minimized from Load.
                _ribbonSizeChanger_Click(Nothing, Nothing)
            End If
            _c1Ribbon.SelectedTab = _ribbonTab_Home
            If _root.AppConfig.AutoSave Then
                ' Converts the configured minutes to milliseconds, so 5 minutes gives 300000.
                _autoSaveTimer.Interval = _root.AppConfig.AutoSaveMinutes * 60 * 1000
                _autoSaveTimer.Enabled = True
            End If
            _mainPanel.ResumeLayout()
            _startPanel.ResumeLayout()

            ' Sets the ribbon icons for the active system's operation mode before the view
            ' procedure runs.
            ribbonIconControl(CType(_activeSystem.OperationMode, OperationModeKeys))
            If _pipeViewRibbonToggleButton.Pressed Then
                PipeViewRibbonButtonClickProc(sender, e)
            ElseIf _powerWiringViewRibbonToggleButton.Pressed Then
                PowerWireViewRibbonButtonClickProc(sender, e)
            Else
                WireViewRibbonButtonClickProc(sender, e)
            End If
            _activeDocument.SaveLoadedFile()
            RefreshAppMenu()

        End If

    End Sub

#End Region

End Class
