' Opens project documents from the recent-file menu and the start-page link labels, keeps that
' recent-file list, switches the piping, wiring and power input modes, and starts drag-and-drop of
' toolbox items onto the drawing. A history click runs MenuClickPreRoutine and then OpenDocument,
' which first asks DocumentCloseValidation about the current document, loads the new one through
' OpenDocumentDialogAndOpen, and swaps _activeDocument and _activeSystem; the caller then rebuilds
' tabs, pages and ribbon state. _isCancelOpenFileDesignMode is reset and set by OpenDocument and
' OpenDocumentDialogAndOpen and read afterwards by OpenFileOfLinkLabel to decide whether to offer
' dropping a path from the history. The input-mode check boxes form exclusive pairs whose
' CheckedChanged handlers drive the action mode of _sdoWrapper.
Imports C1.Win.C1Ribbon
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Model
Imports System.IO
Imports MultiLanguageUtility
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.ST.Common
Imports C1.Win.C1FlexGrid
Imports MapiMailClient
Imports C1.Win.C1Input
Imports MultiLanguageUtility.BaseMainWindow
Imports VALVIRIO.SystemDrawing.Enums


Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "ファイルを開く関連定義"
    ''' <summary>
    ''' 履歴からのファイルのオープン時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub fileAccessHistryMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' CType throws if the sender is not a ToolStripMenuItem; the item's Tag carries the full
        ' path of the recorded file.
        Dim selectedMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim fileName As String = selectedMenuItem.Tag
        '2017/08/28 CHG Start Mantis[663] 履歴からファイルを開いた時にウィンドウのフォーカスがうまく移動しない問題の対応
        MenuClickPreRoutine()
        '2017/08/28 CHG End
        '2016/12/08 cntChg
        If OpenDocument(fileName, False) Then
            ' A project with no tubing systems can still open successfully; the tab refresh and
            ' auto-save restart below run only when the active system links back to its document.
            If Not _activeSystem.Document Is Nothing Then
                RefreshSystemTabAndSdoPages(False)
                'AS/MEによるRefreshUserInterfaceが必要　2013/11/06 SystemTabAndをRefresh 
                If _root.AppConfig.AutoSave Then
                    ' Timer intervals are in milliseconds, so 5 configured minutes gives 5 * 60 *
                    ' 1000 = 300000.
                    _autoSaveTimer.Interval = _root.AppConfig.AutoSaveMinutes * 60 * 1000
                    _autoSaveTimer.Enabled = True
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' 履歴からのファイルのオープン時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _baseHistryFileNameLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Only a left click opens the file; other buttons leave the label alone.
        If e.Button = MouseButtons.Left Then

            Dim itm As LinkLabel = TryCast(sender, LinkLabel)
            If Not itm Is Nothing Then
                ' The flag is set before the open so that Document.Open receives it as its third
                ' argument inside OpenDocumentDialogAndOpen.
                _isLinkClickFlag = True
                OpenFileOfLinkLabel(itm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 履歴からのファイルのオープン時(削除)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _baseHistryFileNameLinkRemoveLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim itm As LinkLabel = TryCast(sender, LinkLabel)
            If Not itm Is Nothing Then
                RemoveFileOfLinkLabel(itm)
            End If
        End If
    End Sub


    ''' <summary>
    ''' 履歴からのファイルのオープン時(削除)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _baseHistryFileNameLinkRemoveLabel_MenuSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentRemoveToolStripMenuItem.Click
        Dim clickItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If Not clickItem Is Nothing Then
            ' The menu item belongs to the label's context menu, whose SourceControl is the
            ' right-clicked link label, so removal goes through the same path as a direct link
            ' click.
            RemoveFileOfLinkLabel(CType(clickItem.Owner, ContextMenuStrip).SourceControl)
        End If
    End Sub


#Region "全履歴削除クリック時"
    ''' <summary>
    ''' 履歴からのファイルのオープン時(削除)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub _baseHistryFileNameLinkRemoveAllLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _removeRecentAllLinkLabel.LinkClicked
        ' AndAlso short-circuits, so the confirmation box appears only for a left click on a
        ' non-empty history; Cancel leaves the list untouched.
        If (e.Button = MouseButtons.Left AndAlso _fileAccessHistries IsNot Nothing AndAlso 0 < _fileAccessHistries.Count) AndAlso
           MsgBox(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0129"), MsgBoxStyle.OkCancel, Nothing) = MsgBoxResult.Ok Then
            RemoveAllFileOfLinkLabel()
        End If

    End Sub
#End Region

#Region "ファイルを開く処理"
    Private Sub OpenFileOfLinkLabel(ByVal label As LinkLabel)
        ' TryCast yields Nothing for a tag that is not a string, and the whole method then does
        ' nothing.
        Dim path As String = TryCast(label.Tag, String)
        If path IsNot Nothing Then
            MenuClickPreRoutine()
            If OpenDocument(path, False) = True Then
                If Not _activeSystem.Document Is Nothing Then
                    'データの最適化
                    If _activeSystem.OperationMode = OperationModeKeys.QUOTATION Then
                        ' Quotation-mode projects skip all drawing-page setup below; OpenDocument
                        ' has already hidden the main panel and minimized the ribbon for this
                        ' mode, and QuotationEnd takes over from there.
                        Call QuotationEnd()
                        Exit Sub
                    End If


                    ' Layout of both panels stays suspended while their contents change and is
                    ' resumed only after the ribbon tab is chosen further down.
                    _mainPanel.SuspendLayout()
                    _startPanel.SuspendLayout()

                    '表示設定画面の取込　'2017/9/11 追加
                    _loadDispOpt = True
                    LoadDisplayOption()
                    _loadDispOpt = False


                    '切り替えてタブの有効にする	
                    _activeSystem.RemakeShapeControlWiringObjects(_activeSystem.ActiveFloorKey)
                    RefreshSystemTabAndSdoPages(False)
                    ' OpenDocument left _sdoActivePage as Nothing, so the refresh just above must
                    ' have assigned it before Activate is called.
                    _sdoActivePage.Activate()

                    '2016/12/08 cnt start
                    For Each tab As C1.Win.C1Ribbon.RibbonTab In _c1Ribbon.Tabs
                        ' Every ribbon tab is made visible again after the open.
                        tab.Visible = True
                    Next
                    '2016/12/08 cnt end

                    RefreshListViewItem() 'ボックスの有効化　2013/03/06

                    '属性欄　系統情報の更新 2013/05/02
                    RefreshSystemInformation(False)

                    '最近使ったファイルの更新 2013/09/10
                    RefreshAppMenu()

                    '新規作成時にも該当処理有　2012/11/20
                    For Each fsys As TubingSystem In _activeDocument.TubingSystems
                        ' Each system except the three named by their Text is reset to 100% zoom
                        ' at the origin with both scrollbars at their minimum, so every drawing
                        ' page opens at its top-left corner.
                        If fsys.Text <> "Central Controls" AndAlso fsys.Text <> "Ventilators" AndAlso fsys.Text <> "ERV" Then '2019.07.08 ERV追加
                            fsys.SdoPage.SetZoom(100, New System.Drawing.Point(0, 0))
                            fsys.SdoPage.WindowVScrollBar.Value = fsys.SdoPage.WindowVScrollBar.Minimum
                            fsys.SdoPage.WindowHScrollBar.Value = fsys.SdoPage.WindowHScrollBar.Minimum
                        End If

                    Next

                    'QuotationEndの場合を考慮して追加 2019.08.05

                    'メインパネル Visible Trueの設定
                    Call VisibleMainPanel(True)

                    'リボンメニューの表示　2013/05/13
                    If _c1Ribbon.Minimized Then
                        'ToolStripMenuItemにHideを設定していた場合すぐに戻る 2013/09/19
                        _ribbonSizeChanger_Click(Nothing, Nothing)
                    End If

                    _c1Ribbon.SelectedTab = _ribbonTab_Home

                    _mainPanel.ResumeLayout()
                    _startPanel.ResumeLayout()

                    'リボンアイコンのEnable制御 2014/11/19
                    Call ribbonIconControl(_activeSystem.OperationMode)

                    'MFT_入力モードを解除してエスプレッソが落ちる 2013/10/16
                    '入力モードを保持する 2014/05/22
                    If _pipeViewRibbonToggleButton.Pressed Then
                        Call PipeViewRibbonButtonClickProc(Nothing, New System.EventArgs)
                    ElseIf _powerWiringViewRibbonToggleButton.Pressed Then
                        Call PowerWireViewRibbonButtonClickProc(Nothing, New System.EventArgs)
                    Else
                        Call WireViewRibbonButtonClickProc(Nothing, New System.EventArgs)
                    End If

                    '製番指定してアナログ画像取込 到達パス取得用　2020/2/27
                    _activeDocument.SaveLoadedFile()
                End If
            Else
                ' The flag is True when the user cancelled the close prompt, DesignModeProc
                ' refused the file, or the load failed with NotSupportVersion or
                ' TemporaryCopyError; only other failures reach the prompt. There, a Yes answer
                ' removes the path, saves the list and redraws it.
                If _isCancelOpenFileDesignMode = False Then
                    ' The message template's {file name} placeholder is replaced with the path
                    ' that failed.
                    If System.Windows.Forms.MessageBox.Show(ResourceUtility.GetInstance.GetString("D0001M0150").Replace("{file name}", path), "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        _fileAccessHistries.Remove(path)
                        SaveFileAccessHistries()
                        RefreshDocumentFileAccessHistries()
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub RemoveFileOfLinkLabel(ByVal label As LinkLabel)
        Dim path As String = TryCast(label.Tag, String)

        ' The path is removed, the change is persisted, and then the displayed history is rebuilt,
        ' the same order used by every history change in this file.
        _fileAccessHistries.Remove(path)
        SaveFileAccessHistries()
        RefreshDocumentFileAccessHistries()

    End Sub

    Private Sub RemoveAllFileOfLinkLabel()
        ' A Nothing or empty list is left alone, so nothing is saved or redrawn.
        If (_fileAccessHistries IsNot Nothing AndAlso 0 < _fileAccessHistries.Count) Then
            _fileAccessHistries.Clear()
            SaveFileAccessHistries()
            RefreshDocumentFileAccessHistries()
        End If
    End Sub
#End Region

#End Region

#Region "ドキュメントの新規作成、ファイルを開く 2008/11/04"
    ''' <summary>
    ''' Returns True only when a document became the active one. Steps: reset the cancel flag,
    ''' confirm closing the current document, obtain the new document (passed in, created, or
    ''' loaded), check its first system's mode, then close the old document and swap in the new one.
    ''' A temp file is loaded, detached from its path and deleted. OuAutoControl and IuAutoControl
    ''' run at the end on every path, including refusals.
    ''' </summary>
    Private Function OpenDocument(ByVal filePath As String,
                                  ByVal newFile As Boolean,
                                  Optional ByVal documentCloseValidationCancel As Boolean = False,
                                  Optional ByVal isTempFile As Boolean = False,
                                  Optional ByVal newDocument As Document = Nothing) As Boolean

        Dim result As Boolean = False
        ' Reset on each call so callers never read a cancellation left over from an earlier
        ' attempt.
        _isCancelOpenFileDesignMode = False

        ' Passing documentCloseValidationCancel as True skips the save prompt for the current
        ' document entirely; a cancelled or failed prompt sets the cancel flag in the Else branch.
        If documentCloseValidationCancel OrElse DocumentCloseValidation() Then

            If newDocument Is Nothing Then
                If newFile Then
                    newDocument = CreateDocument()
                Else
                    ' The temp file is loaded without adding it to the history, then given an
                    ' empty FilePath and a new-document name so it is treated as untitled.
                    If isTempFile Then
                        newDocument = OpenDocumentDialogAndOpen(filePath, False)
                        If Not newDocument Is Nothing Then
                            newDocument.FilePath = String.Empty
                            newDocument.Text = GetNewDocumentFileName()
                        End If
                        Try
                            ' The temp file is deleted whether or not it loaded; any exception
                            ' from the delete is swallowed by the empty Catch.
                            System.IO.File.Delete(filePath)
                        Catch ex As Exception

                        End Try
                    Else
                        newDocument = OpenDocumentDialogAndOpen(filePath)
                    End If
                End If
            End If

            If newFile Then
                ' A new file gets its generated name even when a ready document was passed in
                ' through newDocument.
                newDocument.Text = GetNewDocumentFileName()
            End If

            If Not newDocument Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                Dim design As Boolean = True
                ' A document with no systems skips the mode check and keeps design True, so it is
                ' accepted as is.
                If newDocument.TubingSystems.Count > 0 Then
                    design = False
                    ' The incoming document's first system becomes active before the checks below;
                    ' if the document is refused, the Else branch near the end restores the open
                    ' project's system.
                    _activeSystem = newDocument.TubingSystems.ItemAt(0)

                    ' Only when _bootLoadStatus is already above zero is it raised, to 2 for a
                    ' design-mode first system and to 3 for any other mode.
                    If _bootLoadStatus > 0 Then
                        If _activeSystem.OperationMode = OperationModeKeys.DESIGN Then
                            _bootLoadStatus = 2
                        Else
                            _bootLoadStatus = 3
                        End If
                    End If

                    If _activeSystem.OperationMode = OperationModeKeys.DESIGN Then
                        ' A False result from DesignModeProc refuses the document: design stays
                        ' False and the cancel flag tells OpenFileOfLinkLabel not to offer
                        ' removing the path from history.
                        If DesignModeProc(newDocument, DesignModeStateKeys.SelectIndoorUnit) Then
                            design = True
                        Else
                            _isCancelOpenFileDesignMode = True
                        End If
                    Else
                        design = True
                    End If
                End If

                If design Then

                    ' The old document is closed only after the new one has been accepted, so a
                    ' refused file leaves the current project open.
                    If Not _activeDocument Is Nothing Then
                        _activeDocument.Close(False, Me)
                    End If
                    'REUSE_ドラッグドロップでエラー、アンドゥが可能 2012/06/27
                    If newDocument.TubingSystems.Count > 0 AndAlso _activeSystem.OperationMode = OperationModeKeys.QUOTATION Then
                        '削除される為、SdoPageも削除しておく
                        If Not _sdoWrapper Is Nothing AndAlso Not _sdoWrapper.Pages Is Nothing Then
                            _sdoWrapper.Pages.Clear()
                        End If

                        'SDO追加時にSDOエラーで落ちる 2013/09/09
                        'メインパネル Visible Falseの設定
                        Call VisibleMainPanel(False)

                        'SDO追加時にSDOエラーで落ちる 2013/09/09
                        'リボンメニューを隠す 
                        _c1Ribbon.TabPopupWidth = -1
                        _c1Ribbon.Minimized = True

                    End If

                    _activeDocument = newDocument
                    ' A temp file, opened untitled (no FilePath), is not recorded.
                    If Not isTempFile Then AddFileAccessHistry(_activeDocument.FilePath)
                    RefreshDocumentFileAccessHistries()
                    ' The first system is activated, and _activeSystem is then read back from the
                    ' collection's ActiveSystem rather than taken from ItemAt(0).
                    If _activeDocument.TubingSystems.Count > 0 Then
                        '系統を所有している場合
                        _activeDocument.TubingSystems.ItemAt(0).Activate()
                        _activeSystem = _activeDocument.TubingSystems.ActiveSystem
                    Else
                        '系統を所有していない場合
                        _activeSystem = Nothing
                    End If

                    ' Cleared here; callers rebuild the pages and assign the active page again.
                    _sdoActivePage = Nothing

                    Me.Refresh()
                    result = True

                Else
                    ' The refused file leaves the open project shown, so its own system stays active.
                    _activeSystem = If(_activeDocument Is Nothing, Nothing, _activeDocument.ActiveSystem)
                End If

                Me.Cursor = Cursors.Default
            End If
        Else
            _isCancelOpenFileDesignMode = True
        End If
        ' Both calls run after success, refusal and cancellation alike.
        Call OuAutoControl()
        Call IuAutoControl()
        Return result
    End Function

    '・　新規作成で新規ファイル作成して使うことはない
    Private Function OpenDocumentDialogAndOpen(ByVal filePath As String,
                                               Optional ByVal isFileHistryAdd As Boolean = True,
                                               Optional ByVal isImporting As Boolean = False) As Document

        ' filePath must not be Nothing, since Length is read on it. An empty path opens a dialog;
        ' cancelling it leaves the path empty, so Nothing is returned without touching the cancel
        ' flag.
        Dim result As Document = Nothing

        If (filePath.Length() = 0) Then
            Dim openDlg As New OpenFileDialog()
            '図面データ以外を開けなくする　2017/02/20

            openDlg.InitialDirectory = _root.AppConfig.DefaultSavePath

            '2019.03 ヒアリン対応 Pro図面形式の選択無効対応
            If RootConstants.IsQuotationOnlyUser Then  'ヒアリン対応時
                ' Filter entries are "description|pattern" pairs: quotation-only users get two
                ' entries, others three. FilterIndex is one-based, so 2 preselects the
                ' project-file entry in both cases.
                openDlg.Filter = "All Files (*.*)|*.*" + "|" + Document.ProjectFileName + " (*" + Document.DefaultFileExtension + " )|*" + Document.DefaultFileExtension
            Else
                openDlg.Filter = "All Files (*.*)|*.*" + "|" + Document.ProjectFileName + " (*" + Document.DefaultFileExtension + " )|*" + Document.DefaultFileExtension + "|" + Document.ProjectFileNaemForQuatationOnly + " (*" + Document.DefaultFileExtensionForQuatationOnly + " )|*" + Document.DefaultFileExtensionForQuatationOnly
            End If

            openDlg.FilterIndex = 2
            Dim os As DialogResult = openDlg.ShowDialog()

            If os = Windows.Forms.DialogResult.OK Then
                filePath = openDlg.FileName
            End If
            ' The dialog is disposed whether or not the user pressed OK.
            openDlg.Dispose()
            openDlg = Nothing
        End If

        If filePath.Length <> 0 Then
            ' A fresh Document is created and IsImporting is set before Open so the load can see
            ' it.
            result = CreateDocument()
            result.IsImporting = isImporting
            Dim openResult As Document.OpenErrorType = result.Open(filePath, isFileHistryAdd, _isLinkClickFlag)
            ' Every error type returns Nothing. Only NotSupportVersion and TemporaryCopyError set the
            ' cancel flag. Other errors leave it False, so a history link click then offers to
            ' drop the path from the list.
            If openResult <> Document.OpenErrorType.Success Then
                result = Nothing
                If openResult = Document.OpenErrorType.NotSupportVersion Then _isCancelOpenFileDesignMode = True
                If openResult = Document.OpenErrorType.TemporaryCopyError Then _isCancelOpenFileDesignMode = True 'REUSE: エクスポート/インポート、同時実行、でファイルが壊れる / REUSE_一部編集中にコピー保護でエラー落ち  2016/06/16
            End If

            If Not result Is Nothing Then
                '期間エラーが出た場合を考慮して追加   start 2019.12.17
                If Root.LicenseManager.IsRegist AndAlso result.AppConfig.LimitOverride Then
                    Call CheckResultOfLimitOverride(result)
                End If
                '期間エラーが出た場合を考慮して追加   end 2019.12.17
            End If

        End If

        Return result
    End Function


    ''' <summary>
    ''' Returns True when there is no document, it is saved, the user answers No (changes
    ''' discarded), or the user answers Yes and Save succeeds; Cancel or a failed Save returns False
    ''' and stops the caller from replacing the document.
    ''' </summary>
    Protected Function DocumentCloseValidation() As Boolean
        Dim result As Boolean = True

        If Not _activeDocument Is Nothing AndAlso _activeDocument.Saved = False Then
            ' The document's Text fills the {0} slot of the localized message.
            Dim ans As DialogResult = MessageBox.Show(String.Format(getString("D0001M0010"), _activeDocument.Text), "Solvimex Selection Tool", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
            If ans <> DialogResult.Cancel Then
                If ans = DialogResult.Yes Then
                    If _activeDocument.Save() Then
                        'do nothing
                    Else
                        result = False
                    End If

                End If
            Else
                result = False
            End If
        End If
        Return result
    End Function
#End Region

#Region "RibbonMenu"
    Private Sub _informationRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _informationRibbonButton.Click
        ' The dialog is modal; the application menu is refreshed after it closes, and then the
        ' dialog is disposed.
        Dim dialog As New UpdateInformation(_root)
        dialog.ShowDialog(Me)
        RefreshAppMenu()
        dialog.Dispose()
    End Sub

    Private Sub _aboutRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _aboutRibbonButton.Click
        'Change：2015/10/29_QUOTATION追加　START
        Dim aboutcarrierDialog As AboutCarrierDialog = New AboutCarrierDialog(_root)

        If Not RootConstants.IsProMode Then
            'タイトル表示は不要 2019.03 ヒアリン対応
        End If
        aboutcarrierDialog.ShowDialog(Me)
        RefreshAppMenu()

        aboutcarrierDialog.Dispose()
    End Sub

    Private Sub _actualCalcRibbonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _actualCalcRibbonButton.Click
        ' Needs both an active system and a selected system tab; the 3D view and the three named
        ' non-drawing tabs do nothing, and a system without outdoor units shows a warning instead
        ' of the dialog.
        If Not _activeSystem Is Nothing AndAlso Not _systemC1DockingTab.SelectedTab Is Nothing Then
            Dim SystemTabName As String = GetSelEnglishTabName()
            ' The comparison uses fixed English tab names, so it does not depend on the display
            ' language.
            If SystemTabName <> "3D View" AndAlso SystemTabName <> "Ventilators" AndAlso SystemTabName <> "ERV" AndAlso SystemTabName <> "Central Controls" Then '2019.07.08 ERV追加
                If _activeSystem.OutdoorUnits.Count = 0 Then
                    System.Windows.Forms.MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0014"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                _root.Dialogs.ShowActualCapacityDialog()
            End If

        End If
    End Sub

#End Region

#Region "入力モード関連定義"
#Region "配管入力モードボタンのクリック時のイベント定義(横)"

    Private Sub _enterPipingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipngLabel.Click
        ' Clicking the label only flips the check box; the CheckedChanged handler below does the
        ' real mode switch, and the other input-mode labels work the same way.
        _pipingNormalCheck.Checked = Not _pipingNormalCheck.Checked
    End Sub
#End Region

#Region "配管入力モードボタンのクリック時のイベント定義(斜め)"

    Private Sub _slantingEnterPipingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _slantingpipngLabel.Click
        _pipingSlantCheck.Checked = Not _pipingSlantCheck.Checked
    End Sub

#End Region
#Region "配管入力モード追加時のイベント定義(横)"

    ''' <summary>
    ''' Normal and slanted piping exclude each other. Checking this box unchecks the slant box
    ''' first, whose handler then sees this box checked and skips the reset to selection, so the
    ''' pipe mode started next is not undone.
    ''' </summary>
    Private Sub pipingNormalEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipingNormalCheck.CheckedChanged
        _pipingNormalCheck.SuspendLayout()
        If _pipingNormalCheck.Checked Then
            ' The active mode is shown with an opaque blue background and white label text; off
            ' means white background and black text.
            _pipingNormalCheck.BackColor = Color.FromArgb(255, 0, 120, 215)
            _pipngLabel.ForeColor = Color.White
            _pipingSlantCheck.Checked = False
            _sdoWrapper.StartEditPipeMode(InputModeTypes.Pipings)
        Else
            _pipingNormalCheck.BackColor = Color.White
            _pipngLabel.ForeColor = Color.Black
            'Overrid_2007/02/27
            If Not _pipingSlantCheck.Checked Then
                ' Returns to selection only when no piping mode is left checked.
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
            End If
        End If
        _pipingNormalCheck.ResumeLayout()
        UpdateInputTypeButton()
    End Sub
#End Region

#Region "配管入力モード追加のイベント定義(斜め)"

    Private Sub pipingSlantEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipingSlantCheck.CheckedChanged
        _pipingSlantCheck.SuspendLayout()
        If _pipingSlantCheck.Checked Then
            _pipingSlantCheck.BackColor = Color.FromArgb(255, 0, 120, 215)
            _slantingpipngLabel.ForeColor = Color.White
            ' Unchecked before StartEditPipeMode for the same reason as in the normal-piping
            ' handler: the partner's Else branch must not reset the mode after it starts.
            _pipingNormalCheck.Checked = False
            _sdoWrapper.StartEditPipeMode(InputModeTypes.PipingsSlant)
        Else
            _pipingSlantCheck.BackColor = Color.White
            _slantingpipngLabel.ForeColor = Color.Black
            'Overrid_2007/02/27
            If Not _pipingNormalCheck.Checked Then
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
            End If

        End If
        _pipingSlantCheck.ResumeLayout()
    End Sub
#End Region

#Region "配線入力モードボタンのクリック時のイベント定義"
    Private Sub _enterWiringButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wiringLabel.Click
        _wiringEnterCheck.Checked = Not _wiringEnterCheck.Checked
    End Sub
#End Region
#Region "配線名称記入ボタンのクリック時のイベント定義"
    Private Sub _wireAddNameButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wireAddNameLabel.Click
        _wireAddNameCheck.Checked = Not _wireAddNameCheck.Checked
    End Sub
#End Region

#Region "配線入力モード追加時のイベント定義"
    Private Sub wiringNormalEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wiringEnterCheck.CheckedChanged
        _wiringEnterCheck.SuspendLayout()
        If _wiringEnterCheck.Checked Then
            _wiringEnterCheck.BackColor = Color.FromArgb(255, 0, 120, 215)
            _wiringLabel.ForeColor = Color.White
            ' The name box's Else branch sets selection mode and clears the sub-mode, so it has to
            ' run before StartEditPipeMode, never after.
            _wireAddNameCheck.Checked = False
            _sdoWrapper.StartEditPipeMode(InputModeTypes.Wires)
        Else
            _wiringEnterCheck.BackColor = Color.White
            _wiringLabel.ForeColor = Color.Black
            If Not _wireAddNameCheck.Checked Then
                _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
            End If
        End If
        _wiringEnterCheck.ResumeLayout()
        UpdateInputTypeButton()
    End Sub
#End Region

#Region "配線名称記入モード追加時のイベント定義"
    ''' <summary>
    ''' Both branches leave the page in selection mode; only InputSubMode changes, to
    ''' ConstructionMode when checked and to None when unchecked.
    ''' </summary>
    Private Sub wireAddName(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wireAddNameCheck.CheckedChanged
        _wireAddNameCheck.SuspendLayout()

        If _wireAddNameCheck.Checked Then

            _wireAddNameCheck.BackColor = Color.FromArgb(255, 0, 120, 215)
            _wireAddNameLabel.ForeColor = Color.White
            ' Unchecking the wiring box runs its Else branch, which sees this box checked and
            ' leaves the selection mode set here in place.
            _wiringEnterCheck.Checked = False

            _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
            _sdoWrapper.InputSubMode = InputSubModeTypes.ConstructionMode

        Else

            _wireAddNameCheck.BackColor = Color.White
            _wireAddNameLabel.ForeColor = Color.Black
            _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
            _sdoWrapper.InputSubMode = InputSubModeTypes.None
        End If

        _wireAddNameCheck.ResumeLayout()

    End Sub
#End Region

#Region "動力配線入力モードボタンのクリック時のイベント定義"
    Private Sub _enterPowerWiringButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _powerLabel.Click
        _powerEnterCheck.Checked = Not _powerEnterCheck.Checked
    End Sub
#End Region

#Region "動力配線入力モード追加時のイベント定義"
    ''' <summary>
    ''' Power wiring has no partner box, so unchecking it always returns the page to selection mode.
    ''' </summary>
    Private Sub powerWiringEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _powerEnterCheck.CheckedChanged
        _powerEnterCheck.SuspendLayout()
        If _powerEnterCheck.Checked Then
            _powerEnterCheck.BackColor = Color.FromArgb(255, 0, 120, 215)
            _powerLabel.ForeColor = Color.White
            _sdoWrapper.StartEditPipeMode(InputModeTypes.PowerWires)
        Else
            _powerEnterCheck.BackColor = Color.White
            _powerLabel.ForeColor = Color.Black
            _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
        End If
        _powerEnterCheck.ResumeLayout()
        UpdateInputTypeButton()
    End Sub
#End Region

#Region "アキュームレータジャンパー入力モード"
    Private Sub _acc_Focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _accessoryListView.GotFocus
        ' When the accessory list gets focus during polyline drawing, the piping and wiring boxes
        ' are unchecked; each unchecked box's handler resets the page to selection. The power box
        ' is not touched here.
        Select Case _sdoWrapper.ActivePage.ActionMode
            '　GotFocus時に、アキュームレータ・ジャンパーを選択している場合、入力モードを解除する様に修正（20050727）
            Case SdoActionModes.直角ポリライン, SdoActionModes.ポリライン
                _pipingNormalCheck.Checked = False '2013/04/11
                _pipingSlantCheck.Checked = False '2013/04/11

                _wiringEnterCheck.Checked = False
                _wireAddNameCheck.Checked = False
        End Select
    End Sub

#End Region

#End Region


#Region "ListViewのマウスドラッグ時の配置設定定義"

    ''' <summary>
    ''' The click logic runs first so the wrapper's mode and drag item are set; DoDragDrop blocks
    ''' until the drop ends, after which drag mode is ended, the guide shape cleared and the page
    ''' redrawn. Dragging happens only in the toolbox input mode.
    ''' </summary>
    Private Sub _unitListView_ItemDrag(ByVal sender As Object, ByVal e As System.EventArgs) Handles _unitListView.ItemDrag
        'ソース追加 2015/02/06
        _unitListView_Click(sender, e)

        'ツールボックス入力モードであれば、ドラッグ可能
        If (_sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput") Then
            Me._unitListView.DoDragDrop(Me._unitListView.SelectedItems(0), DragDropEffects.All)
            _sdoWrapper.EndDragDropMode()
            _sdoWrapper.clearGuideShape()

            _sdoActivePage.Draw() 'リフレッシュ 2014/01/22
        End If

    End Sub

    Private Sub _accessoryListView_ItemDrag(ByVal sender As Object, ByVal e As System.EventArgs) Handles _accessoryListView.ItemDrag
        'ソース追加 2015/02/06
        _unitListView_Click(sender, e)

        'ツールボックス入力モードであれば、ドラッグ可能
        If (_sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput") Then
            Me._accessoryListView.DoDragDrop(Me._accessoryListView.SelectedItems(0), DragDropEffects.All)
            _sdoWrapper.EndDragDropMode()
            _sdoWrapper.clearGuideShape()

            _sdoActivePage.Draw() 'リフレッシュ追加 2014/01/22
        End If

    End Sub

    ''' <summary>
    ''' Chooses the wrapper's mode from the type of the selected item's Tag: input-mode values
    ''' switch to text or link entry, accessories and most shape items start a drag, gas valve kits
    ''' and EEE valves get their own entry modes, and any other object starts a drag.
    ''' </summary>
    Private Sub _unitListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sysItem As ListView = CType(sender, ListView)
        Dim selItem As Object = sysItem.SelectedItems(0).Tag
        Dim selectedItemName As String = sysItem.SelectedItems(0).Text

        'mod d0003
        'in the case SdoWrapper.ActiveSystem is nothing
        If _sdoWrapper.ActiveSystem Is Nothing Then
            ' A wrapper without a system is given the window's active system before any mode is
            ' set.
            _sdoWrapper.ActiveSystem = _activeSystem
        End If

        'mod end d0003
        '内蔵されている物、中継機などタグが複数設定されているものでも、ドラッグ可能
        If sysItem.SelectedItems.Count > 0 AndAlso Not selItem Is Nothing Then
            If TypeOf selItem Is InputModeTypes Then
                'テキスト入力モードであれば、オブジェクトのドラッグ無効
                If CType(selItem, InputModeTypes) = InputModeTypes.TextBox Then
                    'テキスト入力モードであれば、テキスト入力モードへ変更する
                    _sdoWrapper.ActivePage.ActionMode = SdoActionModes.テキスト
                    _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.テキスト入力
                    ' Automatic scrolling is turned off while in text input mode.
                    _sdoWrapper.ActivePage.AutoScroll = False 'システムタブの有効化にてスクロール対応 2012/08/29
                ElseIf CType(selItem, InputModeTypes) = InputModeTypes.LinkLine Then
                    ' Link lines connect systems, so at least two systems are required; with one
                    ' system a warning is shown and the mode is left unchanged.
                    If _activeSystem.Document.TubingSystems.Count >= 2 Then
                        _sdoWrapper.ActivePage.ActionMode = SdoActionModes.選択
                        _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.リンク入力
                    Else
                        MessageBox.Show(getString("D0001M0031"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            ElseIf TypeOf selItem Is AccessoriesEnum Then
                Dim opMode As AccessoriesEnum = CType(selItem, AccessoriesEnum)
                'ODでの制約解除　2018/11/05
                _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
                _sdoWrapper.StartDragDropMode(selItem)
            ElseIf TypeOf selItem Is ShapeTagItem Then

                Dim selShapeItem As ShapeTagItem = CType(selItem, ShapeTagItem)
                ' Items of the excluded hub type set no mode and start no drag.
                If selShapeItem.ItemType <> ObjectTypeKeys.TypeOtherPorkingHub Then
                    If selShapeItem.ItemType = ObjectTypeKeys.ガス管弁キット Then
                        _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.ガス管弁キット入力
                    ElseIf selShapeItem.ItemType = ObjectTypeKeys.EEEバルブ Then   'ADD 2013/10/15
                        _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.EEEバルブ入力
                    Else
                        _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
                        _sdoWrapper.StartDragDropMode(selItem)
                    End If
                End If
            Else
                _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal

                'マルチ系統制御　2018/05/07
                '入力モードが2種類以上の時はドラッグ＆ドロップ制御無効
                If TypeOf selItem Is FixedOutdoorUnit AndAlso _activeSystem.OutdoorUnits.Count > 0 Then

                Else
                    _sdoWrapper.StartDragDropMode(selItem)

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the system's indoor-unit count reaches its limit and the system is DDC,
    ''' RAC-DDC or RAC; zero units always return False. For RAC the limit is 1 and dummy units are
    ''' not counted, so any real unit returns True.
    ''' </summary>
    Private Function IsOverIuLimitCount() As Boolean
        Dim result As Boolean = False
        Dim iuCount As Integer = 0
        '自動制御するか判断  2016/10/05
        With _activeSystem
            If _activeSystem.IsRAC Then
                iuCount = _activeSystem.IndoorUnits.Where(Function(iu) iu.isDummy = False).Count
            Else
                iuCount = .IndoorUnits.Count
            End If

            Dim checkItem As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
            ' Fills checkItem with the result entry keyed 1003; its Limit is the cap used for
            ' systems that are not RAC.
            _activeSystem.ErrorCheckClass.Results.GetItemByItemKey(1003, checkItem)

            'RAC仕様追加 自動制御は最大1台　2019/03/05
            Dim iuLimit As Decimal = If(_activeSystem.IsRAC, 1, checkItem.Limit)

            '   _activeSystem.SystemDivision = SystemDivisions.SystemDivisionKeys.HAF または
            '   _activeSystem.SystemDivision = SystemDivisions.SystemDivisionKeys.DDC 常時制御画面に行く 2016/12/16
            '           SystemDivisions.SystemDivisionKeys.RAC-DDC = DDC 2019.05.21
            '　 上記の時は、常時制御　以外は、機種選定　2019.04.09 DDCも対象外とする事になりました　  2019/05/21
            If iuCount <> 0 AndAlso iuCount > iuLimit - 1 Then
                Dim divisionKey As Integer = .SystemDivisionKey
                Dim division As FixedSystemDivision = .SystemDivision
                ' Past the limit, a system with the RAC-DDC key or a DDC division returns True;
                ' any other system returns True only when it is RAC.
                Select Case divisionKey
                    Case SystemDivisionKeys.RACDDC
                        result = True
                    Case Else
                        If (division.IsDDC) Then
                            result = True
                        Else
                            'RAC仕様追加 自動制御は最大1台　2019/03/05
                            If _activeSystem.IsRAC Then
                                result = True
                            Else
                                result = False
                            End If

                        End If
                End Select
            End If
        End With

        Return result
    End Function


#End Region

End Class
