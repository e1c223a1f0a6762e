' Hosts a dialog for building the active document's system-diagram print items. One tree lists
' tubing systems, optionally split by floor, each with refrigerant, control-wiring and
' power-supply entries. A second tree lists print items and their details, and a drawing page
' shows the active print item as blocks. Clicking a system entry copies that system's matching
' layer shapes into a grouped paste on the edit page; the wrapper's SystemPasted event then
' records a PrintItemDetail and rebuilds the print-item tree. ReadPrintItem and
' OnPrintItemTreeView_NodeClick choose _activePrintItem, sync the size combo and rebuild the page
' shapes through RefreshPage.
Imports Belnedex.DrawingObjects
Imports System.Drawing
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class printItemEditDialog
    Inherits DialogBase

    ''' <summary>
    ''' ワークイメージリスト用イメージのインデックス
    ''' </summary>
    Private Enum ImageIndexes
        ''' <summary>
        ''' Each value is a position in workImageList and must match the order in which
        ''' InitializeImageList adds the images; reordering either side puts the wrong icon on tree
        ''' nodes.
        ''' </summary>
        System = 0
        Refregerant = 1
        ControlWiring = 2
        PoweSupplyWiring = 3
        PrintItem = 4
    End Enum

    ' データソース
    Private _doc As Document = Nothing

    ' SDO親
    Private WithEvents _sdo As SdoRoot = Nothing
    ' SDOページ
    Private WithEvents _sdoPage As SdoPage = Nothing
    ' SDOラッパー
    Private WithEvents _sdoWrapper As PrintItemEditSdoWrapper = Nothing
    ' SDOのワークページ
    Private workPage As SdoPage = Nothing

    ' 現在アクティブな印刷項目
    Private _activePrintItem As SystemDiaglamPrintItem = Nothing

    ' ダイアログタイトル
    Private _saveDialogTitle As String = ""
    ''' <summary>
    ''' Base name handed to GetUniqueText when a new print item is created, so repeated creations
    ''' get distinct names.
    ''' </summary>
    Private _defaultPrintItemName As String = ""

    ''' <summary>
    ''' Set to True only while the constructor performs the first print-item tree load and sizing,
    ''' and set back to False before the window is positioned.
    ''' </summary>
    Private _isNew As Boolean = False

    ''' <summary>
    ''' Setup order matters here: the wrapper and its page must exist before the zoom combo is
    ''' filled, because selecting the 100% preset raises SelectedIndexChanged, which zooms _sdoPage.
    ''' </summary>
    Public Sub New(ByVal root As Root)
        MyBase.New(root, False)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        'フォーム要素の多言語対応
        InitializeForm()

        ' Localized texts are fetched once by key; the keys are resource identifiers, not display
        ' text.
        popupDeleteMenuItem.Text = Me.getString("D0001F0037")

        _defaultPrintItemName = Me.getString("D0051F0007")
        _saveDialogTitle = Me.getString("D0051F0000")

        ' The document is captured once; the dialog keeps working on this document even if the
        ' active document changes later.
        _doc = _root.ActiveDocument

        ' ラッパーの生成
        _sdoWrapper = New PrintItemEditSdoWrapper(root)

        ' SDOページの追加
        _sdoPage = _sdoWrapper.AddSdoPage(Me.sdoPictureBox)

        ' 系統の割付
        _sdoWrapper.ActiveSystem = root.ActiveDocument.TubingSystems.ItemAt(0)

        ' 作図エリアの描画
        _sdoWrapper.RefreshDrawArea(_sdoPage)

        ' レイヤの追加
        _sdoPage.Layers.Add(255)
        _sdoPage.Layers(255).Visible = True ' 常に表示
        _sdoPage.Layers(255).Enabled = False ' 操作禁止

        ' The zoom combo gets ZoomItem objects rather than strings, so the handlers can read
        ' ZoomValue and ZoomAll directly from SelectedItem.
        zoomToolStripLabel.Text = Me.getString("D0051F0002")

        With Me.zoomToolStripComboBox
            Dim z As New ZoomItem
            ' Counting down from 200 in steps of 25 yields 200, 175, 150, 125, 100, 75 and 50,
            ' seven presets; the fit-all item added after the loop makes eight entries.
            For item As Double = 200 To 50 Step -25

                z = New ZoomItem(item, "")
                .Items.Add(z)

                ' Selecting 100% here raises SelectedIndexChanged, which already sets the page
                ' zoom; ZoomAll later in the constructor overrides it.
                If item = 100 Then .SelectedItem = z

            Next
            ' A ZoomValue of 0 marks this entry as fit-all, and its text comes from the localized
            ' string rather than a percentage.
            .Items.Add(New ZoomItem(0, Me.getString("D0051F0009"))) ' 全体表示
        End With

        'システム図の大きさ設定
        With sizeToolStripComboBox
            ' Block-count choices run from 5 to 20 inclusive, sixteen entries stored as strings;
            ' RefreshPrintItemProperty matches them by comparing text with BlockCount.ToString().
            For i As Integer = 5 To 20
                .Items.Add(i.ToString())
            Next
        End With

        ' 作図メニューのイメージリストを初期化する
        InitializeImageList()

        ' システムツリーの読込
        ReadSystemTreeView()

        '印刷項目の読込
        _isNew = True
        ' Loading the print items also runs OnPrintItemTreeView_NodeClick, which chooses the first
        ' item, fills the size combo and builds the page shapes before the view is zoomed below.
        ReadPrintItem()

        ' 表示を更新する
        _sdoPage.ZoomAll()
        ' Drawing happens only after ZoomAll, so the first paint already shows the whole page.
        _sdoPage.Draw()

        ' The fit-all result rarely equals a preset, so the selection is cleared and the actual
        ' zoom is written as text, such as 87%; clearing raises SelectedIndexChanged with a null
        ' SelectedItem, which the handler ignores.
        Me.zoomToolStripComboBox.SelectedIndex = -1
        Me.zoomToolStripComboBox.Text = _sdoPage.Zoom.ToString("0") + "%"

        ' The size handler is called directly with null arguments; it reads only the combo and
        ' _activePrintItem, not its parameters.
        sizeToolStripComboBox_SelectedIndexChanged(Nothing, Nothing)

        _isNew = False

        ' フォーム座標を初期化する
        Me.initializeWindow(Me)

        Dim _Title As String
        _Title = Me.getString("D0051F0000")

        ' タイトル
        Me.Text = _Title


    End Sub

