' Part of the main window that controls which ribbon buttons are enabled for the selected tab,
' opens new documents with numbered names, lists update-history entries on the start panel, and
' removes comments owned by a unit from the active system. Starting quotation mode runs in this
' order: the link handler waits for FixedDatas, creates a document, then hands it to
' SetNewDocument, which calls OpenDocument, which calls GetNewDocumentFileName. These methods
' share _activeDocument, _activeSystem, _sdoActivePage, _documentNumber and _fixedVRF. The
' update-history mouse handlers share updateInfoPanelControl and prevControl, which
' UpdateInfomationDisplay sets when it builds the panel.
#Region "Option/Import"

Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Management
Imports System.Threading
Imports VALVIRIO.SystemDrawing.Model
Imports C1.C1Report
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Ribbon
Imports MultiLanguageUtility
Imports ST.Common
#End Region

Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "Private Method"

#Region "リボンイベント制御"

    ''' <summary>
    ''' Sets the Enabled state of ribbon groups and buttons from the selected tab type, and in the
    ''' default case also from the kind of the active system. It does nothing while no system is
    ''' active. The mode argument is not read here; the result depends only on the tab, the active
    ''' system and simple mode.
    ''' </summary>
    Private Sub ribbonIconControl(ByVal mode As OperationModeKeys)

        If Not _activeSystem Is Nothing Then

            Dim tabType As MainwindowTabType = GetSlelectTabType()

            ' Each case sets the full list of controls, so the result does not depend on what a
            ' previous call left enabled. The only exceptions are the SPC button's visibility and
            ' _backgroundImageRibbonButton, which the Isometric and CentralControl cases leave as
            ' they are.
            Select Case tabType
                ' The isometric tab is view-only, so every editing, piping, wiring, zoom and
                ' delete control is disabled.
                Case MainwindowTabType.Isometric
                    _ribbonGroup_Property.Enabled = False
                    _ribbonButton_Project.Enabled = False

                    _systemRibbonButton.Enabled = False
                    _systemRibbonGroup.Enabled = False
                    _systemAddRibbonButton.Enabled = False
                    _systemCopyRibbonButton.Enabled = False

                    _editorsRibbonGroup.Enabled = False
                    _editListRibbonButton.Enabled = False
                    _designRibbonButton.Enabled = False

                    _editRibbonGroup.Enabled = False
                    _copyRibbonButton.Enabled = False
                    _cutRibbonButton.Enabled = False
                    _pasteRibbonButton.Enabled = False

                    _undoRibbonButton.Enabled = False
                    _redoRibbonButton.Enabled = False

                    _pipingRibbonGroup.Enabled = False
                    _autoTubeRibbonButton.Enabled = False
                    _clearPipeRibbonButton.Enabled = False
                    _pipeViewRibbonToggleButton.Enabled = False

                    _wiringRibbonGroup.Enabled = False 'Original-Code
                    _wireViewRibbonToggleButton.Enabled = False
                    _autoWiringRibbonToggleButton.Enabled = False
                    _clearWireRibbonButton.Enabled = False

                    _powerWiringRibbonGroup.Enabled = False
                    _powerWiringViewRibbonToggleButton.Enabled = False
                    _autoPowerWiringRibbonToggleButton.Enabled = False
                    _clearPowerWireRibbonButton.Enabled = False

                    RibbonGroup11.Enabled = False
                    _zoomInRibbonButton.Enabled = False
                    _zoomOutRibbonButton.Enabled = False
                    _fitPageRibbonButton.Enabled = False
                    _backgroundImageRibbonGroup.Enabled = False
                    If Not _deleteRibbonButton.Group Is Nothing Then _deleteRibbonButton.Group.Enabled = False
                    _deleteRibbonButton.Enabled = False
                    _topViewCheck.Enabled = False
                    _wireVisCheck.Enabled = False
                    _currentRibbonButton.Enabled = False
                    _spcRibbonButton.Enabled = False
                    ChangeEnabledOfAdjustBGUI(False)

                ' The central-control tab allows property and project access, the edit-list
                ' editor, delete, and the wire and power-wire view toggles. Everything else stays
                ' disabled.
                Case MainwindowTabType.CentralControl
                    _ribbonGroup_Property.Enabled = True
                    _ribbonButton_Project.Enabled = True

                    _systemRibbonButton.Enabled = False
                    _systemRibbonGroup.Enabled = False
                    _systemAddRibbonButton.Enabled = False
                    _systemCopyRibbonButton.Enabled = False

                    _editorsRibbonGroup.Enabled = True
                    _editListRibbonButton.Enabled = True
                    _designRibbonButton.Enabled = False

                    _editRibbonGroup.Enabled = False
                    _copyRibbonButton.Enabled = False
                    _cutRibbonButton.Enabled = False
                    _pasteRibbonButton.Enabled = False

                    _undoRibbonButton.Enabled = False
                    _redoRibbonButton.Enabled = False

                    _pipingRibbonGroup.Enabled = False
                    _autoTubeRibbonButton.Enabled = False
                    _clearPipeRibbonButton.Enabled = False
                    _pipeViewRibbonToggleButton.Enabled = False

                    _wiringRibbonGroup.Enabled = False 'Original-Code
                    _wireViewRibbonToggleButton.Enabled = True
                    _autoWiringRibbonToggleButton.Enabled = False
                    _clearWireRibbonButton.Enabled = False

                    _powerWiringRibbonGroup.Enabled = False
                    _powerWiringViewRibbonToggleButton.Enabled = True
                    _autoPowerWiringRibbonToggleButton.Enabled = False
                    _clearPowerWireRibbonButton.Enabled = False

                    RibbonGroup11.Enabled = False
                    _zoomInRibbonButton.Enabled = False
                    _zoomOutRibbonButton.Enabled = False
                    _fitPageRibbonButton.Enabled = False
                    _backgroundImageRibbonGroup.Enabled = False
                    If Not _deleteRibbonButton.Group Is Nothing Then _deleteRibbonButton.Group.Enabled = True
                    _deleteRibbonButton.Enabled = True
                    _topViewCheck.Enabled = False
                    _wireVisCheck.Enabled = False

                    _currentRibbonButton.Enabled = False
                    _spcRibbonButton.Enabled = False

                    ChangeEnabledOfAdjustBGUI(False)

                ' The ventilator tab allows editing, undo/redo, zoom, top view and the wiring
                ' group. Piping and power wiring stay off, and system add/copy are disabled even
                ' though the system button is enabled.
                Case MainwindowTabType.Ventilator
                    _ribbonGroup_Property.Enabled = True
                    _ribbonButton_Project.Enabled = True

                    _systemRibbonButton.Enabled = True
                    _systemRibbonGroup.Enabled = False
                    _systemAddRibbonButton.Enabled = False
                    _systemCopyRibbonButton.Enabled = False

                    _editorsRibbonGroup.Enabled = True
                    _editListRibbonButton.Enabled = True
                    ' Design is offered only when isAllVRF() returns True, both here and in the
                    ' default case.
                    _designRibbonButton.Enabled = isAllVRF()

                    _editRibbonGroup.Enabled = True
                    _copyRibbonButton.Enabled = True
                    _cutRibbonButton.Enabled = True
                    _pasteRibbonButton.Enabled = True

                    _undoRibbonButton.Enabled = True
                    _redoRibbonButton.Enabled = True

                    _pipingRibbonGroup.Enabled = False
                    _autoTubeRibbonButton.Enabled = False
                    _clearPipeRibbonButton.Enabled = False
                    _pipeViewRibbonToggleButton.Enabled = False

                    _wiringRibbonGroup.Enabled = True 'Original-Code
                    _wireViewRibbonToggleButton.Enabled = True
                    _autoWiringRibbonToggleButton.Enabled = False
                    _clearWireRibbonButton.Enabled = False

                    _powerWiringRibbonGroup.Enabled = False
                    _powerWiringViewRibbonToggleButton.Enabled = False
                    _autoPowerWiringRibbonToggleButton.Enabled = False
                    _clearPowerWireRibbonButton.Enabled = False

                    RibbonGroup11.Enabled = True
                    _zoomInRibbonButton.Enabled = True
                    _zoomOutRibbonButton.Enabled = True
                    _fitPageRibbonButton.Enabled = True
                    _backgroundImageRibbonGroup.Enabled = False
                    _backgroundImageRibbonButton.Enabled = False
                    If Not _deleteRibbonButton.Group Is Nothing Then _deleteRibbonButton.Group.Enabled = True
                    _deleteRibbonButton.Enabled = True
                    _topViewCheck.Enabled = True
                    _wireVisCheck.Enabled = False
                    _currentRibbonButton.Enabled = False
                    _spcRibbonButton.Enabled = False
                    ChangeEnabledOfAdjustBGUI(False)

                ' The default case covers the ordinary system tabs. Nearly everything is enabled;
                ' the automatic and clear actions for wiring and power wiring are the exceptions.
                Case Else
                    _ribbonGroup_Property.Enabled = True
                    _ribbonButton_Project.Enabled = True

                    _systemRibbonButton.Enabled = True
                    _systemRibbonGroup.Enabled = True
                    _systemAddRibbonButton.Enabled = True
                    _systemCopyRibbonButton.Enabled = True

                    _editorsRibbonGroup.Enabled = True
                    _editListRibbonButton.Enabled = True
                    _designRibbonButton.Enabled = isAllVRF()

                    ' LC, RAC, IMS and large PAC systems lose copy, cut, paste, undo, redo,
                    ' auto-tube and clear-pipe. For example, an IMS system gets the piping view
                    ' toggle but not auto-tube.
                    Dim copyCutEnabled As Boolean = True
                    If _activeSystem Is Nothing Then
                        copyCutEnabled = False
                    Else
                        If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS OrElse _activeSystem.isLargePAC Then
                            copyCutEnabled = False
                        End If
                    End If

                    _copyRibbonButton.Enabled = copyCutEnabled
                    _cutRibbonButton.Enabled = copyCutEnabled
                    _pasteRibbonButton.Enabled = copyCutEnabled
                    _undoRibbonButton.Enabled = copyCutEnabled
                    _redoRibbonButton.Enabled = copyCutEnabled

                    ' The piping group and its view toggle stay enabled even when copyCutEnabled
                    ' is False, so those systems can still show pipes.
                    _pipingRibbonGroup.Enabled = True 'Original-Code
                    _pipeViewRibbonToggleButton.Enabled = True
                    _autoTubeRibbonButton.Enabled = copyCutEnabled
                    _clearPipeRibbonButton.Enabled = copyCutEnabled

                    _wiringRibbonGroup.Enabled = True 'Original-Code
                    _wireViewRibbonToggleButton.Enabled = True
                    _autoWiringRibbonToggleButton.Enabled = False
                    _clearWireRibbonButton.Enabled = False

                    _powerWiringRibbonGroup.Enabled = True
                    _powerWiringViewRibbonToggleButton.Enabled = True
                    _autoPowerWiringRibbonToggleButton.Enabled = False
                    _clearPowerWireRibbonButton.Enabled = False

                    RibbonGroup11.Enabled = True
                    _zoomInRibbonButton.Enabled = True
                    _zoomOutRibbonButton.Enabled = True
                    _fitPageRibbonButton.Enabled = True
                    _backgroundImageRibbonGroup.Enabled = True
                    _backgroundImageRibbonButton.Enabled = True
                    If Not _deleteRibbonButton.Group Is Nothing Then _deleteRibbonButton.Group.Enabled = True
                    _deleteRibbonButton.Enabled = True
                    _topViewCheck.Enabled = True
                    _wireVisCheck.Enabled = True
                    _currentRibbonButton.Enabled = True

                    _spcRibbonButton.Enabled = True
                    ' Enables the background-adjust UI, then updates the visibility of its
                    ' checkbox. The checkbox is adjusted only in this case.
                    ChangeEnabledOfAdjustBGUI(True)
                    ChangeVisibleOfAdjustBGCheckbox()

            End Select

            ' In the isometric tab the button's visibility is left as it was; elsewhere it is
            ' shown only for VRF.
            If tabType <> MainwindowTabType.Isometric AndAlso Not _activeSystem Is Nothing Then
                _spcRibbonButton.Visible = (_activeSystem.Product = ProductEnum.VRF)
            End If

            ' This runs after the Select Case so that simple mode overrides whatever the tab case
            ' enabled. It hides the editors group and disables its two buttons on every tab.
            If RootConstants.IsSimpleMode Then
                _editorsRibbonGroup.Visible = False
                _editListRibbonButton.Enabled = False
                _designRibbonButton.Enabled = False
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' ドキュメントをセットする
    ''' </summary>
    ''' <param name="document"></param>
    Private Sub SetNewDocument(ByVal document As Document)
        ' OpenDocument must run first because it makes this the active document and clears
        ' _activeSystem. The tab refresh then builds pages for the new document, and zoom-all runs
        ' on the page that the refresh made active.
        OpenDocument(document)
        RefreshSystemTabAndSdoPages(_fixedVRF)
        _sdoActivePage.ZoomAll()
    End Sub

    ''' <summary>
    ''' ドキュメントに名前を付けて選択する
    ''' </summary>
    ''' <param name="newDocument">選択するドキュメント</param>
    Private Sub OpenDocument(Optional ByVal newDocument As Document = Nothing)
        ' A document argument is required even though the parameter is optional. Each call uses up
        ' the next document number, so the subject name and the window text get a fresh numbered
        ' title.
        newDocument.Properties.SubjectName = GetNewDocumentFileName()
        newDocument.Text = newDocument.Properties.SubjectName
        ' Shows the wait cursor while the active document is swapped, then restores the cursor
        ' that was showing before.
        Dim prevCursor As Cursor = Cursor
        Cursor = Cursors.WaitCursor
        _activeDocument = newDocument
        ' Clearing the active system means ribbonIconControl does nothing until a system of the
        ' new document is made active.
        _activeSystem = Nothing
        Cursor = prevCursor
    End Sub

    ''' <summary>
    ''' Document名を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetNewDocumentFileName() As String
        ' The name is a localized prefix followed by the current counter. The counter is read
        ' before it is incremented: if _documentNumber is 3, this returns the prefix plus "3" and
        ' leaves 4 for the next document.
        Dim newDocumentFileName As String = getString("D0001F0010") & _documentNumber.ToString
        _documentNumber += 1
        Return newDocumentFileName
    End Function

    ''' <summary>
    ''' 更新履歴情報の表示を行う
    ''' </summary>
    ''' <param name="startPanel"></param>
    ''' <param name="titleLabel"></param>
    ''' <param name="dateLabel"></param>
    ''' <param name="contentsLabel"></param>
    Private Sub UpdateInfomationDisplay(ByVal startPanel As Panel, ByVal titleLabel As Label, ByVal dateLabel As Label, ByVal contentsLabel As Label)

        ' The three labels are used only as style templates and a starting position. The real
        ' entries are new labels placed inside a scrolling panel that starts at the title label's
        ' top-left corner.
        Dim basePointX As Integer = titleLabel.Left
        Dim basePointY As Integer = titleLabel.Top

        Dim startPointX As Integer = basePointX
        Dim startPointY As Integer = basePointY

        ' LoadData may return Nothing or an empty list. Both cases show only the localized "no
        ' information" message in contentsLabel.
        Dim infoClass As New UpdateInfoClass(Root.AppDeclare)
        Dim data As List(Of UpdateInfoClass.UpdateInfo) = infoClass.LoadData
        Dim displayFlag As Boolean = False

        If Not data Is Nothing Then
            If data.Count > 0 Then
                displayFlag = True
            End If
        End If

        '表示情報がない場合はメッセージのみ表示する
        If Not displayFlag Then
            titleLabel.Visible = False
            dateLabel.Visible = False
            contentsLabel.Text = getString("D0001F0315")
        Else

            titleLabel.Visible = False
            dateLabel.Visible = False
            contentsLabel.Visible = False

            ' Entries are sorted newest first by their parsed release date. Date.Parse throws if a
            ' releasedt string cannot be parsed, and the same string is parsed again for display
            ' in the loop.
            Dim query = From item As UpdateInfoClass.UpdateInfo In data
                        Order By Date.Parse(item.releasedt) Descending

            ' updateInfoPanelControl keeps this panel so the mouse handlers can focus it and
            ' hit-test against it.
            Dim infoPanel As New Panel
            infoPanel.Location = New Point(startPointX, startPointY)
            updateInfoPanelControl = infoPanel
            ' The panel is sized to fill startPanel from the title label's position to the
            ' bottom-right corner. The anchors then let it resize with startPanel. AutoScroll
            ' allows the stacked labels to scroll when they run past its height.
            infoPanel.Width = startPanel.Width - startPointX
            infoPanel.Height = startPanel.Height - startPointY
            infoPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler infoPanel.MouseEnter, AddressOf infoPanel_MouseEnter
            AddHandler infoPanel.MouseLeave, AddressOf infoPanel_MouseLeave
            infoPanel.AutoScroll = True
            startPanel.Controls.Add(infoPanel)
            ' Child index 0 brings the panel to the front of startPanel's z-order, so it is drawn
            ' over the hidden template labels.
            startPanel.Controls.SetChildIndex(infoPanel, 0)

            startPointX = 0
            startPointY = 0

            ' Coordinates now count from the panel's top-left corner. Each entry stacks a date, a
            ' title and a contents label top to bottom, and each copies the style of the matching
            ' template label.
            For Each dataRow As UpdateInfoClass.UpdateInfo In query
                Dim dt As Date = Date.Parse(dataRow.releasedt)

                '日付ラベル生成
                startPointX = 0
                Dim dateLabelControl As New Label

                ' Each new label gets the same MouseEnter/MouseLeave handlers as the panel.
                ' Hovering over the labels therefore keeps the panel focused, and leaving a label
                ' is judged by the cursor's position over the panel.
                dateLabelControl.Location = New Point(startPointX, startPointY)
                dateLabelControl.AutoSize = dateLabel.AutoSize
                dateLabelControl.BackColor = dateLabel.BackColor
                dateLabelControl.ForeColor = dateLabel.ForeColor
                dateLabelControl.Font = dateLabel.Font
                dateLabelControl.Padding = dateLabel.Padding
                dateLabelControl.TabStop = dateLabel.TabStop
                dateLabelControl.Text = dt.ToString("dd/MM/yyyy HH:mm (JST)")
                dateLabelControl.Dock = dateLabel.Dock
                AddHandler dateLabelControl.MouseEnter, AddressOf infoPanel_MouseEnter
                AddHandler dateLabelControl.MouseLeave, AddressOf infoPanel_MouseLeave

                infoPanel.Controls.Add(dateLabelControl)
                infoPanel.Controls.SetChildIndex(dateLabelControl, 0)
                ' Y moves down by the label's Height as it stands after it is added. Padding and
                ' AutoSize are copied from the template, so they affect the spacing.
                startPointY += dateLabelControl.Height

                'タイトルラベル生成
                Dim titleLabelControl As New Label
                titleLabelControl.Location = New Point(startPointX, startPointY)
                titleLabelControl.AutoSize = titleLabel.AutoSize
                titleLabelControl.BackColor = titleLabel.BackColor
                titleLabelControl.ForeColor = titleLabel.ForeColor
                titleLabelControl.Font = titleLabel.Font
                titleLabelControl.Padding = titleLabel.Padding
                titleLabelControl.TabStop = titleLabel.TabStop
                titleLabelControl.Text = dataRow.title
                titleLabelControl.Dock = titleLabel.Dock
                AddHandler titleLabelControl.MouseEnter, AddressOf infoPanel_MouseEnter
                AddHandler titleLabelControl.MouseLeave, AddressOf infoPanel_MouseLeave

                infoPanel.Controls.Add(titleLabelControl)
                infoPanel.Controls.SetChildIndex(titleLabelControl, 0)
                startPointY += titleLabelControl.Height

                'コンテンツラベル生成
                Dim contentsLabelControl As New Label
                contentsLabelControl.Location = New Point(startPointX, startPointY)
                contentsLabelControl.AutoSize = contentsLabel.AutoSize
                contentsLabelControl.BackColor = contentsLabel.BackColor
                contentsLabelControl.ForeColor = contentsLabel.ForeColor
                contentsLabelControl.Font = contentsLabel.Font
                contentsLabelControl.Padding = contentsLabel.Padding
                contentsLabelControl.TabStop = contentsLabel.TabStop
                contentsLabelControl.Text = dataRow.contents
                contentsLabelControl.Dock = contentsLabel.Dock
                AddHandler contentsLabelControl.MouseEnter, AddressOf infoPanel_MouseEnter
                AddHandler contentsLabelControl.MouseLeave, AddressOf infoPanel_MouseLeave

                infoPanel.Controls.Add(contentsLabelControl)
                infoPanel.Controls.SetChildIndex(contentsLabelControl, 0)
                ' A 10-pixel gap separates entries. For example, with label heights of 15, 20 and
                ' 40, the next entry's date label starts 85 pixels below this one's.
                startPointY += contentsLabelControl.Height + 10
            Next

        End If

    End Sub

    ''' <summary>
    ''' 更新履歴を表示するパネルにマウスが入った時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub infoPanel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' Focus moves only when no modeless window is open and the panel does not already have it.
        ' The Focused check stops a move from the panel onto one of its labels from overwriting
        ' the saved prevControl with the panel itself.
        If Not _root.ModeLessOpen AndAlso (Not updateInfoPanelControl.Focused) Then
            'フォーカス情報の保存
            prevControl = ActiveControl
            'フォーカスの変更
            updateInfoPanelControl.Focus()
        End If

    End Sub

    ''' <summary>
    ''' 更新履歴を表示するパネルからマウスが抜けた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub infoPanel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' MouseLeave also fires when the cursor moves from the panel onto one of its own labels.
        ' Focus is therefore restored only when the cursor is actually outside the panel's client
        ' area.
        If Not _root.ModeLessOpen Then
            'マウス座標がパネルから外れていた場合はフォーカスを元の位置に戻す
            If Not updateInfoPanelControl.ClientRectangle.Contains(updateInfoPanelControl.PointToClient(System.Windows.Forms.Cursor.Position)) Then
                'フォーカスの再設定
                If prevControl IsNot Nothing Then
                    'フォーカスを元の位置に戻す
                    prevControl.Focus()

                End If
                ' prevControl is cleared even when it was Nothing, so the next MouseEnter records
                ' a fresh control.
                prevControl = Nothing
            End If
        End If

    End Sub

#End Region

#Region "Public Method"

    ''' <summary>
    ''' 指定したテキストのSystemタブのインデックスを返す
    ''' </summary>
    ''' <param name="tabText">PageのText</param>
    ''' <returns></returns>
    Public Function GetSystemTabIndex(ByVal tabText As String) As Integer
        ' The result is the index of the first tab whose text matches exactly. If no tab matches,
        ' it returns 0, the same value as a match on the first tab.
        Dim returnTabIndex As Integer = 0

        For Each tabPage As C1DockingTabPage In _systemC1DockingTab.TabPages
            If tabPage.Text = tabText Then
                returnTabIndex = _systemC1DockingTab.TabPages.IndexOf(tabPage)

                Exit For
            End If

        Next tabPage

        Return returnTabIndex
    End Function

    ''' <summary>
    ''' 単体に関連するコメントを削除する
    ''' （コメントに紐づく単体を管理する必要あり）
    ''' </summary>
    ''' <param name="ownerObject">削除したい単体</param>
    Private Sub RemoveUnitComment(ByVal ownerObject As Object)
        Dim CommentDeleteFlag As Boolean = False
        Dim commentIndex As Integer = 0

        ' Comments are matched by reference to ownerObject. The index moves on only when nothing
        ' was removed, because removing an item shifts the later ones down. For example, with [A,
        ' B, C] where A and B are owned, index 0 removes A, then B (now at index 0), then checks C
        ' at 0 and moves to 1, which ends the loop.
        While commentIndex <= (_activeSystem.Comments.Count - 1)
            CommentDeleteFlag = False
            Dim commentItem As Comment = _activeSystem.Comments.ItemAt(commentIndex)
            If commentItem.OwnerObject Is ownerObject Then

                ' The comment's shape is removed from the active page first. Its image shape is
                ' removed only when the comment has a shape, and the comment itself is always
                ' removed from the list.
                If Not commentItem.Shape Is Nothing Then
                    _activeSystem.SdoPage.Shapes.Remove(commentItem.Shape, True)

                    If Not commentItem.ImageShape Is Nothing Then
                        _activeSystem.SdoPage.Shapes.Remove(commentItem.ImageShape, True)
                    End If
                End If
                _activeSystem.Comments.Remove(commentItem)
                CommentDeleteFlag = True
            End If

            If CommentDeleteFlag = False Then
                commentIndex = commentIndex + 1
            End If
        End While

    End Sub

    ''' <summary>
    ''' Remove comments associated with the unit
    ''' </summary>
    ''' <param name="ownerObject"></param>
    ''' <param name="commentKeys"></param>
    Public Sub RemoveUnitComment(ByVal ownerObject As Object, ByVal commentKeys As CommentStatusKeys)
        Dim CommentsDeleteFlag As Boolean = False
        Dim commentIndex As Integer = 0

        While commentIndex <= (_activeSystem.Comments.Count - 1)
            CommentsDeleteFlag = False

            Dim commentsOjb As Comment = _activeSystem.Comments.ItemAt(commentIndex)
            ' Same loop as the other overload, but a comment must match both the status and the
            ' owner to be removed. Comments of that owner with other statuses stay.
            If commentsOjb.Status = commentKeys AndAlso commentsOjb.OwnerObject Is ownerObject Then

                If Not commentsOjb.Shape Is Nothing Then
                    _activeSystem.SdoPage.Shapes.Remove(commentsOjb.Shape, True)

                    If Not commentsOjb.ImageShape Is Nothing Then
                        _activeSystem.SdoPage.Shapes.Remove(commentsOjb.ImageShape, True)
                    End If
                End If

                _activeSystem.Comments.Remove(commentsOjb)

                CommentsDeleteFlag = True
            End If

            If CommentsDeleteFlag = False Then
                commentIndex = commentIndex + 1
            End If

        End While

    End Sub

    ''' <summary>
    ''' FixedDatasのロード完了は待つ
    ''' </summary>
    Private Sub WaitFixedDatas()

        ' Polls every 10 ms and blocks the calling thread until FixedDatas reports loading is
        ' finished. There is no timeout, so it keeps waiting for as long as LoadEnd stays False.
        If Not FixedDatas.LoadEnd Then
            While Not FixedDatas.LoadEnd
                Threading.Thread.Sleep(10)
            End While
        End If

    End Sub

    ''' <summary>
    ''' TabControlIndentを設定する
    ''' </summary>
    Private Sub SetTabIndent()

        _ouAutoBtn.Text = ""
        _ouAutoBtn.BackgroundImageLayout = ImageLayout.Stretch
        _iuAutoBtn.Text = ""
        _iuAutoBtn.BackgroundImageLayout = ImageLayout.Stretch

        ' The indent is capped at a share of the docking tab's width. For example, with a width of
        ' 400, a _safetyRate of 0.25 and a _tabIndentGlobal of 150, safety is 100, so the indent
        ' becomes 97 and the layout panel width 95. When safety is not smaller, the indent is 150
        ' and the width 148.
        Dim safety As Integer = CInt(_systemC1DockingTab.Width * _safetyRate)
        Dim tabControlWidth As Integer = _tabIndentGlobal

        Dim tabLayoutPanelH As Integer = _tabLayoutPanel.Height
        Dim tabLayoutPanelW As Integer = tabControlWidth - 2

        If safety < tabControlWidth Then
            _systemC1DockingTab.Indent = safety - 3
            tabLayoutPanelW = safety - 5
        Else
            _systemC1DockingTab.Indent = tabControlWidth
        End If

        ' The height is read before AutoSize is turned off and written back afterwards, so only
        ' the width changes.
        _tabLayoutPanel.AutoSize = False

        _tabLayoutPanel.Height = tabLayoutPanelH
        _tabLayoutPanel.Width = tabLayoutPanelW

        ' The last two columns are fixed at 23 only when the panel has exactly four columns. Other
        ' layouts keep their column widths.
        If _tabLayoutPanel.ColumnCount = 4 Then
            _tabLayoutPanel.ColumnStyles(2).Width = 23
            _tabLayoutPanel.ColumnStyles(3).Width = 23
        End If
        _tabLayoutPanel.Refresh()


    End Sub


