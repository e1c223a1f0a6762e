' A dialog where the user picks indoor units from up to eight series grids, each shown on its own
' tab, and then moves on to piping-pattern selection. The constructor gives every grid the same
' layout and the same event handlers. It also works out the grid width, removes tabs 2 to 8,
' labels the length inputs with the current length unit, and only then calls InitializeDialog.
' SubLoadData creates drawing shapes for any outdoor or indoor unit that has none, laying indoor
' units out in rows on each system's page. Back saves with PipingPattern.None and returns Abort.
' Next saves the chosen pattern, re-saves every HEX system, and closes with OK only if none of
' them lacks a fixed outdoor unit.
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Imports Belnedex

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase

    Friend WithEvents _indoorunits5C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _normalIUTabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents _indoorunits6C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _normalIUTabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents _indoorunits7C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _normalIUTabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents _indoorunits8C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _typeGroup As GroupBox
    Friend WithEvents _typeCombo As ComboBox
    Friend WithEvents _bottomPanel As Panel

    Private _unitRows As Integer = 4

    Private _findOu As Integer? = Nothing

    Private _setLang As String = ""
    ''' <summary>
    ''' Set in the constructor from the active system's UnitType, so it keeps the value the dialog
    ''' opened with.
    ''' </summary>
    Private _preEfficiency As UnitTypeKeys = Nothing
    Private _changeEfficiency As UnitTypeKeys = Nothing
    Private _autoSizeOptionKey As AutoSizeOptionKey = Nothing

    ''' <summary>
    ''' The initial 925 is replaced in the constructor by a width computed from the scroll bar and
    ''' the grid columns.
    ''' </summary>
    Private _widthIndoorUnitsWidth As Integer = 925

    Private _unitSet As UnitSetting = Nothing
    Private _isNew As Boolean = False

    ''' <summary>
    ''' Numeric format string giving two decimal places.
    ''' </summary>
    Private _strForm As String = "0.00"

    ''' <summary>
    ''' Holds the eight series grids in tab order; index 0 is the grid the constructor measures to
    ''' compute the overall width.
    ''' </summary>
    Private grids As List(Of C1FlexGrid) = New List(Of C1FlexGrid)


    Private _useOuFreePreset As Boolean = False

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="lang">language string</param>
    ''' <param name="root">Root instance</param>
    ''' <param name="Document">Document instance</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal lang As String, ByVal root As Root, ByVal Document As Document, ByVal isNewSystem As Boolean)
        MyBase.New(root, False)

        ' 初期化コール
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen

        '「次へ」ボタンの初期状態をdisabledにする 
        _setLang = lang
        _root = root
        _document = Document
        ' The unit settings read here supply the length-unit names appended to the four
        ' pipe-length labels further down.
        _unitSet = _document.AppConfig.UnitSetting
        _isNew = isNewSystem
        Me.initializeWindow(Me)

        _nextButton.Enabled = False

        '_addSystemButton disable
        _addSystemButton.Enabled = False

        ' Captures the active system's unit type before the user can change anything in this
        ' dialog.
        _preEfficiency = _document.ActiveSystem.UnitType

        grids.Add(Me._indoorunitsC1FlexGrid)
        grids.Add(Me._indoorunits2C1FlexGrid)
        grids.Add(Me._indoorunits3C1FlexGrid)
        grids.Add(Me._indoorunits4C1FlexGrid)
        grids.Add(Me._indoorunits5C1FlexGrid)
        grids.Add(Me._indoorunits6C1FlexGrid)
        grids.Add(Me._indoorunits7C1FlexGrid)
        grids.Add(Me._indoorunits8C1FlexGrid)

        Dim estyle As C1.Win.C1FlexGrid.CellStyle
        For Each grid As C1FlexGrid In grids
            grid.Cols(0).Width = 10
            grid.Cols(2).Width = 62
            HighDpiInitialize.InitFlexGrid(grid)
            grid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
            ' Each C1FlexGrid owns its own Styles collection, so the "Ellipsis" style is added
            ' once per grid and then assigned to every column, which trims overflowing text with
            ' an ellipsis.
            estyle = grid.Styles.Add("Ellipsis")
            estyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            For j As Integer = 0 To grid.Cols.Count - 1
                ' Together with AllowResizingEnum.Columns, this lets the user resize only column
                ' 2; every other column keeps its width.
                grid.Cols(j).AllowResizing = (j = 2)
                grid.Cols(j).Style = estyle
            Next

            ' All eight grids share one set of handlers, so each handler gets the raising grid as
            ' sender rather than a fixed field.
            AddHandler grid.AfterScroll, AddressOf Me.grid_Scrolled
            AddHandler grid.BeforeEdit, AddressOf _indoorunitsC1FlexGrid_BeforeEdit
            AddHandler grid.BeforeScroll, AddressOf _indoorunitsC1FlexGrid_BeforeScroll
            AddHandler grid.CellChanged, New RowColEventHandler(AddressOf Me.C1FlexGrid3_CellChanged)
            AddHandler grid.KeyDown, AddressOf Me._indoorunitsC1FlexGrid_KeyDown
            AddHandler grid.KeyDownEdit, AddressOf _indoorunitsC1FlexGrid_KeyDownEdit
            AddHandler grid.Leave, AddressOf Me._indoorunitsC1FlexGrid_Leave
            AddHandler grid.RowColChange, AddressOf Me._indoorunitsC1FlexGrid_RowColChange
            AddHandler grid.MouseEnterCell, AddressOf Me._grid_MouseEnterCell
            AddHandler grid.ValidateEdit, AddressOf _grid_ValidateEdit
        Next

        'Gridの幅を計算し設定する
        _widthIndoorUnitsWidth = 5 + SystemInformation.VerticalScrollBarWidth

        ' Columns 0 to 4 add their real widths, and each later column adds _widthCapacity instead.
        ' For example, with a 17 px scroll bar, columns 0 to 4 totalling 300 and two capacity
        ' columns at 80, the width is 5 + 17 + 300 + 160 = 482.
        For Each gridColumn As Column In grids(0).Cols
            If gridColumn.Index < 5 Then
                _widthIndoorUnitsWidth += gridColumn.Width
            Else
                _widthIndoorUnitsWidth += _widthCapacity
            End If
        Next

        ' Removes tabs 2 to 8 and disables their grids; setVisibleTabPage(grid, True) adds a page
        ' back later, appended after the pages already present.
        setVisibleTabPage(_indoorunits2C1FlexGrid, False)
        setVisibleTabPage(_indoorunits3C1FlexGrid, False)
        setVisibleTabPage(_indoorunits4C1FlexGrid, False)
        setVisibleTabPage(_indoorunits5C1FlexGrid, False)
        setVisibleTabPage(_indoorunits6C1FlexGrid, False)
        setVisibleTabPage(_indoorunits7C1FlexGrid, False)
        setVisibleTabPage(_indoorunits8C1FlexGrid, False)

        ' Each label becomes its localized text followed by the long name of the configured length
        ' unit in parentheses.
        _autoFarthestLabel.Text = Me.getString("D0029F0006") + "(" + UnitSetting.PhysicalUnitLongText(_unitSet.GetUnitType(PhysicalUnitType.Length)) + ")"
        _manualMainLabel.Text = Me.getString("D0029F0008") + "(" + UnitSetting.PhysicalUnitLongText(_unitSet.GetUnitType(PhysicalUnitType.Length)) + ")"
        _manualBranchingLabel.Text = Me.getString("D0029F0009") + "(" + UnitSetting.PhysicalUnitLongText(_unitSet.GetUnitType(PhysicalUnitType.Length)) + ")"
        _manualIndoorunitLabel.Text = Me.getString("D0029F0010") + "(" + UnitSetting.PhysicalUnitLongText(_unitSet.GetUnitType(PhysicalUnitType.Length)) + ")"

        ' Only NumericUpDown controls that are direct children of the pipe-length group box get
        ' the Leave handler; controls nested in inner containers are not reached.
        For Each itm As Object In Me._pipeLengthGroupBox.Controls
            If TypeOf itm Is NumericUpDown Then
                AddHandler DirectCast(itm, NumericUpDown).Leave, AddressOf Me.NumericUD_Leave
            End If
        Next

        AddHandler _unitPerRowNumericUpDown.Leave, AddressOf Me.NumericUD_Leave

        ' Runs last, after the grids, styles and handlers above are in place.
        InitializeDialog()
    End Sub

    ''' <summary>
    ''' Initialize indoorunit shape.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubLoadData()

        Dim originPoint As SdoPoint = Nothing
        Dim x As Integer = 0
        Dim y As Integer = 0
        For Each targetSystem As TubingSystem In Me._document.TubingSystems
            If targetSystem.SystemDivision Is Nothing Then
                Continue For
            End If

            ' Each system's origin is at X 100 and Y = CanvasBlockCount_Y * 200 - 100; for
            ' example, a block count of 3 gives (100, 500).
            originPoint = New SdoPoint(100, targetSystem.CanvasBlockCount_Y * 200 - 100)
            ''(1)外形図の設置
            If targetSystem.OutdoorUnits.Any Then
                Dim master As OutdoorUnit = targetSystem.OutdoorUnits.Typical
                If master.Shape Is Nothing Then
                    Dim externalFigure As Boolean = targetSystem.SdoPage.Shapes.Where(Function(x1 As SdoShape)
                                                                                          Dim t = TryCast(x1.Tag, FixedOutdoorUnit)
                                                                                          Return t Is master
                                                                                      End Function).Any
                    Dim ofoutdoor As FixedOutdoorUnit = targetSystem.GetSystemOuMaster()
                    ' Continue For also skips the indoor-unit placement below for this system, so
                    ' its indoor units stay without shapes.
                    If ofoutdoor Is Nothing OrElse targetSystem.MainTube Is Nothing Then
                        Continue For
                    End If
                    Dim startPoint As SdoPoint = DirectCast(targetSystem.MainTube.Shape, SdoShape).Vertexes.Item.First()
                    Dim imageName As String = ofoutdoor.ImageViewName(_document.Properties.ShowTopView)
                    ' The outdoor unit image is placed exactly at the system origin, and its Tag
                    ' points back to the unit so later lookups can go from shape to model.
                    Dim sdoImageShape As SdoImageShape = targetSystem.SpgAddSdoImageShape(targetSystem.SdoPage.Shapes, originPoint, imageName, ObjectTypeKeys.室外機, ReservedLayerKeys.FixedOutdoorunit, False)
                    sdoImageShape.Tag = master
                    master.Shape = sdoImageShape
                    sdoImageShape.Refresh()
                End If
            End If

            x = 1
            ' The layout cursor restarts for each system; 3-way systems start on row 2 instead of
            ' row 1.
            y = If(targetSystem.SystemDivision.Is3way, 2, 1)

            For Each iu As IndoorUnit In targetSystem.IndoorUnits
                If iu.Shape Is Nothing Then

                    Dim imageName As String = iu.Master(False).ImageViewName(_document.Properties.ShowTopView)
                    ' When the master has no image name, the division's image is used instead.
                    ' With neither, the unit gets no shape and the cursor does not advance.
                    If imageName.Length <= 0 Then
                        If Not iu.MasterDivision Is Nothing Then
                            imageName = iu.MasterDivision.ImageViewName(_document.Properties.ShowTopView)
                        Else
                            'UndefinedIITypeCode
                            Continue For
                        End If
                    End If
                    ' Units sit 200 units apart in both directions. With origin (100, 500), x = 1
                    ' and y = 1, the shape goes at (300, 300), and higher rows move up the page.
                    Dim newLocation = New SdoPoint(originPoint.X + 200 * x, originPoint.Y - 200 * y)
                    Dim sdoImageShape As SdoImageShape = targetSystem.SpgAddSdoImageShape(targetSystem.SdoPage.Shapes, newLocation, imageName, ObjectTypeKeys.室内機, ReservedLayerKeys.FixedIndoorunit, False)
                    sdoImageShape.Tag = iu
                    iu.Shape = sdoImageShape
                    sdoImageShape.Refresh()

                    ' After UnitPerLow units the cursor wraps to x = 1. 3-way systems step y by 2,
                    ' leaving an empty row between unit rows; for example, with UnitPerLow = 4 the
                    ' fifth unit starts the next row.
                    If targetSystem.SystemDivision.Is3way Then
                        If x Mod targetSystem.UnitPerLow = 0 Then
                            y += 2
                            x = 1
                        Else
                            x += 1
                        End If
                    Else
                        If x Mod targetSystem.UnitPerLow = 0 Then
                            y += 1
                            x = 1
                        Else
                            x += 1
                        End If
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' setVisibleTabPage
    ''' </summary>
    ''' <param name="grid"></param>
    ''' <param name="visible"></param>
    ''' <remarks></remarks>
    Private Sub setVisibleTabPage(ByVal grid As C1FlexGrid, ByVal visible As Boolean)
        ' Does nothing unless the grid sits directly on a TabPage.
        Dim page As TabPage = TryCast(grid.Parent, TabPage)
        If page Is Nothing Then
            Return
        End If
        ' The Contains check makes repeated show or hide calls harmless. Because Add appends, the
        ' visible tab order follows the order in which pages are shown.
        Dim contains As Boolean = Me._seriesTabControl.TabPages.Contains(page)
        If visible Then
            If Not contains Then
                Me._seriesTabControl.TabPages.Add(page)
            End If
            grid.Enabled = True
        Else
            If contains Then
                Me._seriesTabControl.TabPages.Remove(page)
            End If
            grid.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' setTabPageText
    ''' </summary>
    ''' <param name="grid"></param>
    ''' <param name="rankKeyValues"></param>
    ''' <remarks></remarks>
    Private Sub setTabPageText(ByVal grid As C1FlexGrid, ByVal rankKeyValues As List(Of KeyValuePair(Of Integer, Decimal)), Optional ByVal isSpecialGrid As Boolean = False)
        Dim page As TabPage = TryCast(grid.Parent, TabPage)
        If page Is Nothing Then
            Return
        End If
        Dim tabText As String = String.Empty

        Dim specialKits As String = String.Empty
        If isSpecialGrid Then
            specialKits = "Dx Kits "
        End If

        ' Produces text such as "1.5 to 5 HP", or "Dx Kits 1.5 to 5 HP" for the special grid.
        ' Enumerable.Min throws on an empty list, so rankKeyValues must hold at least one item.
        Dim tabTextFormat As String = "{0}{1} to {2} HP"

        tabText = String.Format(tabTextFormat, specialKits, rankKeyValues.Min(Function(item) item.Value), rankKeyValues.Max(Function(item) item.Value))

        page.Text = String.Format("{0}", tabText)
    End Sub

    ''' <summary>
    ''' setTabPageText
    ''' </summary>
    ''' <param name="grid"></param>
    ''' <param name="rankKeyValues"></param>
    ''' <remarks></remarks>
    Private Sub setTabPageTextDx(ByVal grid As C1FlexGrid, ByVal rankKeyValues As List(Of KeyValuePair(Of Decimal, Decimal)))
        Dim page As TabPage = TryCast(grid.Parent, TabPage)
        If page Is Nothing Then
            Return
        End If
        Dim tabText As String = String.Empty

        ' Unlike setTabPageText, the Dx variant always adds the prefix and takes decimal keys.
        Dim specialKits As String = "Dx Kits "

        Dim tabTextFormat As String = "{0}{1} to {2} HP"

        tabText = String.Format(tabTextFormat, specialKits, rankKeyValues.Min(Function(item) item.Value), rankKeyValues.Max(Function(item) item.Value))

        page.Text = String.Format("{0}", tabText)
    End Sub

    ''' <summary>
    ''' アクティブなシリーズのグリッドを取得
    ''' </summary>
    Private Function getActiveGrid() As C1FlexGrid
        ' Stays Nothing when the selected tab is none of the eight series pages or no tab is
        ' selected, so callers must handle Nothing.
        Dim Result As C1FlexGrid = Nothing
        If Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage Then
            Result = Me._indoorunitsC1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage2 Then
            Result = Me._indoorunits2C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage3 Then
            Result = Me._indoorunits3C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage4 Then
            Result = Me._indoorunits4C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage5 Then
            Result = Me._indoorunits5C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage6 Then
            Result = Me._indoorunits6C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage7 Then
            Result = Me._indoorunits7C1FlexGrid
        ElseIf Me._seriesTabControl.SelectedTab Is Me._normalIUTabPage8 Then
            Result = Me._indoorunits8C1FlexGrid
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Setup controls under specific mode
    ''' </summary>
    Private Sub SetModeControls()
        ' Quotation-only users lose the Next button entirely; new systems and GMF products hide
        ' the toolstrip; all other cases keep the toolstrip but hide save, save-as and output.
        If RootConstants.IsQuotationOnlyUser Then
            '2D CAD抜きのバージョンの場合 or 見積のみの場合
            _nextButton.Visible = False
            ' The Back button moves into the hidden Next button's place.
            _backButton.Location = _nextButton.Location
        ElseIf Me._isNew OrElse Me._document.ActiveSystem.Product = ProductEnum.GMF Then
            'New作成時は、PipingPatternが必須なのでToolStripは必要無い
            Me.ToolStrip.Visible = False
        Else
            Me._saveButton.Visible = False
            Me._saveAsButton.Visible = False
            Me._outputButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Raises the Load event
    ''' </summary>
    ''' <param name="sender">The event source</param>
    ''' <param name="e">The event arguments</param>
    Private Sub SelectIndoorUnitDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Minimizing Owner requires the dialog to have been shown with an owner form.
        If RootConstants.IsQuotationOnlyUser Then
            Me.Owner.WindowState = FormWindowState.Minimized
        End If
        Me.SetModeControls()

        ' Resize窓
        If _document.TubingSystems.Count > 1 Then
            If _document.TubingSystems.ItemAt(0).IndoorUnits.Count > 0 Then
                Me.Size = _document.AppConfig.GetFormSize(Me)
            End If
        End If

        ' Window state falls back to Normal when no saved state exists; the position is then
        ' fitted to the screen.
        Me.WindowState = _document.AppConfig.GetFormWindowState(Me, FormWindowState.Normal)
        _document.AppConfig.SetFormPosInScreen(Me)


        ' Attached here rather than in the constructor, so CheckedChanged events raised during
        ' initialization are not handled.
        AddHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub _backBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _backButton.Click
        ' Saves with no piping pattern before closing, and the caller sees Abort instead of OK.
        SaveData(PipingPattern.None)
        Me.DialogResult = DialogResult.Abort
        Close()
    End Sub

    Private Sub _nextBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _nextButton.Click
        ' Guards against the click even though SetModeControls already hides the button for these
        ' users.
        If RootConstants.IsQuotationOnlyUser Then
            Exit Sub
        End If

        Dim PipingDialg As New PipingPatternSelectDialog
        PipingDialg.Text = "Solvimex Selection Tool"

        Dim ShowDialog As DialogResult = Nothing
        Dim SelectPattern As PipingPattern = PipingPattern.None

        ShowDialog = PipingDialg.ShowDialog()

        ' On cancel the pattern dialog is only disposed and this dialog stays open unchanged.
        If ShowDialog = DialogResult.OK Then
            SelectPattern = PipingDialg.SelectPattern
            PipingDialg.Dispose()
            ' Saves the currently active system with the chosen pattern before the other systems
            ' are walked.
            SaveData(SelectPattern)

            Dim currentSystem As TubingSystem = _document.ActiveSystem
            Dim HEXpause As Boolean = False
            ' Each Activate call changes _document.ActiveSystem. HEX systems are reloaded and
            ' re-saved in turn; the first one whose outdoor grid Tag is not a FixedOutdoorUnit
            ' stops the loop, and systems saved before it stay saved.
            For Each targetSystem As TubingSystem In Me._systemComboBox.Items
                targetSystem.Activate()
                If _document.ActiveSystem.OperationMode = OperationModeKeys.HEX Then
                    LoadData()
                    If Not _outdoorunitC1FlexGrid.Tag Is Nothing AndAlso TypeOf _outdoorunitC1FlexGrid.Tag Is FixedOutdoorUnit Then
                        SaveData(SelectPattern)
                    Else
                        HEXpause = True
                        Exit For
                    End If
                End If
            Next
            ' Restores the originally active system whether or not the loop stopped early.
            currentSystem.Activate()
            ' A HEX system without a fixed outdoor unit keeps the dialog open with Next disabled
            ' instead of returning OK.
            If HEXpause Then
                _nextButton.Enabled = False
                Exit Sub
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            PipingDialg.Dispose()
        End If
    End Sub

End Class