#Region "イメージリストを初期化する"
    ''' <summary>
    ''' イメージリストを初期化する
    ''' </summary>
    Private Sub InitializeImageList()

        ' Images are added in the exact order of the ImageIndexes enum, so index 0 is the system
        ' icon and index 4 is the print-item icon.
        With Me.workImageList.Images

            ' 全てクリア
            .Clear()

            ' ワークイメージリストにイメージを追加する
            .Add(My.Resources.Document)                  ' システム図
            .Add(My.Resources.Input_Tube)                ' 配管
            .Add(My.Resources.Input_ControlWire)         ' 制御線
            .Add(My.Resources.Input_PowerSupplyWire)     ' 電源線
            .Add(My.Resources.print_item)            ' 印刷項目

        End With

        ' システムツリービューの設定
        Me.systemTreeView.ImageList = Me.workImageList

        ' 印刷項目ツリービューの設定
        Me.printItemTreeView.ImageList = Me.workImageList

    End Sub
#End Region

#Region "システムツリービューの作成"
    ''' <summary>
    ''' システムツリービューの作成
    ''' </summary>
    Private Sub ReadSystemTreeView()

        ' システムツリービューのリセット
        systemTreeView.Nodes.Clear()

        ' 系統ごとにループ
        For Each s As TubingSystem In _doc.TubingSystems

            ' Systems named Central Controls or ERV are left out of the tree entirely.
            If "Central Controls".Equals(s.Text) OrElse _
            "ERV".Equals(s.Text) Then
                Continue For
            End If


            ' 作図が有効でかつ切り替わりのある系統であれば追加する
            If Not s.IsTweaked AndAlso _
            Not ("Ventilators".Equals(s.Text) AndAlso Not s.Ventilators.Any) AndAlso _
            Not ("ERV".Equals(s.Text) AndAlso Not s.ERVKits.Any) AndAlso _
            (s.OutdoorUnits.Any OrElse s.IndoorUnits.Any OrElse "Ventilators".Equals(s.Text) OrElse "ERV".Equals(s.Text)) Then

                ' 親ノードの追加
                Dim parentNode As TreeNode = systemTreeView.Nodes.Add(s.Text)

                ' 親ノードのイメージ設定
                parentNode.Tag = s
                ' The root node's Tag holds the TubingSystem itself; the click and paste handlers
                ' reach it through Parent or Parent.Parent depending on the depth of the clicked
                ' node.
                parentNode.ImageIndex = ImageIndexes.System
                parentNode.SelectedImageIndex = parentNode.ImageIndex

                ' フロアありの場合
                If s.Floors.Any AndAlso s.FloorStructure = FloorStructureKey.Floor Then

                    ' With floors the tree is three levels deep (system, floor, mode), otherwise
                    ' two (system, mode); the system-tree click and paste handlers branch on this
                    ' Level.
                    For Each f As Floor In s.Floors

                        ' フロア単位の配管を接続する
                        Dim floorWiring As New AutoWiring(s)
                        ' Wiring is generated for each floor before its nodes are added, so that
                        ' floor's shapes already exist when the user later copies them from the
                        ' system page.
                        floorWiring.Create(False, f.Key)

                        ' フロア階層のノードを追加する
                        Dim floorNode As TreeNode = parentNode.Nodes.Add(f.FloorName)
                        ' Floor nodes carry the Floor object; only their children carry
                        ' InputModeTypes, so clicking a floor node copies nothing.
                        floorNode.Tag = f

                        ' 配管ノードの追加
                        Dim refNode As TreeNode = floorNode.Nodes.Add(Me.getString("D0051F0010"))
                        ' Mode nodes store an InputModeTypes value in Tag, which is how the click
                        ' handler tells a mode node from a floor node at level 1.
                        refNode.Tag = InputModeTypes.Refrigerant
                        refNode.ImageIndex = ImageIndexes.Refregerant
                        refNode.SelectedImageIndex = refNode.ImageIndex

                        ' 制御線ノードの追加
                        Dim ctrlNode As TreeNode = floorNode.Nodes.Add(Me.getString("D0051F0011"))
                        ctrlNode.Tag = InputModeTypes.ControlWiring
                        ctrlNode.ImageIndex = ImageIndexes.ControlWiring
                        ctrlNode.SelectedImageIndex = ctrlNode.ImageIndex

                        ' 電源線ノードの追加
                        Dim pwNode As TreeNode = floorNode.Nodes.Add(Me.getString("D0051F0012"))
                        pwNode.Tag = InputModeTypes.PowerSupplyWiring
                        pwNode.ImageIndex = ImageIndexes.PoweSupplyWiring
                        pwNode.SelectedImageIndex = pwNode.ImageIndex

                        ' Floors are expanded as they are built so every mode entry is visible
                        ' without extra clicks.
                        floorNode.Expand()

                    Next

                Else

                    ' 空調ノードの追加
                    If Not "Ventilators".Equals(s.Text) AndAlso Not "ERV".Equals(s.Text) Then
                        ' Ventilators and ERV systems get only a control-wiring entry; the
                        ' refrigerant and power-supply entries are added just for other systems.
                        Dim refNode As TreeNode = parentNode.Nodes.Add(Me.getString("D0051F0010"))
                        refNode.Tag = InputModeTypes.Refrigerant
                        refNode.ImageIndex = ImageIndexes.Refregerant
                        refNode.SelectedImageIndex = refNode.ImageIndex
                    End If

                    ' 制御線ノードの追加
                    Dim ctrlNode As TreeNode = parentNode.Nodes.Add(Me.getString("D0051F0011"))
                    ctrlNode.Tag = InputModeTypes.ControlWiring
                    ctrlNode.ImageIndex = ImageIndexes.ControlWiring
                    ctrlNode.SelectedImageIndex = ctrlNode.ImageIndex

                    ' 電源線ノードの追加
                    If Not "Ventilators".Equals(s.Text) AndAlso Not "ERV".Equals(s.Text) Then
                        Dim pwNode As TreeNode = parentNode.Nodes.Add(Me.getString("D0051F0012"))
                        pwNode.Tag = InputModeTypes.PowerSupplyWiring
                        pwNode.ImageIndex = ImageIndexes.PoweSupplyWiring
                        pwNode.SelectedImageIndex = pwNode.ImageIndex

                    End If

                End If

                ' The system node is expanded after all of its children are attached.
                parentNode.Expand()

            End If
        Next

    End Sub
