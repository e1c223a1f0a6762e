' Builds and configures the main window once the designer has created its controls. The
' constructor localizes captions, sets up the grids and stores the root and command-line
' arguments. It then reads licence authority and build region to set the shared mode flags in
' RootConstants, and those flags decide which start links, new-file buttons, tabs and ribbon items
' are shown. initializeFlexGrid, initializeRibbonMenuItem and allFlexGridInitialize are helpers
' that the constructor calls in sequence. The Load handler closes the splash screen and swaps in
' an icon file found beside the assembly.
Imports System.IO
Imports MultiLanguageUtility
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid

Partial Public Class MainWindow
    Inherits BaseMainWindow
#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' 初期位置・画面サイズの設定、子画面インスタンスの作成を行う。
    ''' </remarks>
    Public Sub New(ByVal _root As Root, ByVal commandLineArgs As String())

        ' This call is required by the Windows Form Designer.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

        InitializeComponent()

        ' Each caption label is re-parented onto its check control and placed at (65,14) inside
        ' it, so the label draws on top of the control's own surface rather than on the form.
        _pipngLabel.Parent = _pipingNormalCheck
        _pipngLabel.Location = New Point(65, 14)

        _slantingpipngLabel.Parent = _pipingSlantCheck
        _slantingpipngLabel.Location = New Point(65, 14)

        _pipingNormalCheck.FlatStyle = FlatStyle.Popup
        _pipingSlantCheck.FlatStyle = FlatStyle.Popup

        _wiringLabel.Parent = _wiringEnterCheck
        _wiringLabel.Location = New Point(65, 14)
        _wireAddNameLabel.Parent = _wireAddNameCheck
        _wireAddNameLabel.Location = New Point(65, 14)

        _wiringEnterCheck.FlatStyle = FlatStyle.Popup
        _wireAddNameCheck.FlatStyle = FlatStyle.Popup

        _powerLabel.Parent = _powerEnterCheck
        _powerLabel.Location = New Point(65, 14)
        _powerEnterCheck.FlatStyle = FlatStyle.Popup
        _powerEnterCheck.FlatStyle = FlatStyle.Popup

        ' The wiring panel height is fixed at 80 pixels and repainted immediately, so the newly
        ' re-parented labels show at the final size.
        _wiringPanel.Height = 80
        _wiringPanel.Refresh()

        _IMSLabel.Parent = _callIMSButton
        _IMSLabel.Location = New Point(65, 15)

        'キャプション言語変更
        initializeWindow(Me)

        'C1ActionsRibbon 言語変更
        initializeC1Ribbon(_c1Ribbon)

        'タイトル設定
        Text = "Solvimex Selection Tool"

        ' The product label and the window title get the same literal; the literal replaces
        ' whatever caption localization gave them.
        _productNameLabel.Text = "Solvimex Selection Tool"

        'ウィンドウ状態の初期化
        WindowState = FormWindowState.Maximized

        'ドッキングタブの初期化
        _toolBoxC1DockingTab.SelectedIndex = 0
        ' Every docking tab control opens on its first page, index 0.
        _systemInformationC1DockingTab.SelectedIndex = 0
        _errorListC1DockingTab.SelectedIndex = 0
        _systemC1DockingTab.SelectedIndex = 0

        'エラーリストの初期化
        _errorListC1FlexGrid.Styles.Highlight.BackColor = Color.LightCyan
        ' Column captions come from getString lookups by resource key, so they follow the current
        ' language; columns 0 to 3 must already exist in the designer layout.
        _errorListC1FlexGrid.Cols(0).Caption = getString("D0001F0235")
        _errorListC1FlexGrid.Cols(1).Caption = getString("D0001F0301")
        _errorListC1FlexGrid.Cols(2).Caption = getString("D0001F0309")
        _errorListC1FlexGrid.Cols(3).Caption = getString("D0001F0310")

        'システムプロパティの初期化
        _systemInformationC1FlexGrid.Styles.Highlight.BackColor = Color.Transparent

        ' リストのソートボタン表示を更新
        _ListKitTypeOrder.Text = KitListCreator.GetNodeSortButtonText(_ListKitTypeOrder.Text)

        ' These captions are set before the initializeFlexGrid call below, which only restyles row
        ' 0 and trims data rows, so the captions survive.
        _systemInformationC1FlexGrid.Cols(0).Caption = getString("D0001F0303")
        _systemInformationC1FlexGrid.Cols(1).Caption = getString("D0001F0304")
        _systemInformationC1FlexGrid.Cols(2).Caption = getString("D0001F0305")

        'ユニットプロパティーの初期化
        _unitPropertiesFlexGrid.Cols(1).Caption = getString("D0001F0469")
        ' The unit-properties grid gets captions on columns 1 and 2 only, leaving column 0 as set
        ' by the designer.
        _unitPropertiesFlexGrid.Cols(2).Caption = getString("D0001F0470")

        'アクセサリの初期化
        _accessoriesFlexGrid.Cols(1).Caption = getString("D0019F0023")
        ' Column 3 reuses the same resource key as column 2 of the error list, so both headers
        ' show the same localized text.
        _accessoriesFlexGrid.Cols(2).Caption = getString("D0001F0332")
        _accessoriesFlexGrid.Cols(3).Caption = getString("D0001F0309")
        ' The four grids all get the same header styling and have their data rows cleared; the
        ' error-list grid is left out of this pass.
        initializeFlexGrid(_systemInformationC1FlexGrid)
        initializeFlexGrid(_unitPropertiesFlexGrid)
        initializeFlexGrid(_kitListFlexGrid)
        initializeFlexGrid(_accessoriesFlexGrid)

        'フォームの位置とサイズの設定を行う
        _root.AppConfig.SetFormPosInScreen(Me)

        'Rootの保存対象をプロパティに設定
        Me._root = _root

        'MainWindowへ渡されたコマンドライン引数保存
        Me._commandLineArgs = commandLineArgs
        ' Within this constructor the parameter _root shadows the field, so the earlier
        ' SetFormPosInScreen call and the wrapper below use the parameter; Me._root is the stored
        ' field.
        _initializeActivated = True

        'アプリケーション共通処理の初期化
        _sdoWrapper = New SPGDSSdoWrapper(_root)

        ' The ribbon font is set after initializeC1Ribbon, so it overrides any font chosen during
        ' ribbon localization.
        _c1Ribbon.Font = New Font("Arial", 10)

        'システムが選択されていない場合、メインパネルは非表示
        VisibleMainPanel(False)

        'FlexGrid初期化
        allFlexGridInitialize(Me)

        'コンテキストメニューストリップ初期化
        InitializeContextMenuStrip()

        'ファイルのアクセス履歴表示
        RefreshAppMenu()

        ' The start panel fills the client area and does not scroll; VisibleMainPanel(False) above
        ' hides the main panel until a system is chosen.
        _startPanel.Dock = DockStyle.Fill
        _startPanel.AutoScroll = False

        _isRefreshTabPages = False

        'リボンのテキスト設定
        initializeRibbonMenuItem()

        'メモリー残量　測定タイマー
        _memoryInfoTimer.Enabled = True
#If DEBUG Then
        'デバッグ時は自動オンラインしない
#Else
        ' In release builds a server process is attempted with the argument False unless the
        ' user's data-status flag equals 7.
        If Not Root.LicenseManager.UserConfig.DataStatusFlg = 7 Then
            Call TryServerProcess(False)
        End If

        ' Licence authority picks the mode flags. Simple mode is set for Simple users only in the
        ' two listed build regions. Quotation-only users get their own flag. Pro users in those
        ' regions also get simple mode, and the installation-diagnosis ribbon group is hidden.
        If Not Root.LicenseManager Is Nothing Then
            Select Case Root.LicenseManager.UserConfig.Authority
                Case AppDeclare.OperationModes.Simple
                    If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Chekoslovakia OrElse
                       GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Australia_Europe Then
                        RootConstants.IsSimpleMode = True
                    End If
                Case AppDeclare.OperationModes.OnlyQuotation
                    RootConstants.IsQuotationOnlyUser = True
                Case AppDeclare.OperationModes.Pro

                    Select Case GlobalModule.GetBuildRegionKey()
                        Case GlobalModule.FirstRegionKeys.Chekoslovakia, GlobalModule.FirstRegionKeys.Australia_Europe
                            RootConstants.IsSimpleMode = True
                            _instDiagRbnGroup.Visible = False
                        Case GlobalModule.FirstRegionKeys.Japan
                            ' In the Japan build region a Pro user has IsJPStaff cleared.
                            RootConstants.IsJPStaff = False
                    End Select
                Case AppDeclare.OperationModes.Limited
                    RootConstants.IsProMode = True
                    ' Limited authority sets IsProMode, then rebuilds the file-access history menu
                    ' a second time, after that flag is set.
                    RefreshAppMenu()
            End Select
        End If
#End If

        ' The default file extension depends only on the quotation-only flag. For example, a
        ' OnlyQuotation licence sets the flag in the block above, so new documents use the
        ' quotation-only extension.
        If RootConstants.IsQuotationOnlyUser = True Then
            Document.DefaultFileExtension = Document.DefaultFileExtensionForQuatationOnly
        Else
            Document.DefaultFileExtension = Document.DefaultFileExtensionForNomarl
        End If

        ' Because the quotation-only test comes first, it takes precedence when both it and simple
        ' mode are true; simple mode is handled only in the ElseIf.
        If RootConstants.IsQuotationOnlyUser = True Then

            _startQuotationModeLinkLabel.Visible = True
            _startDesignModeLinkLabel.Visible = False
            _startDragAndDropModeLinkLabel.Visible = False

            ' Quotation-only users see only the quotation start link and new-quotation button, and
            ' the design ribbon button is disabled.
            _newQuotation.Visible = True
            _newDesign.Visible = False
            _newDragDrop.Visible = False

            _designRibbonButton.Enabled = False


        ElseIf RootConstants.IsSimpleMode = True Then

            ' Simple mode exposes only drag-and-drop creation and also hides pricing, submittal,
            ' their separators and three tab pages, even when their drop-downs hold items.
            _startQuotationModeLinkLabel.Visible = False
            _startDesignModeLinkLabel.Visible = False
            _startDragAndDropModeLinkLabel.Visible = True

            _newQuotation.Visible = False
            _newDesign.Visible = False
            _newDragDrop.Visible = True

            _designRibbonButton.Enabled = False

            ' SimpleMode ではプルダウンが入っていても非表示
            _addSystemQuotationMenuItem.Visible = False
            _pricingButton.Visible = False

            RibbonSeparator12.Visible = False
            _submittalMenu.Visible = False
            RibbonSeparator10.Visible = False

            ' タブも非表示
            _accessoriesTabPage.TabVisible = False
            _roomLoadTabPage.TabVisible = False

            C1DockingTabPage6.TabVisible = False

        Else

            ' In the remaining case all three start paths are offered, and the design button is
            ' enabled only when isAllVRF() returns True.
            _startQuotationModeLinkLabel.Visible = True
            _startDesignModeLinkLabel.Visible = True
            _startDragAndDropModeLinkLabel.Visible = True

            _newQuotation.Visible = True
            _newDesign.Visible = True
            _newDragDrop.Visible = True

            _designRibbonButton.Enabled = isAllVRF()

        End If

        ' The actual-calculation ribbon button starts hidden in every mode.
        _actualCalcRibbonButton.Visible = False

        _zoomLabel.Text = String.Empty
        _filePathLabel.Text = String.Empty

        ' Dictionary を利用することでテキストを逆引きできる
        For Each contextMenuItem As ToolStripItem In _editContextMenuStrip.Items
            ' Each context-menu item's current text is stored under its Name, so code that only
            ' knows the item name can recover the caption later.
            contextMenuItemsText.Add(contextMenuItem.Name, contextMenuItem.Text)
        Next

        'ツールチップの多言語化
        ToolTipMultilingualization()

        'ToolBoxのタブページ幅を設定
        _toolBoxC1DockingTab.Width = 250

        '各Menuに表示する設備のイメージをアドする
        _pipeNImg = New Bitmap(Belsara.Properties.Resources.pipe_normals)
        ' Each resource image is copied into a new Bitmap before MakeTransparent, so the white
        ' background is removed from the copy and not from the resource object.
        _pipeSImg = New Bitmap(Belsara.Properties.Resources.pipe_slants)
        _wireNImg = New Bitmap(Belsara.Properties.Resources.wire_edit)
        _wireSImg = New Bitmap(Belsara.Properties.Resources.wire_name_u1u2)
        _wireSImgDisable = New Bitmap(Belsara.Properties.Resources.wire_name_u1u2_disable)

        _pipeNImg.MakeTransparent(Color.White)
        _pipeSImg.MakeTransparent(Color.White)
        _wireNImg.MakeTransparent(Color.White)
        _wireSImg.MakeTransparent(Color.White)
        _wireSImgDisable.MakeTransparent(Color.White)

        ' DockingTab の配色を設定
        For Each DockingPage As C1.Win.C1Command.C1DockingTabPage In _systemC1DockingTab.TabPages
            ' All pages of three docking tab controls share the same tab colours; the error-list
            ' docking tab is not recoloured here.
            DockingPage.TabBackColor = Color.AliceBlue
            DockingPage.TabForeColor = SystemColors.ControlDarkDark
        Next
        For Each DockingPage As C1.Win.C1Command.C1DockingTabPage In _toolBoxC1DockingTab.TabPages
            DockingPage.TabBackColor = Color.AliceBlue
            DockingPage.TabForeColor = SystemColors.ControlDarkDark
        Next
        For Each DockingPage As C1.Win.C1Command.C1DockingTabPage In _systemInformationC1DockingTab.TabPages
            DockingPage.TabBackColor = Color.AliceBlue
            DockingPage.TabForeColor = SystemColors.ControlDarkDark
        Next

        ' 【モデル】メニューの高さをコントロール
        _modelMenuItem.DropDown.MaximumSize = New Size(0, 350)

        ' TopView/WireViz表示
        _topViewCheck.Visible = True
        ' Both view toggles are made visible regardless of mode.
        _wireVisCheck.Visible = True

        SetTabIndent()

        ' ESSR：スコープ外品ボタンのテキスト
        If GlobalModule.IsSeerRegion(False) Then
            ' The out-of-scope button text is replaced with a localized string only when
            ' IsSeerRegion(False) returns True; otherwise the designer text stays.
            _essrScopRibbonButton.Text = getString("D0037F0031")
        End If

        ' 右クリックで選択した機種名のディクショナリー
        _contextModelDict = New Dictionary(Of String, Integer)

        ' メモリー残量　測定ラベル
        _memoryInfoLabel.Visible = False
        ' The memory label and progress bar are hidden, although the timer feeding them was
        ' enabled earlier in this constructor.
        _memoryInfoProgressBar.Visible = False
    End Sub
#End Region

#Region "画面表示"

    ''' <summary>
    ''' 画面表示時の処理（スプラッシュを閉じ、アイコンを設定する）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub me_shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Despite its name this handler runs on Load. It closes the splash first, so the splash
        ' disappears before the icon change and before the form is first shown.
        _root.closeSplash()
        Dim exeDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim iconPath As String = ""
        ' The icon file is looked up in the directory of the executing assembly; if the file is
        ' absent, the form keeps its existing icon.
        iconPath = Path.Combine(exeDirectory, "AppSystem.ico")
        If File.Exists(iconPath) Then
            Dim appIcon As System.Drawing.Icon = New System.Drawing.Icon(iconPath)
            If appIcon IsNot Nothing Then
                ' The icon is cleared before the new one is assigned, so the form drops its old
                ' icon before taking the new one.
                Me.Icon = Nothing
                Me.Icon = appIcon
            End If
        End If
    End Sub

#End Region

#Region "イニシャライズ(FlexGrid)"

    ''' <summary>
    ''' FlexGridイニシャライズ
    ''' </summary>
    ''' <param name="target"></param>
    ''' <remarks></remarks>
    Private Sub initializeFlexGrid(ByRef target As C1.Win.C1FlexGrid.C1FlexGrid)

        ' Row highlighting is switched off, so a selected cell is not coloured by the grid's
        ' highlight style.
        target.HighLight = HighLightEnum.Never
        target.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle

        ' One named style per column is added, for example colInit0 to colInit2 for a three-column
        ' grid, and applied to that column's cell in row 0 only.
        For Each col As C1.Win.C1FlexGrid.Column In target.Cols
            Dim style As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("colInit" & col.Index)
            style.BackColor = SystemColors.ScrollBar
            style.Border.Color = SystemColors.ControlDark
            target.SetCellStyle(0, col.Index, style)
        Next

        ' Setting the row count to the fixed-row count deletes every data row. For example, 1
        ' fixed row plus 10 data rows leaves a count of 1, with headers kept.
        target.Rows.Count = target.Rows.Fixed

    End Sub

