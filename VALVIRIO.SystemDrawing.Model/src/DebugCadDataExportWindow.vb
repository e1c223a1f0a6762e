' Debug window that shows the drawing pages built from a tubing system, or one page passed in
' directly, so CAD export output can be checked on screen. The constructors only store inputs; all
' page building happens in the Shown handler. That handler picks one of four paths from
' isSchematic and whether a page was supplied. Each path adds one tab per SdoPage, stores the page
' in the tab's Tag and attaches the page to that tab. Switching tabs reads the page back from Tag
' and zooms to fit. isSchematic is never set by a constructor, so a caller must set it before
' showing the window.
Imports ARTC.GlobalModule
Imports Belnedex.DrawingObjects
''' <summary>
'''     概略CADデータ出力画面クラス
''' </summary>
''' <remarks></remarks>
Public Class DebugCadDataExportWindow

    Private _sdoActivePage As SdoPage = Nothing
    ''' <summary>編集対象のシステム</summary>
    Private _systemItem As TubingSystem = Nothing
    ''' <summary>編集対象のページ(ベースグラフから呼び出された場合)</summary>
    Private _page As Belnedex.DrawingObjects.SdoPage = Nothing

    ''' <summary>結線・機器ボックス表示モード（true:回路結線表示、false:機器ボックス表示）</summary>
    Public isSchematic As Boolean = False

    ''' <summary>配管を表示するかどうかのフラグ</summary>
    Public isViewPiping As Boolean = True
    ''' <summary>制御線を表示するかどうかのフラグ</summary>
    Public isViewWiring As Boolean = True
    ''' <summary>動力線を表示するかどうかのフラグ</summary>
    Public isViewPowerWiring As Boolean = True