#End Region

#Region "印刷項目ツリービューの作成"
    ''' <summary>
    ''' 印刷項目ツリービューの作成
    ''' </summary>
    Private Sub ReadPrintItem()

        ' Rebuilds the print-item tree from the document and tries to keep the same print item
        ' selected, matching it by object reference instead of by node.
        Dim node As TreeNode = Nothing
        Dim selPrintItem As SystemDiaglamPrintItem = Nothing
        Dim newSelectedNode As TreeNode = Nothing

        With Me.printItemTreeView

            .BeginUpdate()

            ' The selection is reduced to its level-0 print-item node, so a selected detail keeps
            ' its owning print item selected after the rebuild.
            Dim selectedNode As TreeNode = Nothing

            ' 選択ノード取得
            If Not .SelectedNode Is Nothing Then

                If .SelectedNode.Level = 0 Then
                    selectedNode = .SelectedNode
                Else
                    selectedNode = .SelectedNode.Parent
                End If

                If TypeOf selectedNode.Tag Is SystemDiaglamPrintItem Then
                    selPrintItem = CType(selectedNode.Tag, SystemDiaglamPrintItem)
                End If

            End If

            ' Clearing the nodes drops the old selection, which is why the print item was captured
            ' above first.
            .Nodes.Clear()

            ' すべてのシステム図印刷項目にてループ
            For Each pitem As SystemDiaglamPrintItem In Me._doc.SystemDiagramPrintItems

                ' 親項目
                node = .Nodes.Add(pitem.Text)
                ' Level-0 nodes carry the SystemDiaglamPrintItem; level-1 nodes carry
                ' PrintItemDetail, and other handlers depend on this two-level layout.
                node.Tag = pitem

                ' Reference equality is used, so a print item that was removed from the document
                ' is never matched and falls back to the first node.
                If pitem Is selPrintItem Then
                    newSelectedNode = node
                End If

                node.ImageIndex = ImageIndexes.PrintItem
                node.SelectedImageIndex = node.ImageIndex

                ' システム図項目を作成する
                For Each pdetail As PrintItemDetail In pitem.Details

                    Dim chidlNode As TreeNode = node.Nodes.Add(pdetail.Text)
                    chidlNode.Tag = pdetail

                    ' A detail whose Type is none of the three modes keeps the node's default
                    ' image index.
                    Select Case pdetail.Type
                        Case InputModeTypes.Refrigerant
                            chidlNode.ImageIndex = ImageIndexes.Refregerant
                        Case InputModeTypes.ControlWiring
                            chidlNode.ImageIndex = ImageIndexes.ControlWiring
                        Case InputModeTypes.PowerSupplyWiring
                            chidlNode.ImageIndex = ImageIndexes.PoweSupplyWiring
                    End Select
                    chidlNode.SelectedImageIndex = chidlNode.ImageIndex

                Next

                node.Expand()

            Next

            ' If the earlier print item is gone, the first node is chosen; with an empty tree
            ' SelectedNode stays null and the click routine clears the active item and hides the
            ' page.
            If Not newSelectedNode Is Nothing Then .SelectedNode = newSelectedNode
            If .SelectedNode Is Nothing And .Nodes.Count > 0 Then .SelectedNode = .Nodes.Item(0)
            ' This refresh runs on every rebuild, so the page shapes and the size combo always
            ' follow the tree after a reload.
            Call OnPrintItemTreeView_NodeClick(.SelectedNode)

            .EndUpdate()
        End With

    End Sub
#End Region

#Region "フォームのイベント制御"
#Region "フォームクローズ前 イベント制御"
    ''' <summary>
    ''' The window bounds are saved before the page references are released.
    ''' </summary>
    Private Sub printItemEditDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me._root.AppConfig.SetFormBounds(Me)

        ' ページクローズ
        If Not _sdoPage Is Nothing Then
            _sdoPage = Nothing
        End If

        ' Sdoラッパー
        If Not _sdoWrapper Is Nothing Then
            ' Clearing the wrapper's pages before dropping the wrapper detaches the page created
            ' in the constructor.
            If Not _sdoWrapper.Pages Is Nothing Then
                _sdoWrapper.Pages.Clear()
            End If
            _sdoWrapper = Nothing
        End If


    End Sub
#End Region

