' Implements the unit pricing dialog. It lists master items, units and accessories, in a
' C1FlexGrid with one editable price column for the client picked in a combo box, and it imports
' and exports every client's prices through a one-sheet Excel workbook. The constructor loads each
' client's UnitPricingData list into _unitPricingDic and keeps a copy for Cancel. It then turns
' the master lists into GridData rows in _setGridData and fills the grid rows and their prices, in
' that order. Handlers that switch client, filter, search, import, export or open the client
' dialog first call SetPricingData, which writes the visible prices back into the list of the
' client named by _cmbBoxTextSelected; Save then hands the lists to the ClientData objects through
' SaveUnitPricingData. _processMode decides which event handlers react, so code that fills the
' grid or rebinds the combo does not run edit logic, and _styleSetCells records which price cells
' are tinted because they differ from the default price list.
Imports C1.Win.C1FlexGrid
Imports System.Text
Imports System.Collections
Imports System.IO
Imports Belnedex

''' <summary>
''' Window setup comes from initializeWindow and localized text from getString. Resource keys are
''' passed to getString exactly as written here.
''' </summary>
Public Class UnitPricing
    Inherits DialogBaseBase

    '/*-------------------------------------------------------*/
    '/* Class                                                 */
    '/*-------------------------------------------------------*/
    Public Class GridData

        ''' <summary>
        ''' One GridData per grid row. setFlexGrid and SearchText put the same instance into
        ''' Row.UserData, so writing ItemPrice through a row also changes the entry in _setGridData
        ''' that SearchText reads later. DataType decides whether the row appears under the Unit or
        ''' the Accessories filter.
        ''' </summary>
        Public DataType As DataTypes
        ''' <summary>
        ''' ObjectKey and MasterKey together identify the UnitPricingData entry that holds this
        ''' row's price. GetPrice, SetPricingData and getDefaultPrice all match on this pair and
        ''' nothing else.
        ''' </summary>
        Public ObjectKey As GlobalModule.UnitPriceObjectKeys
        Public MasterKey As String
        ''' <summary>
        ''' ModelNumber is never blank, because SetUnitData and SetOptionData skip master items
        ''' whose model text is null or whitespace. SearchText depends on this when it calls IndexOf
        ''' on it without a null check.
        ''' </summary>
        Public ModelNumber As String
        Public Type As String
        Public Description As String
        ''' <summary>
        ''' Holds the price already formatted with _format. For example, 1234.5 becomes 1,234.50
        ''' with two currency decimals under a culture that groups with commas. SearchText therefore
        ''' matches typed text against the displayed form and turns it back into a number with CDec.
        ''' </summary>
        Public ItemPrice As String
        ''' <summary>
        ''' Left at None except on the second row that SetUnitData adds for an outdoor unit with an
        ''' anti-corrosion model name. That row reads and writes antiCorrosionPrice of the same
        ''' UnitPricingData entry instead of price.
        ''' </summary>
        Public AntiCorrosionType As AntiCorrosionTypes

    End Class
    ''' <summary>
    ''' A Control subclass that never draws itself. It owns a separate top-level Form: the
    ''' constructor shows that form at once, Progress moves its bar, and SetComplete hides and
    ''' disposes all of it.
    ''' </summary>
    Private Class WaitProgressWindow
        Inherits System.Windows.Forms.Control

        '/*-------------------------------------------------------*/
        '/* Field                                                 */
        '/*-------------------------------------------------------*/
        Private _maxValue As Integer = 0
        ''' <summary>
        ''' The window, bar and label below are created together in the constructor and released
        ''' together in SetComplete. After SetComplete none of them exists.
        ''' </summary>
        Private _window As Form = Nothing
        Private _progressBar As ProgressBar = Nothing
        Private _lblProcessing As Label = Nothing
        Private _msgLabel As Label = Nothing
        Private _resUtil As MultiLanguageUtility.ResourceUtility = Nothing
        ''' <summary>
        ''' Initial label text, replaced only when Progress receives a non-empty message.
        ''' </summary>
        Private Const _defaultMsg As String = "Please wait for a moment"

        ''' <summary>
        ''' Resource key for the window caption. It is looked up through _resUtil and shown with an
        ''' ellipsis appended.
        ''' </summary>
        Private Const msgProcessing As String = "D0002F0010"
        Private Const msgDone As String = "D0010M0000"

        ''' <summary>
        ''' Kept apart from the bar's Maximum: the constructor sets only the bar. SetComplete moves
        ''' the bar to this value, which stays 0 until the property is set.
        ''' </summary>
        Public Property MaxValue() As Integer
            Get
                Return Me._maxValue
            End Get
            Set(ByVal value As Integer)
                Me._maxValue = value
            End Set
        End Property

        ''' <summary>
        ''' Builds and shows the window straight away, so callers need no separate show call. The
        ''' bar runs from 0 to maxValue.
        ''' </summary>
        Public Sub New(ByVal maxValue As Integer)

            _resUtil = MultiLanguageUtility.ResourceUtility.GetInstance

            '         //** 処理中フォーム作成****
            Dim backColor As Color = Color.White
            Dim foreColor As Color = Color.Black

            _window = New Form
            ' With no parent the form is a top-level window of its own, centred on the screen
            ' rather than on any owner.
            _window.Parent = Nothing
            _window.AutoSize = False
            _window.ControlBox = False
            _window.WindowState = FormWindowState.Normal
            _window.Text = _resUtil.GetString(msgProcessing) + "..."
            ' A fixed 400 by 110 pixel dialog with 10 pixel padding leaves room for one label line
            ' above the bar. FixedDialog keeps the user from resizing it.
            _window.Size = New System.Drawing.Size(400, 110)
            _window.Padding = New System.Windows.Forms.Padding(10, 10, 10, 10)
            _window.StartPosition = FormStartPosition.CenterScreen
            _window.FormBorderStyle = FormBorderStyle.FixedDialog
            _window.Font = New Font("Arial", 9)
            _window.BackColor = backColor
            _window.ForeColor = foreColor
            _window.BringToFront()
            ' The form is shown before its children are added. The DoShow call at the end of the
            ' constructor repaints it with the bar and label in place.
            _window.Show()

            _progressBar = New ProgressBar
            _progressBar.Parent = _window
            _progressBar.Dock = DockStyle.Bottom
            _progressBar.Minimum = 0
            ' Progress must keep its value between 0 and this maximum, because ProgressBar throws
            ' for values outside Minimum..Maximum.
            _progressBar.Maximum = maxValue
            _progressBar.Value = 0
            _progressBar.Style = ProgressBarStyle.Continuous
            _progressBar.Show()

            _msgLabel = New System.Windows.Forms.Label()
            _msgLabel.Parent = _window
            _msgLabel.Margin = New System.Windows.Forms.Padding(0, 10, 0, 0)
            _msgLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
            ' The label gets a clone of the form's font, so disposing the label later does not
            ' dispose the Font object the form still uses.
            _msgLabel.Font = CType(_window.Font.Clone, System.Drawing.Font)    '        //フォント
            _msgLabel.BackColor = _window.BackColor                            '        //背景色
            _msgLabel.ForeColor = _window.ForeColor                            '        //文字の色

            '// Misceラベル（テロップ）

            _msgLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft    '//左：左上　左：中央　左：下　  中：左上　中：中央　中：下
            '                                                                   //右：左上　右：中央　右：下

            _msgLabel.Text = _defaultMsg
            _msgLabel.AutoSize = True                                          '//自動サイズ・・・最小の高さを設定するため。
            ' Docked to the top, so the label sits above the bar docked to the bottom, inside the
            ' form's padding.
            _msgLabel.Dock = DockStyle.Top

            _msgLabel.Show()

            Me.DoShow()
        End Sub
        ''' <summary>
        ''' Control.Refresh repaints at once instead of queuing the paint. Refreshing the form and
        ''' then each child shows the new state without waiting for the message loop.
        ''' </summary>
        Public Sub DoRefresh()

            Me._window.Refresh()

            For Each widget As Object In Me._window.Controls

                Dim widgetControl As Control = Nothing

                '// Is ：型比較演算子
                If (TypeOf widget Is Control) = True Then
                    '// CType ：インライン型キャスト。
                    widgetControl = CType(widget, Control)
                End If
                If Not (widgetControl Is Nothing) Then
                    widgetControl.Refresh()
                End If

            Next
        End Sub
        ''' <summary>
        ''' Repaints first and then shows, so a form hidden by DoHide reappears with current
        ''' contents.
        ''' </summary>
        Public Sub DoShow()

            DoRefresh()

            Me._window.Show()

        End Sub
        Public Sub DoHide()

            Me._window.Hide()

        End Sub

        ''' <summary>
        ''' Sets the bar to progressValue and repaints it. For example, Progress(30, "Reading") on a
        ''' bar built with maxValue 100 fills it by 30 percent and replaces the label text.
        ''' </summary>
        Public Overloads Sub Progress(ByVal progressValue As Integer, Optional ByVal msg As String = "")

            Me._progressBar.Value = progressValue
            Me._progressBar.Refresh()

            ' In Visual Basic a Nothing string compares equal to "", so msg <> "" is already False
            ' for Nothing. The label changes only for a real, non-empty message.
            If msg <> "" And msg Is Nothing = False Then
                Me._msgLabel.Text = msg
                Me._msgLabel.Refresh()
            End If

        End Sub

        ''' <summary>
        ''' Fills the bar to MaxValue, repaints and hides the form, then disposes the bar, label and
        ''' form and clears the fields. Any later call on this instance meets Nothing fields and
        ''' fails, so this must be the last call.
        ''' </summary>
        Public Sub SetComplete()
            Me._progressBar.Value = Me._maxValue
            DoRefresh()
            DoHide()

            Me._resUtil = Nothing

            Me._progressBar.Dispose()
            Me._progressBar = Nothing

            Me._msgLabel.Dispose()
            Me._msgLabel = Nothing

            Me._window.Dispose()
            Me._window = Nothing

            MyBase.Finalize()

        End Sub
    End Class

    '/*-------------------------------------------------------*/
    '/* Enum                                                  */
    '/*-------------------------------------------------------*/

    Private Enum ExcelCols
        ''' <summary>
        ''' Column layout of the price workbook. Columns 0 to 4 hold key, object type, model number,
        ''' type and description, and from CompanyStart (5) onward there is one price column per
        ''' client, with client names in row 0.
        ''' </summary>
        Key = 0
        ObjectType
        ModelNumber
        Type
        Description
        CompanyStart
    End Enum

    ''' <summary>
    ''' Grid column order. Several handlers use the literal 3, and PriceDefaultButton_Click uses
    ''' ExcelCols.CompanyStart - 2, for the price column; both equal ItemPrice.
    ''' </summary>
    Private Enum Cols
        ModelNumber = 0
        Type
        Description
        ItemPrice
    End Enum

    ''' <summary>
    ''' CellChanged acts only in ProcessEnd and Searching, the radio handlers only in Searching or
    ''' ProcessEnd, and the combo handler returns in Loading and Transitioned. The remaining values
    ''' therefore mark stretches where code changes the grid or combo and edit handling must stay
    ''' quiet.
    ''' </summary>
    Private Enum ProcessMode
        ProcessEnd = 0
        Loading
        Searching
        SearchEnd
        Filtering
        Transitioned
        ChangingPriceData
    End Enum

    ''' <summary>
    ''' Remembers which filter and search combination JudgeSearchData last chose. ClearSearchResult
    ''' sets it back to None.
    ''' </summary>
    Private Enum SearchPattern
        None = 0
        Normal
        UnitSearch
        AccessorySearch
        FilteringUnit
        FilteringAcce
    End Enum

    ''' <summary>
    ''' getTargetData and setFlexGrid use CType(-1, DataTypes) as an "all types" value, so -1 must
    ''' never become a real member here.
    ''' </summary>
    Public Enum DataTypes
        Unit = 0
        Accessory = 1
    End Enum

    ''' <summary>
    ''' Only None and AntiCorrosion have price fields in this code. For HeavyAntiCorrosion, GetPrice
    ''' yields Nothing, getDefaultPrice yields an empty string and SetPricingData stores nothing.
    ''' </summary>
    Public Enum AntiCorrosionTypes
        None = 0
        AntiCorrosion = 1
        HeavyAntiCorrosion = 2
    End Enum

