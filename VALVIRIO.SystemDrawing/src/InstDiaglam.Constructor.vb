' Sets up the diagram editing form. The constructor reads the root's active document and localizes
' the controls. It fills the option combos and check boxes from the document's stored InstDiaglams
' settings, then builds the drawing surface, tabs, context menu, controller list and system tree
' before loading the saved diagram data and shapes. The order matters, since _doc, _langUty,
' _sdoTool and _showAllsys are assigned early and read by later helpers. The controller list is
' sorted through a SortedDictionary and shows images padded to a 4:3 shape, while the system tree
' groups editable systems, ventilators and ERV kits with pipe and wire child nodes.
Imports VALVIRIO.SystemDrawing
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.SdoConstraints
Imports Belnedex.DrawingObjects.SdoConstraints.Events
Imports Belsara.Win.DrawingObjects
Imports System.Text
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

    
    Partial Public Class InstDiaglam
        
        Inherits System.Windows.Forms.Form
        
        ''' <summary>
        ''' Expects a root whose ActiveDocument holds the InstDiaglams settings, tubing systems,
        ''' controller data and images this form reads; the steps below must stay in this order
        ''' because later helpers use fields assigned earlier.
        ''' </summary>
        Public Sub New(ByVal root As Root)
            
            MyBase.New
            ' _loadaing stays True for the whole constructor and is cleared only on its last line.
            Me._loadaing = true
            
            Me.InitializeComponent
            ' The clipboard is emptied when the form opens, which is why the paste button is
            ' created disabled further down.
            My.Computer.Clipboard.Clear()
            ' SetFont runs before _langUty is assigned below, so SetFont fetches the resource
            ' instance itself while the field is still Nothing.
            Me.SetFont(Me)
            
            '''''''''''''''''''''''''''''''''''''''''''''''''
            '   初期化処理
            '
            '''''''''''''''''''''''''''''''''''''''''''''''''
            '変数
            Me._root = root
            ' _doc must be set here, because the settings block, InithialTool, InitialSystemTree
            ' and InithialTextTemplates all read it.
            Me._doc = root.ActiveDocument
            
            ' _editAdd is the localized text appended as the last entry of the text template
            ' combo.
            Me._editAdd = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0121F0023")
            
            Me._drawLayers = New List(Of Integer)
            ' The For loop steps through every integer from System to Image inclusive, not
            ' just the named members, and stores each as an Integer.
            For layer  As InstDiagramConst.LayerKeys = InstDiagramConst.LayerKeys.System To InstDiagramConst.LayerKeys.Image
                '編集可能レイヤーの追加
                Me._drawLayers.Add(layer)
            Next
            
            'Undo , Redo , Zoom
            Me._langUty = MultiLanguageUtility.ResourceUtility.GetInstance
            Me._diagramTxt = Me._langUty.GetString("D0013F0065")
            Me.Text = Me._diagramTxt
            
            Me._undoButton.ToolTipText = Me._langUty.GetString("D0001F0039")
            Me._redoButton.ToolTipText = Me._langUty.GetString("D0001F0040")
            Me._zoomTrack.Maximum = 30
            Me._zoomTrack.Minimum = 1
            Me._layerKey = 500
            
            ' The tool gets references to the undo, redo and paste buttons, and it must exist
            ' before InitialSdoRoot, which calls RefresAllowSnaps on it.
            Me._sdoTool = New InstDiagSdoTool(Me, Me._undoButton, Me._redoButton, Me._clipBPasteBtn)
            Me._sdoTool.doc = Me._doc 'ドキュメント情報格納
            
            'テキスト作成
            Me._rs485Check.Text = "RS-485"
            Me._abCheck.Text = "A,B"
            
            'RС接続線入力
            Me._UhCombo.Items.Clear
            Me._UhCombo.Items.Add("Uh")
            Me._UhCombo.Items.Add("Uh(U3,U4)")
            Me._UhCombo.Items.Add("U3,U4")
            ' Each of the two wire combos starts on its first entry, the plain Uh or Uv option.
            Me._UhCombo.SelectedIndex = 0
            
            Me._UvCombo.Items.Clear
            Me._UvCombo.Items.Add("Uv")
            Me._UvCombo.Items.Add("Uv(U1,U2)")
            Me._UvCombo.Items.Add("U1,U2")
            Me._UvCombo.SelectedIndex = 0
            
            '機能凡例入力
            Me._legendCombo.Items.Clear
            ' The legend combo holds AgeNumber enum values rather than strings, in the order 0,
            ' 1001, 1, and starts on the value 0.
            Me._legendCombo.Items.Add(CType(0, GlobalModule.AgeNumber))
            Me._legendCombo.Items.Add(CType(1001, GlobalModule.AgeNumber))
            Me._legendCombo.Items.Add(CType(1, GlobalModule.AgeNumber))
            Me._legendCombo.SelectedIndex = 0
            
            With Me._doc.InstDiaglams
                
                ' The stored display flags are copied into fields because the layer visibility
                ' step after loading reads these fields, not the check boxes.
                Me._dispRmc = .ViewRemote
                Me._dispAB = .ViewABwire
                Me._dispGrid = .ViewGrid
                Me._outLegned = .OutLegend
                Me._outFrame = .OutFrame
                Me._showAllsys = .ShowAllsystems
                
                ' _eventCancel is raised while the check boxes are set from the stored settings,
                ' so handlers that test it can tell these assignments apart from user clicks.
                Me._eventCancel = true
                
                Me._dispRcCheck.Checked = .ViewRemote
                Me._dispABCheck.Checked = .ViewABwire
                Me._dispGridCheck.Checked = .ViewGrid
                
                Me._outLegendCheck.Checked = .OutLegend
                Me._outFrameCheck.Checked = .OutFrame
                ' The frame check shows the stored value but is disabled, so the user cannot
                ' change it on this form.
                Me._outFrameCheck.Enabled = false
                
                'すべてのシステムを表示
                Me._showAllCheckBox.Checked = Me._showAllsys
                
                'Reportフォーマット
                Me._orientationCombo.Items.Clear
                ' The items are SdoPaperOrientations values, and orientComboFormat supplies their
                ' localized display text.
                Me._orientationCombo.Items.Add(SdoPaperOrientations.LandScape)
                Me._orientationCombo.Items.Add(SdoPaperOrientations.Portrait)
                
                Me._eventCancel = false
                
            End With
            
            '''''''''''''''''''''
            '  SdoRoot設定
            '''''''''''''''''''''
            Me._sdoRoot = New SdoRoot
            'ルート設定
            '初期設定及び設定変更
            Me.InitialSdoRoot()
            
            '''''
            '  SdoPage設定
            '''''
            '複数コントロール
            '複数タブ表示
            Me.MakeSdoTabs()
            
            'ContextMenu
            Me.InitializeContextMenuStrip
            
            '''' 初期表示 ''''
            'Toolオブジェクト,コントロール一覧
            Me.InithialTool
            'System Tree
            Me.InitialSystemTree
            
            
            ' All six shape check boxes share one handler. The Tag set on each box below carries
            ' its SdoActionModes value, which tells the handler which box raised the event.
            AddHandler Me._lineCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            AddHandler Me._curveCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            AddHandler Me._squareCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            AddHandler Me._circleCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            AddHandler Me._roundCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            AddHandler Me._textCheck.CheckedChanged, AddressOf Me.StartUserShapeMode
            
            'マウスホイール
            AddHandler Me._xCountNum.MouseWheel, AddressOf Me.NumericUD_Mousewheel
            ' Every numeric up-down, including the background scale and position ones, sends its
            ' wheel events to the same NumericUD_Mousewheel handler.
            AddHandler Me._yCountNum.MouseWheel, AddressOf Me.NumericUD_Mousewheel
            
            AddHandler Me.NumericUpDown_BGScale.MouseWheel, AddressOf Me.NumericUD_Mousewheel
            AddHandler Me.NumericUpDown_BGPosX.MouseWheel, AddressOf Me.NumericUD_Mousewheel
            AddHandler Me.NumericUpDown_BGPosY.MouseWheel, AddressOf Me.NumericUD_Mousewheel
            
            'Tag設定
            Me._lineCheck.Tag = SdoActionModes.単線
            Me._curveCheck.Tag = SdoActionModes.円弧
            Me._squareCheck.Tag = SdoActionModes.長方形
            Me._circleCheck.Tag = SdoActionModes.円
            Me._roundCheck.Tag = SdoActionModes.楕円
            Me._textCheck.Tag = SdoActionModes.テキスト
            
            'Checkbox制御用
            Me._chkBoxes = New List(Of CheckBox)
            ' The list groups the eleven tool check boxes, both the wire options and the shape
            ' tools, so they can be handled together.
            Me._chkBoxes.Add(Me._rs485Check)
            Me._chkBoxes.Add(Me._uhCheck)
            Me._chkBoxes.Add(Me._uvCheck)
            Me._chkBoxes.Add(Me._abCheck)
            Me._chkBoxes.Add(Me._pipeCheck)
            Me._chkBoxes.Add(Me._lineCheck)
            Me._chkBoxes.Add(Me._curveCheck)
            Me._chkBoxes.Add(Me._squareCheck)
            Me._chkBoxes.Add(Me._circleCheck)
            Me._chkBoxes.Add(Me._roundCheck)
            Me._chkBoxes.Add(Me._textCheck)
            
            '''''''''''''''''''''
            '  Diagramデータの読み込み
            '''''''''''''''''''''
            Me._eventCancel = true
            ' Diagram data is loaded before the shapes, with _eventCancel raised around both, so
            ' control changes made during loading are flagged as code-driven.
            Me.LoadDiagramData
            Me.LoadDiagramShapes
            Me._eventCancel = false
            
            '読み込み時にコントロールの正規化を行う
            Me._sdoTool.UndoRedoManager.RemoveGhostCollection
            
            '''''''''''''''''''''
            '  初期表示
            '''''''''''''''''''''
            'レイヤー非表示設定の反映
            
            Me._sdoActivePage.Layers.Item(60).Visible = Me._dispRmc
            ' Layer visibility is applied only after the tabs are built and the data is loaded,
            ' because _sdoActivePage is read here; layers 60 and 70 follow the remote and A,B
            ' display flags.
            Me._sdoActivePage.Layers.Item(70).Visible = Me._dispAB
            Me._sdoActivePage.Layers.Item(Me._bgMinScaleImageSize).Visible = Me._dispGrid
            
            '画面サイズ変更前に最新の背景情報を保存する
            Me.SaveTempNowBackGroundData
            
            
            Me._fontDownBtn.Visible = true
            Me._fontUpBtn.Visible = true
            
            Me._undoButton.Visible = true
            Me._redoButton.Visible = true
            
            Me._clipBCopyBtn.Visible = true
            Me._clipBPasteBtn.Visible = true
            ' Paste starts disabled because the clipboard was cleared at the start of the
            ' constructor.
            Me._clipBPasteBtn.Enabled = false
            
            'テキストテンプレート初期化
            Me.InithialTextTemplates
            Me._loadaing = false
        End Sub
        ''' <summary>
        ''' These are public flags that start as False, the first by the Boolean default and the
        ''' others explicitly.
        ''' </summary>
        Public brunchDropStart1st AS Boolean
        Public brunchDropStart AS Boolean = false
        Public legendDropStart AS Boolean = false
        Public textTempDropStart AS Boolean = false
        ''' <summary>
        ''' Walks the control tree recursively. Every child gets an Arial 9 font, and any child with
        ''' a Tag gets its Text replaced by the resource string keyed by the Tag's text. Controls
        ''' without a Tag keep their designer text.
        ''' </summary>
        Private Sub SetFont(ByVal item As Control)
            Dim font As Font = New Font( "Arial", 9 )
            
            'フォントを設定する
            If  _langUty Is Nothing Then
                Me._langUty = MultiLanguageUtility.ResourceUtility.GetInstance
            End If
            
            
            'コントロールに対してフォントの設定と言語の設定を行う
            For Each ctrl As Control In item.Controls
                ctrl.Font = font
                
                If( Not  ctrl.Tag Is Nothing ) Then
                    ctrl.Text = _langUty.GetString( ctrl.Tag.ToString )
                End If
                
                ' Containers are recursed into, so nested panels and group boxes get the same font
                ' and text treatment.
                If( ctrl.HasChildren ) Then
                    SetFont(ctrl)
                End If
            Next
            
            'ツールストリップに対してフォントの設定と言語の設定を行う
            For Each stripItem  As Object In Me._toolStrip.Items
                ' Only ToolStripButtons that have a Tag are changed, and other item types and
                ' untagged buttons are skipped. For these buttons the Tag key sets the tooltip,
                ' not the text.
                Dim btn As ToolStripButton = TryCast(stripItem, ToolStripButton)
                
                If( btn Is Nothing ) Then
                    Continue For
                End If
                
                If( btn.Tag Is Nothing ) Then
                    Continue For
                End If
                
                btn.Font = font
                btn.ToolTipText = _langUty.GetString( btn.Tag.ToString )
                
            Next
            
            'ContextMenuStripのフォント設定
            Me._editContextMenuStrip.Font = font
            Me._tabContextMenuStrip.Font   = font
        End Sub
        
        ''' <summary>
        ''' Formats each orientation item when the combo displays it. The item itself stays an
        ''' SdoPaperOrientations value, so SelectedItem still returns the enum. Values other than
        ''' the two listed keep the default formatting.
        ''' </summary>
        Private Sub orientComboFormat(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _orientationCombo.Format
            ' A Nothing item is left to the default formatting.
            If  e.ListItem Is Nothing Then Return
            
            Dim orient As SdoPaperOrientations = CType(e.ListItem, SdoPaperOrientations)
            
            Select Case  orient
                Case SdoPaperOrientations.LandScape
                    e.Value =  MultiLanguageUtility.ResourceUtility.GetInstance.GetString( "D0076F0025")
                    
                Case SdoPaperOrientations.Portrait
                    e.Value =  MultiLanguageUtility.ResourceUtility.GetInstance.GetString( "D0076F0024")
                    
            End Select
            
        End Sub
        
        
        ''' <summary>
        ''' Builds one TextTempInfo for each template index from 0 through 7 out of the document's
        ''' TextTemps. All eight are kept in _textTempList, so a template's position in the list
        ''' equals its index.
        ''' </summary>
        Private Sub InithialTextTemplates()
            
            Me._textTempList = New List(Of TextTempInfo)
            
            
            'テンプレートを取得
            For idx  As GlobalModule.TextTempIndex = 0 To 7
                Dim temp  As TextTempInfo = new TextTempInfo(idx)
                temp.Import( Me._doc.InstDiaglams.TextTemps(CInt(idx)))
                
                Me._textTempList.Add(temp)
            Next
            
            'コンボにアイテムを追加
            Me._textCombo.Items.Clear
            ' Only templates with a non-empty Caption go into the combo, so combo positions can
            ' differ from template indexes. For example, if only templates 2 and 5 have captions,
            ' they sit at positions 0 and 1, and the edit-add entry is at 2.
            Me._textCombo.Items.AddRange(Me._textTempList.Where(Function( item As TextTempInfo)item.Caption<>"").ToArray)
            Me._textCombo.Items.Add(Me._editAdd)
            ' If no template has a caption, index 0 selects the edit-add entry.
            Me._textCombo.SelectedIndex = 0
            
        End Sub
        
        ''' <summary>
        ''' Fills the controller list view from the document's controller data, sorted by a numeric
        ''' key and shown with 48 by 36 icons. When there are no controllers, the list is only
        ''' cleared and the view is not configured.
        ''' </summary>
        Private Sub InithialTool()
            
            Dim temp As New SortedDictionary(Of Long, Object)
            Dim List As New ImageList
            
            ' The list is cleared first, so calling this again rebuilds it instead of adding
            ' duplicate items.
            Me._ctrlList.Items.Clear()
            temp.Clear
            
            Dim controllers As System.Collections.Generic.List(Of FixedCentralController) = CentralControl.GetAllControllerData( Me._doc)
            If controllers.Any Then
                With Me._ctrlList
                    .View = View.Details
                    .LabelEdit = False
                    .HoverSelection = False
                    .ShowItemToolTips = True
                    .FullRowSelect = True
                    .GridLines = False
                    .HeaderStyle = ColumnHeaderStyle.None
                End With
                With Me._ctrlList
                    'イメージリスト
                    .Columns.Clear
                    ' A single column with the WinForms autosize width of -2 holds the item text,
                    ' and the header is hidden.
                    .Columns.Add(String.Empty, -2, HorizontalAlignment.Left)
                    .LargeImageList = New ImageList
                    .LargeImageList.ImageSize = New System.Drawing.Size(48, 36)
                    .LargeImageList.ColorDepth = ColorDepth.Depth32Bit
                    .SmallImageList = New ImageList
                    .SmallImageList.ImageSize = New System.Drawing.Size(48, 36)
                    .SmallImageList.ColorDepth = ColorDepth.Depth32Bit
                End With
                
                For Each controller As FixedCentralController In controllers
                    ' Example key: Category 2 and Order 15 give 2*1000+15 = 2015. The
                    ' SortedDictionary orders keys in ascending order, so controllers appear
                    ' grouped by category and then by order within each category.
                    Dim KeyOrder As Integer = controller.Category * 1000 + controller.Order
                    ' Controllers whose AgeNumber is 999 use their own Key instead of the category
                    ' formula.
                    if controller.AgeNumber = 999 then
                        KeyOrder = controller.Key
                    end if
                    ' When two controllers produce the same key, only the first one enumerated is
                    ' kept.
                    If( temp.ContainsKey(keyOrder) = false) Then
                        temp.Add(keyOrder, controller)
                    End If
                Next
                
                For Each item As KeyValuePair(Of Long, Object) In temp
                    Dim ctrl As FixedCentralController = CType(item.Value, FixedCentralController)
                    Dim name As String = ctrl.ModelNumber
                    ' For controllers with AgeNumber 999 the displayed name is Name rather than
                    ' ModelNumber. The same string also serves as the image key and the tooltip.
                    if ctrl.AgeNumber = 999 then name = ctrl.Name
                    ' Both image lists get the same padded image under the item's name, and the
                    ' item's ImageKey then refers to it.
                    Me._ctrlList.LargeImageList.Images.Add(name, Me.getImageToolBoxItem(ctrl.ImageName))
                    Me._ctrlList.SmallImageList.Images.Add(name, Me.getImageToolBoxItem(ctrl.ImageName))
                    Dim listitem As New ListViewItem
                    listitem.Text = name
                    listitem.ImageKey = name
                    listitem.ToolTipText = name
                    listitem.Tag = ctrl
                    Me._ctrlList.Items.Add(listitem)
                 Next
            
                'ヘッダー
                Me._ctrlList.Columns(0).Width = -2
            End If
        
        End Sub
        
        ''' <summary>
        ''' Pads the named image to a 4:3 shape, which matches the 48 by 36 list image size, so the
        ''' icons are not distorted when the list scales them.
        ''' </summary>
        Private Function getImageToolBoxItem(ByVal imageName As String) As Image
            
            Return Me.getImageChangeAspect(imageName, 4,3)
            
        End Function
        
        ''' <summary>
        ''' Loads the image by its lowercase name and pads it to the requested aspect without
        ''' scaling. It compares Width/aspectX with Height/aspectY and extends the shorter side.
        ''' Example at 4:3: a 100 by 50 image gives 25 against about 16.7, so the canvas becomes 100
        ''' by 75 and the image is drawn 12.5 pixels down, which rounds to 12 on conversion to
        ''' Integer.
        ''' </summary>
        Private Function getImageChangeAspect(ByVal imageName As String, ByVal aspectX As Integer, ByVal aspectY As Integer) As Image
            Dim editImage As Image = Me._doc.ImageManager.GetImage(imageName.ToLower)
            Dim editPara As Double = editImage.Width / aspectX
            Dim ctrlPara As Double = editImage.Height / aspectY
            Dim adjX As Integer = 0
            Dim adjY As Integer = 0
            Dim imageWidth As Integer = 0
            Dim imageHeight As Integer = 0
            
            If editPara > ctrlPara Then
                imageWidth = editImage.Width
                imageHeight = editPara * aspectY
                adjY = (imageHeight - editImage.Height) / 2
            ElseIf editPara < ctrlPara Then
                imageWidth = ctrlPara * aspectX
                imageHeight = editImage.Height
                adjX = (imageWidth - editImage.Width) / 2
            Else
                ' When the ratios already match, the image from ImageManager is returned without
                ' drawing a new bitmap.
                Return editImage
            End If
            
            Dim angjustImage As New Bitmap(imageWidth, imageHeight)
            ' Only the Graphics is disposed; the new bitmap is returned to the caller.
            Using g As Graphics = Graphics.FromImage(angjustImage)
                g.DrawImage(editImage, adjX, adjY, editImage.Width, editImage.Height)
            End Using
            
            Return angjustImage
            
        End Function
        
        ''' <summary>
        ''' Rebuilds the system tree in two passes. The first pass picks the editable systems,
        ''' ventilators and ERV kits to show. The second creates their nodes, adding systems first,
        ''' then ventilators, then ERV kits at the top level.
        ''' </summary>
        Private Sub InitialSystemTree()
            
            Dim imageList As New ImageList()
            
            ' The node ImageIndex values below refer to these six images by their position in the
            ' order they are added here.
            imageList.Images.Add(My.Resources.InstDiag_OUD)
            imageList.Images.Add(My.Resources.InstDiag_Floor)
            imageList.Images.Add(My.Resources.InstDiag_Vent)
            imageList.Images.Add(My.Resources.InstDiagram_CW)
            imageList.Images.Add(My.Resources.InstDiagram_PW)
            imageList.Images.Add(My.Resources.InstDiagram_PP)
            
            '言語テキスト
            If  _langUty Is Nothing Then
                Me._langUty = MultiLanguageUtility.ResourceUtility.GetInstance
            End If
            
            Dim cwTxt As String = Me._langUty.GetString( "D0017F0011")
            Dim pwTxt As String = Me._langUty.GetString( "D0017F0012")
            Dim ppTxt As String = Me._langUty.GetString( "D0017F0013")
            
            '各システムの中へつなぐ
            Dim nodeList As New List(Of TubingSystem)
            Dim ventList As New List(Of VALVIRIO.SystemDrawing.Model.Ventilator)
            Dim ervList  As New List(Of VALVIRIO.SystemDrawing.Model.ERVKit)
            For Each sys As TubingSystem In Me._doc.TubingSystems
                'コントローラが無い場合は除外
                Dim mdlList As New List(Of CentralControllerImage)
                If sys.IsEditable = true Then
                    ' In show-all mode every editable system is listed; otherwise only systems for
                    ' which ExistsController finds a controller under the system's key are listed.
                    if Me._showAllsys Then
                        nodeList.Add(sys)
                    Else
                        Dim sysKey as Integer = sys.key
                        if CentralControl.ExistsController(sysKey.ToString(), False, False, mdlList) Then nodeList.Add(sys)
                    End If
                End If
                'VenのTreeは一つにまとめる
                If sys.SystemName = "Ventilators" Then
                    ' Ventilators come only from the system named exactly "Ventilators". In
                    ' show-all mode, units marked FollowedDevice are left out; otherwise the
                    ' controller check decides, with the first Boolean True for ventilators and
                    ' the second True for the ERV kits below.
                    For Each ven In sys.Ventilators
                        if Me._showAllsys Then
                            if not ven.groupControl = GroupControlStats.FollowedDevice then ventList.Add(ven)
                        Else
                            Dim venKey as Integer = ven.Key
                            if CentralControl.ExistsController(venKey.ToString(), True, False, mdlList) Then ventList.Add(ven)
                        End If
                    Next
                    
                End If
                'ERVも一つにまとめる
                If sys.SystemName = "ERV" Then
                    For Each ervKit In sys.ERVKits
                        if Me._showAllsys Then
                            if not ervKit.groupControl = GroupControlStats.FollowedDevice then ervList.Add(ervKit)
                        Else
                            Dim ervKey as Integer = ervKit.Key
                            if CentralControl.ExistsController(ervKey.ToString(), False, True, mdlList) Then ervList.Add(ervKit)
                        End If
                    Next
                End If
            Next
            
            Me._tree.Nodes.Clear
            'ImageList
            Me._tree.ImageList = imageList
            'ノード・アイコンの削除
            Me._tree.CheckBoxes = false
            
            '各システムの中へつなぐ
            For Each sys  As TubingSystem In nodeList
                ' This is a second editability check, since nodeList already holds only editable
                ' systems.
                If( sys.IsEditable = false) Then
                    Continue For
                End If
                
                Dim sysNode  As New TreeNode(sys.SystemName)
                sysNode.Tag = sys
                
                'フロア計画でシステム登録されている場合は次の階層にフロアを表示する
                If (sys.Floors.Any AndAlso FloorStructureKey.Diff_System = sys.FloorStructure ) Then
                    For Each flr  As Floor In sys.Floors
                        Dim flrNode As TreeNode = sysNode.Nodes.Add(flr.FloorName)
                        flrNode.Tag = flr
                        flrNode.ImageIndex       = 1
                        flrNode.SelectedImageIndex   = 1
                        
                        Dim pwNode As TreeNode = flrNode.Nodes.Add(pwTxt)
                        pwNode.ImageIndex        = 3
                        pwNode.SelectedImageIndex     = 3
                        ' Leaf nodes carry an InputModeTypes value in their Tag, while system and
                        ' floor nodes carry the model object, so a node's role can be read from
                        ' the type of its Tag.
                        pwNode.Tag = InputModeTypes.Pipe
                        
                        Dim ppNode As TreeNode = flrNode.Nodes.Add(ppTxt)
                        ppNode.ImageIndex        = 4
                        ppNode.SelectedImageIndex     = 4
                        ppNode.Tag  = InputModeTypes.CentralPipe
                        
                        Dim cwNode  As TreeNode = flrNode.Nodes.Add(cwTxt)
                        cwNode.ImageIndex        = 5
                        cwNode.SelectedImageIndex     = 5
                        cwNode.Tag = InputModeTypes.ControlWire
                        
                    Next
                    
                Else
                    
                    Dim pwNode As TreeNode = sysNode.Nodes.Add(pwTxt)
                    pwNode.ImageIndex        = 3
                    pwNode.SelectedImageIndex     = 3
                    pwNode.Tag = InputModeTypes.Pipe
                    
                    Dim ppNode As TreeNode = sysNode.Nodes.Add(ppTxt)
                    ppNode.ImageIndex        = 4
                    ppNode.SelectedImageIndex     = 4
                    ppNode.Tag  = InputModeTypes.CentralPipe
                    
                    Dim cwNode  As TreeNode = sysNode.Nodes.Add(cwTxt)
                    cwNode.ImageIndex        = 5
                    cwNode.SelectedImageIndex     = 5
                    cwNode.Tag = InputModeTypes.ControlWire
                    
                End If
                
                Me._tree.Nodes.Add(sysNode)
                ' System nodes are fully expanded, while ventilator and ERV nodes are expanded
                ' only one level.
                sysNode.ExpandAll
            Next
            'Ventilators
            Dim baseVenName  As String  = Me._langUty.GetString( "D0001F0505")
            For  Each ven As VALVIRIO.SystemDrawing.Model.Ventilator In  ventList
                Dim venName As String = baseVenName
                ' The node name is the DrawingNumber when it is not empty, otherwise the localized
                ' base name. For ControlDevice units a space and the GroupName are added, so
                ' DrawingNumber V-1 in group G2 gives "V-1 G2".
                if ven.DrawingNumber.Length > 0 then venName = ven.DrawingNumber
                If ven.GroupControl = GroupControlStats.ControlDevice Then
                    venName = venName & " " & ven.GroupName
                End If
                
                Dim venNode As New TreeNode(venName)
                venNode.ImageIndex       = 2
                venNode.SelectedImageIndex   = 2
                venNode.Tag = ven
                
                ' Ventilator and ERV nodes get only the pipe and central pipe children, with no
                ' control wire node.
                Dim pwNode As TreeNode = venNode.Nodes.Add(pwTxt)
                pwNode.ImageIndex        = 3
                pwNode.SelectedImageIndex     = 3
                pwNode.Tag = InputModeTypes.Pipe
                
                Dim ppNode As TreeNode = venNode.Nodes.Add(ppTxt)
                ppNode.ImageIndex        = 4
                ppNode.SelectedImageIndex     = 4
                ppNode.Tag = InputModeTypes.CentralPipe
                
                Me._tree.Nodes.Add(venNode)
                venNode.Expand
            Next
            'ERV
            Dim baseERVName  As String  = Me._langUty.GetString( "D0001F0506")
            For  Each  ervKit  As VALVIRIO.SystemDrawing.Model.ERVKit  In  ervList
                Dim ervName As String = baseERVName
                if ervKit.DrawingNumber.Length > 0 then ervName = ervKit.DrawingNumber
                If ervKit.GroupControl = GroupControlStats.ControlDevice Then
                    ervName = ervName & " " & ervKit.GroupName
                End If
                
                Dim ervNode As New TreeNode(ervName)
                ervNode.Tag = ervKit
                ervNode.ImageIndex       = 2
                ervNode.SelectedImageIndex   = 2
                
                Dim pwNode  As TreeNode  = ervNode.Nodes.Add(pwTxt)
                pwNode.ImageIndex       = 3
                pwNode.SelectedImageIndex    = 3
                pwNode.Tag  = InputModeTypes.Pipe
                
                Dim ppNode  As TreeNode = ervNode.Nodes.Add(ppTxt)
                ppNode.ImageIndex       = 4
                ppNode.SelectedImageIndex    = 4
                ppNode.Tag  = InputModeTypes.CentralPipe
                
                Me._tree.Nodes.Add(ervNode)
                ervNode.Expand
            Next
        End Sub
        
        ''' <summary>
        ''' Configures the drawing root. It needs both _sdoRoot and _sdoTool to exist, and the
        ''' constructor creates both before calling it.
        ''' </summary>
        Private Sub InitialSdoRoot()
            
            Me._sdoRoot.AutoScroll = True
            Me._sdoTool.RefresAllowSnaps(Me._sdoRoot)
            Me._sdoRoot.MouseWheelZoomRate = 1.1
            
            '背景色・用紙色
            Dim colors As SdoEnvironmentColors = Me._sdoRoot.EnvironmentColors
            colors.Background = GlobalModule.SpgDrawingConfig.MarginColor
            colors.PaperBorder = Color.Empty
            colors.Paper = GlobalModule.SpgDrawingConfig.PaperColor
            Me._sdoRoot.EnvironmentColors = colors
            
        End Sub
        
    End Class
    