#Region "新規印刷項目生成 イベント制御"
    ''' <summary>
    ''' 新規印刷項目の生成
    ''' </summary>
    Private Sub newItemToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newItemToolStripButton.Click

        ' 印刷項目の追加
        Dim pi As SystemDiaglamPrintItem = Me._doc.SystemDiagramPrintItems.Add(Me._doc.SystemDiagramPrintItems.GetUniqueText(Me._defaultPrintItemName))

        ' 印刷項目の大きさを設定する
        Dim dialog As New PrintItemProperty(Me._root, pi)
        dialog.StartPosition = FormStartPosition.CenterScreen
        ' The new node is added by hand rather than through ReadPrintItem; a new item has no
        ' details, so no child nodes are needed.
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' 入力データより印刷項目情報を反映する
            dialog.ReflectionInputData(pi)

            ' ノードの追加
            Dim n As TreeNode = Me.printItemTreeView.Nodes.Add(pi.Text)
            n.Tag = pi
            n.ImageIndex = ImageIndexes.PrintItem
            n.SelectedImageIndex = n.ImageIndex

            ' 選択ノードを設定する
            Me.printItemTreeView.SelectedNode = n

            ' Calling the click routine makes the new item active and builds its blocks on the
            ' page.
            Call OnPrintItemTreeView_NodeClick(n)

        Else

            ' キャンセルによりアイテムを削除する
            Me._doc.SystemDiagramPrintItems.Remove(pi)

        End If

    End Sub
#End Region

#Region "印刷項目項目の削除 イベント制御"
    ''' <summary>
    ''' 印刷項目の削除
    ''' </summary>
    Private Sub removeItemToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removeItemToolStripButton.Click
        ' アイテムの選択が無ければ処理を行わない
        If Me.printItemTreeView.SelectedNode Is Nothing Then Exit Sub

        ' 確認メッセージ
        Dim result As DialogResult = MessageBox.Show( _
            String.Format(Me.getString("D0017M0000"), Me.printItemTreeView.SelectedNode.Text), _
            System.Windows.Forms.Application.ProductName, _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Exclamation, _
            MessageBoxDefaultButton.Button2)
        ' キャンセルならぬける
        If result <> Windows.Forms.DialogResult.Yes Then Exit Sub

        ' A level-0 node removes the whole print item; a detail node removes the page's selected
        ' detail shapes through DeletePrintItemDetail, which clicking a detail node has already
        ' selected.
        If TypeOf (Me.printItemTreeView.SelectedNode.Tag) Is SystemDiaglamPrintItem Then
            ' 印刷項目の場合
            Dim pi As SystemDiaglamPrintItem = CType(Me.printItemTreeView.SelectedNode.Tag, SystemDiaglamPrintItem)

            ' システム図印刷項目から印刷項目を削除
            If Me._doc.SystemDiagramPrintItems.Contains(pi.Key) Then
                ' Membership is checked by Key before removing, so a print item missing from the
                ' collection is only dropped from the tree.
                Me._doc.SystemDiagramPrintItems.Remove(pi)
            End If
            ' ツリービューから削除
            Me.printItemTreeView.Nodes.Remove(Me.printItemTreeView.SelectedNode)

        ElseIf TypeOf (Me.printItemTreeView.SelectedNode.Tag) Is PrintItemDetail Then

            ' プリントアイテムの詳細の場合
            DeletePrintItemDetail()

        End If

        ' Refreshing with the tree's new selection, which may be null, updates the active item,
        ' the size combo and the page after the removal.
        Call OnPrintItemTreeView_NodeClick(Me.printItemTreeView.SelectedNode)

    End Sub
#End Region

#Region "印刷項目のテキストをリネームしたときの処理"
    ''' <summary>
    ''' 印刷項目のテキストをリネームしたときの処理
    ''' </summary>
    Private Sub printItemTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles printItemTreeView.AfterLabelEdit
        ' A null Label means the edit ended without a change, so the model is left as it is.
        If e.Label Is Nothing Then
            Exit Sub
        End If
        ' An empty name is rejected by cancelling the edit, which restores the old node text.
        If e.Label.Length = 0 Then
            e.CancelEdit = True
            Exit Sub
        End If
        ' The new label is written straight to the print item's Text so the model and the tree
        ' show the same name.
        With CType(e.Node.Tag, SystemDiaglamPrintItem)
            .Text = e.Label
        End With
    End Sub
#End Region

#Region "印刷項目ツリービューのノードをクリックしたときの処理"
    ''' <summary>
    ''' 印刷項目ツリービューのノードをクリックしたときの処理
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数</param>
    Private Sub printItemTreeView_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles printItemTreeView.NodeMouseClick
        ' Mouse clicks and code paths such as ReadPrintItem share OnPrintItemTreeView_NodeClick so
        ' that both refresh the same way.
        Call OnPrintItemTreeView_NodeClick(e.Node)
    End Sub
    ''' <summary>
    ''' Makes the clicked node's print item active, rebuilds the page for it and, when a detail node
    ''' was clicked, selects that detail's shape on the page.
    ''' </summary>
    Private Sub OnPrintItemTreeView_NodeClick(ByVal node As TreeNode)

        With Me.printItemTreeView

            If Not node Is Nothing Then

                Dim parentNode As TreeNode = Nothing

                ' Detail nodes sit at level 1, so their parent holds the print item; a null node
                ' clears the active item instead.
                If node.Level = 0 Then
                    parentNode = node
                Else
                    parentNode = node.Parent
                End If


                ' If the root's Tag is not a print item, _activePrintItem keeps its earlier value.
                If TypeOf parentNode.Tag Is SystemDiaglamPrintItem Then
                    Me._activePrintItem = CType(parentNode.Tag, SystemDiaglamPrintItem)
                    ' Making _sdoPage the wrapper's active page keeps later wrapper calls, such as
                    ' the popup menu and redraws, on this dialog's page.
                    Me._sdoWrapper.ActivePage = Me._sdoPage
                End If


            Else

                Me._activePrintItem = Nothing

            End If

            ' 印刷項目プロパティの更新
            RefreshPrintItemProperty()

            ' 印刷項目の大きさにあわせて、SDOのブロックを作成していく
            RefreshPage(Me._activePrintItem)

            If Not node Is Nothing Then

                ' Shapes are matched to the detail by reference through their Tag, which
                ' InitShapes is expected to set.
                Dim selectedDetail As PrintItemDetail = TryCast(node.Tag, PrintItemDetail)

                If Not selectedDetail Is Nothing Then

                    ' 選択項目をクリアする
                    Me._sdoPage.Selection.Clear()
                    For Each shape As SdoShape In Me._sdoPage.Shapes

                        Dim shapeDetail As PrintItemDetail = TryCast(shape.Tag, PrintItemDetail)

                        If Not shapeDetail Is Nothing AndAlso shapeDetail Is selectedDetail Then

                            ' シェイプを選択する
                            Me._sdoPage.Selection.Add(shape)

                            ' The shape-selected notification is raised by hand because selection
                            ' changes made in code do not go through the user's click path.
                            Me._sdoPage.OnShapeSelected(
                                New EventArgs)

                            Me._sdoPage.Draw()
                            ' Only the first matching shape is selected, and the loop ends there.
                            Exit Sub

                        End If

                    Next

                End If

            End If

        End With

    End Sub
#End Region

#Region "印刷項目プロパティの更新 イベント制御"
    ''' <summary>
    ''' 印刷項目プロパティの更新
    ''' </summary>
    Private Sub RefreshPrintItemProperty()

        ' The title is refreshed first, then the size combo is synced with the active print item's
        ' block count.
        RefreshWindowTitle()

        If Not Me._activePrintItem Is Nothing Then

            Me.sizeToolStripComboBox.Enabled = True

            ' Items are compared as text, so a BlockCount of 12 matches the entry "12"; a count
            ' outside 5 to 20 matches nothing and the previous selection stays.
            For Each i As Object In Me.sizeToolStripComboBox.Items
                If i.ToString() = Me._activePrintItem.BlockCount.ToString() Then
                    ' Setting SelectedItem raises SelectedIndexChanged on the size combo.
                    Me.sizeToolStripComboBox.SelectedItem = i
                    Exit Sub
                End If
            Next

        Else

            ' With no active item the combo is disabled and cleared, so its handler has nothing to
            ' act on.
            Me.sizeToolStripComboBox.Enabled = False
            Me.sizeToolStripComboBox.SelectedItem = Nothing

        End If

    End Sub