#Region "変数宣言"
    ''' <summary>
    ''' Every row the grid can show, units first and accessories after, in the order SetUnitData and
    ''' SetOptionData add them. Filters and searches pick rows from this list instead of reading the
    ''' master lists again.
    ''' </summary>
    Private _setGridData As List(Of GridData) = Nothing
    ''' <summary>
    ''' Relative path. ExportButton_Click combines it with Application.StartupPath to find the
    ''' template workbook, which is opened as the base of every export.
    ''' </summary>
    Private _templateFileName As String = System.IO.Path.Combine("ExcelTemplates", "UnitPricingTemplate.xlsx")

    Private Const _extension As String = ".xlsx"
    Private Const _exportFileName As String = "UnitPricing_ExportData"
    ''' <summary>
    ''' Process name passed to RunApplication when the exported file is opened.
    ''' </summary>
    Private Const _excelProcessName As String = "EXCEL"

    ''' <summary>
    ''' Reserved client name for the default price list. LoadClientData always puts it at combo
    ''' index 0, CheckExistDefaultPrice creates it when missing, and highlighting compares every
    ''' other client against it.
    ''' </summary>
    Private Const _defaultUnitPricingName As String = "<default price list>"
    Private Const _unitPricing_DefaultDateFolderName As String = "UnitPricingData"
    Private Const _unitPricing_DefaultDateFileName As String = "UnitPricing_DefaultData.xlsx"

    ''' <summary>
    ''' Supplies the application configuration (clients, currency settings) and the active document.
    ''' ModeLessOpen on it is cleared when the dialog closes.
    ''' </summary>
    Private _root As IDialogArgs = Nothing
    ''' <summary>
    ''' Needed only to produce the piping diameter text shown as the model number of piping rows.
    ''' </summary>
    Private _activeDocument As Object
    ''' <summary>
    ''' Starts in Loading during construction and returns to ProcessEnd when setup is done.
    ''' </summary>
    Private _processMode As ProcessMode = ProcessMode.ProcessEnd

    ''' <summary>
    ''' True when the dialog was opened from the main window. In that case the first price fill
    ''' shows the default list.
    ''' </summary>
    Private _isTransitionFromMain As Boolean = True

    ''' <summary>
    ''' Name of the client whose prices the grid holds right now. SetPricingData writes into this
    ''' client's list, so it must change only after the grid has been saved.
    ''' </summary>
    Private _cmbBoxTextSelected As String = ""
    ''' <summary>
    ''' Live price lists keyed by company name. At load each value is the same List object as
    ''' ClientData.UnitPricing, or a new empty list when that is Nothing.
    ''' </summary>
    Private _unitPricingDic As Dictionary(Of String, List(Of UnitPricingData)) = Nothing
    ''' <summary>
    ''' Snapshot taken at first load, with each list copied into a new List. Adding or replacing
    ''' entries in the live lists does not change what Cancel restores.
    ''' </summary>
    Private _initialUnitPricingData As Dictionary(Of String, List(Of UnitPricingData)) = Nothing
    ''' <summary>
    ''' Price list that ComparePrice measures other clients against. It is refreshed when the
    ''' default client is saved from the grid or imported.
    ''' </summary>
    Private _defaultPriceList As List(Of UnitPricingData) = Nothing
    ''' <summary>
    ''' Combo index to company name, with index 0 always the default price list. Names are added
    ''' once each, in the order they are found.
    ''' </summary>
    Private _cmbBoxViewDic As Dictionary(Of Integer, String) = Nothing

    ''' <summary>
    ''' Working copies of the master catalogues, filled by LoadMasterDatas. They supply the grid
    ''' rows, the export rows and the key checks used during import.
    ''' </summary>
    Private _indoorUnitList As List(Of FixedIndoorUnit) = Nothing
    Private _outdoorUnitList As List(Of FixedOutdoorUnit) = Nothing
    Private _lCDetail_JPList As List(Of FixedLCDetail_JP) = Nothing
    Private _largePACList As List(Of FixedLargePACDetail) = Nothing
    Private _indoorUnitOptionsList As List(Of FixedIndoorUnit_Option) = Nothing
    Private _outdoorUnitOptionsList As List(Of FixedOutdoorUnit_Option) = Nothing
    Private _ventilatorList As List(Of FixedVentilator) = Nothing
    Private _centralControllerList As List(Of FixedCentralController) = Nothing
    Private _remoteControllerList As List(Of FixedRemoteController) = Nothing
    Private _branchList As List(Of FixedBranch) = Nothing
    Private _headerBranchList As List(Of FixedHeaderBranch) = Nothing
    Private _flowSelectorsList As List(Of FixedFlowSelector) = Nothing
    Private _pmvKitList As List(Of FixedPMVKit) = Nothing
    Private _shutoffValveList As List(Of FixedShutoffValve) = Nothing
    Private _ervKitList As List(Of FixedERVKit) = Nothing
    Private _dxKitDetailList As List(Of FixedDXKit_Detail) = Nothing
    Private _leakDetectorIFList As List(Of FixedLeakDetectorIF) = Nothing
    Private _pipingDiameters As SortedDictionary(Of Integer, FixedPiping_Diameter) = Nothing

    ''' <summary>
    ''' Text shown in the Type column for large PAC rows, both in the grid and in the exported
    ''' sheet.
    ''' </summary>
    Private Const _custom_SetNumber_Type As String = "Set Number"

    Private _setGridDataAll As Dictionary(Of Integer, GridData) = Nothing
    Private _setGridDataUnit As Dictionary(Of Integer, GridData) = Nothing
    Private _setGridDataAcce As Dictionary(Of Integer, GridData) = Nothing

    ''' <summary>
    ''' Input and output of JudgeSearchData. It only records the last transition and never changes
    ''' which rows are returned.
    ''' </summary>
    Private _searchPattern As SearchPattern = SearchPattern.None

    Private Const _zeroPrice As Decimal = 0D
    ''' <summary>
    ''' Number format built from the currency decimal setting, e.g. "#,0.00" for two decimals or
    ''' "#,0." for none. It is used both to display prices and to round them when they are edited.
    ''' </summary>
    Private _format As String = ""
    ''' <summary>
    ''' Grid style named "differentPrice" that tints a price cell that differs from the default
    ''' price.
    ''' </summary>
    Private _style As CellStyle = Nothing
    ''' <summary>
    ''' Row indexes whose price cell carries _style. The indexes stay valid only while the rows keep
    ''' their positions, so every grid rebuild clears this list.
    ''' </summary>
    Private _styleSetCells As List(Of Integer)

    Private _color As Color = Color.PaleTurquoise
    ''' <summary>
    ''' Set after the first "invalid value" message during an import, so one import shows that
    ''' message at most once.
    ''' </summary>
    Private _isShowMessage As Boolean = False

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' Setup must run in this order: client lists, then the combo that lists their names, then unit
    ''' rows and accessory rows, which SetOptionData appends to the list SetUnitData creates, then
    ''' grid rows, then prices, which need the rows' GridData.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, Optional selectClientName As String = "", Optional isMainWindow As Boolean = True)
        MyBase.New()

        'ダイアログの基本設定
        '/*-------------------------------------------------------*/
        '/* フォームをデザイナーから作成した場合                      */
        '/*-------------------------------------------------------*/
        InitializeComponent()

        Me.initializeWindow(Me)

        Me._root = root

        ' Loading is set before any data is bound, so combo and radio events raised during setup
        ' return early and CellChanged ignores the initial price writes.
        Me._processMode = ProcessMode.Loading

        '****************************************
        '  Transition:メインウィンドウ→本画面 TRUE
        '             本画面  → メインウィンドウ  FALSE
        '****************************************
        Me._isTransitionFromMain = isMainWindow

        ' Only when opened from the main window does the dialog get a taskbar button and a
        ' minimize box; the designer turns the minimize box off. Set before the window exists:
        ' under Mono a taskbar change on the shown dialog recreates its window and leaves the old
        ' one behind, which fails the next dialog opened.
        If Me._isTransitionFromMain Then
            Me.ShowInTaskbar = True         '//タスクバーに表示
            Me.MinimizeBox = True           '//最小化ボタンの表示
        End If

        ' Kept for GetDiameterText, which formats piping diameters for this document.
        Me._activeDocument = Me._root.ActiveDocument

        ' With CurrencyDecimal 2 this builds "#,0.00", so 1234.5 displays as 1,234.50; with 0 it
        ' builds "#,0.", which shows whole numbers only.
        Me._format = "#,0." + New String("0"c, _root.AppConfig.UnitSetting.CurrencyDecimal)
        ' The named style is created once per dialog and reused for every differing price cell.
        Me._style = _priceFlexGrid.Styles.Add("differentPrice")
        Me._style.BackColor = _color

        ' A name given here only preselects a client if SetCmbBoxData finds it among the loaded
        ' clients; otherwise the default list is selected.
        If selectClientName.Length > 0 Then
            Me._cmbBoxTextSelected = selectClientName
        End If

        Me.Text = Me.getString("D0026F0000")
        Me._priceFlexGrid.Cols(Cols.ModelNumber).Caption = Me.getString("D0026F0012")
        Me._priceFlexGrid.Cols(Cols.Type).Caption = Me.getString("D0026F0013")
        Me._priceFlexGrid.Cols(Cols.Description).Caption = Me.getString("D0026F0014")
        ' The price header gets the configured currency unit in brackets, built by
        ' CurrencyUnitBracketedText with " ( " and " ) ".
        Me._priceFlexGrid.Cols(Cols.ItemPrice).Caption = Me.getString("D0026F0015") + Me._root.AppConfig.UnitSetting.CurrencyUnitBracketedText(" ( ", " ) ")
        Me.colorSampleLabel.BackColor = Me._color

        HighDpiInitialize.InitFlexGrid(Me._priceFlexGrid)

        Me._showAllRadioButton.Select()

        'マスターデータのリストを作成
        LoadClientData()

        'コンボボックスのデータセット
        SetCmbBoxData()

        'ユニットデータセット
        SetUnitData()

        'アクセサリデータセット
        SetOptionData()

        ' With no argument every row in _setGridData is shown, matching the Show All button
        ' selected above.
        setFlexGrid()

        '価格列の情報セット
        SetPriceColumn(selectClientName)

        ' From here on the edit, filter and search handlers are active.
        Me._processMode = ProcessMode.ProcessEnd

    End Sub

#End Region

#Region "イベント"

    ''' <summary>
    ''' Saves the grid into the previously selected client, recomputes every row's formatted price
    ''' for the new client, and redraws through SearchText, which honours both the search text and
    ''' the radio filter.
    ''' </summary>
    Private Sub ClientComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _clientComboBox.SelectedIndexChanged

        ' Returns while loading and while returning from the client dialog, when rebinding the
        ' combo raises this event without a user choice.
        If Me._processMode = ProcessMode.Loading OrElse Me._processMode = ProcessMode.Transitioned Then Return
        ' Must run before _cmbBoxTextSelected changes: it writes the grid's current prices into
        ' the client still named there, which is the one being left.
        Me.SetPricingData()

        Cursor = Cursors.WaitCursor

        If Me._unitPricingDic Is Nothing = False Then
            ' Fills GridData.ItemPrice for all rows from the new client's list. SearchText shows
            ' those strings, including when the search box is empty.
            SetGridDataAll(Me._clientComboBox.SelectedValue)

            SearchText()

        End If

        '**********************************
        ' コンボボックスの新しい選択データセット
        '**********************************
        Me._cmbBoxTextSelected = Me._clientComboBox.SelectedValue

        ' With an empty search box SearchText has shown the whole filtered set, so the dialog is
        ' back to plain editing; otherwise it stays in search mode.
        If String.IsNullOrEmpty(Me._searchTextBox.Text) Then
            Me._processMode = ProcessMode.ProcessEnd
        Else
            Me._processMode = ProcessMode.Searching
        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being checked, so only
    ''' the checked button does any work.
    ''' </summary>
    Private Sub ShowAllButton_CheckedChanged(sender As Object, e As EventArgs) Handles _showAllRadioButton.CheckedChanged

        If Me._showAllRadioButton.Checked = True Then

            ' During a search the grid is saved and the search is run again; JudgeSearchData then
            ' picks all rows because Show All is now checked.
            If Me._processMode = ProcessMode.Searching Then
                Me.SetPricingData()
                SearchText()
            End If

            ' Outside a search the grid is saved, rebuilt with every row and repriced for the
            ' selected client. Transitioned matches neither branch, so ClientDBButton_Click can
            ' switch radios without triggering a rebuild.
            If Me._processMode = ProcessMode.ProcessEnd Then

                Me.SetPricingData()

                Me._priceFlexGrid.BeginUpdate()

                Try
                    ' Removes the data rows below the fixed rows. With one fixed row and Count 10
                    ' it removes the 9 rows starting at index 1.
                    Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
                    ' Row indexes in the list no longer point at tinted cells once the rows are
                    ' gone.
                    Me._styleSetCells.Clear()
                    setFlexGrid()

                    ' SelectedValue can be Nothing while the combo is unbound. In that case
                    ' SetPriceColumn gets an empty name and writes zero prices.
                    If Me._clientComboBox.SelectedValue Is Nothing Then
                        SetPriceColumn("")
                    Else
                        SetPriceColumn(Me._clientComboBox.SelectedValue)
                    End If

                Finally
                    Me._priceFlexGrid.EndUpdate()
                End Try

            End If

            ' Scrolls back to the top-left cell so the rebuilt list starts in view.
            Me._priceFlexGrid.TopRow = 0
            Me._priceFlexGrid.LeftCol = 0
        End If


    End Sub

    ''' <summary>
    ''' Same flow as the Show All handler, but the rebuilt grid holds only Unit rows.
    ''' </summary>
    Private Sub UnitButton_CheckedChanged(sender As Object, e As EventArgs) Handles _unitRadioButton.CheckedChanged


        If Me._unitRadioButton.Checked = True Then

            If Me._processMode = ProcessMode.Searching Then
                Me.SetPricingData()
                SearchText()
            End If

            If Me._processMode = ProcessMode.ProcessEnd Then

                Me.SetPricingData()

                Me._priceFlexGrid.BeginUpdate()

                Try
                    Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
                    Me._styleSetCells.Clear()
                    setFlexGrid(DataTypes.Unit)

                    If Me._clientComboBox.SelectedValue Is Nothing Then
                        SetPriceColumn("")
                    Else
                        SetPriceColumn(Me._clientComboBox.SelectedValue)
                    End If

                Finally
                    Me._priceFlexGrid.EndUpdate()
                End Try


            End If

            Me._priceFlexGrid.TopRow = 0
            Me._priceFlexGrid.LeftCol = 0
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the Show All handler, but the rebuilt grid holds only Accessory rows.
    ''' </summary>
    Private Sub AccessoriesButton_CheckedChanged(sender As Object, e As EventArgs) Handles _accessoriesRadioButton.CheckedChanged

        If Me._accessoriesRadioButton.Checked = True Then

            If Me._processMode = ProcessMode.Searching Then
                Me.SetPricingData()
                SearchText()
            End If

            If Me._processMode = ProcessMode.ProcessEnd Then

                Me.SetPricingData()

                Me._priceFlexGrid.BeginUpdate()

                Try
                    Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
                    Me._styleSetCells.Clear()
                    setFlexGrid(DataTypes.Accessory)

                    If Me._clientComboBox.SelectedValue Is Nothing Then
                        SetPriceColumn("")
                    Else
                        SetPriceColumn(Me._clientComboBox.SelectedValue)
                    End If

                Finally
                    Me._priceFlexGrid.EndUpdate()
                End Try

            End If

            Me._priceFlexGrid.TopRow = 0
            Me._priceFlexGrid.LeftCol = 0
        End If

    End Sub

    ''' <summary>
    ''' Any text starts or refines a search. Emptying the box ends a running search and restores the
    ''' filtered list with fresh prices; emptying it outside a search does nothing beyond scrolling.
    ''' </summary>
    Private Sub SearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles _searchTextBox.TextChanged

        If Me._searchTextBox.Text.Length > 0 Then
            Me._processMode = ProcessMode.Searching
            ' Saves edits before SearchText rebuilds the grid, because the rebuild drops the rows
            ' the prices were typed into.
            Me.SetPricingData()
            SearchText()
        ElseIf Me._searchTextBox.Text.Length = 0 AndAlso Me._processMode = ProcessMode.Searching Then
            Me.SetPricingData()
            ClearSearchResult()
        End If

        Me._priceFlexGrid.TopRow = 0
        Me._priceFlexGrid.LeftCol = 0

    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged, which ends the search through
    ''' SearchTextBox_TextChanged.
    ''' </summary>
    Private Sub ClearButton_Click(sender As Object, e As EventArgs) Handles _clearButton.Click
        Me._searchTextBox.Clear()
    End Sub

    ''' <summary>
    ''' Pushes current edits into the client objects before the client dialog opens, then reloads
    ''' clients and the combo afterwards, since clients may have been added, renamed or removed
    ''' there.
    ''' </summary>
    Private Sub ClientDBButton_Click(sender As Object, e As EventArgs) Handles _clientDbButton.Click

        Me.SetPricingData()
        ' The client dialog works on the ClientData objects, so the grid's prices must already be
        ' stored in them.
        Me.SaveUnitPricingData()

        Dim fm As UserClientData = New UserClientData(Me._root)
        fm.ShowDialog(Me)

        fm.Dispose() : fm = Nothing

        ' Transitioned keeps the combo handler and the radio handlers from acting while the combo
        ' is rebound and Show All is re-selected below. It also makes LoadClientData keep the
        ' first snapshot for Cancel.
        Me._processMode = ProcessMode.Transitioned

        If Me._unitRadioButton.Checked OrElse Me._accessoriesRadioButton.Checked Then
            Me._showAllRadioButton.Checked = True
        End If

        LoadClientData()

        ' The Items collection cannot be changed while a DataSource is bound, and SetCmbBoxData
        ' clears Items before binding again, so the old binding is removed first.
        Me._clientComboBox.DataSource = Nothing
        SetCmbBoxData()

        If String.IsNullOrEmpty(Me._searchTextBox.Text) Then
            Me._priceFlexGrid.BeginUpdate()

            Try
                Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
                Me._styleSetCells.Clear()
                setFlexGrid()

                ' SetCmbBoxData has just reset the stored name to the default list if the previous
                ' client no longer exists.
                If Me._cmbBoxTextSelected.Length = 0 Then
                    SetPriceColumn("")
                Else
                    SetPriceColumn(Me._cmbBoxTextSelected)
                End If

            Finally
                Me._priceFlexGrid.EndUpdate()
            End Try

            ' The grid is rebuilt and priced, so normal editing resumes.
            Me._processMode = ProcessMode.ProcessEnd
        Else
            ' With a search active the grid is rebuilt through SearchText from the GridData prices
            ' instead.
            SearchText()
            Me._processMode = ProcessMode.Searching

        End If

    End Sub

    ''' <summary>
    ''' Puts the default list's price into the current row of the selected client. Nothing happens
    ''' while the default list itself is selected.
    ''' </summary>
    Private Sub PriceDefaultButton_Click(sender As Object, e As EventArgs) Handles _resetPriceButton.Click

        ' SelectedValue is the company name, because the combo binds both its display and value
        ' members to the entry's Key.
        If Me._clientComboBox.SelectedValue.Equals(_defaultUnitPricingName) Then
            Exit Sub
        End If
        Dim itemRow As Row = Me._priceFlexGrid.Rows(Me._priceFlexGrid.Row)
        Dim index As Integer = itemRow.Index
        Dim currentGridData As GridData = CType(itemRow.UserData, GridData)

        ' The tint is removed first; the default price written below matches the default by
        ' definition.
        If Me._styleSetCells.Contains(index) Then
            Me._priceFlexGrid.SetCellStyle(index, 3, CType(Nothing, CellStyle))
            Me._styleSetCells.RemoveAt(Me._styleSetCells.IndexOf(index))
        End If

        Dim defaultPrice As Decimal = 0
        ' A row without a default entry gets 0, and so does a missing default client.
        If Me._unitPricingDic.ContainsKey(_defaultUnitPricingName) Then
            Dim defaultPriceList As List(Of UnitPricingData) = Me._unitPricingDic(_defaultUnitPricingName)
            Dim tmp As Object = Me.GetPrice(defaultPriceList, currentGridData.ObjectKey, currentGridData.MasterKey, currentGridData.AntiCorrosionType)

            If tmp IsNot Nothing Then
                defaultPrice = CDec(tmp.ToString())
            End If

        End If

        ' CompanyStart - 2 is 5 - 2 = 3, the price column. The value written here stays in the
        ' grid until SetPricingData stores it.
        itemRow.Item(ExcelCols.CompanyStart - 2) = defaultPrice

    End Sub

    ''' <summary>
    ''' After a Yes answer, replaces every shown price of the selected client with the default
    ''' list's price; the default list itself is left alone. Stored data changes only when
    ''' SetPricingData next runs.
    ''' </summary>
    Private Sub AllPriceDefaultButton_Click(sender As Object, e As EventArgs) Handles _resetAllButton.Click


        If Me._clientComboBox.SelectedValue.Equals(_defaultUnitPricingName) Then
            Exit Sub
        End If

        Dim result As System.Windows.Forms.DialogResult = MessageBox.Show(Me.getString("D0026M0000"), _
                                                                        Me.Text, _
                                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' defaultPriceFlg True makes SetPriceColumn read the default list and skip tinting, since
        ' every price now equals its default.
        SetPriceColumn(Me._clientComboBox.SelectedValue, True, False)

        Me._priceFlexGrid.TopRow = 0
        Me._priceFlexGrid.LeftCol = 0

    End Sub

    ''' <summary>
    ''' After a Yes answer, sets every shown price to 0, the default list included. Rows whose
    ''' default is not 0 are tinted for any other client.
    ''' </summary>
    Private Sub ZeroALLButton_Click(sender As Object, e As EventArgs) Handles _zeroAllButton.Click
        Dim result As System.Windows.Forms.DialogResult = MessageBox.Show(Me.getString("D0026M0001"), _
                                                                Me.Text, _
                                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' zeroPriceFlg True leaves SetPriceColumn's lookup list empty, so no stored price is read.
        SetPriceColumn(Me._clientComboBox.SelectedValue, False, True)

        Me._priceFlexGrid.TopRow = 0
        Me._priceFlexGrid.LeftCol = 0
    End Sub

    Private Sub PriceFlexGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles _priceFlexGrid.KeyDown
        ' Returning True marks Enter or Tab as handled after IsFocusInNextRow has moved the
        ' cursor; otherwise the grid handles the key itself.
        e.Handled = IsFocusInNextRow(e.KeyCode, e.Shift)
    End Sub

    Private Sub PriceFlexGrid_KeyDownEdit(sender As Object, e As KeyEditEventArgs) Handles _priceFlexGrid.KeyDownEdit
        ' The same handling while a cell editor is open, so Enter or Tab moves within the price
        ' column whether or not the cell is being edited.
        e.Handled = IsFocusInNextRow(e.KeyCode, e.Shift)
    End Sub

    ''' <summary>
    ''' Shows the full cell text as a tooltip over the three text columns (Col &lt;= 2) of data
    ''' rows, where long model names or descriptions may be cut off.
    ''' </summary>
    Private Sub PriceFlexGrid_MouseEnterCell(sender As Object, e As RowColEventArgs) Handles _priceFlexGrid.MouseEnterCell

        If (e.Row >= Me._priceFlexGrid.Rows.Fixed) AndAlso (e.Col <= 2) Then

            If Me._priceFlexGrid(e.Row, e.Col) IsNot Nothing Then
                ' These columns hold the strings set by setFlexGrid or SearchText, so the cast to
                ' String matches what was stored.
                Dim str As String = CType(Me._priceFlexGrid.Item(e.Row, e.Col), String)
                If str.Length > 0 Then
                    Me._toolTip.SetToolTip(Me._priceFlexGrid, str)
                End If
            End If

        End If

    End Sub

    Private Sub PriceFlexGrid_MouseLeaveCell(sender As Object, e As RowColEventArgs) Handles _priceFlexGrid.MouseLeaveCell

        ' An empty tooltip hides the previous cell's text when the pointer leaves the cell.
        Me._toolTip.SetToolTip(Me._priceFlexGrid, "")

    End Sub

    ''' <summary>
    ''' Reacts to user edits of prices: it rounds the typed value to the currency format and, for
    ''' clients other than the default, tints the cell when it differs from the default price.
    ''' </summary>
    Private Sub PriceFlexGrid_CellChanged(sender As Object, e As RowColEventArgs) Handles _priceFlexGrid.CellChanged
        Dim currentRowIndex As Integer = e.Row

        ' Any other mode means code is writing the grid, and those writes must not be rounded or
        ' tinted here.
        If (Me._processMode = ProcessMode.ProcessEnd) OrElse (Me._processMode = ProcessMode.Searching) Then
            ' The price column is read whatever column changed. The cast converts the stored
            ' value, which may be a Decimal or a formatted string, to Decimal.
            Dim value As Decimal = CType(Me._priceFlexGrid.Item(currentRowIndex, 3), Decimal)

            If Me._clientComboBox.SelectedValue.Equals(_defaultUnitPricingName) Then

                ' On the default list the value is only rounded, because there is nothing to
                ' compare against. For example, 12.345 with format "#,0.00" is stored back as
                ' 12.35.
                Me._priceFlexGrid.Item(currentRowIndex, 3) = CDec(value.ToString(_format))

            Else
                If (currentRowIndex >= Me._priceFlexGrid.Rows.Fixed) AndAlso (e.Col = 3) Then

                    ' Any earlier tint is removed so the new value is judged afresh.
                    If Me._styleSetCells.Contains(currentRowIndex) Then
                        Me._priceFlexGrid.SetCellStyle(currentRowIndex, 3, CType(Nothing, CellStyle))
                        Me._styleSetCells.RemoveAt(Me._styleSetCells.IndexOf(currentRowIndex))
                    End If

                    Dim currentGridData As GridData = CType(Me._priceFlexGrid.Rows(currentRowIndex).UserData, GridData)

                    ' ComparePrice returns False only when a default price exists and differs,
                    ' e.g. a default of 1,000.00 and a typed 950 tints the cell.
                    If ComparePrice(currentGridData.ObjectKey, currentGridData.MasterKey, currentGridData.AntiCorrosionType, value) = False Then
                        Me._priceFlexGrid.SetCellStyle(currentRowIndex, 3, Me._style)
                        Me._styleSetCells.Add(currentRowIndex)
                    End If

                    ' Stores the value rounded to the configured decimals, so SetPricingData later
                    ' saves what the user sees.
                    Me._priceFlexGrid.Item(currentRowIndex, 3) = CDec(value.ToString(_format))

                    If Me._priceFlexGrid.Cols(3).Format.Length = 0 Then
                        Me._priceFlexGrid.Cols(3).Format = _format
                    End If

                    ' Sorting is switched off on the price column, since _styleSetCells addresses
                    ' rows by index and reordering rows would separate the tints from their rows.
                    If Me._priceFlexGrid.Cols(3).AllowSorting = True Then
                        Me._priceFlexGrid.Cols(3).AllowSorting = False
                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves current edits, lets the user pick a workbook, imports it into the lists of matching
    ''' clients, and redraws the grid. Cancelling the file dialog leaves the grid untouched.
    ''' </summary>
    Private Sub ImportButton_Click(sender As Object, e As EventArgs) Handles _importButton.Click

        ' Clears the flag so this import can show its "invalid value" message once.
        If Me._isShowMessage = True Then
            Me._isShowMessage = False
        End If

        Me.SetPricingData()

        Dim result As Boolean = False

        Using ofd As OpenFileDialog = New OpenFileDialog()
            ofd.Title = Me.getString("D0001F0027")
            ofd.DefaultExt = _extension
            ofd.Filter = "Excel Files (*.xlsx)|*.xlsx"

            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ExcelImport(ofd.FileName, result)

                ' With reacquisitionFlag True, LoadMasterDatas rebuilds only the lists that are
                ' still Nothing, plus the large PAC list.
                Me.LoadMasterDatas(True)
            Else
                Return
            End If

        End Using

        ' The failure message appears only when the import failed and no per-cell message has
        ' already been shown during it.
        If _isShowMessage = False AndAlso result = False Then
            MessageBox.Show(Me.getString("D0061M0002"), _
                            Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Runs after a successful or failed import alike, so the grid always shows the current
        ' contents of the lists.
        outputDisplay()

    End Sub

    ''' <summary>
    ''' Reads the first sheet of filePath and, for every price column whose header names an existing
    ''' client, replaces that client's whole list with UpdateUnitPricingData's result. A header that
    ''' matches no client is skipped, so no client is created here.
    ''' </summary>
    Private Sub ExcelImport(filePath As String, ByRef result As Boolean)

        'Import
        '<Action>
        'クライアント名が一致不一致によって処理が異なる。

        '　・一致した場合　<値の上書き>
        '　・不一致の場合　<新規追加>

        'クライアントのユニットプライシングについて
        'Excelデータに同一のクライアント名が存在する場合は上書き、
        '存在しない場合は新規追加を行う。

        Me._searchTextBox.Clear()
        ' Clearing the search box may already have saved and redrawn the grid through TextChanged.
        ' These calls make sure edits are stored and the unsearched list is shown before the lists
        ' are replaced.
        Me.SetPricingData()
        Me.ClearSearchResult()

        Me._priceFlexGrid.TopRow = 0
        Me._priceFlexGrid.LeftCol = 0

        ' Makes sure the master lists CheckIsContainsData and CheckisAntiCorrosion search are
        ' present.
        Me.LoadMasterDatas(True)

        ' The workbook is opened from filePath with an empty output name, since this path only
        ' reads it.
        Dim rb As ExBook.EC.ReportBook = New ExBook.EC.ReportBook(filePath, "")

        Try
            rb.Open()

            Dim sheet As ExBook.EC.ExSheet = rb.ExBook.Sheets(0) 'あらかじめシートは一つと決まっている。


            Dim companyName As String = ""

            ' Scans from CompanyStart to the last used column. With PageCols 8 it reads columns 5,
            ' 6 and 7, so three clients.
            For i As Integer = ExcelCols.CompanyStart To sheet.PageCols - 1
                companyName = sheet.GetValueByAddress(0, i).ToString

                ' Keys are copied with ToList because the loop assigns into the dictionary it is
                ' enumerating.
                For Each c In Me._unitPricingDic.Keys.ToList

                    If companyName.Equals(c) Then

                        Me._unitPricingDic(c) = UpdateUnitPricingData(sheet, i, c)
                        Exit For

                    End If

                Next

            Next

            ' Any exception in the loop skips this line. Columns processed before the failure keep
            ' their replaced lists.
            result = True

        Catch ex As Exception
            ' result stays False, so the caller shows the failure message.
            result = False

        Finally
            ' The workbook is closed on both success and failure.
            rb.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the grid with every row, whatever radio button is checked, and prices it for
    ''' _cmbBoxTextSelected. Used after an import.
    ''' </summary>
    Private Sub outputDisplay()

        Me._priceFlexGrid.BeginUpdate()

        Try
            Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
            Me._styleSetCells.Clear()
            setFlexGrid()

            ' The first pass reads the default list without tinting when the default client is
            ' selected. The unconditional second pass below then reprices every row from the
            ' selected client's own list.
            If Me._cmbBoxTextSelected.Equals(_defaultUnitPricingName) = True Then
                SetPriceColumn(Me._cmbBoxTextSelected, True)
            Else
                SetPriceColumn(Me._cmbBoxTextSelected, False)
            End If

            SetPriceColumn(Me._cmbBoxTextSelected, False)

            Me._priceFlexGrid.TopRow = 0
            Me._priceFlexGrid.LeftCol = 0

        Finally
            Me._priceFlexGrid.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Writes every client's prices into a copy of the template and saves it where the user chose.
    ''' It refuses to write when an existing target file cannot be opened for writing or is open
    ''' elsewhere.
    ''' </summary>
    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles _exportButton.Click

        ' Saves grid edits first, so the export includes prices typed but not yet stored.
        Me.SetPricingData()

        Using sfd As SaveFileDialog = New SaveFileDialog()
            sfd.Title = Me.getString("D0033F0007")
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            sfd.FileName = _exportFileName
            sfd.DefaultExt = _extension
            sfd.Filter = "Excel Files (*.xlsx)|*.xlsx"

            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim outputFolderPath As String = Path.GetDirectoryName(sfd.FileName)
                ' The extension is always .xlsx, whatever the user typed, e.g. "prices.txt"
                ' becomes "prices.xlsx".
                Dim outputFileName As String = Path.GetFileNameWithoutExtension(sfd.FileName) & UnitPricing._extension

                Dim reportBookList As List(Of ExBook.EC.ReportBook) = New List(Of ExBook.EC.ReportBook)
                Dim fileNameList As List(Of String) = New List(Of String)

                ' The template from the application folder is the base workbook, and
                ' outputFileName is the name SaveAs gives the result.
                Dim rb1 As ExBook.EC.ReportBook = New ExBook.EC.ReportBook(System.IO.Path.Combine(Application.StartupPath, _templateFileName), outputFileName)

                Dim isWriteReady As Boolean = True

                reportBookList.Add(rb1)
                fileNameList.Add(outputFileName)

                ' Names that already exist in the target folder. The two checks below run only for
                ' these, since a new file has nothing to collide with.
                Dim updateOutputDocumentList As List(Of String) = GetUpdateOutputDocumentList(outputFolderPath, fileNameList)

                If 0 <> reportBookList.Count AndAlso 0 <> updateOutputDocumentList.Count Then

                    '上書きの場合
                    Dim dontWriteOutputDocumentList As List(Of String) = GetDontWriteOutputDocumentList(outputFolderPath, fileNameList)

                    ' Each unwritable name is listed on its own line in quotes after the localized
                    ' warning, and writing is then cancelled.
                    If 0 <> dontWriteOutputDocumentList.Count Then
                        Dim errorMessage As String = Me.getString("D0053M0001") & vbCrLf

                        For Each str As String In dontWriteOutputDocumentList
                            errorMessage = errorMessage & vbCrLf & "'" & str & "'"
                        Next
                        MessageBox.Show(errorMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        isWriteReady = False
                    End If

                End If

                '出力先を開いている場合の処理
                If 0 <> reportBookList.Count AndAlso 0 <> updateOutputDocumentList.Count Then
                    ' A file already open in another program is reported and the export is
                    ' cancelled as well.
                    Dim usingOutputDocumentList As List(Of String) = GetUsingOutputDocumentList(outputFolderPath, fileNameList)
                    If 0 <> usingOutputDocumentList.Count Then
                        Dim errorMessage As String = Me.getString("D0053M0002") & vbCrLf

                        For Each str As String In usingOutputDocumentList
                            errorMessage = errorMessage & vbCrLf & "'" & str & "'"
                        Next
                        MessageBox.Show(errorMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        isWriteReady = False
                    End If
                End If

                ' Both checks run, so the user sees every problem before the export stops.
                If isWriteReady = False Then Return

                Try
                    rb1.Open()

                    Dim sheet As ExBook.EC.ExSheet = rb1.ExBook.Sheets(0) 'あらかじめシートは一つと決まっている。
                    rb1.SetActiveSheetNo(0)
                    sheet.Activate()

                    ' The header row starts with the first client at column Description + 1 = 5,
                    ' which is CompanyStart, where ExcelImport begins reading.
                    Dim row As Integer = ExcelCols.CompanyStart

                    Dim i As Integer = 1
                    ' Clients are written in dictionary key order. The price loops below walk
                    ' Values in the same dictionary, whose order matches Keys, so every price
                    ' lands under its client's name.
                    For Each companyName As String In Me._unitPricingDic.Keys.ToList

                        sheet.SetValueByAddress(0, ExcelCols.Description + i, companyName)
                        i += 1
                    Next

                    ' Data rows start at the grid's fixed row count, e.g. row 1 with one fixed
                    ' row, directly under the header in row 0, where UpdateUnitPricingData starts
                    ' reading.
                    row = Me._priceFlexGrid.Rows.Fixed
                    Dim value As Object = Nothing

                    '屋内機
                    For Each indoorData In Me._indoorUnitList

                        ' Rows are skipped only for hidden items and DX kit indoor units. Unlike
                        ' SetUnitData, a blank model name is not filtered here.
                        If indoorData.HideFlag = True Then Continue For
                        If indoorData.IsDxKit = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, indoorData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Indoorunit)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, indoorData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, indoorData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, indoorData.Division.TypeName)

                        i = 1

                        ' One price per client, from column 5 onward. GetPrice returns Nothing
                        ' when no price is found.
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Indoorunit, indoorData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    ' Kit
                    For Each dxKit In Me._dxKitDetailList

                        ' _dxKitDetailList already holds only entries with ModelInfoFlag set,
                        ' because LoadMasterDatas filters it when loading.
                        If dxKit.ModelInfoFlag = False Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, dxKit.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.DXKit_Details)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, dxKit.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, dxKit.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, dxKit.TypeName)

                        i = 1

                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.DXKit_Details, dxKit.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    ' 換気ユニット
                    For Each ventilatorData In Me._ventilatorList


                        If ventilatorData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, ventilatorData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Ventilator)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, ventilatorData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, ventilatorData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, ventilatorData.Division.TypeName)

                        i = 1

                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Ventilator, ventilatorData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    'ERVKit
                    For Each ervKit In Me._ervKitList


                        If ervKit.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, ervKit.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.ERVKits)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, ervKit.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, ervKit.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, ervKit.Division.TypeName)

                        i = 1

                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.ERVKits, ervKit.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1

                    Next

                    '屋外機
                    For Each outdoorData In Me._outdoorUnitList

                        ' A non-empty anti-corrosion model name means this unit takes two sheet
                        ' rows: the normal model and, directly below it, the anti-corrosion model
                        ' with the same key and object type.
                        Dim antiCorrosionFlag As Boolean = If(outdoorData.ModelName(True) = "", False, True)

                        If outdoorData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, outdoorData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Outdoorunit)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, outdoorData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, outdoorData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, outdoorData.Division.DivisionName)

                        ' The second row repeats key, type and description, so
                        ' CheckisAntiCorrosion can tell the rows apart on import only by their
                        ' model number.
                        If antiCorrosionFlag = True Then

                            sheet.SetValueByAddress(row + 1, ExcelCols.Key, outdoorData.Key)
                            sheet.SetValueByAddress(row + 1, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Outdoorunit)
                            sheet.SetValueByAddress(row + 1, ExcelCols.ModelNumber, outdoorData.ModelName(True))
                            sheet.SetValueByAddress(row + 1, ExcelCols.Type, outdoorData.TypeName)
                            sheet.SetValueByAddress(row + 1, ExcelCols.Description, outdoorData.Division.DivisionName)

                        End If

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Outdoorunit, outdoorData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)

                            If antiCorrosionFlag = True Then

                                ' The anti-corrosion row takes antiCorrosionPrice from the same
                                ' UnitPricingData entry that gives the normal row its price.
                                value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Outdoorunit, outdoorData.Key, AntiCorrosionTypes.AntiCorrosion)
                                sheet.SetValueByAddress((row + 1), ExcelCols.Description + i, value)

                            End If

                            i += 1
                        Next

                        ' Skips past both rows. An outdoor unit at row 7 with an anti-corrosion
                        ' model fills rows 7 and 8, and the next item starts at row 9.
                        row += If(antiCorrosionFlag = True, 2, 1)

                    Next

                    ' 大型機PACModel
                    For Each largePacModel In Me._largePACList

                        If largePacModel.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, largePacModel.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.LargePAC_ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, largePacModel.PACModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, _custom_SetNumber_Type)

                        ' The description is taken from the outdoor unit whose Key equals the PAC
                        ' entry's OutdoorKey. Without a match the description cell is left as the
                        ' template had it.
                        For Each outdoorData In Me._outdoorUnitList
                            If outdoorData.Key = largePacModel.OutdoorKey Then
                                sheet.SetValueByAddress(row, ExcelCols.Description, outdoorData.Division.DivisionName)
                            End If
                        Next

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList


                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.LargePAC_ModelName, largePacModel.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1

                    Next

                    '屋内機オプション品
                    For Each indoorOptionData In Me._indoorUnitOptionsList

                        If indoorOptionData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, indoorOptionData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Indoorunit_Options)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, indoorOptionData.ModelNumber)
                        sheet.SetValueByAddress(row, ExcelCols.Type, indoorOptionData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, indoorOptionData.Name)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Indoorunit_Options, indoorOptionData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1

                    Next

                    '屋外機オプション品
                    For Each outdoorOptionData In Me._outdoorUnitOptionsList
                        If outdoorOptionData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, outdoorOptionData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Outdoorunit_Options)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, outdoorOptionData.ModelNumber)
                        sheet.SetValueByAddress(row, ExcelCols.Type, outdoorOptionData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, outdoorOptionData.Name)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Outdoorunit_Options, outdoorOptionData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    '集中コントローラー
                    For Each centralCtrlData In Me._centralControllerList

                        If centralCtrlData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, centralCtrlData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.CentralControllers)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, centralCtrlData.ModelNumber)
                        sheet.SetValueByAddress(row, ExcelCols.Type, centralCtrlData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, centralCtrlData.Name)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.CentralControllers, centralCtrlData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1

                    Next

                    'リモコン
                    For Each remoteCtrlData In Me._remoteControllerList

                        If remoteCtrlData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, remoteCtrlData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.RemoteControllers)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, remoteCtrlData.ModelNumber)
                        sheet.SetValueByAddress(row, ExcelCols.Type, remoteCtrlData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, remoteCtrlData.Name)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.RemoteControllers, remoteCtrlData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    '分岐ユニット
                    For Each branchData In Me._branchList

                        If branchData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, branchData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Branches)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, branchData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, branchData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, branchData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Branches, branchData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1

                    Next

                    ' ヘッダー分岐管

                    For Each headerBranchData In Me._headerBranchList
                        If headerBranchData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, headerBranchData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.HeaderBranches)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, headerBranchData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, headerBranchData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, headerBranchData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.HeaderBranches, headerBranchData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1

                        Next
                        row += 1
                    Next

                    'フローセレクター
                    For Each flowSelectData In Me._flowSelectorsList

                        If flowSelectData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, flowSelectData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.FlowSelectors)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, flowSelectData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, flowSelectData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, flowSelectData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.FlowSelectors, flowSelectData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next

                        row += 1

                    Next

                    'PMVKits
                    For Each pmvKitsData In Me._pmvKitList

                        If pmvKitsData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, pmvKitsData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.PMVKits)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, pmvKitsData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, pmvKitsData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, pmvKitsData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.PMVKits, pmvKitsData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next

                        row += 1

                    Next

                    'ShutoffValves
                    For Each shutoffVData In Me._shutoffValveList

                        If shutoffVData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, shutoffVData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.ShutoffValves)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, shutoffVData.Model)
                        sheet.SetValueByAddress(row, ExcelCols.Type, shutoffVData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, shutoffVData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.ShutoffValves, shutoffVData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    'リークディディクとIFキット
                    For Each leakDetectorIFData In Me._leakDetectorIFList

                        If leakDetectorIFData.HideFlag = True Then Continue For

                        sheet.SetValueByAddress(row, ExcelCols.Key, leakDetectorIFData.Key)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.LeakDetectorIF)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, leakDetectorIFData.ModelName)
                        sheet.SetValueByAddress(row, ExcelCols.Type, leakDetectorIFData.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, leakDetectorIFData.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.LeakDetectorIF, leakDetectorIFData.Key)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    '配管径
                    For Each pipingData In Me._pipingDiameters

                        ' Piping rows are keyed by the diameter's ID rather than a Key property,
                        ' and CheckIsContainsData checks the same ID on import.
                        sheet.SetValueByAddress(row, ExcelCols.Key, pipingData.Value.ID)
                        sheet.SetValueByAddress(row, ExcelCols.ObjectType, GlobalModule.UnitPriceObjectKeys.Piping_Diameters)
                        sheet.SetValueByAddress(row, ExcelCols.ModelNumber, pipingData.Value.GetDiameterText(Me._activeDocument, False))
                        sheet.SetValueByAddress(row, ExcelCols.Type, pipingData.Value.TypeName)
                        sheet.SetValueByAddress(row, ExcelCols.Description, pipingData.Value.Description)

                        i = 1
                        For Each companyData In Me._unitPricingDic.Values.ToList

                            value = GetPrice(companyData, GlobalModule.UnitPriceObjectKeys.Piping_Diameters, pipingData.Value.ID)
                            sheet.SetValueByAddress(row, ExcelCols.Description + i, value)
                            i += 1
                        Next
                        row += 1

                    Next

                    ' Saves into the chosen folder under the output name given when the ReportBook
                    ' was created.
                    rb1.SaveAs(outputFolderPath)

                    If MessageBox.Show(Me.getString("D0053M0003"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                        Dim oParams As New List(Of String)
                        ' The saved file is opened only if it actually exists at the combined
                        ' path.
                        Dim ooutPutFilePath As String = Path.Combine(outputFolderPath, rb1.GetOutputFileName())

                        If File.Exists(ooutPutFilePath) Then
                            oParams.Add(ooutPutFilePath)
                        End If

                        ' RunApplication returns without doing anything when oParams is empty.
                        RunApplication(Me, oParams, _excelProcessName)

                    End If

                Finally
                    ' The workbook is closed even if writing or saving throws.
                    rb1.Close()
                End Try
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Stores the grid's prices in the selected client, hands all lists to the ClientData objects,
    ''' then closes.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles _saveButton.Click
        Me.SetPricingData()
        Me.SaveUnitPricingData()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Discards the session: the live dictionary is emptied, the snapshot taken at first load is
    ''' handed back to the clients, and the dialog closes.
    ''' </summary>
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        If Me._unitPricingDic IsNot Nothing Then
            Me._unitPricingDic.Clear()
        End If
        ' isSetInitialData True makes SaveUnitPricingData use _initialUnitPricingData instead of
        ' the emptied live dictionary.
        Me.SaveUnitPricingData(True)

        Me.Close()
    End Sub

    Private Sub MeClose(sender As Object, e As System.EventArgs) Handles Me.Closed
        ' Clears the owner's modeless flag on every close path, Save, Cancel or the window's close
        ' box alike.
        Me._root.ModeLessOpen = False
    End Sub

#End Region

#Region "内部処理"

#Region "データ格納関連"

    'DB・・・クライアントデータ

    ''' <summary>
    ''' 登録されたクライアント情報を取得し、取得データから辞書を作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadClientData()
        ' Rebuilds _unitPricingDic and the combo entries from the configured clients. The Cancel
        ' snapshot is taken only on the first load, not when returning from the client dialog.
        Dim saveInitializeData As Boolean = True

        Me._unitPricingDic = New Dictionary(Of String, List(Of UnitPricingData))
        Me._cmbBoxViewDic = New Dictionary(Of Integer, String)

        '****************************************************************
        ' 初期設定クライアントデータの保存 
        ' (ダイアログ遷移までのクライアントデータを保存：起動後遷移時には除外)
        '****************************************************************
        If Me._processMode = ProcessMode.Transitioned Then
            ' Returning from the client dialog keeps the first snapshot, so Cancel still restores
            ' the state the dialog opened with.
            saveInitializeData = False
        Else
            Me._initialUnitPricingData = New Dictionary(Of String, List(Of UnitPricingData))
        End If

        ' Runs first so the default client is already in UserClientDict and gets a list in the
        ' loop below, and so _defaultPriceList is set before any comparison.
        CheckExistDefaultPrice()
        ' Index 0 of the combo always holds the default list. The ContainsValue check below keeps
        ' it from being added twice.
        Me._cmbBoxViewDic.Add(0, _defaultUnitPricingName)

        For Each client As ClientData In Me._root.AppConfig.UserClientData.UserClientDict.Keys

            Dim priceData As List(Of UnitPricingData) = Nothing

            If client.UnitPricing Is Nothing = True Then
                priceData = New List(Of UnitPricingData)
            Else
                ' The client's own list is used, not a copy, so SetPricingData changes it
                ' directly; Cancel undoes this through the snapshot.
                priceData = client.UnitPricing
            End If

            ' Clients with a repeated company name keep only the first one's list.
            If Me._unitPricingDic.ContainsKey(client.CompanyName) = False Then
                Dim companyName As String = client.CompanyName
                Me._unitPricingDic.Add(companyName, priceData)

                If saveInitializeData = True Then
                    ' The snapshot holds a new List with the same items, so later additions or
                    ' replacements in the live list leave it unchanged.
                    Dim initialData As List(Of UnitPricingData) = New List(Of UnitPricingData)
                    For Each i In priceData
                        initialData.Add(i)
                    Next
                    Me._initialUnitPricingData.Add(companyName, initialData)
                End If
            End If

            If Me._cmbBoxViewDic.ContainsValue(client.CompanyName) = False Then
                ' The next index is the current count, e.g. the default at 0 and two clients give
                ' indexes 1 and 2.
                Me._cmbBoxViewDic.Add(Me._cmbBoxViewDic.Count, client.CompanyName)
            End If

        Next

    End Sub

    ''' <summary>
    ''' <default price list>がマスタ上に存在するかの確認
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckExistDefaultPrice()

        ' Finds the default client and points _defaultPriceList at its list, giving it an empty
        ' list when it has none. If no such client exists, one is created and added to the
        ' configuration.
        Dim checkFlag As Boolean = False

        Dim userClientDic As Dictionary(Of ClientData, Integer) = Me._root.AppConfig.UserClientData.UserClientDict

        For Each clientData As ClientData In userClientDic.Keys
            ' A match on the reserved company name decides whether the default client exists.
            If clientData.CompanyName.Equals(_defaultUnitPricingName) Then
                Me._defaultPriceList = clientData.UnitPricing
                If Me._defaultPriceList Is Nothing = True Then
                    Me._defaultPriceList = New List(Of UnitPricingData)
                End If
                checkFlag = True
            End If
        Next

        If checkFlag = False Then
            Dim newDic As Dictionary(Of ClientData, Integer) = New Dictionary(Of ClientData, Integer)
            Dim newData As ClientData = New ClientData

            newData.CompanyName = _defaultUnitPricingName
            Dim countryCollection As New UserClientData.CountryCollectionClass
            newData.Country = countryCollection.Items.GetKey(0)
            newData.Country = ""
            newData.UnitPricing = New List(Of UnitPricingData)
            ' userClientDic and UserClientDict are the same dictionary, so the new client's value
            ' is the count before it is added, e.g. 3 when three clients exist.
            Me._root.AppConfig.UserClientData.UserClientDict.Add(newData, userClientDic.Count)
            ' The new client and _defaultPriceList share one list, so prices saved for the default
            ' client appear in comparisons at once.
            Me._defaultPriceList = newData.UnitPricing
        End If

    End Sub

#End Region

#Region "データ入力関連"

    ''' <summary>
    ''' コンボボックスへデータをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCmbBoxData()

        ' Binds the combo to DictionaryEntry items in _cmbBoxViewDic order, then reselects the
        ' stored client name, or falls back to the default list name when that client is gone.
        Dim rowIndex As Integer = 0
        Dim arrLst As ArrayList = New ArrayList
        Dim text As String = ""
        Dim indexNo As Integer = 0

        If Me._cmbBoxViewDic.Count = 0 Then Return

        For Each text In Me._cmbBoxViewDic.Values.ToList

            indexNo = rowIndex

            ' Each entry's Key is the company name and its Value the position, so both the
            ' displayed text and SelectedValue are the name.
            arrLst.Add(New DictionaryEntry(text, indexNo))

            rowIndex = rowIndex + 1

        Next

        Me._clientComboBox.Items.Clear()

        Me._clientComboBox.DataSource = arrLst
        Me._clientComboBox.DisplayMember = "Key"
        Me._clientComboBox.ValueMember = "Key"

        ' SelectedValue is set only for a name that is still a loaded client; otherwise the stored
        ' name becomes the default list name, which is entry 0.
        If Me._cmbBoxTextSelected.Length > 0 AndAlso Me._unitPricingDic.ContainsKey(Me._cmbBoxTextSelected) Then
            Me._clientComboBox.SelectedValue = Me._cmbBoxTextSelected
        Else
            Me._cmbBoxTextSelected = _defaultUnitPricingName
        End If

    End Sub
#End Region

#Region "マスタデータ作成"

    ''' <summary>
    ''' With reacquisitionFlag False (the default) every list is rebuilt from FixedDatas. With True,
    ''' a list is rebuilt only where it is still Nothing, except the large PAC list, which is
    ''' rebuilt whenever the flag is True.
    ''' </summary>
    Private Sub LoadMasterDatas(Optional reacquisitionFlag As Boolean = False)

        ' DB・・・クライアントデータ Key
        ' Excel・・・ファイル内の文字列

        If Me._indoorUnitList Is Nothing OrElse reacquisitionFlag = False Then
            ' Wrapping in a new List keeps later changes to this list from reaching the FixedDatas
            ' collection.
            Me._indoorUnitList = New List(Of FixedIndoorUnit)(FixedDatas.IndoorUnits)
        End If

        If Me._outdoorUnitList Is Nothing Or reacquisitionFlag = False Then
            Me._outdoorUnitList = New List(Of FixedOutdoorUnit)(FixedDatas.OutdoorUnits)
        End If

        If Me._largePACList Is Nothing OrElse reacquisitionFlag = True Then
            Me._largePACList = New List(Of FixedLargePACDetail)(FixedDatas.LargePACDetails)
        End If

        If Me._ventilatorList Is Nothing Or reacquisitionFlag = False Then
            Me._ventilatorList = New List(Of FixedVentilator)(FixedDatas.Ventilators)
        End If

        If Me._indoorUnitOptionsList Is Nothing Or reacquisitionFlag = False Then
            Me._indoorUnitOptionsList = New List(Of FixedIndoorUnit_Option)(FixedDatas.IndoorUnit_Options)
        End If

        If Me._outdoorUnitOptionsList Is Nothing Or reacquisitionFlag = False Then
            Me._outdoorUnitOptionsList = New List(Of FixedOutdoorUnit_Option)(FixedDatas.OutdoorUnit_Options)
        End If

        If Me._centralControllerList Is Nothing Or reacquisitionFlag = False Then
            Me._centralControllerList = New List(Of FixedCentralController)(FixedDatas.CentralControllers)
        End If

        If Me._remoteControllerList Is Nothing Or reacquisitionFlag = False Then
            Me._remoteControllerList = New List(Of FixedRemoteController)(FixedDatas.RemoteControllers)
        End If

        If Me._branchList Is Nothing Or reacquisitionFlag = False Then
            Me._branchList = New List(Of FixedBranch)
            Me._branchList = FixedDatas.Branches.ToList
        End If

        If Me._headerBranchList Is Nothing Or reacquisitionFlag = False Then
            Me._headerBranchList = New List(Of FixedHeaderBranch)
            Me._headerBranchList = FixedDatas.HeaderBranches.ToList
        End If

        If Me._flowSelectorsList Is Nothing Or reacquisitionFlag = False Then
            Me._flowSelectorsList = New List(Of FixedFlowSelector)
            Me._flowSelectorsList = FixedDatas.FlowSelectors.ToList
        End If

        If Me._pmvKitList Is Nothing Or reacquisitionFlag = False Then
            Me._pmvKitList = New List(Of FixedPMVKit)
            Me._pmvKitList = FixedDatas.PMVKits.ToList
        End If

        If Me._shutoffValveList Is Nothing Or reacquisitionFlag = False Then
            Me._shutoffValveList = New List(Of FixedShutoffValve)
            Me._shutoffValveList = FixedDatas.ShutoffValves.ToList
        End If

        If Me._leakDetectorIFList Is Nothing Or reacquisitionFlag = False Then
            Me._leakDetectorIFList = New List(Of FixedLeakDetectorIF)
            Me._leakDetectorIFList = FixedDatas.LeakDetectorIFs.ToList
        End If

        If Me._pipingDiameters Is Nothing OrElse reacquisitionFlag = False Then
            Me._pipingDiameters = New SortedDictionary(Of Integer, FixedPiping_Diameter)
            Me._pipingDiameters = FixedDatas.Piping_Diameters
        End If

        If Me._ervKitList Is Nothing Or reacquisitionFlag = False Then
            Me._ervKitList = New List(Of FixedERVKit)
            Me._ervKitList = FixedDatas.ERVKits.ToList
        End If

        If Me._dxKitDetailList Is Nothing Or reacquisitionFlag = False Then
            Me._dxKitDetailList = New List(Of FixedDXKit_Detail)
            ' Only DX kits with ModelInfoFlag set are kept, so they alone become grid rows, export
            ' rows and keys accepted on import.
            Me._dxKitDetailList = FixedDatas.DXKit_Details.Where(Function(item) item.ModelInfoFlag).ToList

        End If


    End Sub


    ''' <summary>
    ''' Reloads every master list and starts _setGridData afresh with the Unit rows. SetOptionData
    ''' must follow to append the accessories.
    ''' </summary>
    Private Sub SetUnitData()

        '最新のマスタデータのリストを作成
        Me.LoadMasterDatas()
        ' A new list, not a cleared one, so GridData already stored in grid rows is not affected.
        Me._setGridData = New List(Of GridData)
        '屋内機
        For Each indoorData In Me._indoorUnitList
            ' Items without a model name, hidden items and DX kit indoor units do not become rows.
            If String.IsNullOrWhiteSpace(indoorData.ModelName) Then Continue For
            If indoorData.HideFlag = True Then Continue For
            If indoorData.IsDxKit = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Indoorunit
            dataRow.MasterKey = indoorData.Key
            dataRow.ModelNumber = indoorData.ModelName
            dataRow.Type = indoorData.TypeName
            dataRow.Description = indoorData.Division.TypeName
            Me._setGridData.Add(dataRow)
        Next

        ' kit
        For Each dxKit In Me._dxKitDetailList
            If String.IsNullOrWhiteSpace(dxKit.ModelName) Then Continue For
            If dxKit.ModelInfoFlag = False Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.DXKit_Details
            dataRow.MasterKey = dxKit.Key
            dataRow.ModelNumber = dxKit.ModelName
            dataRow.Type = dxKit.TypeName
            dataRow.Description = dxKit.TypeName
            Me._setGridData.Add(dataRow)
        Next
        '換気ユニット
        For Each ventilatorData In Me._ventilatorList
            If String.IsNullOrWhiteSpace(ventilatorData.ModelName) Then Continue For
            If ventilatorData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Ventilator
            dataRow.MasterKey = ventilatorData.Key
            dataRow.ModelNumber = ventilatorData.ModelName
            dataRow.Type = ventilatorData.TypeName
            dataRow.Description = ventilatorData.Division.TypeName
            Me._setGridData.Add(dataRow)
        Next


        ' ERVkit
        For Each ervKit In Me._ervKitList
            If String.IsNullOrWhiteSpace(ervKit.ModelName) Then Continue For
            If ervKit.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.ERVKits
            dataRow.MasterKey = ervKit.Key
            dataRow.ModelNumber = ervKit.ModelName
            dataRow.Type = ervKit.TypeName
            dataRow.Description = ervKit.Division.TypeName
            Me._setGridData.Add(dataRow)
        Next


        '屋外機
        For Each outdoorData In Me._outdoorUnitList
            ' Every visible outdoor unit yields a normal row, and a second, anti-corrosion row
            ' when it has an anti-corrosion model name.
            If String.IsNullOrWhiteSpace(outdoorData.ModelName) Then Continue For
            If outdoorData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Outdoorunit
            dataRow.MasterKey = outdoorData.Key
            dataRow.ModelNumber = outdoorData.ModelName
            dataRow.Type = outdoorData.TypeName
            dataRow.Description = outdoorData.Division.DivisionName
            dataRow.AntiCorrosionType = AntiCorrosionTypes.None
            Me._setGridData.Add(dataRow)

            ' Without an anti-corrosion model name only the normal row exists, and its
            ' AntiCorrosionType None reads the entry's price field.
            If String.IsNullOrWhiteSpace(outdoorData.ModelName(True)) Then Continue For
            dataRow = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Outdoorunit
            dataRow.MasterKey = outdoorData.Key
            dataRow.ModelNumber = outdoorData.ModelName(True)
            dataRow.Type = outdoorData.TypeName
            dataRow.Description = outdoorData.Division.DivisionName
            dataRow.AntiCorrosionType = AntiCorrosionTypes.AntiCorrosion
            Me._setGridData.Add(dataRow)

        Next

        '大型機PACModel
        For Each largePacModel In Me._largePACList
            If String.IsNullOrWhiteSpace(largePacModel.PACModelName) Then Continue For
            If largePacModel.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Unit
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.LargePAC_ModelName
            dataRow.MasterKey = largePacModel.Key
            dataRow.ModelNumber = largePacModel.PACModelName
            dataRow.Type = _custom_SetNumber_Type

            ' The description comes from the first outdoor unit whose Key equals OutdoorKey. With
            ' no match it stays Nothing, which SearchText tolerates.
            Dim outdoorData As FixedOutdoorUnit = _outdoorUnitList.FirstOrDefault(Function(item) item.Key = largePacModel.OutdoorKey)

            If outdoorData Is Nothing = False Then
                dataRow.Description = outdoorData.Division.DivisionName
            End If

            Me._setGridData.Add(dataRow)

        Next

    End Sub


    ''' <summary>
    ''' Appends the Accessory rows to _setGridData. It relies on SetUnitData having created the list
    ''' and loaded the master lists just before.
    ''' </summary>
    Private Sub SetOptionData()

        '屋内機オプション品
        For Each indoorOptionData In Me._indoorUnitOptionsList
            If String.IsNullOrWhiteSpace(indoorOptionData.ModelNumber) Then Continue For
            If indoorOptionData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Indoorunit_Options
            dataRow.MasterKey = indoorOptionData.Key
            dataRow.ModelNumber = indoorOptionData.ModelNumber
            dataRow.Type = indoorOptionData.TypeName
            dataRow.Description = indoorOptionData.Name
            Me._setGridData.Add(dataRow)

        Next

        '屋外機オプション品
        For Each outdoorOptionData In Me._outdoorUnitOptionsList
            If String.IsNullOrWhiteSpace(outdoorOptionData.ModelNumber) Then Continue For
            If outdoorOptionData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Outdoorunit_Options
            dataRow.MasterKey = outdoorOptionData.Key
            dataRow.ModelNumber = outdoorOptionData.ModelNumber
            dataRow.Type = outdoorOptionData.TypeName
            dataRow.Description = outdoorOptionData.Name
            Me._setGridData.Add(dataRow)
        Next

        '集中コントローラー
        For Each centralCtrlData In Me._centralControllerList
            If String.IsNullOrWhiteSpace(centralCtrlData.ModelNumber) Then Continue For
            If centralCtrlData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.CentralControllers
            dataRow.MasterKey = centralCtrlData.Key
            dataRow.ModelNumber = centralCtrlData.ModelNumber
            dataRow.Type = centralCtrlData.TypeName
            dataRow.Description = centralCtrlData.Name
            Me._setGridData.Add(dataRow)

        Next

        'リモコン
        For Each remoteCtrlData In Me._remoteControllerList
            If String.IsNullOrWhiteSpace(remoteCtrlData.ModelNumber) Then Continue For
            If remoteCtrlData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.RemoteControllers
            dataRow.MasterKey = remoteCtrlData.Key
            dataRow.ModelNumber = remoteCtrlData.ModelNumber
            dataRow.Type = remoteCtrlData.TypeName
            dataRow.Description = remoteCtrlData.Name
            Me._setGridData.Add(dataRow)
        Next

        '分岐ユニット
        For Each branchData In Me._branchList
            If String.IsNullOrWhiteSpace(branchData.ModelName) Then Continue For
            If branchData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Branches
            dataRow.MasterKey = branchData.Key
            dataRow.ModelNumber = branchData.ModelName
            dataRow.Type = branchData.TypeName
            dataRow.Description = branchData.Description
            Me._setGridData.Add(dataRow)
        Next

        ' ヘッダー分岐管
        For Each headerBranchData In Me._headerBranchList
            If String.IsNullOrWhiteSpace(headerBranchData.ModelName) Then Continue For
            If headerBranchData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.HeaderBranches
            dataRow.MasterKey = headerBranchData.Key
            dataRow.ModelNumber = headerBranchData.ModelName
            dataRow.Type = headerBranchData.TypeName
            dataRow.Description = headerBranchData.Description
            Me._setGridData.Add(dataRow)
        Next

        'フローセレクター
        For Each flowSelectData In Me._flowSelectorsList
            If String.IsNullOrWhiteSpace(flowSelectData.ModelName) Then Continue For
            If flowSelectData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.FlowSelectors
            dataRow.MasterKey = flowSelectData.Key
            dataRow.ModelNumber = flowSelectData.ModelName
            dataRow.Type = flowSelectData.TypeName
            dataRow.Description = flowSelectData.Description
            Me._setGridData.Add(dataRow)
        Next

        'PMVKits
        For Each pmvKitsData In Me._pmvKitList
            If String.IsNullOrWhiteSpace(pmvKitsData.ModelName) Then Continue For
            If pmvKitsData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.PMVKits
            dataRow.MasterKey = pmvKitsData.Key
            dataRow.ModelNumber = pmvKitsData.ModelName
            dataRow.Type = pmvKitsData.TypeName
            dataRow.Description = pmvKitsData.Description
            Me._setGridData.Add(dataRow)

        Next

        'ShutoffValves
        For Each shutoffVData In Me._shutoffValveList
            If String.IsNullOrWhiteSpace(shutoffVData.Model) Then Continue For
            If shutoffVData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.ShutoffValves
            dataRow.MasterKey = shutoffVData.Key
            dataRow.ModelNumber = shutoffVData.Model
            dataRow.Type = shutoffVData.TypeName
            dataRow.Description = shutoffVData.Description
            Me._setGridData.Add(dataRow)
        Next

        'リークディディクとIFキット
        For Each leakDetectorIFData In Me._leakDetectorIFList
            If String.IsNullOrWhiteSpace(leakDetectorIFData.ModelName) Then Continue For
            If leakDetectorIFData.HideFlag = True Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.LeakDetectorIF
            dataRow.MasterKey = leakDetectorIFData.Key
            dataRow.ModelNumber = leakDetectorIFData.ModelName
            dataRow.Type = leakDetectorIFData.TypeName
            dataRow.Description = leakDetectorIFData.Description
            Me._setGridData.Add(dataRow)
        Next

        'Piping_Diameters
        For Each pipingData In Me._pipingDiameters
            ' The diameter text depends on the active document. Sizes for which it returns blank
            ' text are left out of the grid.
            Dim strDiameter = pipingData.Value.GetDiameterText(Me._activeDocument, False)
            If String.IsNullOrWhiteSpace(strDiameter) Then Continue For

            Dim dataRow As GridData = New GridData
            dataRow.DataType = DataTypes.Accessory
            dataRow.ObjectKey = GlobalModule.UnitPriceObjectKeys.Piping_Diameters
            dataRow.MasterKey = pipingData.Value.ID
            dataRow.ModelNumber = strDiameter
            dataRow.Type = pipingData.Value.TypeName
            dataRow.Description = pipingData.Value.Description
            Me._setGridData.Add(dataRow)
        Next

    End Sub

    ''' <summary>
    ''' setFlexGrid関数用データリスト作成
    ''' </summary>
    ''' <param name="targetType">0:unit 1:accessory</param>
    ''' <remarks></remarks>
    Private Function getTargetData(Optional targetType As DataTypes = CType(-1, DataTypes)) As List(Of GridData)

        '***************************************************************************
        '   条件に合う全てのデータを取得する
        '    引数：targetType  unit
        '                      accessory
        '                      律速  データタイプを選別
        '***************************************************************************

        Return Me._setGridData.Where(Function(rowData)

                                         ' -1 as a DataTypes value selects every row. Any other
                                         ' value keeps only the rows of that type.
                                         Return (targetType = CType(-1, DataTypes) OrElse rowData.DataType = targetType)

                                     End Function).ToList()


    End Function

    ''' <summary>
    ''' 単価設定画面データリストの全データをフレックスグリッドに反映
    ''' </summary>
    ''' <param name="targetType">0:unit 1:accessory</param>
    ''' <remarks></remarks>
    Private Sub setFlexGrid(Optional targetType As DataTypes = CType(-1, DataTypes))

        '********************************************************************
        ' グリッドへデータを設定
        '    targetType：-1  設定リストの全データを設定
        '：unit,accessory　データタイプにより選択したデータのみを設定する
        '********************************************************************

        Me._priceFlexGrid.Rows.Count = _priceFlexGrid.Rows.Fixed
        ' Grid rows follow _setGridData order, so the grid lists units before accessories, each
        ' category in master list order.
        For Each rowData As GridData In Me._setGridData
            If targetType = CType(-1, DataTypes) OrElse rowData.DataType = targetType Then

                Dim newRow1 As Row = Me._priceFlexGrid.Rows.Add()
                newRow1(Cols.ModelNumber) = rowData.ModelNumber
                newRow1(Cols.Type) = rowData.Type
                newRow1(Cols.Description) = rowData.Description
                ' The row holds the GridData object itself, which later handlers read back to find
                ' the row's keys and to store its formatted price.
                newRow1.UserData = rowData

            End If
        Next

    End Sub

    ''' <summary>
    ''' 価格列への値の設定
    ''' </summary>
    ''' <param name="selectCompanyName"></param>
    ''' <param name="defaultPriceFlg"></param>
    ''' <param name="zeroPriceFlg"></param>
    ''' <remarks></remarks>
    Private Sub SetPriceColumn(Optional selectCompanyName As String = "", Optional defaultPriceFlg As Boolean = False, Optional zeroPriceFlg As Boolean = False)

        ' Starts as an empty list, so an empty name, zero mode or an unknown client reads no
        ' stored price.
        Dim priceDataList As List(Of UnitPricingData) = New List(Of UnitPricingData)
        Dim defaultPriceDisplayFlg As Boolean = False

        ' On first load from the main window the default list is shown whatever client is
        ' selected, and without tint because nothing is being compared.
        If Me._processMode = ProcessMode.Loading AndAlso Me._unitPricingDic.Count <> 0 AndAlso Me._isTransitionFromMain = True Then

            selectCompanyName = _defaultUnitPricingName

            defaultPriceDisplayFlg = True           'ロード後、新規で開いた場合は default<price list>のデータを初期表示

        ElseIf Me._processMode = ProcessMode.ProcessEnd Then
            ' ProcessEnd is swapped for ChangingPriceData while the column is written, so
            ' PriceFlexGrid_CellChanged, which acts only in ProcessEnd and Searching, skips change
            ' events from these writes. The mode is restored at the end.
            Me._processMode = ProcessMode.ChangingPriceData

        End If

        ' Tints from the previous fill are cleared before the row index list is replaced.
        If Me._styleSetCells Is Nothing = False Then
            ClearCellsStyle()
        End If

        Me._styleSetCells = New List(Of Integer)

        ' The price column always shows the currency format, whatever earlier code left there.
        Me._priceFlexGrid.Cols(Cols.ItemPrice).Format = Me._format

        ' Resetting to defaults falls back to zero prices when the dictionary is empty, when the
        ' default list has no entries, or when there is no default entry.
        If defaultPriceFlg = True Then
            If Me._unitPricingDic.Count = 0 Then
                zeroPriceFlg = True
            Else
                If Me._unitPricingDic.ContainsKey(_defaultUnitPricingName) AndAlso Me._unitPricingDic(_defaultUnitPricingName).Count = 0 Then
                    zeroPriceFlg = True
                Else
                    If Me._unitPricingDic.ContainsKey(_defaultUnitPricingName) = True Then
                        priceDataList = Me._unitPricingDic(_defaultUnitPricingName)
                        defaultPriceDisplayFlg = True
                    Else
                        zeroPriceFlg = True
                    End If
                End If
            End If
        ElseIf defaultPriceFlg = False AndAlso zeroPriceFlg = False AndAlso selectCompanyName.Length > 0 Then

            ' A client missing from the dictionary gets zero prices instead of an error.
            If Me._unitPricingDic.ContainsKey(selectCompanyName) = True Then
                priceDataList = Me._unitPricingDic(selectCompanyName)
            Else
                zeroPriceFlg = True
            End If

        End If

        ' Fixed rows, and rows without GridData, are skipped; every data row gets a price, 0 when
        ' none is found.
        For Each row As Row In Me._priceFlexGrid.Rows

            If row.Index >= Me._priceFlexGrid.Rows.Fixed Then

                Dim gridData As GridData = CType(row.UserData, GridData)

                If gridData Is Nothing = False Then

                    Dim price As Decimal = New Decimal
                    price = 0D
                    '                                                                                                        0(None) = 無　 1(AntiCorrosion) = 弱 2(HeavyAntiCorrosion) = 強
                    Dim tmp As Object = Me.GetPrice(priceDataList, gridData.ObjectKey, gridData.MasterKey, gridData.AntiCorrosionType)

                    ' A missing price leaves 0, e.g. a newly added master item that no client has
                    ' priced yet.
                    If tmp IsNot Nothing Then
                        price = CDec(tmp.ToString())
                    End If

                    ' The formatted string is kept in GridData as well, so SearchText can match
                    ' and display it without reading the price list again.
                    gridData.ItemPrice = price.ToString(_format)

                    row.Item(Cols.ItemPrice) = price

                    Dim compareFlg As Boolean = Me.ComparePrice(gridData.ObjectKey, gridData.MasterKey, gridData.AntiCorrosionType, price)

                    ' Tinting is skipped when the default prices themselves are shown. Otherwise a
                    ' price that differs from the default is tinted and its row index recorded for
                    ' ClearCellsStyle.
                    If defaultPriceDisplayFlg = False AndAlso compareFlg = False Then
                        Me._priceFlexGrid.SetCellStyle(row.Index, Cols.ItemPrice, Me._style)
                        Me._styleSetCells.Add(row.Index)
                    End If

                End If
            End If
        Next

        ' Only ChangingPriceData is undone here, so Loading, Searching and Transitioned stay as
        ' the caller set them.
        If Me._processMode = ProcessMode.ChangingPriceData Then
            Me._processMode = ProcessMode.ProcessEnd
        End If

    End Sub

    ''' <summary>
    ''' Refreshes GridData.ItemPrice for every row in _setGridData, shown or not, from one client's
    ''' list without touching the grid. SearchText then shows and searches those prices.
    ''' </summary>
    Private Sub SetGridDataAll(selectCompanyName As String)
        Dim priceDataList As List(Of UnitPricingData) = New List(Of UnitPricingData)

        ' An unknown client name leaves the list empty, so every row gets 0.
        If Me._unitPricingDic.ContainsKey(selectCompanyName) = True Then
            priceDataList = Me._unitPricingDic(selectCompanyName)
        End If

        For Each gridData In Me._setGridData

            Dim price As Decimal = New Decimal
            price = 0D
            Dim tmp As Object = Me.GetPrice(priceDataList, gridData.ObjectKey, gridData.MasterKey, gridData.AntiCorrosionType)

            If tmp IsNot Nothing Then
                price = CDec(tmp.ToString())
            End If

            ' The string uses _format, matching what the grid would display for the same price.
            gridData.ItemPrice = price.ToString(_format)

        Next

    End Sub

    ''' <summary>
    ''' Removes the tint from every recorded row. The caller replaces _styleSetCells right after.
    ''' </summary>
    Private Sub ClearCellsStyle()

        ' Init Price Cell Style

        Dim style As C1.Win.C1FlexGrid.CellStyle = Nothing

        ' Setting a Nothing style returns the cell to the column's normal style.
        For Each styleSetCell As Integer In Me._styleSetCells
            Me._priceFlexGrid.SetCellStyle(styleSetCell, Cols.ItemPrice, style)
        Next

        If Me._priceFlexGrid.Cols(Cols.ItemPrice).Format.Length = 0 Then
            Me._priceFlexGrid.Cols(Cols.ItemPrice).Format = Me._format
        End If

        ' Sorting stays off on the price column, because the recorded tints are tied to row
        ' positions.
        If Me._priceFlexGrid.Cols(Cols.ItemPrice).AllowSorting = True Then
            Me._priceFlexGrid.Cols(Cols.ItemPrice).AllowSorting = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the radio-filtered rows whose model number, type, description or
    ''' formatted price contains the search text, ignoring case. Prices come from
    ''' GridData.ItemPrice, so SetPricingData and SetGridDataAll must run first.
    ''' </summary>
    Private Sub SearchText()

        Dim searchText As String = Me._searchTextBox.Text

        ' JudgeSearchData picks the rows for the checked radio button and updates _searchPattern.
        Dim dataList As List(Of GridData) = JudgeSearchData()

        Dim searchedData As GridData = New GridData
        Dim searchedDataList As List(Of GridData) = New List(Of GridData)
        Dim findFlg As Boolean = False

        ' With no search text the whole filtered set is shown, which is how the combo handler
        ' redraws the grid.
        If String.IsNullOrEmpty(searchText) Then
            searchedDataList = dataList
        Else

            For Each row As GridData In dataList

                findFlg = False

                ' Fields are tried in turn and a row is added at most once. For example, "1,2"
                ' matches a price shown as 1,234.00 even when no text column contains it.
                If row.ModelNumber.IndexOf(searchText, System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                    searchedData = row
                    findFlg = True
                End If

                If findFlg = False Then
                    If row.Type.IndexOf(searchText, System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                        searchedData = row
                        findFlg = True
                    End If
                End If

                If findFlg = False Then
                    If row.Description IsNot Nothing AndAlso row.Description.IndexOf(searchText, System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                        searchedData = row
                        findFlg = True
                    End If
                End If

                If findFlg = False Then
                    ' Prices are matched in their formatted form, including grouping separators
                    ' and decimals.
                    If row.ItemPrice Is Nothing = False AndAlso row.ItemPrice.IndexOf(searchText, System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                        searchedData = row
                        findFlg = True
                    End If
                End If

                If findFlg = True Then
                    searchedDataList.Add(searchedData)
                End If

            Next

        End If

        Me._priceFlexGrid.BeginUpdate()

        Try

            ' The rows are rebuilt from scratch, so the old tint indexes are dropped with them.
            Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
            Me._styleSetCells.Clear()

            ' All rows are added in one call and then filled by index, starting at the first row
            ' below the fixed rows.
            Me._priceFlexGrid.Rows.Add(searchedDataList.Count)
            Dim rowIndex As Integer = Me._priceFlexGrid.Rows.Fixed

            For Each searchData As GridData In searchedDataList

                Me._priceFlexGrid.Rows(rowIndex).UserData = searchData
                Me._priceFlexGrid.Item(rowIndex, Cols.ModelNumber) = searchData.ModelNumber
                Me._priceFlexGrid.Item(rowIndex, Cols.Type) = searchData.Type
                Me._priceFlexGrid.Item(rowIndex, Cols.Description) = searchData.Description
                Me._priceFlexGrid.Item(rowIndex, Cols.ItemPrice) = searchData.ItemPrice

                ' The cell holds the formatted string, and CDec turns it back into a number for
                ' the comparison. The default client's rows are never tinted.
                If Me._clientComboBox.SelectedValue.Equals(_defaultUnitPricingName) = False _
                                                                AndAlso Me.ComparePrice(searchData.ObjectKey, searchData.MasterKey, _
                                                                searchData.AntiCorrosionType, CDec(searchData.ItemPrice)) = False Then

                    Me._priceFlexGrid.SetCellStyle(rowIndex, Cols.ItemPrice, Me._style)
                    Me._styleSetCells.Add(rowIndex)
                End If

                rowIndex = rowIndex + 1
            Next
        Finally
            Me._priceFlexGrid.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Ends a search: rebuilds the grid for the checked radio button, reprices it for the selected
    ''' client, and resets the mode and the search pattern.
    ''' </summary>
    Private Sub ClearSearchResult()

        Me._priceFlexGrid.BeginUpdate()

        Try
            Me._priceFlexGrid.Rows.RemoveRange(Me._priceFlexGrid.Rows.Fixed, Me._priceFlexGrid.Rows.Count - 1)
            Me._styleSetCells.Clear()

            If Me._unitRadioButton.Checked = True Then
                setFlexGrid(DataTypes.Unit)
            ElseIf Me._accessoriesRadioButton.Checked = True Then
                setFlexGrid(DataTypes.Accessory)
            Else
                setFlexGrid()
            End If

            ' Prices are read from the stored lists again, so edits made during the search must
            ' already be saved by the caller.
            SetPriceColumn(Me._clientComboBox.SelectedValue)

            Me._processMode = ProcessMode.ProcessEnd
            ' The next search starts again from None in JudgeSearchData.
            Me._searchPattern = SearchPattern.None

        Finally
            Me._priceFlexGrid.EndUpdate()
        End Try

    End Sub


#End Region

#Region "データのセーブ"

    ''' <summary>
    ''' データ登録
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPricingData()

        'DBへのデータの保存
        If Me._cmbBoxTextSelected.Length = 0 Then Return

        ' Writes every data row's price into the list of the client in _cmbBoxTextSelected, adding
        ' an entry for any key pair not yet in it. Nothing is saved when no name is stored.
        Dim rowIndex As Integer
        Dim row As Row


        ' Only rows currently in the grid are saved, so rows hidden by a filter or search keep
        ' their stored prices.
        For Each row In Me._priceFlexGrid.Rows

            rowIndex = row.Index

            Dim gridData As GridData = Nothing

            If rowIndex >= Me._priceFlexGrid.Rows.Fixed Then

                gridData = CType(row.UserData, GridData)

                If gridData Is Nothing Then Continue For
                Dim price As Decimal

                ' SearchText stores a formatted string in the cell, while other paths store a
                ' Decimal; CDec accepts either.
                price = CDec(row.Item(Cols.ItemPrice))
                gridData.ItemPrice = price.ToString(_format)

                ' Only the object key and master key are matched, so the normal and anti-corrosion
                ' rows of one outdoor unit resolve to the same entry.
                Dim searchKey As Integer = Me._unitPricingDic(Me._cmbBoxTextSelected).FindIndex(Function(item)
                                                                                                    Return (item.objectKey = gridData.ObjectKey AndAlso item.masterDataKey = gridData.MasterKey)
                                                                                                End Function)

                Dim unitPricing As UnitPricingData
                ' A new entry is appended and its index taken as Count - 1, so the write-back
                ' below always has a valid position.
                If searchKey < 0 Then

                    unitPricing = New UnitPricingData
                    unitPricing.objectKey = gridData.ObjectKey
                    unitPricing.masterDataKey = gridData.MasterKey
                    Me._unitPricingDic(Me._cmbBoxTextSelected).Add(unitPricing)
                    searchKey = Me._unitPricingDic(Me._cmbBoxTextSelected).Count - 1
                Else
                    unitPricing = Me._unitPricingDic(Me._cmbBoxTextSelected)(searchKey)
                End If

                ' The row type chooses the field. A normal row sets price and an anti-corrosion
                ' row sets antiCorrosionPrice of the shared entry; HeavyAntiCorrosion rows store
                ' nothing.
                Select Case gridData.AntiCorrosionType

                    Case AntiCorrosionTypes.None
                        unitPricing.price = CDec(row.Item(Cols.ItemPrice))
                    Case AntiCorrosionTypes.AntiCorrosion
                        unitPricing.antiCorrosionPrice = CDec(row.Item(Cols.ItemPrice))
                End Select

                ' Storing the variable back at its index keeps the list current even if
                ' UnitPricingData is a value type, whose copy would otherwise be lost.
                Me._unitPricingDic(Me._cmbBoxTextSelected)(searchKey) = unitPricing

            End If
        Next

        ' After saving the default client, the comparison list points at its live list again.
        If Me._cmbBoxTextSelected.Equals(_defaultUnitPricingName) = True Then
            Me._defaultPriceList = Me._unitPricingDic(Me._cmbBoxTextSelected)
        End If

    End Sub

    ''' <summary>
    ''' ユーザー設定データを保存する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveUnitPricingData(Optional isSetInitialData As Boolean = False)
        ' Assigns each list in the chosen dictionary to the ClientData whose company name matches,
        ' using the first match. Clients absent from the dictionary keep their current lists.
        Dim saveData As Dictionary(Of String, List(Of UnitPricingData)) = New Dictionary(Of String, List(Of UnitPricingData))

        ' Cancel passes True, which writes back the snapshot taken when the dialog first loaded.
        If isSetInitialData = True Then
            saveData = Me._initialUnitPricingData
        Else
            saveData = Me._unitPricingDic
        End If

        For Each targetCompanyData As KeyValuePair(Of String, List(Of UnitPricingData)) In saveData
            For Each clientData As KeyValuePair(Of ClientData, Integer) In Me._root.AppConfig.UserClientData.UserClientDict
                If targetCompanyData.Key.Equals(clientData.Key.CompanyName) Then
                    ' The list object itself is assigned, so later changes to it are also seen
                    ' through the client.
                    clientData.Key.UnitPricing = targetCompanyData.Value
                    Exit For
                End If
            Next
        Next

    End Sub


#End Region

#Region "パブリック関数"

    ''' <summary>
    ''' Asks the system to open each path, shows a wait cursor on the active form meanwhile, and
    ''' reports failure with a localized message. An empty list does nothing.
    ''' </summary>
    Public Sub RunApplication(ownerForm As Form, filePathList As List(Of String), processName As String)

        If filePathList.Count = 0 Then Return

        ' The form active at call time gets the wait cursor, and its own cursor is restored on
        ' every path below.
        Dim _mainWindow As Form = Form.ActiveForm
        Dim _cursor As Cursor = Nothing

        If _mainWindow Is Nothing = False Then

            _cursor = _mainWindow.Cursor
            _mainWindow.Cursor = Cursors.WaitCursor

        End If

        Dim processError As Exception = Nothing
        Dim processStarted As Process = Nothing


        For Each filePath In filePathList


            ' A failing path does not stop the others. Only the first exception is kept for the
            ' message.
            Try
                processStarted = Process.Start(filePath)
            Catch ex As Exception
                If processError Is Nothing Then
                    processError = ex
                End If
            End Try
        Next

        If processError Is Nothing Then

            If processStarted Is Nothing Then
                If processName IsNot Nothing AndAlso processName.Length <> 0 Then
                    Dim processes As Process() = Diagnostics.Process.GetProcessesByName(processName)
                    If processes.Length <> 0 Then
                        processStarted = processes(0)
                    End If
                End If
            End If

            If _mainWindow Is Nothing = False Then
                _mainWindow.Cursor = _cursor
            End If


        Else

            If _mainWindow Is Nothing = False Then
                _mainWindow.Cursor = _cursor
            End If

            Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance
            Dim errorMessage As String = String.Empty

            ' One file gives a message formatted with its file name; several files give a general
            ' message.
            If filePathList.Count = 1 Then
                errorMessage = String.Format(resourceUtility.GetString("D0013M0014"), System.IO.Path.GetFileName(filePathList(0)))
            Else
                errorMessage = resourceUtility.GetString("D0013M0015")
            End If

            ' The exception text is appended directly after the localized message.
            If processError Is Nothing = False Then
                errorMessage = errorMessage & processError.Message
            End If

            MessageBox.Show(ownerForm, errorMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


        End If
    End Sub

#End Region

#Region "プライベート関数"

    ''' <summary>
    ''' Returns False for empty text. Otherwise it returns True and adds a grid row when Rows.Count
    ''' equals counter, so a row exists at that index.
    ''' </summary>
    Private Function SetColumnCommon(ByVal textCheckEmpty As String, counter As Integer) As Object
        If textCheckEmpty.Equals("") Then
            SetColumnCommon = False
        Else
            If Me._priceFlexGrid.Rows.Count = counter Then Me._priceFlexGrid.Rows.Add()
            SetColumnCommon = True
        End If

    End Function

    ''' <summary>
    ''' Returns True when the selected client is the default list, when no default price exists for
    ''' the key pair, or when price equals it. For example, a default of 1,234.50 and a price of
    ''' 1200 gives False.
    ''' </summary>
    Private Function ComparePrice(ByVal objectKey As GlobalModule.UnitPriceObjectKeys,
                                  ByVal masterDataKey As String, ByVal antiCorrosionType As AntiCorrosionTypes,
                                  ByVal price As Decimal) As Boolean

        Dim compareResult As Boolean = True
        ' The default list is never compared with itself, so its rows are never tinted.
        If Me._clientComboBox.SelectedValue.Equals(_defaultUnitPricingName) = False Then
            Dim defaultPrice As String = Me.getDefaultPrice(objectKey, masterDataKey, antiCorrosionType)

            ' An empty string means no default entry (or HeavyAntiCorrosion), and such prices
            ' count as matching.
            If defaultPrice.Length > 0 AndAlso CDec(defaultPrice) <> price Then
                compareResult = False
            End If

        End If

        Return compareResult

    End Function

    ''' <summary>
    ''' Looks up the default list's price for one key pair and returns it formatted with _format,
    ''' using antiCorrosionPrice for anti-corrosion rows. It returns an empty string when nothing
    ''' matches.
    ''' </summary>
    Private Function getDefaultPrice(ByVal objectKey As GlobalModule.UnitPriceObjectKeys,
                                 ByVal masterDataKey As String, ByVal antiCorrosionType As AntiCorrosionTypes) As String
        Dim defaultPrice As String = ""

        ' The first entry with both keys wins, and the search stops there.
        For Each defaultData As UnitPricingData In Me._defaultPriceList
            If defaultData.objectKey = objectKey AndAlso defaultData.masterDataKey = masterDataKey Then
                Select Case antiCorrosionType
                    Case AntiCorrosionTypes.AntiCorrosion
                        defaultPrice = defaultData.antiCorrosionPrice.ToString(_format)
                    Case AntiCorrosionTypes.None
                        defaultPrice = defaultData.price.ToString(_format)
                End Select
                Exit For
            End If
        Next

        Return defaultPrice

    End Function

    ''' <summary>
    ''' Builds the new list for one client from its column in the sheet. Each row with a non-empty
    ''' cell yields an entry, taken over from the client's current list when the key pair exists
    ''' there. The result replaces the whole list in ExcelImport, so entries whose cells are blank
    ''' are dropped.
    ''' </summary>
    Private Function UpdateUnitPricingData(sheet As ExBook.EC.ExSheet, companyIndex As Integer, companyName As String) As List(Of UnitPricingData)

        '****************************************************************************************
        ' Excel Sheet 一列ごとに同じcompanyのデータが格納されていたので、同じデータのみ取得する為
        ' その列のデータを Dictionary<companyName,List<Importdata>>にセットして
        ' その列のデータ分のindex番号のデータが持っている、
        ' firstCol(Independent の Normal データ) = Excel2列目データ(companyIndex:ex5列目)
        ' secondCol(Independent の AntiCorrosion データ) = Excel3列目データ(companyIndex + 1: ex6列目) 
        '****************************************************************************************

        Dim itemData As UnitPricingData = New UnitPricingData()
        Dim objectType As GlobalModule.UnitPriceObjectKeys = GlobalModule.UnitPriceObjectKeys.None

        Dim masterPartsKey As Integer = 0
        Dim partsNo As String = ""
        Dim targetCostAfter As Object = Nothing
        Dim isExcelRecordEmpty As Boolean = False

        Dim outputCompanyList As List(Of UnitPricingData) = New List(Of UnitPricingData)

        Dim lastObjectKey As GlobalModule.UnitPriceObjectKeys = GlobalModule.UnitPriceObjectKeys.None
        Dim lastMasterKey As String = ""

        ' Row 0 holds the client names, so data starts at row 1, matching the first row the export
        ' writes.
        For row As Integer = 1 To sheet.PageRows - 1

            objectType = CType(sheet.GetValueByAddress(row, UnitPricing.ExcelCols.ObjectType), GlobalModule.UnitPriceObjectKeys)

            ' The key cell must convert with CInt. If it cannot, an exception ends the import
            ' through ExcelImport's Catch with result False.
            masterPartsKey = CInt(sheet.GetValueByAddress(row, UnitPricing.ExcelCols.Key).ToString)

            targetCostAfter = sheet.GetValueByAddress(row, companyIndex)

            partsNo = sheet.GetValueByAddress(row, UnitPricing.ExcelCols.ModelNumber).ToString

            ' The cell's text length is converted to Boolean, so any non-empty text counts as
            ' True; blank cells are skipped entirely.
            If targetCostAfter.ToString.Length Then

                ' A non-numeric value is stored as 0. The message appears once per import, and
                ' _isShowMessage also keeps ImportButton_Click from adding its own.
                If Not (IsNumeric(targetCostAfter)) Then
                    isExcelRecordEmpty = True
                    If Not (Me._isShowMessage = True) Then
                        MessageBox.Show(Me.getString("D0061M0002"), _
                                        Application.ProductName, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Me._isShowMessage = True

                    End If
                End If

                ' A key that no master item of that type has is stored with price 0 instead of the
                ' sheet value.
                If Me.CheckIsContainsData(objectType, masterPartsKey) = False Then
                    isExcelRecordEmpty = True
                End If

                ' An outdoor row whose model number equals the anti-corrosion model name writes
                ' antiCorrosionPrice, and every other row writes price.
                Dim isAntiCorrosion As Boolean = Me.CheckisAntiCorrosion(objectType, masterPartsKey, partsNo)

                Dim existFlg As Boolean = False

                ' Looks for the key pair in the client's current list; the matching entry receives
                ' the new price.
                For Each company In Me._unitPricingDic(companyName)

                    lastObjectKey = company.objectKey
                    lastMasterKey = company.masterDataKey
                    '****************************************************************************
                    ' 変数に格納されている物：　objectKey_masterKey_saveData(companyIndex)
                    '****************************************************************************

                    If lastObjectKey = objectType AndAlso lastMasterKey = masterPartsKey Then

                        If isExcelRecordEmpty = True Then
                            If isAntiCorrosion = True Then
                                company.antiCorrosionPrice = 0D
                            Else
                                company.price = 0D
                            End If
                        Else
                            If isAntiCorrosion = True Then
                                company.antiCorrosionPrice = CDec(targetCostAfter)
                            Else
                                company.price = CDec(targetCostAfter)
                            End If
                        End If

                        ' When the normal and anti-corrosion rows of one outdoor unit both appear,
                        ' the second row only copies its field into the entry already added, so
                        ' the output keeps one entry with both prices.
                        If outputCompanyList.Any(Function(data) data.masterDataKey = lastMasterKey AndAlso data.objectKey = lastObjectKey) Then
                            Dim tmp = New UnitPricingData
                            tmp = outputCompanyList.Where(Function(data) data.masterDataKey = lastMasterKey AndAlso data.objectKey = lastObjectKey).First
                            Dim index As Integer = outputCompanyList.IndexOf(outputCompanyList.Where(Function(data) data.masterDataKey = lastMasterKey AndAlso data.objectKey = lastObjectKey).First)

                            If isAntiCorrosion = True Then
                                tmp.antiCorrosionPrice = company.antiCorrosionPrice
                            Else
                                tmp.price = company.price
                            End If
                            outputCompanyList(index) = tmp
                        Else
                            outputCompanyList.Add(company)
                        End If
                        existFlg = True
                        Exit For
                    End If
                Next

                ' A key pair the client has never priced becomes a new entry with only the field
                ' for this row set.
                If existFlg = False Then
                    itemData = New UnitPricingData

                    itemData.objectKey = objectType
                    itemData.masterDataKey = masterPartsKey
                    If isExcelRecordEmpty = True Then
                        If isAntiCorrosion = True Then
                            itemData.antiCorrosionPrice = 0D
                        Else
                            itemData.price = 0D
                        End If
                    Else
                        If isAntiCorrosion = True Then
                            itemData.antiCorrosionPrice = CDec(targetCostAfter)
                        Else
                            itemData.price = CDec(targetCostAfter)
                        End If
                    End If
                    outputCompanyList.Add(itemData)

                End If

                ' The empty/invalid marker is reset after each row, so one bad cell does not zero
                ' the next row.
                If isExcelRecordEmpty Then
                    isExcelRecordEmpty = False
                End If

            End If
        Next

        ' Importing the default client also replaces the comparison list used for tinting.
        If companyName.Equals(_defaultUnitPricingName) Then
            _defaultPriceList = outputCompanyList
        End If

        Return outputCompanyList

    End Function

    ''' <summary>
    ''' True when the master list for this object type holds an item with this key. Hidden items
    ''' count as present. Every object type the export writes has a case; any other type returns
    ''' False.
    ''' </summary>
    Private Function CheckIsContainsData(excelObjectKey As GlobalModule.UnitPriceObjectKeys, excelMasterKey As Integer) As Boolean


        Dim containsFlg As Boolean = False

        Select Case excelObjectKey

            Case GlobalModule.UnitPriceObjectKeys.Indoorunit

                For Each indoorData In Me._indoorUnitList
                    If indoorData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.DXKit_Details

                For Each dxKit In Me._dxKitDetailList
                    If dxKit.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.Ventilator

                For Each ventilatorData In Me._ventilatorList
                    If ventilatorData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.ERVKits

                For Each ervKit In Me._ervKitList
                    If ervKit.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.Outdoorunit

                For Each outdoorData In Me._outdoorUnitList
                    If outdoorData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.LargePAC_ModelName

                For Each largePacModel In Me._largePACList
                    If largePacModel.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            ' Piping diameters are matched on the value's ID, the same field the export writes as
            ' the key.
            Case GlobalModule.UnitPriceObjectKeys.Piping_Diameters

                For Each pipingData In Me._pipingDiameters
                    If pipingData.Value.ID = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.Branches

                For Each branchData In Me._branchList
                    If branchData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.FlowSelectors

                For Each flowSelectData In Me._flowSelectorsList
                    If flowSelectData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.HeaderBranches

                For Each headerBranchData In Me._headerBranchList
                    If headerBranchData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.PMVKits

                For Each pmvKitsData In Me._pmvKitList
                    If pmvKitsData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.ShutoffValves

                For Each shutoffVData In Me._shutoffValveList
                    If shutoffVData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.LeakDetectorIF

                For Each leakDetectorIFData In Me._leakDetectorIFList
                    If leakDetectorIFData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.Indoorunit_Options

                For Each indoorOptionData In Me._indoorUnitOptionsList
                    If indoorOptionData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.Outdoorunit_Options

                For Each outdoorOptionData In Me._outdoorUnitOptionsList
                    If outdoorOptionData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.CentralControllers

                For Each centralCtrlData In Me._centralControllerList
                    If centralCtrlData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

            Case GlobalModule.UnitPriceObjectKeys.RemoteControllers

                For Each remoteCtrlData In Me._remoteControllerList
                    If remoteCtrlData.Key = excelMasterKey Then
                        containsFlg = True
                        Exit For
                    End If
                Next

        End Select

        Return containsFlg

    End Function

    ''' <summary>
    ''' True only for an outdoor unit row whose key exists and whose model number equals that unit's
    ''' anti-corrosion model name. Any other object type returns False.
    ''' </summary>
    Private Function CheckisAntiCorrosion(excelObjectKey As GlobalModule.UnitPriceObjectKeys, excelMasterKey As Integer, excelModelNumber As String) As Boolean

        Dim containsFlg As Boolean = False

        Select Case excelObjectKey

            Case GlobalModule.UnitPriceObjectKeys.Outdoorunit

                For Each outdoorData In Me._outdoorUnitList
                    If outdoorData.Key = excelMasterKey Then

                        ' The first unit with the key decides the result: a different model number
                        ' means the normal row of that unit.
                        If Not (outdoorData.ModelName(True) = excelModelNumber) Then
                            Exit For
                        End If

                        containsFlg = True
                        Exit For

                    End If
                Next

        End Select

        Return containsFlg

    End Function

    ''' <summary>
    ''' Returns the stored price for a key pair as an Object, or Nothing. Callers treat Nothing as 0
    ''' or an empty cell.
    ''' </summary>
    Private Function GetPrice(unitPricingDataList As List(Of UnitPricingData), objectTypeKey As GlobalModule.UnitPriceObjectKeys, masterDataKey As String, Optional antiCorrosionType As AntiCorrosionTypes = AntiCorrosionTypes.None) As Object

        Dim price As Object = Nothing

        Dim unitPricing As UnitPricingData = unitPricingDataList.Find(Function(item)
                                                                              Return (item.objectKey = objectTypeKey AndAlso item.masterDataKey = masterDataKey.ToString)
                                                                          End Function)

        ' Both keys are checked again on what Find returned before a price is read. Only None and
        ' AntiCorrosion select a field; any other type returns Nothing.
        If unitPricing.objectKey = objectTypeKey AndAlso unitPricing.masterDataKey = masterDataKey.ToString Then

            Select Case antiCorrosionType
                Case AntiCorrosionTypes.None
                    price = unitPricing.price
                Case AntiCorrosionTypes.AntiCorrosion
                    price = unitPricing.antiCorrosionPrice
            End Select

        End If
        Return price

    End Function


    ''' <summary>
    ''' Moves the cursor one row down on Enter or Tab, or up with Shift, only inside the price
    ''' column. It returns whether it moved, so other keys and other columns keep the grid's own
    ''' behaviour.
    ''' </summary>
    Private Function IsFocusInNextRow(key As Keys, isShift As Boolean) As Boolean
        Dim result As Boolean = False

        If key = Keys.Enter OrElse key = Keys.Tab Then

            Dim colRow As Integer = Me._priceFlexGrid.Row
            Dim colCol As Integer = Me._priceFlexGrid.Col

            If isShift Then
                ' The first data row has nowhere to go up to. With one fixed row, Shift+Enter on
                ' row 1 returns False.
                If Me._priceFlexGrid.Row > Me._priceFlexGrid.Rows.Fixed AndAlso Me._priceFlexGrid.Col = Cols.ItemPrice Then
                    Me._priceFlexGrid.Row = Me._priceFlexGrid.Row - 1
                    result = True
                End If
            Else
                ' With Rows.Count 10, row 8 moves to row 9, while row 9 stays put and returns
                ' False.
                If Me._priceFlexGrid.Rows.Count > Me._priceFlexGrid.Row + 1 AndAlso Me._priceFlexGrid.Col = Cols.ItemPrice Then
                    Me._priceFlexGrid.Row = Me._priceFlexGrid.Row + 1
                    result = True
                End If
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' 検索パターンによって処理を分ける
    ''' </summary>
    ''' <remarks></remarks>
    Private Function JudgeSearchData() As List(Of GridData)

        ' When one of the three radio buttons is checked, the list returned always holds the rows
        ' of that button: all rows for Show All, Unit rows for Unit, Accessory rows otherwise. The
        ' pattern only records which transition was taken.
        Dim dataList As List(Of GridData) = New List(Of GridData)

        Select Case _searchPattern

            Case SearchPattern.None

                If Me._showAllRadioButton.Checked = True Then                       '//Show All
                    Me._searchPattern = SearchPattern.Normal

                    dataList = getTargetData()

                ElseIf Me._unitRadioButton.Checked = True Then                      '//Unit
                    Me._searchPattern = SearchPattern.UnitSearch

                    dataList = getTargetData(DataTypes.Unit)

                Else                                                                '//Accessories
                    Me._searchPattern = SearchPattern.AccessorySearch

                    dataList = getTargetData(DataTypes.Accessory)

                End If

            Case SearchPattern.Normal

                If Me._unitRadioButton.Checked = True Then                          '//Filtering Unit

                    Me._searchPattern = SearchPattern.FilteringUnit

                    dataList = getTargetData(DataTypes.Unit)

                ElseIf Me._accessoriesRadioButton.Checked = True Then               '//Filtering Accessories

                    Me._searchPattern = SearchPattern.FilteringAcce

                    dataList = getTargetData(DataTypes.Accessory)

                Else                                                                '//Search Normal
                    dataList = getTargetData()
                End If

            Case SearchPattern.UnitSearch

                If Me._showAllRadioButton.Checked = True Then                       '//Search Normal

                    Me._searchPattern = SearchPattern.Normal

                    dataList = getTargetData()

                ElseIf Me._accessoriesRadioButton.Checked = True Then               '//Search Accessories

                    Me._searchPattern = SearchPattern.AccessorySearch

                    dataList = getTargetData(DataTypes.Accessory)

                Else
                    dataList = getTargetData(DataTypes.Unit)
                End If

            Case SearchPattern.AccessorySearch

                If Me._showAllRadioButton.Checked = True Then                       '//Search Normal

                    Me._searchPattern = SearchPattern.Normal

                    dataList = getTargetData()

                ElseIf Me._unitRadioButton.Checked = True Then                      '//Search Unit

                    Me._searchPattern = SearchPattern.UnitSearch

                    dataList = getTargetData(DataTypes.Unit)

                Else                                                                '//Search Accessories
                    dataList = getTargetData(DataTypes.Accessory)
                End If

            Case SearchPattern.FilteringUnit

                If Me._showAllRadioButton.Checked = True Then                       '//Search Normal

                    Me._searchPattern = SearchPattern.Normal

                    dataList = getTargetData()

                ElseIf Me._accessoriesRadioButton.Checked = True Then              '//Search Accessories

                    Me._searchPattern = SearchPattern.FilteringAcce

                    dataList = getTargetData(DataTypes.Accessory)


                Else                                                                '//Search Unit
                    dataList = getTargetData(DataTypes.Unit)
                End If

            Case SearchPattern.FilteringAcce

                If Me._showAllRadioButton.Checked = True Then                       '//Search Normal

                    Me._searchPattern = SearchPattern.Normal

                    dataList = getTargetData()

                ElseIf Me._unitRadioButton.Checked = True Then                      '//Search Unit

                    Me._searchPattern = SearchPattern.FilteringUnit

                    dataList = getTargetData(DataTypes.Unit)

                Else                                                                '//Search Accessories
                    dataList = getTargetData(DataTypes.Accessory)
                End If

        End Select

        Return dataList

    End Function

    ''' <summary>
    ''' Names from fileNameList that already exist in the folder, i.e. the files an export would
    ''' overwrite.
    ''' </summary>
    Private Function GetUpdateOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)
        Dim updateOutputDocumentList As List(Of String) = New List(Of String)
        For Each name As String In fileNameList
            If (File.Exists(System.IO.Path.Combine(outputFolderPath, name))) Then
                updateOutputDocumentList.Add(name)
            End If
        Next

        Return updateOutputDocumentList

    End Function

    ''' <summary>
    ''' Names whose existing file cannot be opened for writing. Missing files pass, because
    ''' IsFileWrite returns True for them.
    ''' </summary>
    Private Function GetDontWriteOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)
        Dim dontWriteOutputDocumentList As List(Of String) = New List(Of String)

        For Each name As String In fileNameList
            If Not (IsFileWrite(System.IO.Path.Combine(outputFolderPath, name))) Then
                dontWriteOutputDocumentList.Add(name)
            End If
        Next

        Return dontWriteOutputDocumentList

    End Function

    ''' <summary>
    ''' Names whose existing file is held by another process, as judged by IsFileAlreadyOpen.
    ''' </summary>
    Private Function GetUsingOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)
        Dim usingOutputDocumentList As List(Of String) = New List(Of String)

        For Each name As String In fileNameList
            If (IsFileAlreadyOpen(System.IO.Path.Combine(outputFolderPath, name))) Then
                usingOutputDocumentList.Add(name)
            End If
        Next

        Return usingOutputDocumentList

    End Function

    ''' <summary>
    ''' Returns True only for an existing file that cannot be opened for exclusive read-write
    ''' access. A missing file returns False.
    ''' </summary>
    Public Function IsFileAlreadyOpen(filePath As String) As Boolean
        Dim result As Boolean = False
        If File.Exists(filePath) Then
            Dim fStream As FileStream = Nothing

            Try
                ' File.Open with an access mode and no share mode opens with FileShare.None, so
                ' another process holding the file causes an IOException.
                fStream = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite)
            Catch ex As IOException
                ' Only IOException counts as "open". Other failures, such as access denied, leave
                ' the result False and are left to IsFileWrite.
                result = True
            Catch
            End Try

            If fStream IsNot Nothing Then
                Try
                    fStream.Close()
                Catch
                End Try
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' OpenWrite does not truncate an existing file, so the probe leaves it unchanged. An
    ''' IOException or UnauthorizedAccessException marks the file unwritable.
    ''' </summary>
    Public Function IsFileWrite(filePath As String) As Boolean
        ' A path that does not exist is reported as writable, since SaveAs will create it.
        Dim result As Boolean = True
        If File.Exists(filePath) Then
            Dim fStream As FileStream = Nothing

            Try
                fStream = File.OpenWrite(filePath)
            Catch ex As IOException
                result = False
            Catch ex As UnauthorizedAccessException
                result = False
            Catch
            End Try

            If fStream IsNot Nothing Then
                Try
                    fStream.Close()
                Catch
                End Try
            End If
        End If

        Return result

    End Function

#End Region

#End Region

End Class
