' Builds and manages the tabbed set of instrument diagrams on this form, where each tab page holds
' an SdoPage drawing surface and carries an InstrumentDiagram in its Tag. MakeSdoTabs restores one
' tab per diagram in the document, reusing the form's initial tab for the first, and InitialSdo
' creates each page's container, layers, grid and zoom. Tab switching saves the outgoing diagram
' on Deselecting and activates the incoming page on SelectedIndexChanged. Adding, deleting and
' renaming go through buttons and a tab context menu. The edit context menu picks its items from
' the kinds of the selected shapes, and can add decoration lines to wires or rotate images.
Option Strict On
Imports System.ComponentModel
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class InstDiaglam
    Inherits Form

    ''' <summary>
    ''' 機器構成表の初期化
    ''' </summary>
    Private Function InitialSdo(target As TabPage, countX As Integer, countY As Integer) As SdoPage
        ' The page is hosted in a Panel that fills the tab, so the SdoPage is bound to this panel
        ' rather than to the TabPage itself.
        Dim container As Panel = New Panel
        container.Dock = DockStyle.Fill
        container.BackColor = Color.White
        target.Controls.Add(container)
        Dim sdo As SdoPage = AddSdoPage(container)

        '基本的に非表示とし印刷時に表示するレイヤをさばく
        With sdo.Layers
            ' Layer keys are plain integers. Shapes elsewhere pick a layer by key; for example,
            ' decoration lines use 40. The Item lookups below depend on these keys having been
            ' added first.
            .Add(_bgMinScaleImageSize) '背景工程
            .Add(20) 'EDG/AON
            .Add(30) '制御線・収集線用
            .Add(40) '用途線用
            .Add(50) '垂直帯用
            .Add(60) 'その他帯
            .Add(70) '垂直帯底辺用
            .Add(80) 'その他帯底辺用
            .Add(90) 'その他線
            .Add(100) 'ユーザー描画用
            ' Layer 500 is named, disabled for editing and excluded from point search. It is
            ' flagged as background, so images placed on it are drawn but cannot be picked or
            ' edited.
            .Add(500, "BackGroundImage")
            With .Item(500)
                .Enabled = False
                .Visible = True
                .PointSearch = False
                .Background = True
            End With
            ' Initial visibility of these three layers follows the form's current display flags,
            ' so a newly created tab matches what existing tabs show.
            .Item(_bgMinScaleImageSize).Visible = _dispGrid
            .Item(60).Visible = _dispRmc
            .Item(70).Visible = _dispAB
        End With
        ' The grid is sized from the block counts before the zoom is applied. When restoring, the
        ' counts come from the saved diagram; new tabs pass _bgMinScaleImageSize by 7.
        _sdoTool.RefreshSdoGrid(sdo, countX, countY)
        sdo.SetZoom(30, New Point(0, 0))
        Return sdo
    End Function

    ''' <summary>
    ''' With initializeCancel set to True, the page is only bound to the root and container, and the
    ''' _sdoTool initialization is left to the caller.
    ''' </summary>
    Public Function AddSdoPage(container As Control, Optional initializeCancel As Boolean = False) As SdoPage
        Dim sdo As SdoPage = New SdoPage(_sdoRoot)
        sdo.OwnerContainer = container
        If Not initializeCancel Then
            _sdoTool.InitializeSdoPage(sdo, True)
        End If
        Return sdo
    End Function

    ''' <summary>
    ''' タブの追加
    ''' </summary>
    Private Sub MakeSdoTabs()
        ' The first diagram reuses the form's existing _tabPage, and each later one gets a new
        ' TabPage. cnt tracks which case applies.
        If _doc.InstDiaglams.Any Then
            Dim cnt As Integer = 0
            For Each inst As InstrumentDiagram In _doc.InstDiaglams
                Dim bg As New InstrumentDiagram
                ' If the stored key is already in use, a free key is taken instead. It is assigned
                ' after Import further down, so the key Import brings across does not survive.
                Dim localKey As Integer = inst.Key
                If IsUseInstrumentKey(localKey) Then
                    localKey = GetNonUseInstrumentKey()
                End If
                If cnt = 0 Then
                    '一つ目はフォームの初期値のタブを利用
                    If String.IsNullOrEmpty(inst.TabName) Then
                        ' At this point only the initial tab exists, so TabCount is 1 and the
                        ' default label ends in " 1". Later tabs use TabCount + 1 because their
                        ' page is not yet added.
                        _tabPage.Text = _diagramTxt & " " & _sdoTab.TabCount.ToString()
                    Else
                        _tabPage.Text = inst.TabName
                    End If
                    ' The SdoPage is built before the diagram is linked to the tab. ActivePage is
                    ' set only for the first tab, so the first diagram is the active one after
                    ' loading.
                    Dim sdo As SdoPage = InitialSdo(_tabPage, inst.BlockCountX, inst.BlockCountY)
                    bg.SdoPage = sdo
                    _tabPage.Tag = bg
                    ActivePage = sdo
                Else
                    '二つ目以降はタブとS.DOオブジェクトを追加
                    Dim addPage As TabPage = New TabPage()
                    If String.IsNullOrEmpty(inst.TabName) Then
                        addPage.Text = _diagramTxt & " " & (_sdoTab.TabCount + 1).ToString()
                    Else
                        addPage.Text = inst.TabName
                    End If
                    Dim sdo As SdoPage = InitialSdo(addPage, inst.BlockCountX, inst.BlockCountY)
                    ' The page is added to the tab control only after InitialSdo has filled it, so
                    ' it is never shown empty.
                    _sdoTab.TabPages.Add(addPage)
                    bg.SdoPage = sdo
                    addPage.Tag = bg
                End If

                '機器構成表の復元処理-----------------------
                '機器構成表に必要な構成を移行する
                bg.Import(inst)
                '機器構成表に合わせて利用するIDも上書きする
                bg.Key = localKey
                '画像データの復元
                loadImage(bg)
                '背景の再初期化
                Dim result As Boolean = InitializeBackground(bg)
                ' Only the first diagram's background result drives the background-control UI: 1
                ' when InitializeBackground succeeded, 0 otherwise. Other tabs update it in
                ' tabChange when selected.
                If cnt = 0 Then
                    If Not result Then
                        '背景の初期設定処理
                        SetDispBGControlUI(0)
                    Else
                        SetDispBGControlUI(1)
                    End If
                End If
                '非選択を強制する
                bg.SdoPage.Selection.Clear()
                ' Each restored diagram has its selection cleared, so no page opens with shapes
                ' already selected.
                cnt += 1
            Next
        Else
            '機器構成表が存在しない場合
            Dim bg As New InstrumentDiagram
            ' With no saved diagrams, a single default diagram is made on the initial tab with the
            ' same grid size the add button uses. Its Key is left at the InstrumentDiagram
            ' default.
            Dim sdo As SdoPage = InitialSdo(_tabPage, _bgMinScaleImageSize, 7)
            bg.SdoPage = sdo
            _tabPage.Tag = bg
            _tabPage.Text = _diagramTxt & " " & _sdoTab.TabCount.ToString()
            ActivePage = sdo
            '背景の初期設定処理
            SetDispBGControlUI(0)
        End If

        ' The zoom handler is called with Nothing arguments to sync zoom-dependent UI with the
        ' active page. The active key is always taken from the initial tab, which is the first
        ' diagram.
        _sdoActivePage_ZoomChanged(Nothing, Nothing)
        _root.ActiveDocument.ActiveInstrumentKey = CType(_tabPage.Tag, InstrumentDiagram).Key
    End Sub

    ''' <summary>
    ''' タブの選択が変わる前に編集中の機器構成表を保存する
    ''' </summary>
    Private Sub BeforTabChange(sender As Object, e As TabControlCancelEventArgs) Handles _sdoTab.Deselecting
        ' Deselecting fires while the old tab is still selected, so SaveTempDiaglam stores the
        ' diagram being left before tabChange swaps ActivePage.
        SaveTempDiaglam()
    End Sub

    ''' <summary>
    ''' タブの選択が変わったときに中央のSDOも入れ替えする
    ''' </summary>
    Private Sub tabChange(sender As Object, e As EventArgs) Handles _sdoTab.SelectedIndexChanged
        ' A tab whose Tag is not an InstrumentDiagram, or whose diagram has no page, is ignored,
        ' and the active page stays as it was.
        Dim instBg As InstrumentDiagram = TryCast(_sdoTab.SelectedTab.Tag, InstrumentDiagram)
        If instBg IsNot Nothing AndAlso instBg.SdoPage IsNot Nothing Then
            _actTabChangeProc = True ' 再入防止フラグセット
            ' Order matters: the page becomes active first, then zoom UI, diagram data and shapes
            ' are refreshed against it, and only then does the document's active key change.
            ActivePage = instBg.SdoPage
            _sdoActivePage_ZoomChanged(Nothing, Nothing)
            LoadDiagramData()
            ' その他ShapeやVertexの再表示
            _sdoActivePage.Shapes.RefreshAll()
            _sdoActivePage.Draw()
            'アクティブな機器構成表タブの更新
            _root.ActiveDocument.ActiveInstrumentKey = instBg.Key
            '背景挿入機能の表示・非表示設定
            SetDispBGControlUI()
            _actTabChangeProc = False
        End If
    End Sub

    Private Sub _addButton_Click(sender As Object, e As EventArgs) Handles _addButton.Click
        ' The new diagram gets a key not used by any existing diagram. The label number is
        ' TabCount + 1 because it is computed before the page is added; with two tabs it reads "
        ' 3".
        Dim result As Integer = GetNonUseInstrumentKey()

        'タブとS.DOオブジェクトを追加
        Dim addPage As TabPage = New TabPage()
        addPage.Text = _diagramTxt & " " & (_sdoTab.TabCount + 1).ToString()
        ' Unlike restored tabs, a new tab is not selected and ActivePage is unchanged. It becomes
        ' active only when the user selects it.
        Dim sdo As SdoPage = InitialSdo(addPage, _bgMinScaleImageSize, 7)
        _sdoTab.TabPages.Add(addPage)
        Dim dgm As InstrumentDiagram = New InstrumentDiagram
        dgm.SdoPage = sdo
        dgm.Key = result
        addPage.Tag = dgm
    End Sub

    ''' <summary>
    ''' タブの削除
    ''' </summary>
    Private Sub _deleteButton_Click(sender As Object, e As EventArgs) Handles _deleteButton.Click
        ' At least one tab must remain. With a single tab, the message is shown instead, formatted
        ' with that tab's text.
        If _sdoTab.TabCount > 1 Then
            Dim currentTabPage As TabPage = _sdoTab.SelectedTab
            If currentTabPage IsNot Nothing Then
                Dim result As Boolean = False
                ' The confirmation defaults to No (Button2), so pressing Enter does not delete.
                ' The tab text is inserted into the localized message.
                If MessageBox.Show(String.Format(ResourceUtility.GetInstance().GetString("D0017M0000"), currentTabPage.Text), "Solvimex Selection Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    result = True
                End If
                If result Then
                    'タブに属するすべてのシェイプを削除する
                    _sdoTool.RemoveAll(CType(currentTabPage.Tag, InstrumentDiagram).SdoPage)
                    'タブに属するSDO背景オブジェクトを削除する
                    For Each bg As BackGroundObject In _doc.BackGroundCollection
                        ' Only the background object whose tool mode is the instrument diagram
                        ' tool and whose SystemKey matches this diagram's Key is released. The
                        ' loop stops at the first match.
                        If bg.ToolMode = ToolMode.InstrumentDiagramTool AndAlso bg.SystemKey = CType(currentTabPage.Tag, InstrumentDiagram).Key Then
                            bg.ReleaseData(True)
                            Exit For
                        End If
                    Next
                    '削除する前に隣のタブを選択する
                    Dim sdoIndex As Integer = 0
                    ' A neighbour is selected before removal so that Deselecting saves the current
                    ' diagram and tabChange activates the neighbour's page. Example: with tabs
                    ' 0,1,2, deleting 2 selects 1. Deleting 0 selects 1, which becomes index 0
                    ' once 0 is removed.
                    If _sdoTab.SelectedIndex > 0 Then
                        sdoIndex = _sdoTab.SelectedIndex - 1
                    Else
                        sdoIndex = _sdoTab.SelectedIndex + 1
                    End If
                    _sdoTab.SelectedIndex = sdoIndex
                    _sdoTab.TabPages.Remove(currentTabPage)
                    ' The removed page is disposed explicitly because Remove only detaches it from
                    ' the tab control.
                    currentTabPage.Dispose()
                End If
            End If
        Else
            MessageBox.Show(String.Format(ResourceUtility.GetInstance().GetString("D0055M0000"), _sdoTab.SelectedTab.Text), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Texts are localized first, then the edit menu's top-level texts are cached by item Name.
    ''' _editContextMenuStrip_Opening reads this cache, so this must run before that menu can open.
    ''' A duplicate Name would make Add throw.
    ''' </summary>
    Private Sub InitializeContextMenuStrip()
        For Each target As ToolStripItem In Me._tabContextMenuStrip.Items
            Dim com As ToolStripMenuItem = TryCast(target, ToolStripMenuItem)
            If com IsNot Nothing Then
                InitializeContextMenuStrip(com)
            End If
        Next
        For Each target As ToolStripItem In Me._editContextMenuStrip.Items
            Dim com As ToolStripMenuItem = TryCast(target, ToolStripMenuItem)
            If com IsNot Nothing Then
                InitializeContextMenuStrip(com)
            End If
        Next
        ' 利用する可能性があるコンテキストメニューの文言を保存
        For Each targetItem As ToolStripItem In Me._editContextMenuStrip.Items
            _editContextMenuItemsText.Add(targetItem.Name, targetItem.Text)
        Next
    End Sub

    ''' <summary>
    ''' Each menu item's Tag holds a resource key. The text is replaced only when the lookup returns
    ''' a non-empty string other than "----", otherwise the designer text stays. Sub-items are
    ''' handled recursively.
    ''' </summary>
    Private Sub InitializeContextMenuStrip(context As ToolStripMenuItem)
        If context.Tag IsNot Nothing AndAlso context.Tag.ToString.Length > 0 Then
            Dim msg As String = ResourceUtility.GetInstance().GetString(context.Tag.ToString())
            If Not String.IsNullOrEmpty(msg) AndAlso msg <> "----" Then
                context.Text = msg
            End If
        End If
        For Each item As ToolStripItem In context.DropDownItems
            If TypeOf item Is ToolStripMenuItem Then
                InitializeContextMenuStrip(CType(item, ToolStripMenuItem))
            End If
        Next
    End Sub

    ''' <summary>
    ''' On right-click, the delete item is offered only when more than one tab exists, and the
    ''' rename box is prefilled with the selected tab's text before the menu opens at the click
    ''' point.
    ''' </summary>
    Private Sub _sdoTab_MouseClick(sender As Object, e As MouseEventArgs) Handles _sdoTab.MouseClick
        If e.Button = MouseButtons.Right Then
            For Each menu As ToolStripItem In _tabContextMenuStrip.Items
                If menu.Equals(_deleteDiagramMenuItem) Then
                    menu.Visible = _sdoTab.TabCount > 1
                Else
                    menu.Visible = True
                    If menu.Equals(_changeTabNameMenuItem) Then
                        _TabNameTextBox.Text = _sdoTab.SelectedTab.Text
                    End If
                End If
            Next
            _tabContextMenuStrip.Show(_sdoTab, e.Location.X, e.Location.Y)
        End If
    End Sub

    ''' <summary>
    ''' The menu commands reuse the button handlers, so both paths behave the same.
    ''' </summary>
    Private Sub _addDiagramMenuItem_Click(sender As Object, e As EventArgs) Handles _addDiagramMenuItem.Click
        _addButton_Click(sender, e)
    End Sub

    Private Sub _deleteDiagramMenuItem_Click(sender As Object, e As EventArgs) Handles _deleteDiagramMenuItem.Click
        _deleteButton_Click(sender, e)
    End Sub
    Private Sub _TabNameTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles _TabNameTextBox.KeyDown
        ' The name is trimmed before use, and a blank name is ignored. Both the tab text and the
        ' diagram's TabName are set, and MakeSdoTabs reads TabName back when the document is
        ' reopened.
        If e.KeyCode = Keys.Enter AndAlso Not String.IsNullOrWhiteSpace(_TabNameTextBox.Text.Trim()) Then
            _sdoTab.SelectedTab.Text = _TabNameTextBox.Text.Trim()
            CType(_sdoTab.SelectedTab.Tag, InstrumentDiagram).TabName = _sdoTab.SelectedTab.Text
            _tabContextMenuStrip.Hide()
        End If
    End Sub


#Region "コンテキスト"
    ''' <summary>
    ''' コンテキストメニューの表示
    ''' </summary>
    Private Sub SdoPage_MouseUp(sender As Object, e As MouseEventArgs) Handles _sdoActivePage.MouseUp
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                ' The edit menu opens only in shape mode with the selection action.
                ' Control.MouseButtons reads the live button state, so the menu is skipped while
                ' the left button is still held, such as during a drag.
                If (_sdoActivePage.OperationMode = SdoOperationModes.Shape And _sdoActivePage.ActionMode = SdoActionModes.選択) _
                    AndAlso (System.Windows.Forms.Control.MouseButtons And MouseButtons.Left) = 0 Then
                    _editContextMenuStrip.Show(_sdoActivePage.Window, e.Location.X, e.Location.Y)
                End If
        End Select
    End Sub

    Private Sub _editContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles _editContextMenuStrip.Opening
        Dim opekbn As contextMenuKbn = contextMenuKbn.None
        Dim selectCount As Integer = 0
        Dim countcontrolwire As Integer = 0
        Dim countcentralwire As Integer = 0
        Dim countabline As Integer = 0
        Dim countuserline As Integer = 0
        Dim countimage As Integer = 0
        Dim countother As Integer = 0
        ' Each selected shape is counted into exactly one bucket. Wire tags go by kind, and other
        ' shapes are either images or "other". selectCount is the total.
        For Each target As SdoShape In _sdoActivePage.Selection
            ' データがWireのもの
            If TypeOf target.Tag Is WireKinds Then
                Select Case CType(target.Tag, WireKinds)
                    Case WireKinds.C_N, WireKinds.C_S, WireKinds.C_T
                        ' 制御線
                        countcontrolwire += 1
                    Case WireKinds.R_L_I, WireKinds.R_L_O, WireKinds.R_L_L
                        ' 中央通信線
                        countcentralwire += 1
                    Case WireKinds.AB_N
                        ' AB線
                        countabline += 1
                    Case WireKinds.U_D
                        ' ユーザー線
                        countuserline += 1
                    Case Else
                        countother += 1
                End Select
            Else
                Select Case target.ShapeType
                    Case SdoShapeTypes.イメージ
                        countimage += 1
                    Case Else
                        countother += 1
                End Select
            End If
            selectCount += 1
        Next
        ' A category applies only when every selected shape falls in it. Example: two control
        ' wires and one image give counts 2 and 1 against selectCount 3, so no category matches,
        ' opekbn stays None, and only the move items are shown.
        If selectCount = 0 Then
            opekbn = contextMenuKbn.SelectNone
        ElseIf countcontrolwire = selectCount Then
            opekbn = contextMenuKbn.ControlWire
        ElseIf countcentralwire = selectCount Then
            opekbn = contextMenuKbn.CentralWire
        ElseIf countabline = selectCount Then
            opekbn = contextMenuKbn.ABLine
        ElseIf countuserline = selectCount Then
            opekbn = contextMenuKbn.UserLine
        ElseIf countimage = selectCount Then
            opekbn = contextMenuKbn.Image
        End If
        ' Every optional item starts hidden. The Select below then turns on what the category
        ' allows. Cut, copy, paste and delete stay hidden here in every case.
        Me._cutMenuItem.Visible = False
        Me._copyMenuItem.Visible = False
        Me._pasteMenuItem.Visible = False
        Me._deleteMenuItem.Visible = False
        Me._editContextMenuSeparator1.Visible = False
        Me._addDecorationMenuItem.Visible = False
        Me._rotationMenuSeparator.Visible = False
        Me._rotationMenuItem.Visible = False
        Me._moveMenuSeparator.Visible = False
        Me._moveFrontMenuItem.Visible = False
        Me._moveBackMenuItem.Visible = False
        ' 選択要素に合わせて制御を分ける
        Select Case opekbn
            ' An empty selection cancels the opening outright, so none of the text handling below
            ' runs.
            Case contextMenuKbn.SelectNone
                '何も選択していない場合、コンテキストメニュー非表示
                e.Cancel = True : Return
            Case contextMenuKbn.ControlWire
                Me._addDecorationMenuItem.Visible = True : Exit Select
            Case contextMenuKbn.CentralWire
                Me._addDecorationMenuItem.Visible = True : Exit Select
            Case contextMenuKbn.ABLine
                Me._addDecorationMenuItem.Visible = True : Exit Select
            Case contextMenuKbn.UserLine
                Me._addDecorationMenuItem.Visible = True : Exit Select
            Case contextMenuKbn.Image
                Me._rotationMenuItem.Visible = True : Exit Select
        End Select
        ' Move front and move back are shown for any non-empty selection, whatever its category.
        Me._moveFrontMenuItem.Visible = True
        Me._moveBackMenuItem.Visible = True
        '表示する項目が無い場合、コンテキストメニュー非表示
        e.Cancel = True
        ' Available reports the value set above even before the strip is displayed. Shown items
        ' get their cached text back, and hidden ones are blanked. Any shown item other than the
        ' two move items also turns on _moveMenuSeparator, so it divides them from the rest.
        For Each item As ToolStripItem In Me._editContextMenuStrip.Items
            If item.Available Then
                item.Text = _editContextMenuItemsText(item.Name)
                e.Cancel = False
                If item.Equals(_moveFrontMenuItem) OrElse item.Equals(_moveBackMenuItem) Then
                Else
                    _moveMenuSeparator.Visible = True
                End If
            Else
                item.Text = String.Empty
            End If
        Next
    End Sub

    Private Sub _cutMenuItem_Click(sender As Object, e As EventArgs) Handles _cutMenuItem.Click
    End Sub
    Private Sub _copyMenuItem_Click(sender As Object, e As EventArgs) Handles _copyMenuItem.Click
    End Sub
    Private Sub _pasteMenuItem_Click(sender As Object, e As EventArgs) Handles _pasteMenuItem.Click
    End Sub
    Private Sub _deleteMenuItem_Click(sender As Object, e As EventArgs) Handles _deleteMenuItem.Click
    End Sub

    Private Sub _addDecorationMenuItem_Click(sender As Object, e As EventArgs) Handles _addDecorationMenuItem.Click
        ' Without an active diagram there is nowhere to store the new shapes, so nothing is added.
        If ActiveInstrumentDiagram Is Nothing Then
            Return
        End If
        ' ———— 一括追加時の属性
        For Each target As SdoShape In _sdoActivePage.Selection
            ' データがWireのもの
            If TypeOf target.Tag Is WireKinds Then
                Dim tag As WireKinds = CType(target.Tag, WireKinds)
                Dim param As Color = Color.Green
                Dim lineWidth = 1.0F
                ' Each wire kind maps to a colour and a decoration tag: control wires green,
                ' central lines blue, the AB line red, and user lines black. Any other wire kind
                ' is skipped.
                Select Case tag
                    Case WireKinds.C_N, WireKinds.C_S, WireKinds.C_T
                        param = Color.Green
                        tag = WireKinds.U_D_C
                    Case WireKinds.R_L_I, WireKinds.R_L_O, WireKinds.R_L_L
                        param = Color.Blue
                        tag = WireKinds.U_D_R
                    Case WireKinds.AB_N
                        param = Color.Red
                        tag = WireKinds.U_D_A
                    Case WireKinds.U_D
                        param = Color.Black
                        tag = WireKinds.U_D_U
                    Case Else
                        Continue For
                End Select
                Dim points As List(Of SdoPoint) = New List(Of SdoPoint)
                Dim sdoCenterPoint As SdoPoint
                Dim sdoPinType As SdoShapePinTypes
                ' getTextPos fills the center point, pin type and point list for the wire.
                ' CalcDecorationLines then turns those into a list of polylines angled by
                ' _decorationLineAngle.
                _sdoTool.getTextPos(target, sdoCenterPoint, sdoPinType, points)
                Dim decolines As List(Of List(Of Point)) = CalcDecorationLines(points, sdoCenterPoint, _decorationLineAngle)
                '装飾線をShapeに変換する
                For i As Integer = 0 To decolines.Count - 1
                    ' Each polyline of n points becomes n-1 separate two-vertex shapes, one per
                    ' segment. A decoration of three points yields two shapes, and one with fewer
                    ' than two points yields none.
                    For j As Integer = 1 To CInt(decolines(i).LongCount - 1)
                        Dim line As SdoPolylineShape = _sdoActivePage.Shapes.AddPolyline(2)
                        line.Tag = tag
                        line.Vertexes.Add(decolines(i)(j - 1).X, decolines(i)(j - 1).Y)
                        line.Vertexes.Add(decolines(i)(j).X, decolines(i)(j).Y)
                        line.LineColor = param
                        line.LineWidth = lineWidth
                        ' lineprintwidthの設定
                        line.LinePrintWidth.Items.Clear()
                        line.LineStyle = Drawing2D.DashStyle.Solid
                        ' Layer 40 is one of the layers InitialSdo creates. Size and aspect are
                        ' locked so the decoration cannot be resized.
                        line.LayerKey = 40
                        line.SizeLocked = True
                        line.AspectLocked = True
                        line.Refresh()
                        ' インメモリに保存
                        If tag = WireKinds.U_D_C Then
                            ' Each new segment is also kept in the active diagram's collection for
                            ' its tag, so the diagram's own data tracks the decorations along with
                            ' the page's shapes.
                            ActiveInstrumentDiagram.UVDecoShapes.Add(line)
                        ElseIf tag = WireKinds.U_D_R Then
                            ActiveInstrumentDiagram.UHDecoShapes.Add(line)
                        ElseIf tag = WireKinds.U_D_A Then
                            ActiveInstrumentDiagram.ABDecoShapes.Add(line)
                        ElseIf tag = WireKinds.U_D_U Then
                            ActiveInstrumentDiagram.UserDecoShapes.Add(line)
                        End If
                    Next
                Next
                ' The page is redrawn once per decorated wire, after all of its segments are
                ' added.
                _sdoActivePage.Draw()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every rotation item calls RotatedUnitBranch with a direction and angle key. The default item
    ''' passes Default for both, and the rest pass Left with the angle in their name.
    ''' </summary>
    Private Sub _RotationDefarutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _RotationDefaultMenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Default, AnglKeys.Default)
    End Sub
    Private Sub _RotationLeft15MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft15MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._15)
    End Sub
    Private Sub _RotationLeft30MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft30MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._30)
    End Sub
    Private Sub _RotationLeft45MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft45MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._45)
    End Sub
    Private Sub _RotationLeft60MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft60MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._60)
    End Sub
    Private Sub _RotationLeft75MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft75MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._75)
    End Sub
    Private Sub _RotationLeft90MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft90MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._90)
    End Sub
    Private Sub _RotationLeft105MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft105MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._105)
    End Sub
    Private Sub _RotationLeft120MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft120MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._120)
    End Sub
    Private Sub _RotationLeft135MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft135MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._135)
    End Sub
    Private Sub _RotationLeft150MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft150MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._150)
    End Sub
    Private Sub _RotationLeft165MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft165MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._165)
    End Sub
    Private Sub _RotationLeft180MenuItem_Click(sender As Object, e As EventArgs) Handles _RotationLeft180MenuItem.Click
        RotatedUnitBranch(UnitDirectionKeys.Left, AnglKeys._180)
    End Sub

#End Region

End Class