#End Region

#Region "システムツリービューのノードをクリックしたときの処理"
    ''' <summary>
    ''' システムツリービューのノードをクリックしたときの処理
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数</param>
    Private Sub systemTreeView_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles systemTreeView.NodeMouseClick

        ' Copying is offered only when at least one print item exists and a non-root node was
        ' clicked, because the copied shapes must be pasted into a print item.
        If Me._document.SystemDiagramPrintItems.Count > 0 AndAlso Not e.Node Is Nothing AndAlso e.Node.Level <> 0 Then


            ' Level 1 mode nodes belong to systems without floors, so shapes are copied from the
            ' system page by their base layer keys.
            If e.Node.Level = 1 AndAlso TypeOf e.Node.Tag Is InputModeTypes Then

                ' 系統
                Dim ts As TubingSystem = CType(e.Node.Parent.Tag, TubingSystem)

                ' レイヤキー
                Dim layerKeys As New List(Of GlobalModule.ReservedLayerKeys)
                ' 凡例を追加
                layerKeys.Add(GlobalModule.ReservedLayerKeys.Legend)
                ' Legend layers are always included, whatever the mode.
                layerKeys.Add(GlobalModule.ReservedLayerKeys.ZK_LEGEND)
                layerKeys.Add(GlobalModule.ReservedLayerKeys.D_DEVICE_LEGEND)
                layerKeys.Add(GlobalModule.ReservedLayerKeys.ZKD_LEGEND)

                ' モードに合せて必要レイヤを設定する
                Select Case CType(e.Node.Tag, InputModeTypes)

                    ' The refrigerant mode copies piping, unit and branch layers; the
                    ' control-wiring mode adds wiring and connector layers; the power-supply mode
                    ' takes the union of both lists.
                    Case InputModeTypes.Refrigerant

                        layerKeys.Add(GlobalModule.ReservedLayerKeys.Piping)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.PipingText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnit)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitSymbol)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.BranchText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnit)

                    Case InputModeTypes.ControlWiring

                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlWire)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlConnector)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.CentralControl)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.PowerSupplyWire)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.WiringText)

                    Case InputModeTypes.PowerSupplyWiring

                        layerKeys.Add(GlobalModule.ReservedLayerKeys.Piping)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.PipingText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnit)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitSymbol)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.BranchText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnit)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlWire)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlConnector)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.CentralControl)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.PowerSupplyWire)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.WiringText)

                End Select

                ' The copy collection is detached (null owner) and holds fresh shapes built with
                ' Import, so the system's own page is never changed.
                Dim pageCopy As New SdoShapeCollection(Nothing)
                Dim gs As New SdoShapeList

                Dim ns As SdoShape
                For Each s As SdoShape In ts.SdoPage.Shapes
                    ' Existing group shapes are skipped because the selected shapes are regrouped
                    ' into one new group below.
                    If layerKeys.Contains(CType(s.LayerKey, ReservedLayerKeys)) AndAlso s.ShapeType <> SdoShapeTypes.グループ Then
                        ns = pageCopy.Add(s.ShapeType, -1, -1)
                        ns.Import(s)
                        ns.Refresh()
                        gs.Add(ns)
                    End If
                Next

                ' All copied shapes become one group, so the paste moves as a single block.
                pageCopy.AddGroup(gs, -1)

                ' The grouped copy is handed to SetPasteAction on the edit page; a print-item
                ' detail is created only when the wrapper raises SystemPasted.
                Me._sdoPage.SetPasteAction(pageCopy, False, False)

            ElseIf e.Node.Level = 2 AndAlso TypeOf e.Node.Tag Is InputModeTypes Then

                ' 系統
                Dim ts As TubingSystem = CType(e.Node.Parent.Parent.Tag, TubingSystem)
                ' フロア
                Dim f As Floor = CType(e.Node.Parent.Tag, Floor)

                ' レイヤキー
                Dim layerKeys As New List(Of Integer)
                ' 凡例を追加
                layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Legend, f.Key))
                ' Floor-specific layers are converted to that floor's key with
                ' ConvertToFloorLayerKey, while shared text, connector and legend layers keep
                ' their base keys.
                layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.ZK_LEGEND, f.Key))
                layerKeys.Add(GlobalModule.ReservedLayerKeys.D_DEVICE_LEGEND)
                layerKeys.Add(GlobalModule.ReservedLayerKeys.ZKD_LEGEND)

                ' モードに合せて必要レイヤを設定する
                Select Case CType(e.Node.Tag, InputModeTypes)

                    Case InputModeTypes.Refrigerant

                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Piping, f.Key))
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.PipingText, f.Key))
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.IndoorUnit, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.BranchText)
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.OutdoorUnit, f.Key))

                    Case InputModeTypes.ControlWiring

                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.ControlWire, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlConnector)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.CentralControl)
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.PowerSupplyWire, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.WiringText)

                    Case InputModeTypes.PowerSupplyWiring

                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Piping, f.Key))
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.PipingText, f.Key))
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.IndoorUnit, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitSymbol)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.IndoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.OutdoorUnitText)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.BranchText)
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.OutdoorUnit, f.Key))
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.ControlWire, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.ControlConnector)
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.CentralControl)
                        layerKeys.Add(ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.PowerSupplyWire, f.Key))
                        layerKeys.Add(GlobalModule.ReservedLayerKeys.WiringText)

                End Select

                ' The steps match the level-1 branch, but layer keys are compared as plain
                ' integers because floor keys may not be members of ReservedLayerKeys.
                Dim pageCopy As New SdoShapeCollection(Nothing)
                Dim gs As New SdoShapeList

                For Each s As SdoShape In ts.SdoPage.Shapes
                    If layerKeys.Contains(s.LayerKey) AndAlso s.ShapeType <> SdoShapeTypes.グループ Then
                        Dim ns As SdoShape = pageCopy.Add(s.ShapeType, -1, -1)
                        ns.Import(s)
                        'フロア番号を除外してから追加
                        ns.LayerKey = ns.LayerKey Mod 1000
                        ns.Refresh()
                        gs.Add(ns)
                    End If

                Next

                ' The floor copy is grouped and handed to the page in the same way as the level-1
                ' copy.
                pageCopy.AddGroup(gs, -1)

                Me._sdoPage.SetPasteAction(pageCopy, False, False)

            End If

        End If

    End Sub
