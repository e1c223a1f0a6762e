<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintPreviewDialog
    Inherits DialogBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreviewDialog))
        Me.toolStrip = New System.Windows.Forms.ToolStrip()
        Me.printButton = New System.Windows.Forms.ToolStripButton()
        Me.pdfOutputButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.zoomDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.zoom500 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoomSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.zoomActualSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoomPageWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoomFullPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.goFirstButton = New System.Windows.Forms.ToolStripButton()
        Me.goPrevButton = New System.Windows.Forms.ToolStripButton()
        Me.pageNumberTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.pageOfMaxLabel = New System.Windows.Forms.ToolStripLabel()
        Me.goNextButton = New System.Windows.Forms.ToolStripButton()
        Me.goLastButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.previewCancelButton = New System.Windows.Forms.ToolStripButton()
        Me.printPreview = New C1.Win.C1Preview.C1PrintPreviewControl()
        Me.toolStrip.SuspendLayout()
        CType(Me.printPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.printPreview.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.printPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStrip
        '
        Me.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.printButton, Me.pdfOutputButton, Me.ToolStripSeparator1, Me.zoomDropDownButton, Me.ToolStripSeparator3, Me.goFirstButton, Me.goPrevButton, Me.pageNumberTextBox, Me.pageOfMaxLabel, Me.goNextButton, Me.goLastButton, Me.ToolStripSeparator2, Me.previewCancelButton})
        Me.toolStrip.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip.Name = "toolStrip"
        Me.toolStrip.Size = New System.Drawing.Size(1160, 35)
        Me.toolStrip.TabIndex = 6
        Me.toolStrip.Text = "ToolStrip1"
        '
        'printButton
        '
        Me.printButton.Image = Global.Belsara.Properties.Resources.Print
        Me.printButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printButton.Name = "printButton"
        Me.printButton.Padding = New System.Windows.Forms.Padding(6)
        Me.printButton.Size = New System.Drawing.Size(66, 32)
        Me.printButton.Text = "Print"
        '
        'pdfOutputButton
        '
        Me.pdfOutputButton.Image = Global.Belsara.Properties.Resources.Pdf
        Me.pdfOutputButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.pdfOutputButton.Name = "pdfOutputButton"
        Me.pdfOutputButton.Padding = New System.Windows.Forms.Padding(6)
        Me.pdfOutputButton.Size = New System.Drawing.Size(79, 32)
        Me.pdfOutputButton.Text = "Output"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 35)
        '
        'zoomDropDownButton
        '
        Me.zoomDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.zoom500, Me.zoom200, Me.zoom150, Me.zoom100, Me.zoom75, Me.zoom50, Me.zoom25, Me.zoom10, Me.zoomSeparator, Me.zoomActualSize, Me.zoomPageWidth, Me.zoomFullPage})
        Me.zoomDropDownButton.Image = Global.Belsara.Properties.Resources.Zoom
        Me.zoomDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.zoomDropDownButton.Name = "zoomDropDownButton"
        Me.zoomDropDownButton.Padding = New System.Windows.Forms.Padding(6)
        Me.zoomDropDownButton.Size = New System.Drawing.Size(82, 32)
        Me.zoomDropDownButton.Text = "Zoom"
        '
        'zoom500
        '
        Me.zoom500.Name = "zoom500"
        Me.zoom500.Size = New System.Drawing.Size(140, 22)
        Me.zoom500.Text = "500%"
        '
        'zoom200
        '
        Me.zoom200.Name = "zoom200"
        Me.zoom200.Size = New System.Drawing.Size(140, 22)
        Me.zoom200.Text = "200%"
        '
        'zoom150
        '
        Me.zoom150.Name = "zoom150"
        Me.zoom150.Size = New System.Drawing.Size(140, 22)
        Me.zoom150.Text = "150%"
        '
        'zoom100
        '
        Me.zoom100.Name = "zoom100"
        Me.zoom100.Size = New System.Drawing.Size(140, 22)
        Me.zoom100.Text = "100%"
        '
        'zoom75
        '
        Me.zoom75.Name = "zoom75"
        Me.zoom75.Size = New System.Drawing.Size(140, 22)
        Me.zoom75.Text = "75%"
        '
        'zoom50
        '
        Me.zoom50.Name = "zoom50"
        Me.zoom50.Size = New System.Drawing.Size(140, 22)
        Me.zoom50.Text = "50%"
        '
        'zoom25
        '
        Me.zoom25.Name = "zoom25"
        Me.zoom25.Size = New System.Drawing.Size(140, 22)
        Me.zoom25.Text = "25%"
        '
        'zoom10
        '
        Me.zoom10.Name = "zoom10"
        Me.zoom10.Size = New System.Drawing.Size(140, 22)
        Me.zoom10.Text = "10%"
        '
        'zoomSeparator
        '
        Me.zoomSeparator.Name = "zoomSeparator"
        Me.zoomSeparator.Size = New System.Drawing.Size(137, 6)
        '
        'zoomActualSize
        '
        Me.zoomActualSize.Name = "zoomActualSize"
        Me.zoomActualSize.Size = New System.Drawing.Size(140, 22)
        Me.zoomActualSize.Text = "Actual Size"
        '
        'zoomPageWidth
        '
        Me.zoomPageWidth.Name = "zoomPageWidth"
        Me.zoomPageWidth.Size = New System.Drawing.Size(140, 22)
        Me.zoomPageWidth.Text = "Page Width"
        '
        'zoomFullPage
        '
        Me.zoomFullPage.Name = "zoomFullPage"
        Me.zoomFullPage.Size = New System.Drawing.Size(140, 22)
        Me.zoomFullPage.Text = "Full Page"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 35)
        '
        'goFirstButton
        '
        Me.goFirstButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.goFirstButton.Image = Global.Belsara.Properties.Resources.GoFirst
        Me.goFirstButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.goFirstButton.Name = "goFirstButton"
        Me.goFirstButton.Padding = New System.Windows.Forms.Padding(6)
        Me.goFirstButton.Size = New System.Drawing.Size(32, 32)
        Me.goFirstButton.Text = "Go First"
        '
        'goPrevButton
        '
        Me.goPrevButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.goPrevButton.Image = Global.Belsara.Properties.Resources.GoPrev
        Me.goPrevButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.goPrevButton.Name = "goPrevButton"
        Me.goPrevButton.Padding = New System.Windows.Forms.Padding(6)
        Me.goPrevButton.Size = New System.Drawing.Size(32, 32)
        Me.goPrevButton.Text = "Go Prev"
        '
        'pageNumberTextBox
        '
        Me.pageNumberTextBox.AutoSize = False
        Me.pageNumberTextBox.AutoToolTip = True
        Me.pageNumberTextBox.Margin = New System.Windows.Forms.Padding(6, 0, 1, 0)
        Me.pageNumberTextBox.MaxLength = 3
        Me.pageNumberTextBox.Name = "pageNumberTextBox"
        Me.pageNumberTextBox.Size = New System.Drawing.Size(40, 23)
        Me.pageNumberTextBox.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pageOfMaxLabel
        '
        Me.pageOfMaxLabel.Margin = New System.Windows.Forms.Padding(0, 1, 6, 2)
        Me.pageOfMaxLabel.Name = "pageOfMaxLabel"
        Me.pageOfMaxLabel.Size = New System.Drawing.Size(23, 32)
        Me.pageOfMaxLabel.Text = "/ 0"
        '
        'goNextButton
        '
        Me.goNextButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.goNextButton.Image = Global.Belsara.Properties.Resources.GoNext
        Me.goNextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.goNextButton.Name = "goNextButton"
        Me.goNextButton.Padding = New System.Windows.Forms.Padding(6)
        Me.goNextButton.Size = New System.Drawing.Size(32, 32)
        Me.goNextButton.Text = "Go Next"
        '
        'goLastButton
        '
        Me.goLastButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.goLastButton.Image = Global.Belsara.Properties.Resources.GoLast
        Me.goLastButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.goLastButton.Name = "goLastButton"
        Me.goLastButton.Padding = New System.Windows.Forms.Padding(6)
        Me.goLastButton.Size = New System.Drawing.Size(32, 32)
        Me.goLastButton.Text = "Go Last"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 35)
        '
        'previewCancelButton
        '
        Me.previewCancelButton.Image = Global.Belsara.Properties.Resources.Close
        Me.previewCancelButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.previewCancelButton.Name = "previewCancelButton"
        Me.previewCancelButton.Padding = New System.Windows.Forms.Padding(6)
        Me.previewCancelButton.Size = New System.Drawing.Size(77, 32)
        Me.previewCancelButton.Text = "Cancel"
        '
        'printPreview
        '
        Me.printPreview.AvailablePreviewActions = C1.Win.C1Preview.C1PreviewActionFlags.None
        Me.printPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.printPreview.Location = New System.Drawing.Point(0, 35)
        Me.printPreview.Name = "printPreview"
        Me.printPreview.NavigationPanelVisible = False
        '
        'printPreview.PreviewPane
        '
        Me.printPreview.PreviewPane.HideMargins = CType(0, C1.Win.C1Preview.HideMarginsFlags)
        Me.printPreview.PreviewPane.IntegrateExternalTools = True
        Me.printPreview.PreviewPane.ShowPageOutline = False
        Me.printPreview.PreviewPane.ShowPrintableArea = False
        Me.printPreview.PreviewPane.ShowRulers = C1.Win.C1Preview.ShowRulersFlags.None
        Me.printPreview.PreviewPane.TabIndex = 0
        Me.printPreview.Size = New System.Drawing.Size(1160, 463)
        Me.printPreview.StatusBarVisible = False
        Me.printPreview.TabIndex = 7
        Me.printPreview.Text = "C1PrintPreviewControl1"
        '
        'printPreview.ToolBars
        '
        Me.printPreview.ToolBars.File.Open.Image = CType(resources.GetObject("printPreview.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Open.Name = "btnFileOpen"
        Me.printPreview.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.printPreview.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.printPreview.ToolBars.File.Open.ToolTipText = "ファイルを開く"
        Me.printPreview.ToolBars.File.Open.Visible = False
        Me.printPreview.ToolBars.File.PageSetup.Image = CType(resources.GetObject("printPreview.ToolBars.File.PageSetup.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.PageSetup.Name = "btnPageSetup"
        Me.printPreview.ToolBars.File.PageSetup.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.PageSetup.Tag = "C1PreviewActionEnum.PageSetup"
        Me.printPreview.ToolBars.File.PageSetup.ToolTipText = "ページ設定"
        Me.printPreview.ToolBars.File.PageSetup.Visible = False
        Me.printPreview.ToolBars.File.Parameters.Image = CType(resources.GetObject("printPreview.ToolBars.File.Parameters.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Parameters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Parameters.Name = "btnParameters"
        Me.printPreview.ToolBars.File.Parameters.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.Parameters.Tag = "C1PreviewActionEnum.Parameters"
        Me.printPreview.ToolBars.File.Parameters.ToolTipText = "レポートパラメータ"
        Me.printPreview.ToolBars.File.Parameters.Visible = False
        Me.printPreview.ToolBars.File.Print.Image = CType(resources.GetObject("printPreview.ToolBars.File.Print.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Print.Name = "btnPrint"
        Me.printPreview.ToolBars.File.Print.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.printPreview.ToolBars.File.Print.ToolTipText = "印刷"
        Me.printPreview.ToolBars.File.Print.Visible = False
        Me.printPreview.ToolBars.File.PrintLayout.Image = CType(resources.GetObject("printPreview.ToolBars.File.PrintLayout.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.PrintLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.PrintLayout.Name = "btnPrintLayout"
        Me.printPreview.ToolBars.File.PrintLayout.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.PrintLayout.Tag = "C1PreviewActionEnum.PrintLayout"
        Me.printPreview.ToolBars.File.PrintLayout.ToolTipText = "印刷レイアウト"
        Me.printPreview.ToolBars.File.PrintLayout.Visible = False
        Me.printPreview.ToolBars.File.Reflow.Image = CType(resources.GetObject("printPreview.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Reflow.Name = "btnReflow"
        Me.printPreview.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.printPreview.ToolBars.File.Reflow.ToolTipText = "リフロー"
        Me.printPreview.ToolBars.File.Reflow.Visible = False
        Me.printPreview.ToolBars.File.Save.Image = CType(resources.GetObject("printPreview.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Save.Name = "btnFileSave"
        Me.printPreview.ToolBars.File.Save.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.printPreview.ToolBars.File.Save.ToolTipText = "ファイルの保存"
        Me.printPreview.ToolBars.File.Save.Visible = False
        Me.printPreview.ToolBars.File.Stop.Image = CType(resources.GetObject("printPreview.ToolBars.File.Stop.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.File.Stop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.File.Stop.Name = "btnStop"
        Me.printPreview.ToolBars.File.Stop.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.File.Stop.Tag = "C1PreviewActionEnum.Stop"
        Me.printPreview.ToolBars.File.Stop.ToolTipText = "停止"
        Me.printPreview.ToolBars.File.Stop.Visible = False
        Me.printPreview.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.GoFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.printPreview.ToolBars.Navigation.GoFirst.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.printPreview.ToolBars.Navigation.GoFirst.ToolTipText = "最初のページへ移動"
        Me.printPreview.ToolBars.Navigation.GoFirst.Visible = False
        Me.printPreview.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.GoLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.printPreview.ToolBars.Navigation.GoLast.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.printPreview.ToolBars.Navigation.GoLast.ToolTipText = "最後のページへ移動"
        Me.printPreview.ToolBars.Navigation.GoLast.Visible = False
        Me.printPreview.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.GoNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.printPreview.ToolBars.Navigation.GoNext.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.printPreview.ToolBars.Navigation.GoNext.ToolTipText = "次のページへ移動"
        Me.printPreview.ToolBars.Navigation.GoNext.Visible = False
        Me.printPreview.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.GoPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.printPreview.ToolBars.Navigation.GoPrev.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.printPreview.ToolBars.Navigation.GoPrev.ToolTipText = "前のページへ移動"
        Me.printPreview.ToolBars.Navigation.GoPrev.Visible = False
        Me.printPreview.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.printPreview.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 22)
        Me.printPreview.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.printPreview.ToolBars.Navigation.HistoryNext.ToolTipText = "次の画面"
        Me.printPreview.ToolBars.Navigation.HistoryNext.Visible = False
        Me.printPreview.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.printPreview.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 22)
        Me.printPreview.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.printPreview.ToolBars.Navigation.HistoryPrev.ToolTipText = "前の画面"
        Me.printPreview.ToolBars.Navigation.HistoryPrev.Visible = False
        Me.printPreview.ToolBars.Navigation.LblOfPages.Name = "lblOfPages"
        Me.printPreview.ToolBars.Navigation.LblOfPages.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.LblOfPages.Tag = "C1PreviewActionEnum.GoPageCount"
        Me.printPreview.ToolBars.Navigation.LblOfPages.Text = "/ 0"
        Me.printPreview.ToolBars.Navigation.LblOfPages.Visible = False
        Me.printPreview.ToolBars.Navigation.LblPage.Name = "lblPage"
        Me.printPreview.ToolBars.Navigation.LblPage.Size = New System.Drawing.Size(37, 22)
        Me.printPreview.ToolBars.Navigation.LblPage.Tag = "C1PreviewActionEnum.GoPageLabel"
        Me.printPreview.ToolBars.Navigation.LblPage.Text = "ページ"
        Me.printPreview.ToolBars.Navigation.LblPage.Visible = False
        Me.printPreview.ToolBars.Navigation.NavigationPane.Image = CType(resources.GetObject("printPreview.ToolBars.Navigation.NavigationPane.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Navigation.NavigationPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Navigation.NavigationPane.Name = "btnNavigationPane"
        Me.printPreview.ToolBars.Navigation.NavigationPane.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Navigation.NavigationPane.Tag = "C1PreviewActionEnum.NavigationPane"
        Me.printPreview.ToolBars.Navigation.NavigationPane.ToolTipText = "ナビゲーションウィンドウ"
        Me.printPreview.ToolBars.Navigation.NavigationPane.Visible = False
        Me.printPreview.ToolBars.Navigation.PageNo.Name = "txtPageNo"
        Me.printPreview.ToolBars.Navigation.PageNo.Size = New System.Drawing.Size(34, 25)
        Me.printPreview.ToolBars.Navigation.PageNo.Tag = "C1PreviewActionEnum.GoPageNumber"
        Me.printPreview.ToolBars.Navigation.PageNo.Text = "1"
        Me.printPreview.ToolBars.Navigation.PageNo.Visible = False
        Me.printPreview.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.printPreview.ToolBars.Page.Continuous.Image = CType(resources.GetObject("printPreview.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Page.Continuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.printPreview.ToolBars.Page.Continuous.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.printPreview.ToolBars.Page.Continuous.ToolTipText = "連続ページ"
        Me.printPreview.ToolBars.Page.Continuous.Visible = False
        Me.printPreview.ToolBars.Page.Facing.Image = CType(resources.GetObject("printPreview.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Page.Facing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.printPreview.ToolBars.Page.Facing.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.printPreview.ToolBars.Page.Facing.ToolTipText = "見開きページ"
        Me.printPreview.ToolBars.Page.Facing.Visible = False
        Me.printPreview.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("printPreview.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Page.FacingContinuous.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.printPreview.ToolBars.Page.FacingContinuous.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.printPreview.ToolBars.Page.FacingContinuous.ToolTipText = "連続見開きページ"
        Me.printPreview.ToolBars.Page.FacingContinuous.Visible = False
        Me.printPreview.ToolBars.Page.Single.Image = CType(resources.GetObject("printPreview.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Page.Single.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.printPreview.ToolBars.Page.Single.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.printPreview.ToolBars.Page.Single.ToolTipText = "単一ページ"
        Me.printPreview.ToolBars.Page.Single.Visible = False
        Me.printPreview.ToolBars.Search.CloseSearch.Image = CType(resources.GetObject("printPreview.ToolBars.Search.CloseSearch.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Search.CloseSearch.Name = "btnCloseSearch"
        Me.printPreview.ToolBars.Search.CloseSearch.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Search.CloseSearch.Tag = "C1PreviewActionEnum.CloseSearch"
        Me.printPreview.ToolBars.Search.CloseSearch.ToolTipText = "閉じる"
        Me.printPreview.ToolBars.Search.CloseSearch.Visible = False
        Me.printPreview.ToolBars.Search.MatchCase.Name = "btnMatchCase"
        Me.printPreview.ToolBars.Search.MatchCase.Size = New System.Drawing.Size(54, 22)
        Me.printPreview.ToolBars.Search.MatchCase.Tag = "C1PreviewActionEnum.MatchCase"
        Me.printPreview.ToolBars.Search.MatchCase.Text = "一致する"
        Me.printPreview.ToolBars.Search.MatchCase.ToolTipText = "大文字と小文字を区別して検索"
        Me.printPreview.ToolBars.Search.MatchCase.Visible = False
        Me.printPreview.ToolBars.Search.MatchWholeWord.Name = "btnMatchWholeWord"
        Me.printPreview.ToolBars.Search.MatchWholeWord.Size = New System.Drawing.Size(59, 22)
        Me.printPreview.ToolBars.Search.MatchWholeWord.Tag = "C1PreviewActionEnum.MatchWholeWord"
        Me.printPreview.ToolBars.Search.MatchWholeWord.Text = "単語全体"
        Me.printPreview.ToolBars.Search.MatchWholeWord.ToolTipText = "単語全体に一致する"
        Me.printPreview.ToolBars.Search.MatchWholeWord.Visible = False
        Me.printPreview.ToolBars.Search.SearchLabel.Name = "lblSearch"
        Me.printPreview.ToolBars.Search.SearchLabel.Size = New System.Drawing.Size(36, 22)
        Me.printPreview.ToolBars.Search.SearchLabel.Tag = "C1PreviewActionEnum.SearchLabel"
        Me.printPreview.ToolBars.Search.SearchLabel.Text = "検索:"
        Me.printPreview.ToolBars.Search.SearchLabel.Visible = False
        Me.printPreview.ToolBars.Search.SearchNext.Image = CType(resources.GetObject("printPreview.ToolBars.Search.SearchNext.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Search.SearchNext.Name = "btnSearchNext"
        Me.printPreview.ToolBars.Search.SearchNext.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Search.SearchNext.Tag = "C1PreviewActionEnum.SearchNext"
        Me.printPreview.ToolBars.Search.SearchNext.ToolTipText = "次を検索"
        Me.printPreview.ToolBars.Search.SearchNext.Visible = False
        Me.printPreview.ToolBars.Search.SearchPrevious.Image = CType(resources.GetObject("printPreview.ToolBars.Search.SearchPrevious.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Search.SearchPrevious.Name = "btnSearchPrevious"
        Me.printPreview.ToolBars.Search.SearchPrevious.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Search.SearchPrevious.Tag = "C1PreviewActionEnum.SearchPrevious"
        Me.printPreview.ToolBars.Search.SearchPrevious.ToolTipText = "前を検索"
        Me.printPreview.ToolBars.Search.SearchPrevious.Visible = False
        Me.printPreview.ToolBars.Search.SearchText.Name = "txtSearchText"
        Me.printPreview.ToolBars.Search.SearchText.Size = New System.Drawing.Size(200, 25)
        Me.printPreview.ToolBars.Search.SearchText.Tag = "C1PreviewActionEnum.SearchText"
        Me.printPreview.ToolBars.Search.SearchText.Visible = False
        Me.printPreview.ToolBars.Text.Find.Image = CType(resources.GetObject("printPreview.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Text.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Text.Find.Name = "btnFind"
        Me.printPreview.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.printPreview.ToolBars.Text.Find.ToolTipText = "テキストの検索"
        Me.printPreview.ToolBars.Text.Find.Visible = False
        Me.printPreview.ToolBars.Text.Hand.Image = CType(resources.GetObject("printPreview.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Text.Hand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.printPreview.ToolBars.Text.Hand.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.printPreview.ToolBars.Text.Hand.ToolTipText = "ハンドツール"
        Me.printPreview.ToolBars.Text.Hand.Visible = False
        Me.printPreview.ToolBars.Text.SelectText.Image = CType(resources.GetObject("printPreview.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.printPreview.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.printPreview.ToolBars.Text.SelectText.ToolTipText = "テキスト選択ツール"
        Me.printPreview.ToolBars.Text.SelectText.Visible = False
        Me.printPreview.ToolBars.Zoom.DropZoomFactor.Name = "dropZoomFactor"
        Me.printPreview.ToolBars.Zoom.DropZoomFactor.Size = New System.Drawing.Size(13, 22)
        Me.printPreview.ToolBars.Zoom.DropZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.printPreview.ToolBars.Zoom.DropZoomFactor.Visible = False
        Me.printPreview.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.printPreview.ToolBars.Zoom.ZoomFactor.Name = "txtZoomFactor"
        Me.printPreview.ToolBars.Zoom.ZoomFactor.Size = New System.Drawing.Size(48, 25)
        Me.printPreview.ToolBars.Zoom.ZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.printPreview.ToolBars.Zoom.ZoomFactor.Text = "100%"
        Me.printPreview.ToolBars.Zoom.ZoomFactor.Visible = False
        Me.printPreview.ToolBars.Zoom.ZoomIn.Image = CType(resources.GetObject("printPreview.ToolBars.Zoom.ZoomIn.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Zoom.ZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Zoom.ZoomIn.Name = "btnZoomIn"
        Me.printPreview.ToolBars.Zoom.ZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Zoom.ZoomIn.Tag = "C1PreviewActionEnum.ZoomIn"
        Me.printPreview.ToolBars.Zoom.ZoomIn.ToolTipText = "ズームイン"
        Me.printPreview.ToolBars.Zoom.ZoomIn.Visible = False
        Me.printPreview.ToolBars.Zoom.ZoomInTool.Image = CType(resources.GetObject("printPreview.ToolBars.Zoom.ZoomInTool.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Zoom.ZoomInTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Zoom.ZoomInTool.Name = "itemZoomInTool"
        Me.printPreview.ToolBars.Zoom.ZoomInTool.Size = New System.Drawing.Size(159, 22)
        Me.printPreview.ToolBars.Zoom.ZoomInTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.printPreview.ToolBars.Zoom.ZoomInTool.Text = "ズームインツール"
        Me.printPreview.ToolBars.Zoom.ZoomInTool.ToolTipText = "ズームインツール"
        Me.printPreview.ToolBars.Zoom.ZoomOut.Image = CType(resources.GetObject("printPreview.ToolBars.Zoom.ZoomOut.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Zoom.ZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Zoom.ZoomOut.Name = "btnZoomOut"
        Me.printPreview.ToolBars.Zoom.ZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.printPreview.ToolBars.Zoom.ZoomOut.Tag = "C1PreviewActionEnum.ZoomOut"
        Me.printPreview.ToolBars.Zoom.ZoomOut.ToolTipText = "ズームアウト"
        Me.printPreview.ToolBars.Zoom.ZoomOut.Visible = False
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.Image = CType(resources.GetObject("printPreview.ToolBars.Zoom.ZoomOutTool.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.Name = "itemZoomOutTool"
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.Size = New System.Drawing.Size(159, 22)
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.Tag = "C1PreviewActionEnum.ZoomOutTool"
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.Text = "ズームアウトツール"
        Me.printPreview.ToolBars.Zoom.ZoomOutTool.ToolTipText = "ズームアウトツール"
        Me.printPreview.ToolBars.Zoom.ZoomTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.printPreview.ToolBars.Zoom.ZoomInTool, Me.printPreview.ToolBars.Zoom.ZoomOutTool})
        Me.printPreview.ToolBars.Zoom.ZoomTool.Image = CType(resources.GetObject("printPreview.ToolBars.Zoom.ZoomTool.Image"), System.Drawing.Image)
        Me.printPreview.ToolBars.Zoom.ZoomTool.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printPreview.ToolBars.Zoom.ZoomTool.Name = "btnZoomTool"
        Me.printPreview.ToolBars.Zoom.ZoomTool.Size = New System.Drawing.Size(32, 22)
        Me.printPreview.ToolBars.Zoom.ZoomTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.printPreview.ToolBars.Zoom.ZoomTool.ToolTipText = "ズームインツール"
        Me.printPreview.ToolBars.Zoom.ZoomTool.Visible = False
        '
        'PrintPreviewDialog
        '
        Me.ClientSize = New System.Drawing.Size(1160, 498)
        Me.Controls.Add(Me.printPreview)
        Me.Controls.Add(Me.toolStrip)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MinimizeBox = False
        Me.Name = "PrintPreviewDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.toolStrip.ResumeLayout(False)
        Me.toolStrip.PerformLayout()
        CType(Me.printPreview.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.printPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.printPreview.ResumeLayout(False)
        Me.printPreview.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "Printing"

    Private WithEvents toolStrip As ToolStrip
    Private WithEvents printButton As ToolStripButton
    Private WithEvents ToolStripSeparator1 As ToolStripSeparator
    Private WithEvents zoomDropDownButton As ToolStripDropDownButton
    Private WithEvents goFirstButton As ToolStripButton
    Private WithEvents goPrevButton As ToolStripButton
    Private WithEvents pageNumberTextBox As ToolStripTextBox
    Private WithEvents pageOfMaxLabel As ToolStripLabel
    Private WithEvents goNextButton As ToolStripButton
    Private WithEvents goLastButton As ToolStripButton
    Private WithEvents ToolStripSeparator2 As ToolStripSeparator
    Private WithEvents previewCancelButton As ToolStripButton
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Private WithEvents pdfOutputButton As ToolStripButton
    Private WithEvents printPreview As C1.Win.C1Preview.C1PrintPreviewControl
    Private WithEvents zoom500 As ToolStripMenuItem
    Private WithEvents zoom200 As ToolStripMenuItem
    Private WithEvents zoom150 As ToolStripMenuItem
    Private WithEvents zoom100 As ToolStripMenuItem
    Private WithEvents zoom75 As ToolStripMenuItem
    Private WithEvents zoom50 As ToolStripMenuItem
    Private WithEvents zoom25 As ToolStripMenuItem
    Private WithEvents zoomSeparator As ToolStripSeparator
    Private WithEvents zoomActualSize As ToolStripMenuItem
    Private WithEvents zoomPageWidth As ToolStripMenuItem
    Private WithEvents zoomFullPage As ToolStripMenuItem
    Private WithEvents ToolStripSeparator3 As ToolStripSeparator
    Private WithEvents zoom10 As ToolStripMenuItem

#End Region

End Class