#End Region


#Region "Event procedure"
    ''' <summary>
    ''' システムメニュー：見積書モードへ移行処理
    ''' </summary>
    ''' <param name="sender">イベント生成オブジェクト</param>
    ''' <param name="e">イベント変数</param>
    ''' <remarks>システムメニュー：見積書モードへ移行処理イベント</remarks>
    Private Sub _startQuotationModeLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles _startQuotationModeLinkLabel.LinkClicked, _baseHistryFileNameLinkLabel.LinkClicked
        ' Both link labels route here, but the check uses only the quotation link's CanFocus. If
        ' that label cannot take focus, a click on either link does nothing.
        If Not _startQuotationModeLinkLabel.CanFocus Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor


        '要FixedDatas
        WaitFixedDatas()

        '見積書は最初から簡易見積書モードとする
        _fixedVRF = True

        ' _fixedVRF is set just above, before SetNewDocument, because SetNewDocument passes it to
        ' the tab refresh when it builds the new document's pages.
        Dim newDocument As Document = CreateDocument()
        SetNewDocument(newDocument)

        ' When QuotationModeProc returns True, quotation-only users have the document and system
        ' disposed, and other users switch to DD mode. When it returns False, everything is closed
        ' and cleared.
        If QuotationModeProc(newDocument, False) Then
            If RootConstants.IsQuotationOnlyUser Then

                ' The system page's Tag is cleared before the active system is disposed.
                newDocument.Dispose()
                newDocument = Nothing

                If Not _activeDocument Is Nothing Then
                    _activeDocument.Dispose()
                    _activeDocument = Nothing
                End If

                If Not _activeSystem Is Nothing Then

                    If Not _sdoActivePage Is Nothing Then
                        _sdoActivePage.Tag = Nothing
                    End If
                    _activeSystem.Dispose()
                    _activeSystem = Nothing
                End If

            Else
                ChangeDDMode()
            End If
        Else
            ' On failure, the new document and the active document are closed without the True
            ' option and then disposed. The active system and active page are cleared so that no
            ' stale references remain.
            newDocument.Close(False, Me)
            newDocument.Dispose()
            newDocument = Nothing

            If Not _activeDocument Is Nothing Then
                _activeDocument.Close(False, Me)
                _activeDocument.Dispose()
                _activeDocument = Nothing
            End If

            If Not _activeSystem Is Nothing Then
                _activeSystem = Nothing
            End If
            If Not _sdoActivePage Is Nothing Then
                _sdoActivePage = Nothing
            End If
        End If


        ' The app menu is refreshed on every path, so it matches whatever document state the
        ' branches above left.
        RefreshAppMenu()

        ' Sets the cursor to Default rather than to the cursor that was showing before the wait
        ' cursor.
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