#End Region

#Region "印刷項目プロパティでシェイプが選択されたときの印刷項目ツリービュー更新処理"
    ''' <summary>
    ''' Keeps the print-item tree in step with a shape chosen on the page by finding the detail node
    ''' whose Tag is the shape's detail.
    ''' </summary>
    Private Sub _sdoWrapper_ShapeSelected(ByVal shape As SdoShape) Handles _sdoWrapper.ShapeSelected
        If TypeOf shape.Tag Is PrintItemDetail Then
            Dim detail As PrintItemDetail = CType(shape.Tag, PrintItemDetail)
            ' 印刷項目ツリービューから該当ノードを抽出する
            For Each pin As TreeNode In Me.printItemTreeView.Nodes
                For Each din As TreeNode In pin.Nodes
                    If din.Tag Is detail Then
                        Me.printItemTreeView.SelectedNode = din
                        ' Exit For leaves only the inner loop; the outer loop goes on through the
                        ' remaining print items.
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "印刷項目詳細の追加ポップアップメニュー表示"
    Private Sub _sdoWrapper_ShowPopupMenu(ByVal point As System.Drawing.Point) Handles _sdoWrapper.ShowPopupMenu
        ' The menu is shown in the active page's window at the point the wrapper supplies.
        Me.popupContextMenuStrip.Show(_sdoWrapper.ActivePage.Window, point)
    End Sub
#End Region

#Region "印刷項目詳細の追加"
    ''' <summary>
    ''' Turns a finished paste into a PrintItemDetail that records the system, the floor (if any),
    ''' the mode and the paste position.
    ''' </summary>
    Private Sub _sdoWrapper_SystemPasted(ByVal point As Belnedex.DrawingObjects.SdoPoint) Handles _sdoWrapper.SystemPasted
        ' 印刷項目が選択されているならば処理を行う
        If Not Me.printItemTreeView.SelectedNode Is Nothing AndAlso Not Me.systemTreeView.SelectedNode Is Nothing AndAlso Not Me.systemTreeView.SelectedNode.Parent Is Nothing Then

            ' 印刷項目オブジェクト
            Dim printItem As SystemDiaglamPrintItem = Nothing

            ' The print item is found from the selected print-tree node whatever its depth, by
            ' walking up through Parent.
            Select Case Me.printItemTreeView.SelectedNode.Level
                Case 0 ' 印刷項目の場合
                    printItem = CType(Me.printItemTreeView.SelectedNode.Tag, SystemDiaglamPrintItem)
                Case 1
                    printItem = CType(Me.printItemTreeView.SelectedNode.Parent.Tag, SystemDiaglamPrintItem)
                Case 2
                    printItem = CType(Me.printItemTreeView.SelectedNode.Parent.Parent.Tag, SystemDiaglamPrintItem)
            End Select

            ' システム
            Dim sys As TubingSystem = Nothing
            ' The floor stays null for level-1 nodes, which belong to systems shown without
            ' floors.
            Dim f As Floor = Nothing
            ' The earlier check that the node has a parent excludes level-0 system nodes, so the
            ' node's Tag is an InputModeTypes value.
            Select Case Me.systemTreeView.SelectedNode.Level
                Case 1
                    sys = CType(Me.systemTreeView.SelectedNode.Parent.Tag, TubingSystem)
                Case 2
                    sys = CType(Me.systemTreeView.SelectedNode.Parent.Parent.Tag, TubingSystem)
                    f = CType(Me.systemTreeView.SelectedNode.Parent.Tag, Floor)
            End Select

            ' This cast depends on the system-tree layout, where only mode nodes at levels 1 and 2
            ' carry an InputModeTypes Tag.
            Dim inputMode As InputModeTypes = CType(Me.systemTreeView.SelectedNode.Tag, InputModeTypes)

            ' ポイント
            point.Y = printItem.BlockCount * 200 - point.Y

            ' 印刷項目を作成する
            Dim detail As New PrintItemDetail(sys, f, inputMode, point)

            ' The detail is added to the model first; ReadPrintItem then rebuilds the tree and,
            ' through the click routine, redraws the page so the new detail appears.
            printItem.Details.Add(detail)

            ReadPrintItem()

        End If
    End Sub
