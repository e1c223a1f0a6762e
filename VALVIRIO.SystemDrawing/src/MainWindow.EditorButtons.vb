' Handles the main window's editor context-menu and ribbon commands. It builds an ERV model
' dropdown for a selected ERV kit and applies the chosen model, switches a flow selector between
' series 3 and 4, edits tubing diameter, and moves the adapter image beside an indoor unit. It
' also runs the edit-list and system-design dialogs. The handlers share the drawing wrapper, the
' active page, the active system and the active document, and _contextModelDict carries model keys
' from AddERVModelMenuItem to modelERVItem_Click. Handlers that change model data set the
' wrapper's refresh flags and then call AfterEditProcedure(False) before the page is redrawn.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility

Partial Public Class MainWindow
    Inherits BaseMainWindow

    ''' <summary>
    ''' ERVモデルリスト作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddERVModelMenuItem()
        ' Clearing first removes keys left by an earlier menu build; display names must also be
        ' unique within one build, because Dictionary.Add throws on a repeated key.
        _contextModelDict.Clear()

        ' The dropdown is built only when exactly one shape is selected and its tag is an ERV kit;
        ' otherwise the dictionary stays empty and no combo is added.
        If _sdoWrapper.ActivePage.Selection.Count = 1 AndAlso GlobalModule.GetObjectType(_sdoWrapper.ActivePage.Selection(0).Tag) = ObjectTypeKeys.ERVKit Then
            Dim item_erv As ERVKit = CType(_sdoWrapper.ActivePage.Selection(0).Tag, ERVKit)

            ' The model filter reads the second region and cycle from the document properties, so
            ' nothing is built without an active system, document and properties.
            If Not _activeSystem Is Nothing AndAlso Not _activeDocument Is Nothing AndAlso Not _activeDocument.Properties Is Nothing Then

                Dim tmpERV As System.Windows.Forms.ToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
                Dim LCount As Integer = 0
                For Each erv_obj As FixedERVKit In FixedDatas.ERVKits
                    ' Keeps each visible master kit that has the selected kit's division and is
                    ' offered for the document's second region and cycle.
                    If erv_obj.HideFlag = False AndAlso erv_obj.DivisionKey = item_erv.MasterDivision.Key AndAlso erv_obj.RegionKeys.Contains(_activeDocument.Properties.SecondRegion) AndAlso erv_obj.Cycle.Contains(_activeDocument.Properties.Cycle) Then

                        ' The ampersand-replaced name is both the combo text and the dictionary
                        ' key, so the change handler can look the key up from the selected text.
                        Dim sSelName As String = TextTools.ReplaceAmpersand(erv_obj.ModelName)

                        tmpERV.Items.Add(sSelName)
                        Me._contextModelDict.Add(sSelName, erv_obj.Key)

                        ' Preselects the kit's current model by name; this runs before the handler
                        ' is attached below, so filling the combo never triggers a model change.
                        If Not item_erv.Master Is Nothing AndAlso item_erv.Master.ModelName = erv_obj.ModelName Then
                            tmpERV.SelectedIndex = tmpERV.Items.Count - 1
                        End If

                        ' LCount ends as the length of the longest listed name, which sets the
                        ' width below.
                        If LCount < sSelName.Length Then
                            LCount = sSelName.Length
                        End If
                    End If
                Next

                ' Uses 12 pixels per character, so a longest name of 20 characters gives a
                ' 240-pixel control and dropdown, with the list height fixed at 350.
                Dim ksize As Integer = 12 * LCount
                tmpERV.Size = New Size(ksize, 30)
                tmpERV.DropDownWidth = ksize
                tmpERV.DropDownHeight = 350
                tmpERV.AutoSize = True
                ' DropDownList forbids typed text, so SelectedItem is always one of the names
                ' stored in the dictionary.
                tmpERV.DropDownStyle = ComboBoxStyle.DropDownList

                Me._modelMenuItem.DropDownItems.Add(tmpERV)

                ' イベントハンドラ追加
                AddHandler tmpERV.SelectedIndexChanged, AddressOf Me.modelERVItem_Click

            End If
        End If

    End Sub

    ''' <summary>
    ''' ERVモデル変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub modelERVItem_Click(sender As Object, e As EventArgs)
        ' Only reacts to a ToolStripComboBox sender, such as the one built in AddERVModelMenuItem.
        Dim ev As System.Windows.Forms.ToolStripComboBox = TryCast(sender, System.Windows.Forms.ToolStripComboBox)

        If Not ev Is Nothing Then

            Dim erv As FixedERVKit = Nothing
            ' Maps the selected text back to a master key and then to the fixed ERV kit; if either
            ' lookup fails, erv stays Nothing and no change is made.
            Dim key As String = TryCast(ev.SelectedItem, String)
            If Me._contextModelDict.ContainsKey(key) Then
                Dim ermkey As Integer = Me._contextModelDict(key)
                If FixedDatas.ERVKits.Contains(ermkey) Then
                    erv = FixedDatas.ERVKits(ermkey)
                End If
            End If

            If Not erv Is Nothing Then
                ' Applies the new model through the wrapper, then closes the edit context menu so
                ' the combo is not used again.
                _sdoWrapper.ChengeERVKitModel(erv)
                _editContextMenuStrip.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' DDFS,FS切替
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _switchFsSeriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _switchFsSeriesToolStripMenuItem.Click

        ' Select対象
        Dim selKey As Integer = -1
        ' Collects replacement masters of the target series; it stays empty when no flow selector
        ' is selected.
        Dim selectedFsList As List(Of FixedFlowSelector) = New List(Of FixedFlowSelector)

        Dim flowSelector As FlowSelector = Nothing
        ' Only the first selected shape whose tag is a FlowSelector is switched.
        For Each shp As SdoShape In _sdoWrapper.ActivePage.Selection
            flowSelector = TryCast(shp.Tag, FlowSelector)
            If Not flowSelector Is Nothing Then
                Exit For
            End If
        Next

        If Not flowSelector Is Nothing Then
            ' Series 3 and 4 swap with each other; any other series leaves selKey at -1.
            If flowSelector.Master.SeriesKey = 3 Then
                ' DDFS ⇒ FS
                selKey = 4
            ElseIf flowSelector.Master.SeriesKey = 4 Then
                ' FS ⇒ DDFS
                selKey = 3
            Else
                '' 処理なし
            End If

            ' Candidates must be visible, of the target series and offered for the document's
            ' second region, and their order in FixedDatas decides which one is used.
            For Each fs As FixedFlowSelector In FixedDatas.FlowSelectors
                If fs.HideFlag = False AndAlso fs.SeriesKey = selKey AndAlso fs.SecondRegions.Contains(Me._activeDocument.Properties.SecondRegion) Then
                    ' 取得
                    selectedFsList.Add(fs)
                End If
            Next

        End If

        ' With no candidate, the selector keeps its master and image and no refresh runs.
        If selectedFsList.Count > 0 Then
            ' 処理実行
            If selKey = 4 Then
                ' The image name is chosen from the target series, so the symbol matches the new
                ' master.
                flowSelector.Shape.Image = Me._activeDocument.ImageManager.GetImage("tc_singlefs_4")
            ElseIf selKey = 3 Then
                flowSelector.Shape.Image = Me._activeDocument.ImageManager.GetImage("tc_singlefs_3")
            End If
            ' The first matching master in fixed-data order becomes the selector's master.
            flowSelector.Master = selectedFsList(0)
            ' 図面情報更新・スキャン
            Me._sdoWrapper.SetRefreshFlg_ModelNumber(True)
            Me._sdoWrapper.SetRefreshFlg_Result(True)
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.AfterEditProcedure(False)
        End If
    End Sub

    Private Sub _editPipeDiameter_Click(sender As Object, e As EventArgs) Handles _editPipeDiameter.Click

        ' A selected tube is edited and the loop ends; a riser is edited and the loop goes on to
        ' the remaining shapes.
        For Each shape As SdoShape In _sdoActivePage.Selection
            If TypeOf (shape.Tag) Is Tube Then
                Me._sdoWrapper.EditTubingDiameter(shape)
                Return
            ElseIf TypeOf (shape.Tag) Is Riser Then
                Dim item_riser As Riser = CType(shape.Tag, Riser)
                Me._sdoWrapper.EditTubingDiameter(shape)
            End If

            ' A comment owned by a tube redirects the edit to that tube's shape, and the loop then
            ' ends.
            Dim cmt As Comment = TryCast(shape.Tag, Comment)

            If Not cmt Is Nothing Then
                Dim tube As Tube = TryCast(cmt.OwnerObject, Tube)

                If Not tube Is Nothing AndAlso Not tube.Shape Is Nothing Then
                    Me._sdoWrapper.EditTubingDiameter(tube.Shape)
                    Return
                End If
            End If
        Next

    End Sub

    Private Sub TccAdpPosChange(sender As Object, e As EventArgs) Handles _tccPosRigntItem.Click, _tccPosLeftItem.Click, _tccPosTopItem.Click, _tccPosBottomItem.Click

        ' The first selected shape is taken as the indoor unit image whose adapter is moved.
        Dim tccImage = TryCast(_activeSystem.SdoPage.Selection.First, SdoImageShape)
        If tccImage IsNot Nothing AndAlso tccImage.Tag IsNot Nothing Then
            Dim tccItem As IndoorUnit = TryCast(tccImage.Tag, IndoorUnit)

            If tccItem IsNot Nothing Then

                ' The adapter image is found as a shape whose tag equals the unit's tubing system
                ' key; only the first match is checked, and its tag must convert to 10.
                Dim shapes As IEnumerable(Of SdoShape) = From s In _sdoActivePage.Shapes Where s.Tag IsNot Nothing AndAlso s.Tag.Equals(CType(tccImage.Tag, IndoorUnit).TubingSystem.Key)

                If shapes.Any Then

                    Dim ACAdpImage As SdoImageShape = TryCast(shapes.First, SdoImageShape)
                    If ACAdpImage IsNot Nothing AndAlso ACAdpImage.Tag IsNot Nothing AndAlso CInt(ACAdpImage.Tag) = 10 Then

                        ' TCC位置変更
                        Dim pin As SdoPoint = tccImage.Pin

                        ' Select Case True runs the branch whose menu item raised the click. The
                        ' new point starts from the unit image's pin: with pin (100,50) and rect
                        ' Y1 30, Y2 70, Right gives (140,50), Top gives (100,78) and Bottom gives
                        ' (100,22).
                        Select Case True
                            Case sender Is _tccPosRigntItem
                                pin.X += 40 ' TCCを右に移動
                                tccItem.TCCPosition = TCC_Positions.Right
                            Case sender Is _tccPosLeftItem
                                pin.X -= 40 ' TCCを左に移動
                                tccItem.TCCPosition = TCC_Positions.Left
                            Case sender Is _tccPosTopItem
                                pin.Y = tccImage.RectRegion.Y2 + 8
                                tccItem.TCCPosition = TCC_Positions.Top
                            Case sender Is _tccPosBottomItem
                                pin.Y = tccImage.RectRegion.Y1 - 8
                                tccItem.TCCPosition = TCC_Positions.Bottom
                        End Select

                        ' 描画
                        ACAdpImage.Pin = pin
                        ' Refreshes the adapter shape, clears the selection and redraws so the
                        ' moved image appears at once.
                        ACAdpImage.Refresh()
                        _sdoActivePage.Selection.Clear()
                        _sdoActivePage.Draw()

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The ribbon buttons reuse the menu handlers and pass the same sender and arguments.
    ''' </summary>
    Private Sub _systemAddRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemAddRibbonButton.Click
        Me._addSystemMenuItem_Click(sender, e)
    End Sub

    Private Sub _systemCopyRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemCopyRibbonButton.Click
        Me._duplicateSystemMenuItem_Click(sender, e)
    End Sub

    Private Sub _appMenu_Quit_Click(sender As Object, e As EventArgs) Handles _appMenu_Quit.Click
        Me.Close()
    End Sub

    Private Sub _editListRibbonButton_Click(sender As Object, e As EventArgs) Handles _editListRibbonButton.Click

        ' The dialog is created before the Try block so that Finally disposes it on every path,
        ' including the early Exit Try.
        Dim editList As New EditList(Me._root, Me._root.ActiveDocument)

        ''前情報の取得を開始する前に、現在の中央制御配管情報を取得
        Dim TsCCAdrs As CentralControllerImage = _activeSystem.GetCtlCtrlTopMngr()

        Try
            ''【第１段階】
            Dim OUtFlg As Boolean = True
            ' Holds quoted names of systems with no connected indoor unit, joined later into one
            ' message.
            Dim strNotConnectUnit = New List(Of String)

            '室外機がなく、室内機も接続されていないシステムがないことを確認
            For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
                ' Systems without outdoor units take no part in either check.
                If Not ts.OutdoorUnits Is Nothing Then
                    If ts.OutdoorUnits.Count <> 0 Then
                        '室外機が接続されている
                        If ts.IsLC() OrElse ts.IsRAC Then
                            '室内機の有無を取得
                            Dim IUFlg As Boolean = True
                            For Each iu As IndoorUnit In ts.IndoorUnits
                                If iu.isDummy Then
                                    IUFlg = False
                                End If
                            Next
                            If ts.IndoorUnits.Count = 0 Or IUFlg = False Then
                                '室内機が接続されていない
                                Select Case ts.Text
                                    Case "Central Controls", "Ventilators", "ERV"
                                    Case Else
                                        strNotConnectUnit.Add("'" & ts.Text & "'")
                                End Select
                            End If
                        Else
                            '室内機の有無を取得
                            Select Case ts.Text
                                Case "Central Controls", "Ventilators", "ERV"
                                Case Else
                                    ' A system with indoor units clears OUtFlg, so a single
                                    ' connected system is enough for the dialog to open.
                                    If ts.IndoorUnits.Count = 0 Then
                                        '室内機が接続されていない
                                        strNotConnectUnit.Add("'" & ts.Text & "'")
                                    Else
                                        OUtFlg = False
                                    End If
                            End Select
                        End If
                    End If
                End If
            Next

            ' When no system cleared the flag, an information message is shown and Exit Try skips
            ' the dialog, going through Finally to the final redraw.
            If OUtFlg = True Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0151"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ' Unconnected systems only produce a warning listing their names, and the dialog still
            ' opens.
            If strNotConnectUnit.Count > 0 Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0152") & String.Join(", ", strNotConnectUnit.ToArray()), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ''【第２段階】
            '対象の編集
            editList.ShowDialog(Me)

            ''【第３段階】
            'シンボル更新
            For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
                ' After the dialog, indoor unit symbols in systems other than LC, RAC and the
                ' named systems are refreshed, since the edits may have changed their models.
                If Not ts.IsLC AndAlso Not ts.IsRAC Then
                    Select Case ts.Text
                        Case "Central Controls", "Ventilators", "ERV"
                        Case Else

                            For Each iu As IndoorUnit In ts.IndoorUnits
                                Dim ImageShape As SdoImageShape = Nothing
                                ' A unit without its own shape falls back to the shape its tubing
                                ' system keeps for the unit's shape group.
                                If Not iu.Shape Is Nothing Then
                                    ImageShape = iu.Shape
                                Else
                                    ImageShape = CType(iu.TubingSystem.GetShapeForShapeGroup(iu), SdoImageShape)
                                End If

                                If Not ImageShape Is Nothing Then
                                    ' Picks the image view for the current top-view setting and
                                    ' falls back to the division's image when the master gives an
                                    ' empty name.
                                    Dim an As String = iu.Master(False).ImageViewName(Me._root.ActiveDocument.Properties.ShowTopView)
                                    If an.Length <= 0 Then
                                        If Not iu.MasterDivision Is Nothing Then
                                            an = iu.MasterDivision.ImageViewName(Me._root.ActiveDocument.Properties.ShowTopView)
                                        End If
                                    End If
                                    _sdoWrapper.RefreshImageShapeImage(ImageShape, an, _activeSystem.IndoorUnitZoom)
                                End If
                            Next

                    End Select
                End If
            Next

            ' Refreshes every part of the drawing information after restoring the controller
            ' addressing.
            ConsistencyTsCCAdrs(TsCCAdrs) '表示順の対象となる配管情報を再セット
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(False)

        Catch ex As Exception
        Finally
            editList.Dispose()
        End Try

        '最後にページビューを最新の状態に更新
        _sdoActivePage.Draw()

    End Sub

    ''' <summary>
    ''' システム設計ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _designRibbonButton_Click(sender As Object, e As EventArgs) Handles _designRibbonButton.Click

        ''室内外機の関係チェック
        Dim ListIU = New Dictionary(Of Integer, Integer) 'キー：システムキー、値：元になる室外機モデルキー
        ' Pre-check: each VRF system outside the named ones needs outdoor units with a drawn
        ' typical unit, and any other system needs at least one outdoor unit; the first failure
        ' shows a message and aborts before the dialog.
        For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
            Dim errFlg As Boolean = False
            If ts.IsVRF Then
                Select Case ts.Text
                    Case "Central Controls", "Ventilators", "ERV"
                        Continue For
                End Select
                If ts.OutdoorUnits.Count > 0 AndAlso Not ts.OutdoorUnits.Typical.Shape Is Nothing Then
                    ''配管システムに作業中の室外機が１つのタイプの場合
                    ListIU.Add(ts.Key, ts.OutdoorUnits.First.Master.Key)
                Else
                    errFlg = True
                End If
            Else
                If ts.OutdoorUnits.Count = 0 Then
                    errFlg = True
                End If
            End If
            If errFlg Then
                MessageBox.Show(MyBase.getString("D0001M0014"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
        Next

        ' The dialog is disposed after either branch below.
        Dim dialog As DesignDialog = New DesignDialog(_root, _root.ActiveDocument, False, True)
        If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' コマンド処理

            For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
                'VRFの場合は室外機の処理を行う
                If ts.IsVRF Then
                    Select Case ts.Text
                        Case "Central Controls", "Ventilators", "ERV"
                            Continue For
                    End Select
                    '事前情報に含まれていたキーとあるかチェック
                    If ListIU.ContainsKey(ts.Key) Then
                        'モデルが変更されていたら
                        Dim KeyOU As Integer = 0
                        If Not ts.SetOutdoorUnit Is Nothing Then
                            KeyOU = ts.SetOutdoorUnit.Key
                        Else
                            KeyOU = ts.OutdoorUnits.Typical.master.key
                        End If
                        If ListIU.Item(ts.Key) <> KeyOU Then
                            'モデルが異なる場合、置き換えるために変更処理に入る
                            '同一モデルにも関わらず同じラインコードを持つ場合も変更処理に入ってしまうがエラーにはならないのでこのままとする
                            Me._sdoWrapper.ChangedSystemType(ts, ts.SystemDivision, ts.UnitType, 0, False, False)
                        End If
                    End If
                    ' ZoomAll followed by SetZoom(100) at the origin resets each VRF page view.
                    ts.SdoPage.ZoomAll()
                    ts.SdoPage.SetZoom(100, New Point(0, 0))
                End If
            Next

            ' TCCの所属確認
            Me.ConsistencyAllCCAdrs()

            ' ツリーノードの整合性
            Me.RefreshSystemTabAndSdoPages(False)

            ' Redraws control wiring decoration on the active system before all refresh flags are
            ' set and AfterEditProcedure(False) runs.
            Me._activeSystem.Drawing.RefreshControlWiringDecoration()

            Me._sdoWrapper.SetRefreshFlg_All(True)
            Me._sdoWrapper.AfterEditProcedure(False)

            ' ビュー変更
            Me._pipeViewRibbonToggleButton.Pressed = True
            Me._wireViewRibbonToggleButton.Pressed = False
            Me._powerWiringViewRibbonToggleButton.Pressed = False
            Me.PipeViewRibbonButtonClickProc(sender, e)

            ' Reselects the tab whose tubing system has the same text as the active system; the
            ' first match wins.
            If _activeSystem IsNot Nothing AndAlso _activeSystem.TabPage IsNot Nothing Then
                For Each Tabpage As Object In _systemC1DockingTab.TabPages
                    If TypeOf (Tabpage) Is C1.Win.C1Command.C1DockingTabPage Then
                        Dim pg = CType(Tabpage, C1.Win.C1Command.C1DockingTabPage)
                        If pg.Tag IsNot Nothing AndAlso TypeOf (pg.Tag) Is TubingSystem Then
                            If CType(pg.Tag, TubingSystem).Text = _activeSystem.Text Then
                                _systemC1DockingTab.SelectedTab = pg
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

        Else
            ' キャンセル処理
            ' 図面情報再表示
            Me._activeSystem.Drawing.RefreshInformationLayer(False, False)
            Me._sdoActivePage.Draw()
        End If
        dialog.Dispose()

    End Sub

    ''' <summary>
    ''' Releases the other view toggles so pipe view is the only one pressed.
    ''' </summary>
    Private Sub _pipeViewRibbonButton_Click(sender As Object, e As EventArgs) Handles _pipeViewRibbonToggleButton.Click
        ' 他の表示ボタンを戻す
        Me._wireViewRibbonToggleButton.Pressed = False
        Me._powerWiringViewRibbonToggleButton.Pressed = False
        Me.PipeViewRibbonButtonClickProc(sender, e)

        Me.UpdateInputTypeButton()
        ' Clears undo history and selection when the view changes, so the undo and redo buttons
        ' are then set from the page's cleared state.
        Me._sdoActivePage.UndoBuffers.Clear()
        Me._sdoActivePage.Selection.Clear()
        Me._undoRibbonButton.Enabled = Me._activeSystem.SdoPage.CanUndo
        Me._redoRibbonButton.Enabled = Me._activeSystem.SdoPage.CanRedo

        ' 描画
        Me._sdoActivePage.Draw()
    End Sub

End Class