#End Region

#Region "リボンメニュー表示"

    ''' <summary>
    ''' リボンメニュー表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeRibbonMenuItem()

        '設計モード新規作成
        If (CObj(_newDesign.Tag) Is Nothing) = False Then
            ' Each ribbon button's Tag holds a resource key. The localized text goes into
            ' Description and Text is cleared, so the button shows its image and the description
            ' as text. Buttons without a Tag keep their description and still lose their text.
            _newDesign.Description = getString(_newDesign.Tag.ToString())
        End If
        _newDesign.Text = ""

        '見積もりモード新規作成
        If (CObj(_newQuotation.Tag) Is Nothing) = False Then
            _newQuotation.Description = getString(_newQuotation.Tag.ToString())
        End If
        _newQuotation.Text = ""

        'ドラッグ＆ドロップモード新規作成
        If (CObj(_newDragDrop.Tag) Is Nothing) = False Then
            _newDragDrop.Description = getString(_newDragDrop.Tag.ToString())
        End If
        _newDragDrop.Text = ""

        'アプリケーション設定
        If (CObj(_appSettingButton.Tag) Is Nothing) = False Then
            _appSettingButton.Description = getString(_appSettingButton.Tag.ToString())
        End If
        _appSettingButton.Text = ""

        'クライアント
        If (CObj(_clientButton.Tag) Is Nothing) = False Then
            _clientButton.Description = getString(_clientButton.Tag.ToString())
        End If
        _clientButton.Text = ""

        '見積書
        If (CObj(_pricingButton.Tag) Is Nothing) = False Then
            _pricingButton.Description = getString(_pricingButton.Tag.ToString())
        End If
        _pricingButton.Text = ""

        '印刷
        If (CObj(_printButton.Tag) Is Nothing) = False Then
            _printButton.Description = getString(_printButton.Tag.ToString())
        End If
        _printButton.Text = ""

        'excel
        If (CObj(_excelOutButton.Tag) Is Nothing) = False Then
            _excelOutButton.Description = getString(_excelOutButton.Tag.ToString())
        End If
        _excelOutButton.Text = ""

        'PDF
        If (CObj(_pdfOutButton.Tag) Is Nothing) = False Then
            _pdfOutButton.Description = getString(_pdfOutButton.Tag.ToString())
        End If
        _pdfOutButton.Text = ""

        '出力
        'ＣAD
        If (CObj(_cadOutButton.Tag) Is Nothing) = False Then
            _cadOutButton.Description = getString(_cadOutButton.Tag.ToString())
        End If
        _cadOutButton.Text = ""


        '背景イメージ出力
        If (CObj(_backGroundImageExportButton.Tag) Is Nothing) = False Then
            _backGroundImageExportButton.Description = getString(_backGroundImageExportButton.Tag.ToString())
        End If
        _backGroundImageExportButton.Text = ""

        '取込み
        'インポート
        If (CObj(_importMenu_importButton.Tag) Is Nothing) = False Then
            _importMenu_importButton.Description = getString(_importMenu_importButton.Tag.ToString())
        End If
        _importMenu_importButton.Text = ""

        ' プロキシ
        If (CObj(_proxyButton.Tag) Is Nothing) = False Then
            _proxyButton.Description = getString(_proxyButton.Tag.ToString())
        End If
        _proxyButton.Text = ""

        ' Submittal
        If (CObj(_submittalMenu.Tag) Is Nothing) = False Then
            _submittalMenu.Description = getString(_submittalMenu.Tag.ToString())
        End If
        _submittalMenu.Text = ""

        'ファイルメニュー(RibbonMenu : Left pane)
        If (CObj(_ribbonMenu_File.Tag) Is Nothing) = False Then
            ' Unlike the buttons above, the file menu and its left-pane items get the localized
            ' string as Text. Only RibbonMenu and RibbonButton items are handled, and others are
            ' skipped.
            _ribbonMenu_File.Text = getString(_ribbonMenu_File.Tag.ToString())
        End If
        For Each item In _ribbonMenu_File.LeftPaneItems
            If TypeOf item Is C1.Win.C1Ribbon.RibbonMenu Then
                Dim mnu As RibbonMenu = CType(item, RibbonMenu)
                If (CObj(mnu.Tag) Is Nothing) = False Then
                    CType(item, C1.Win.C1Ribbon.RibbonMenu).Text = getString(mnu.Tag.ToString())
                End If
            End If
            If TypeOf item Is C1.Win.C1Ribbon.RibbonButton Then
                Dim mnu As RibbonButton = CType(item, RibbonButton)
                If (CObj(mnu.Tag) Is Nothing) = False Then
                    CType(item, C1.Win.C1Ribbon.RibbonButton).Text = getString(mnu.Tag.ToString())
                End If
            End If
        Next

        ' クイックアクセスに保存されているRibbonItemのテキストを設定する
        Dim accessButton As Object
        ' Quick-access toolbar items are passed to setSubMenuText with True so that copies of
        ' ribbon items there show localized text too.
        For Each accessButton In RibbonQat1.Items
            setSubMenuText(accessButton, True)
        Next

        ' The submittal import and export buttons get localized Text, and their Description is
        ' left unchanged.
        If (CObj(_submittalImportButton.Tag) Is Nothing) = False Then
            _submittalImportButton.Text = getString(_submittalImportButton.Tag.ToString())
        End If
        If (CObj(_submittalExportButton.Tag) Is Nothing) = False Then
            _submittalExportButton.Text = getString(_submittalExportButton.Tag.ToString())
        End If

        ' 気象データ
        ' ・取込/出力メニューの設定
        If (CObj(_weatherDataImportButton.Tag) IsNot Nothing) Then
            ' The weather-data buttons receive only a Description; their Text is not cleared here.
            Me._weatherDataImportButton.Description = getString(Me._weatherDataImportButton.Tag.ToString)
        End If
        If (CObj(_weatherDataExportButton.Tag) IsNot Nothing) Then
            Me._weatherDataExportButton.Description = getString(Me._weatherDataExportButton.Tag.ToString)
        End If

    End Sub

#End Region

#Region "FlexGrid全初期化"

    ''' <summary>
    ''' FlexGrid全初期化
    ''' </summary>
    ''' <param name="target"></param>
    ''' <remarks></remarks>
    Private Sub allFlexGridInitialize(ByVal target As Control)

        ' The control tree is walked depth-first. Each grid found at any depth gets the ellipsis
        ' setting, and a grid that has child controls is searched as well.
        For Each aControl As Control In target.Controls
            If TypeOf aControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
                Dim targetC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(aControl, C1.Win.C1FlexGrid.C1FlexGrid)
                GlobalModule.SetC1FlexGridEllipsisCharacter(targetC1FlexGrid)
            End If
            If aControl.HasChildren Then
                allFlexGridInitialize(aControl)
            End If
        Next

    End Sub

#End Region
End Class