#Region "Windowを表示してから、一番最初のdrawを呼ぶ"
    ''' <summary>
    ''' These are passed to CadDataExportDrawingPage on the schematic path; _outputFlexAir is also
    ''' written to the system's FlexAirMultiDetails on the other path.
    ''' </summary>
    Private _outputDx As Boolean = False
    Private _outputFlexAir As Boolean = False

    ''' <summary>概略図用CAD出力ページ</summary>
    Private _outPage As CadDataExportDrawingPage = Nothing
    ''' <summary>他CAD用CAD出力ページ</summary>
    Private _outPage2 As CadDataExportPage = Nothing
    ''' <summary>
    ''' Stores the system and view flags without building anything. The public view fields can still
    ''' be changed after construction, until Shown runs.
    ''' </summary>
    Public Sub New(ownerContainer As Control, ts As TubingSystem,
                   Optional viewPiping As Boolean = True,
                   Optional viewWiring As Boolean = True,
                   Optional viewPowerWiring As Boolean = True,
                   Optional outputDx As Boolean = False,
                   Optional outputFlexAir As Boolean = False)
        'ts回路図から多目的研究所の機器専用、他CADデータをテストで出力するウィンドウ
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _systemItem = ts
        ' ts is dereferenced here, so this constructor needs a non-Nothing system.
        Me.Text = ts.SystemName
        isViewPiping = viewPiping
        isViewWiring = viewWiring
        isViewPowerWiring = viewPowerWiring
        _outputDx = outputDx
        _outputFlexAir = outputFlexAir
    End Sub

    ''' <summary>
    ''' Leaves _systemItem as Nothing. Shown therefore has to take a _page branch, which both
    ''' isSchematic settings provide and which behave the same.
    ''' </summary>
    Public Sub New(ownerContainer As Control, page As Belnedex.DrawingObjects.SdoPage)
        InitializeComponent()
        _page = page
        Me.Text = "テスト"
    End Sub

    ''' <summary>
    ''' Builds the tabs once. The _outPage and _outPage2 Nothing checks stop a second build if Shown
    ''' is raised again.
    ''' </summary>
    Private Sub OutputCadWindow_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If isSchematic Then
            'グラフから起動した場合
            If _page Is Nothing Then
                ' Removes all existing tabs so the tab list holds only pages from this build.
                _sysItemTabControl.TabPages.Clear()
                'ActivePageが存在しない場合は新規作成
                If _outPage Is Nothing Then
                    ' Numbers the drawing pages by floor. It starts at 1 and goes up by one for
                    ' each floor, so the third floor gets 3.
                    Dim num As Integer = 1
                    ' A building with at least one floor gets one drawing page object per floor.
                    ' Any other structure gets a single object with no floor.
                    If _systemItem.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso _systemItem.Floors.Any Then
                        For Each f As Floor In _systemItem.Floors
                            ' _outPage is replaced on every floor, so afterwards it refers only to
                            ' the last floor. Earlier floors' pages stay reachable through the tab
                            ' Tags.
                            _outPage = New CadDataExportDrawingPage(_systemItem, num, f, _outputDx, _outputFlexAir)
                            _outPage.ViewPiping = isViewPiping
                            _outPage.ViewControlWiring = isViewWiring

                            _outPage.ViewPowerWiring = isViewPowerWiring

                            ' pgCount restarts for each floor. Two floors of two pages each are
                            ' labelled 1Page, 2Page, 1Page, 2Page.
                            Dim pgCount As Integer = 1
                            For Each pg As SdoPage In _outPage.Pages

                                ' Gives every page a black background layer.
                                pg.EnvironmentColors.BackgroundLayer = Color.Black
                                Dim tb As New TabPage
                                tb.Text = pgCount.ToString + "Page"
                                ' Tag is how the zoom block and SelectedIndexChanged find the page
                                ' for a tab.
                                tb.Tag = pg
                                _sysItemTabControl.TabPages.Add(tb)
                                'ページの表示を行うコントロールを設定する
                                pg.OwnerContainer = tb

                                '枠の非表示
                                pg.PaperVisible = False
                                pgCount += 1
                            Next

                            'ページコントロール初期化
                            _sysItemTabControl.SelectedTab = _sysItemTabControl.TabPages(0)
                            ' TabPages(0) must exist, so at least one page is needed. Inside the
                            ' floor loop, this reselects and re-zooms the first tab after each
                            ' floor.
                            Dim activePage As SdoPage
                            If _sysItemTabControl.SelectedTab IsNot Nothing AndAlso _sysItemTabControl.SelectedTab.Tag IsNot Nothing Then
                                'ページを表示
                                activePage = TryCast(_sysItemTabControl.SelectedTab.Tag, SdoPage)
                                If activePage Is Nothing = False Then
                                    'ズーム
                                    Dim rc As SdoRectRegion = activePage.Shapes.GetAllRangeRect()
                                    ' Pads the content bounds by 100 on every side. For example,
                                    ' 0,0 to 500,300 becomes -100,-100 to 600,400, so edge shapes
                                    ' are not flush with the view.
                                    rc.X1 -= 100.0
                                    rc.Y1 -= 100.0
                                    rc.X2 += 100.0
                                    rc.Y2 += 100.0
                                    activePage.ZoomArea(rc)
                                End If
                            End If

                            ' Moves to the next floor's number before that floor's pages are
                            ' built.
                            num += 1
                        Next
                    Else
                        ' With no floors to walk, num stays 1 and the floor argument is Nothing.
                        _outPage = New CadDataExportDrawingPage(_systemItem, num, Nothing, _outputDx, _outputFlexAir)
                        _outPage.ViewPiping = isViewPiping
                        _outPage.ViewControlWiring = isViewWiring

                        _outPage.ViewPowerWiring = isViewPowerWiring

                        Dim pgCount As Integer = 1
                        For Each pg As SdoPage In _outPage.Pages

                            pg.EnvironmentColors.BackgroundLayer = Color.Black
                            Dim tb As New TabPage
                            tb.Text = pgCount.ToString + "Page"
                            tb.Tag = pg
                            _sysItemTabControl.TabPages.Add(tb)
                            'ページの表示を行うコントロールを設定する
                            pg.OwnerContainer = tb

                            '枠の非表示
                            pg.PaperVisible = False
                            pgCount += 1
                        Next

                        'ページコントロール初期化
                        _sysItemTabControl.SelectedTab = _sysItemTabControl.TabPages(0)
                        Dim activePage As SdoPage
                        If _sysItemTabControl.SelectedTab IsNot Nothing AndAlso _sysItemTabControl.SelectedTab.Tag IsNot Nothing Then
                            'ページを表示
                            activePage = TryCast(_sysItemTabControl.SelectedTab.Tag, SdoPage)
                            If activePage Is Nothing = False Then
                                'ズーム
                                Dim rc As SdoRectRegion = activePage.Shapes.GetAllRangeRect()
                                rc.X1 -= 100.0
                                rc.Y1 -= 100.0
                                rc.X2 += 100.0
                                rc.Y2 += 100.0
                                activePage.ZoomArea(rc)
                            End If
                        End If
                    End If
                End If
            Else
                ' For a supplied page, shows that one page in a single tab named "Page". It is
                ' drawn explicitly and not zoomed.
                _sysItemTabControl.TabPages.Clear()
                'ベースグラフから呼び出された場合
                Dim tb As New TabPage
                tb.Text = "Page"
                tb.Tag = _page
                _sysItemTabControl.TabPages.Add(tb)
                'ページの表示を行うコントロールを設定する
                _page.OwnerContainer = tb

                '枠の非表示
                _page.PaperVisible = False
                'ページコントロール初期化
                _sysItemTabControl.SelectedTab = _sysItemTabControl.TabPages(0)
                ' This path is not zoomed, so Draw is what renders the page.
                _page.Draw()
            End If
        Else
            ' The non-schematic path uses CadDataExportPage, which receives only the piping and
            ' wiring flags. The power-wiring and outputDx settings are not passed to it.
            If _page Is Nothing Then
                _sysItemTabControl.TabPages.Clear()
                'ActivePageが存在しない場合は新規作成
                If _outPage2 Is Nothing Then
                    ' The second argument gives the font name for the page.
                    _outPage2 = New CadDataExportPage(_systemItem, "Arial")
                    _outPage2.ViewPiping = isViewPiping
                    _outPage2.ViewWiring = isViewWiring

                    ' The flag is set on the shared system object itself, not on _outPage2, and
                    ' only after the page object has been constructed.
                    _systemItem.FlexAirMultiDetails = _outputFlexAir

                    Dim pgCount As Integer = 1
                    For Each pg As SdoPage In _outPage2.Pages

                        pg.EnvironmentColors.BackgroundLayer = Color.Black
                        Dim tb As New TabPage
                        tb.Text = pgCount.ToString + "Page"
                        tb.Tag = pg
                        _sysItemTabControl.TabPages.Add(tb)
                        'ページの表示を行うコントロールを設定する
                        pg.OwnerContainer = tb

                        '枠の非表示
                        pg.PaperVisible = False
                        pgCount += 1
                    Next

                    'ページコントロール初期化
                    _sysItemTabControl.SelectedTab = _sysItemTabControl.TabPages(0)
                    ' Same first-tab selection and 100-unit padded zoom as the schematic path, and
                    ' likewise it needs at least one page.
                    Dim activePage As SdoPage
                    If _sysItemTabControl.SelectedTab IsNot Nothing AndAlso _sysItemTabControl.SelectedTab.Tag IsNot Nothing Then
                        'ページを表示
                        activePage = TryCast(_sysItemTabControl.SelectedTab.Tag, SdoPage)
                        If activePage Is Nothing = False Then
                            'ズーム
                            Dim rc As SdoRectRegion = activePage.Shapes.GetAllRangeRect()
                            rc.X1 -= 100.0
                            rc.Y1 -= 100.0
                            rc.X2 += 100.0
                            rc.Y2 += 100.0
                            activePage.ZoomArea(rc)
                        End If
                    End If
                End If
            Else
                ' Same single-tab handling as the schematic branch for a supplied page.
                _sysItemTabControl.TabPages.Clear()
                'ベースグラフから呼び出された場合
                Dim tb As New TabPage
                tb.Text = "Page"
                tb.Tag = _page
                _sysItemTabControl.TabPages.Add(tb)
                'ページの表示を行うコントロールを設定する
                _page.OwnerContainer = tb

                '枠の非表示
                _page.PaperVisible = False
                'ページコントロール初期化
                _sysItemTabControl.SelectedTab = _sysItemTabControl.TabPages(0)
                ' This path is not zoomed either, so Draw is what renders the page.
                _page.Draw()
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' When the tab changes, the newly selected page is zoomed with ZoomAll, without the 100-unit
    ''' padding used in Shown.
    ''' </summary>
    Private Sub _sysItemTabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _sysItemTabControl.SelectedIndexChanged
        Dim atPage As SdoPage

        'タブ移動すると、ズームオール
        If _sysItemTabControl.SelectedTab IsNot Nothing AndAlso _sysItemTabControl.SelectedTab.Tag IsNot Nothing Then
            ' TryCast returns Nothing for a missing or non-SdoPage Tag, and such tabs are skipped.
            atPage = TryCast(_sysItemTabControl.SelectedTab.Tag, SdoPage)
            If atPage Is Nothing = False Then
                atPage.ZoomAll()
            End If
        End If
    End Sub
End Class