#End Region

#Region "印刷項目プロパティのタイトル更新"
    ''' <summary>
    ''' Both branches set the same title.
    ''' </summary>
    Private Sub RefreshWindowTitle()
        If Not Me._activePrintItem Is Nothing Then
            Me.Text = Me._saveDialogTitle
        Else
            Me.Text = Me._saveDialogTitle
        End If
    End Sub
#End Region

#Region "印刷項目プロパティのブロックを更新"
    ''' <summary>
    ''' Rebuilds the page shapes for a print item while keeping the current view area; a null item
    ''' hides the drawing box and empties the page.
    ''' </summary>
    Private Sub RefreshPage(ByVal pi As SystemDiaglamPrintItem)

        If pi Is Nothing Then

            ' Selection is cleared before Shapes, so no selected shape is left pointing to a
            ' removed shape.
            Me.sdoPictureBox.Visible = False

            Me._sdoPage.Selection.Clear()
            Me._sdoPage.Shapes.Clear()

            Exit Sub

        End If

        ' 現在の表示レンジを求める
        ' 表示原点
        Dim startingPoint As SdoPoint = Me._sdoPage.StartingPoint
        ' The visible world rectangle is offset by the page's starting point; its bottom edge is
        ' top minus height, so Y grows upward.
        Dim viewWorldLeft As Double = Me._sdoPage.ScreenDevice.ViewWorldLeft + startingPoint.X
        Dim viewWorldTop As Double = Me._sdoPage.ScreenDevice.ViewWorldTop + startingPoint.Y
        Dim viewWorldWidth As Double = Me._sdoPage.ScreenDevice.ViewWorldWidth
        Dim viewWorldHeight As Double = Me._sdoPage.ScreenDevice.ViewWorldHeight
        Dim rgn As New SdoRectRegion(viewWorldLeft, viewWorldTop, viewWorldLeft + viewWorldWidth, viewWorldTop - viewWorldHeight)

        Me.sdoPictureBox.Visible = True
        Me._sdoPage.Selection.Clear()

        Me._sdoPage.Shapes.Clear()

        ' シェイプを作成し直す
        Me._sdoWrapper.BlockCount = pi.BlockCount
        ' The block count is set on the wrapper before InitializeSdoPage, which builds the page
        ' for that count; InitShapes then adds the item's shapes.
        Me._sdoWrapper.InitializeSdoPage(Me._sdoPage)
        pi.InitShapes(Me._sdoPage.Shapes, Me._sdoPage)

        ' Zooming back to the saved region keeps the view in place even though every shape was
        ' recreated.
        Me._sdoPage.ZoomArea(rgn)

    End Sub
#End Region

#Region "印刷項目内の選択シェイプの削除"
    ''' <summary>
    ''' The popup Delete item and the toolbar remove button share the same detail-removal routine.
    ''' </summary>
    Private Sub popupDeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupDeleteMenuItem.Click
        Call DeletePrintItemDetail()
    End Sub
#End Region

#Region "印刷項目ノードから印刷項目詳細の削除"
    ''' <summary>
    ''' Removes every selected shape's detail from both the tree and its print item, then deletes
    ''' the selected shapes from the page.
    ''' </summary>
    Private Sub DeletePrintItemDetail()

        ' Only the page selection is used; a detail whose shape is not selected is not removed.
        If Me._sdoPage.Selection.Count > 0 Then

            ' 選択されたShapeを削除する
            For Each shape As SdoShape In Me._sdoPage.Selection

                ' Selected shapes without a PrintItemDetail tag are skipped here but are still
                ' deleted from the page below.
                If TypeOf shape.Tag Is PrintItemDetail Then
                    ' PrintItemDetail の消去
                    Dim detail As PrintItemDetail = CType(shape.Tag, PrintItemDetail)

                    ' Each level-0 node's Tag is a print item, so the detail's owner is found by
                    ' scanning its child nodes.
                    For Each pinode As TreeNode In printItemTreeView.Nodes

                        Dim pi As SystemDiaglamPrintItem = CType(pinode.Tag, SystemDiaglamPrintItem)

                        For Each dinode As TreeNode In pinode.Nodes

                            If dinode.Tag Is detail Then

                                ' 印刷項目から詳細を削除する
                                pinode.Nodes.Remove(dinode)
                                pi.Details.Remove(detail)
                                ' Setting detail to Nothing marks it as found, which the outer
                                ' loop checks to stop scanning other print items.
                                detail = Nothing

                                ' ループを抜ける
                                Exit For

                            End If

                        Next

                        ' 項目が消えていればループを抜ける
                        If detail Is Nothing Then
                            ' The check above ends the search once the detail has been removed.
                            Exit For
                        End If

                    Next

                End If

            Next

            ' ページから削除する
            Me._sdoPage.Delete()

        End If

    End Sub
#End Region

#Region "印刷項目プロパティをクリックする"
    ''' <summary>
    ''' 印刷項目プロパティをクリックする
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数</param>
    Private Sub propertyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles propertyToolStripButton.Click

        ' 印刷項目が選択されているならば処理を行う
        Dim selectedNode As TreeNode = Me.printItemTreeView.SelectedNode

        ' A detail node is raised to its print-item node so the property dialog always edits the
        ' print item.
        If Not selectedNode Is Nothing Then

            If selectedNode.Level = 1 Then
                selectedNode = selectedNode.Parent
            End If

            If TypeOf selectedNode.Tag Is SystemDiaglamPrintItem Then

                Dim pi As SystemDiaglamPrintItem = CType(selectedNode.Tag, SystemDiaglamPrintItem)

                Dim dialog As New PrintItemProperty(Me._root, pi)
                dialog.StartPosition = FormStartPosition.CenterScreen

                ' Shown with this form as its owner, so the dialog stays above this window.
                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The old block count is kept so that the page is rebuilt only when the count
                    ' changed.
                    Dim originalCount As Integer = pi.BlockCount
                    dialog.ReflectionInputData(pi)
                    If pi.BlockCount <> originalCount Then
                        Me.RefreshPage(pi)
                    End If

                    ' The click routine is run on the earlier node before ReadPrintItem rebuilds
                    ' the tree, which then picks up a renamed item.
                    Call OnPrintItemTreeView_NodeClick(selectedNode)

                    ReadPrintItem()

                End If

            End If

        End If

    End Sub
#End Region

#Region "印刷項目ツリービューのノードをダブルクリックしたときの処理"
    ''' <summary>
    ''' 印刷項目ツリービューのノードをダブルクリックしたときの処理
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント引数</param>
    Private Sub printItemTreeView_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles printItemTreeView.NodeMouseDoubleClick
        ' Double-clicking expands the node and opens the same property dialog as the toolbar
        ' button.
        e.Node.Expand()
        Me.propertyToolStripButton.PerformClick()
    End Sub
#End Region

#Region "ズームが変更されたときの処理 イベント制御"
    ''' <summary>
    ''' Any zoom change from the wrapper, such as mouse-wheel zoom, is shown as a whole percentage
    ''' in the combo text.
    ''' </summary>
    Private Sub _sdoWrapper_ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoWrapper.ZoomChanged
        Me.zoomToolStripComboBox.Text = Me._sdoPage.Zoom.ToString("0") + "%"
    End Sub
#End Region

#Region "ズーム 削除キーによる数値の削除"
    Private Sub zoomToolStripComboBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles zoomToolStripComboBox.KeyDown
        ' The Delete key is swallowed so the zoom text cannot be erased.
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "ズームの変更 イベント制御"
    ''' <summary>
    ''' Presets zoom around the origin (0, 0); the fit-all entry fits the whole page instead.
    ''' </summary>
    Private Sub zoomToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zoomToolStripComboBox.SelectedIndexChanged

        ' アクティブなページが設定されていれば処理を行う
        If Not Me._sdoPage Is Nothing _
            AndAlso Not Me.zoomToolStripComboBox.SelectedItem Is Nothing Then

            ' ・アクティブなページの縮尺を指定されたスケールに変更する

            Dim item As ZoomItem = CType(Me.zoomToolStripComboBox.SelectedItem, ZoomItem)
            If item.ZoomAll Then
                Me._sdoPage.ZoomAll()
            Else
                ' ZoomValue is a percentage, for example 125 for 125%.
                Me._sdoPage.SetZoom(item.ZoomValue, New Point(0, 0))
            End If

        End If

    End Sub
#End Region

#Region "ズーム文字列にてエンターキーによる拡大縮小処理を行わないように設定"
    ''' <summary>
    ''' Every typed character is replaced with a null character, so the zoom text cannot be changed
    ''' by typing, Enter included.
    ''' </summary>
    Private Sub zoomToolStripComboBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles zoomToolStripComboBox.KeyPress
        e.KeyChar = vbNullChar
    End Sub
#End Region
#End Region

#Region "フォームのロード"
    ''' <summary>
    ''' The saved size is applied and then adjusted to fit on screen, which sets the position as
    ''' well.
    ''' </summary>
    Private Sub printItemEditDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' フォームサイズの設定
        Me.Size = Me._root.AppConfig.GetFormSize(Me)
        Me._root.AppConfig.SetFormPosInScreen(Me)

        ' フォームの最大化ボタンを有効にする
        Me.MaximizeBox = True
        Me.MinimizeBox = True

    End Sub
#End Region

#Region "フォームサイズ変更"
    Private Sub printItemEditDialog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' While the fit-all entry is selected, each resize refits the page to the new window size.
        If Me.zoomToolStripComboBox.SelectedItem IsNot Nothing AndAlso CType(Me.zoomToolStripComboBox.SelectedItem, ZoomItem).ZoomAll Then
            Me._sdoPage.ZoomAll()
        End If
    End Sub
#End Region

#Region "システム図のサイズ変更"
    ''' <summary>
    ''' Applies a new block count to the active item and rebuilds the page; it does nothing when
    ''' there is no active item, no size selected, or no change.
    ''' </summary>
    Private Sub sizeToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sizeToolStripComboBox.SelectedIndexChanged

        If Not Me._activePrintItem Is Nothing AndAlso Not Me.sizeToolStripComboBox.SelectedItem Is Nothing Then

            ' The count compared and applied comes from SpgDrawingConfig.PrintItemBlockCount, not
            ' from the combo's selected text.
            Dim selectedCount As Integer = SpgDrawingConfig.PrintItemBlockCount

            If selectedCount <> Me._activePrintItem.BlockCount Then

                ' サイズの設定
                Me._activePrintItem.BlockCount = selectedCount

                ' プロパティエリアの更新
                Me.RefreshPrintItemProperty()

                ' レイアウト
                Me.RefreshPage(Me._activePrintItem)

                ' 再描画
                Me._sdoWrapper.ActivePage.Draw()

            End If

        End If

    End Sub
#End Region

    ''' <summary>ズーム選択項目（値0は全体表示）</summary>
    Private Class ZoomItem
        ''' <summary>
        ''' A ZoomValue of 0 is reserved for fit-all; other values are percentages.
        ''' </summary>
        Public ReadOnly ZoomValue As Double
        Private ReadOnly _text As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Double, ByVal text As String)
            ZoomValue = value
            _text = text
        End Sub

        Public ReadOnly Property ZoomAll As Boolean
            Get
                ' Fit-all is signalled by a zero value instead of a separate flag.
                Return ZoomValue = 0
            End Get
        End Property

        ''' <summary>
        ''' Preset entries show their value with a percent sign, for example 125 gives "125%", and
        ''' fit-all shows its supplied text.
        ''' </summary>
        Public Overrides Function ToString() As String
            If ZoomAll Then
                Return _text
            End If
            Return ZoomValue.ToString & "%"
        End Function
    End Class

End Class
