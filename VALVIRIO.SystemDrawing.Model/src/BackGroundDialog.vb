' Lets the user place, move, scale and brighten a background picture or CAD drawing behind a
' drawing page, then writes the result back to the caller's page and to a BackGroundObject record.
' The constructor finds or creates the matching record (LoadData), imports the caller's page into
' a private working page and prunes it to the relevant background layer, the grid and border
' layers and layer 0 (LoadPage), and adds a red report-area rectangle on layer 0. All edits, undo
' and redo happen on that working page, while numeric fields mirror the image's pin and its size
' relative to _imageWidth and _imageHeight. SaveData copies the background layer's shapes into the
' caller's page once per chosen floor and fills each floor's record; it runs from the OK button or
' from Yes in the closing prompt. _processMode stays Loading for the whole constructor so events
' raised during setup are ignored.
#Region "using"
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.IO
Imports System.Threading
#End Region

Public Class BackGroundDialog
    Inherits DialogBaseBase

#Region "Const"
    ''' <summary>
    ''' Group name given to every background picture layer that InsertImageData creates on the
    ''' working page.
    ''' </summary>
    Public Const _layerGroupNameOfBackground As String = "画像"
    ''' <summary>
    ''' 報告書表示範囲
    ''' BtCubeとそれ以外がある場合描画順を指定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TagReportsSheetArea As String = "ReportsSheetArea"

    ''' <summary>
    ''' Layer key of the working page that holds the report-area rectangle; LoadPage keeps layer 0
    ''' when it strips the other non-background layers, and the report-area checkbox shows or hides
    ''' it.
    ''' </summary>
    Private Const _layerReportsSheetArea As Integer = 0
#End Region

#Region "Enum"
    ''' <summary>
    ''' Values stored in SdoLayer.OwnerData. Layers created by InsertImageData get 0, which is
    ''' BackgroundPicture, and GetBackgroundLayerList and DeleteBackgroundLayerAndShape select
    ''' layers by comparing against this value.
    ''' </summary>
    Public Enum LayerOwnerDatas
        System = -1
        BackgroundPicture
        BackgroundCAD
    End Enum

    ''' <summary>
    ''' Loading covers the whole constructor; handlers that test it return early, because LoadData
    ''' sets control values before LoadPage has created _sdoActivePage.
    ''' </summary>
    Private Enum ProcessMode
        ProcessEnd
        Loading
    End Enum
    ''' <summary>
    ''' Chosen in LoadData; only BuildingAndMultipleFloors uses per-floor layer keys of 500 + floor
    ''' key × 1000 and shows the multi-floor button.
    ''' </summary>
    Private Enum FloorStructure
        ''' <summary>
        ''' 単一システム.
        ''' </summary>
        [Single]
        ''' <summary>
        ''' 複数階システムで複数階存在する.
        ''' </summary>
        BuildingAndMultipleFloors
        ''' <summary>
        ''' 複数階システムで階が存在しない.
        ''' </summary>
        BuildingAndNoFloor
    End Enum
#End Region

#Region "members"
    Private _root As IDialogArgs = Nothing
    Private _activeTubingSystem As TubingSystem = Nothing
    Private _backGroundCollection As BackGroundCollection = Nothing
    Private _backGroundObject As BackGroundObject = Nothing
    ''' <summary>
    ''' The caller's page: read during LoadPage and CreateDrawReportsSheetArea, and changed only by
    ''' UpdatePage during SaveData.
    ''' </summary>
    Private _sourceSdoPage As SdoPage = Nothing
    ''' <summary>
    ''' Private working copy built in LoadPage; every edit, undo, redraw and event in the dialog
    ''' happens on it, and FormClosed disposes it.
    ''' </summary>
    Private _sdoActivePage As SdoPage = Nothing
    ''' <summary>
    ''' Folder of the last chosen file, used as the next open dialog's starting folder.
    ''' </summary>
    Private _fileInitialDirectory As String = ""
    ''' <summary>
    ''' Grid visibility the caller asked for; UpdatePage reapplies it to the caller's page after
    ''' copying shapes back.
    ''' </summary>
    Private _isGridLineViewing As Boolean = False
    ''' <summary>
    ''' 入力部のアスペクト比用バッファ
    ''' ※バックグラウンドが未指定の場合は NumericUpDowmのValue値をそのまま入れ直す
    ''' </summary>
    ''' <remarks></remarks>
    Private _aspectRatio As New AspectRatio
    ''' <summary>
    ''' 読込み時表示上でのイメージ横幅
    ''' </summary>
    ''' <remarks></remarks>
    Private _imageWidth As Decimal = 0
    ''' <summary>
    ''' 読込み時表示上でのイメージ縦幅
    ''' </summary>
    ''' <remarks></remarks>
    Private _imageHeight As Decimal = 0
    ''' <summary>
    ''' 入力部の値が変更された時の移動先位置
    ''' </summary>
    ''' <remarks></remarks>
    Private _adjustValuePosition As BackGroundObject.Position
    ''' <summary>
    ''' 入力部の倍率時の量
    ''' </summary>
    ''' <remarks></remarks>
    Private _adjustMagnificationRatio As BackGroundObject.MagnificationRatio

    ''' <summary>
    ''' Key of the background image shape on the working page, or -1 when none is known; LoadData
    ''' takes it from the record and InsertImageData replaces it with the new shape's key.
    ''' </summary>
    Private _imageShapeKey As Integer = -1

    ''' <summary>
    ''' System key written into the record by SaveData; for instrumentation diagrams it is the
    ''' active instrument key instead of the tubing system key.
    ''' </summary>
    Private _systemKey As Integer = 0

    ''' <summary>
    ''' Key of the active floor; it stays 0 unless the system is a building with floors.
    ''' </summary>
    Private _floorKey As Integer = 0
    ''' <summary>
    ''' プロセス実行状態
    ''' </summary>
    ''' <remarks></remarks>
    Private _processMode As ProcessMode = ProcessMode.ProcessEnd
    ''' <summary>
    ''' 背景図設定されているかどうか
    ''' </summary>
    ''' <remarks></remarks>
    Private _isSetBackGround As Boolean = False
    ''' <summary>
    ''' BackGroundObjectが存在しているか
    ''' </summary>
    ''' <remarks></remarks>
    Private _existBackGroundObject As Boolean = False
    ''' <summary>
    ''' BackGroundObjectのコレクションキー
    ''' </summary>
    ''' <remarks></remarks>
    Private _collectionKey As Integer = 0
    ''' <summary>
    ''' 対象システムの階構造
    ''' </summary>
    ''' <remarks></remarks>
    Private _floorStructure As FloorStructure = FloorStructure.Single

    ''' <summary>
    ''' Key of the working page's background layer: taken from the surviving background layer in
    ''' LoadPage, or set by InsertImageData to 500, or 500 + floor key × 1000 in multi-floor
    ''' buildings (floor key 2 gives 2500).
    ''' </summary>
    Private _layerKey As Integer = 0
    ''' <summary>
    ''' 背景図の明るさ
    ''' </summary>
    ''' <remarks></remarks>
    Private _brightness As Integer = 0
    ''' <summary>
    ''' 透過度処理対象オリジナルファイル名
    ''' </summary>
    Private _tempOriginFileName As String = ""
    ''' <summary>
    ''' Untouched tile set of the current picture, kept as the source that brightness changes
    ''' repaint from; DeleteBackgroundLayerAndShape and FormClosed dispose it and set it to Nothing,
    ''' and UpdateOfBrightness rebuilds it when needed.
    ''' </summary>
    Private _divideImage As SdoDivideImage = Nothing
    ''' <summary>
    ''' 一括設定で追加された階のキー
    ''' </summary>
    ''' <remarks></remarks>
    Private _saveFloorKeys As List(Of Integer) = Nothing

    ''' <summary>
    ''' Decides the grid and border layer keys in the constructor and how LoadData matches the
    ''' record.
    ''' </summary>
    Private _toolMode As ToolMode = ToolMode.TubingSystem '配管系統
    ''' <summary>
    ''' Layer keys that LoadPage keeps out of background handling and that the grid button toggles;
    ''' both become 10 for instrumentation diagrams.
    ''' </summary>
    Private _gridLayerKey As Integer = 255
    Private _systemBorderLayerKey As Integer = 105

    ''' <summary>
    ''' Load時のオリジナル画像ファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private _loadedOriginFilePath As String = ""

    ''' <summary>
    ''' Red outline on layer 0 that marks the report area; created once by
    ''' CreateDrawReportsSheetArea and reshaped by SetReportAreaShapeSize.
    ''' </summary>
    Private _shapeReportsSheetArea As SdoRectangleShape = Nothing
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The call order matters: LoadData fills the record, floor structure and control values that
    ''' LoadPage needs to build _sdoActivePage; CreateDrawReportsSheetArea needs both the page and
    ''' the record; page event handlers are attached only after that, so building the page raises
    ''' none of them.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal sdoSourcePage As SdoPage, ByVal isShowGrid As Boolean, Optional toolMode As ToolMode = ToolMode.TubingSystem)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        _processMode = ProcessMode.Loading
        initializeWindow(Me)
        ' Rootとなる図面クラスを保持
        _root = root

        ' 現在のActiveシステムを取得
        _activeTubingSystem = _root.ActiveDocument.ActiveSystem

        ' 図面クラスからBACKGROUND情報の格納オブジェクトを取得
        _backGroundCollection = _root.ActiveDocument.BackGroundCollection

        ' 次のフォームでロードされる背景図情報を格納したPAGEオブジェクトを保持
        _sourceSdoPage = sdoSourcePage
        _isGridLineViewing = isShowGrid
        _adjustmentC1CommandDock.Width = HighDpiInitialize.GetEnvDpiPixel(_adjustmentC1CommandDock.Width)
        ' Places the multi-floor button just right of the main tool strip, separated by the
        ' button's own left margin.
        _applyToMultiFloorButton.Location = New Point(_mainToolStrip.Location.X + _mainToolStrip.Width + _applyToMultiFloorButton.Margin.Left, _applyToMultiFloorButton.Location.Y)

        ' Taken here for the tubing case; the instrumentation branch below overrides it and
        ' LoadData sets it again.
        _systemKey = _root.ActiveDocument.ActiveSystem.Key
        _toolMode = toolMode


        Select Case toolMode
            Case ToolMode.TubingSystem
                _gridLayerKey = 255
                _systemBorderLayerKey = 105
            Case ToolMode.InstrumentationDiagram
                ' Grid and border share one key in this mode, so the grid button sets a single
                ' layer twice to the same state.
                _gridLayerKey = 10
                _systemBorderLayerKey = _gridLayerKey
                _systemKey = _root.ActiveDocument.ActiveInstrumentKey
        End Select


        ' 各情報クラスの初期化
        _adjustValuePosition = New BackGroundObject.Position
        _adjustMagnificationRatio = New BackGroundObject.MagnificationRatio
        _aspectRatio = New AspectRatio
        ' Form上の文字列表示の設定
        SetFormText()

        ' データ読込み処理
        LoadData()

        ' 読込んだ値を参照してSdoPageの生成と表示
        LoadPage()

        CreateDrawReportsSheetArea()

        ' ------------------
        ' イベントハンドラの設定
        ' ------------------
        AddHandler _sdoActivePage.ShapeSelected, AddressOf SdoActivePage_ShapeSelected
        AddHandler _sdoActivePage.ShapeDeleted, AddressOf SdoActivePage_ShapeDeleted
        AddHandler _sdoActivePage.ShapeMoved, AddressOf SdoActivePage_ShapeMoved
        AddHandler _sdoActivePage.ShapeMoving, AddressOf sdoActivePage_ShapeMoving
        AddHandler _sdoActivePage.ShapeEditHandleMoved, AddressOf SdoActivePage_ShapeEditHandleMoved
        AddHandler _sdoActivePage.ShapeEditHandleMoving, AddressOf SdoActivePage_ShapeEditHandleMoving

        ' Each NumericUpDown directly inside the size-adjustment group also gets NumericUD_Leave
        ' on Leave, next to any handlers bound with Handles.
        For Each objParam As Object In _imageSizeAdjustmentGroupBox.Controls
            If TypeOf objParam Is NumericUpDown Then
                AddHandler DirectCast(objParam, NumericUpDown).Leave, AddressOf NumericUD_Leave
            End If
        Next
        RefreshToolButton()
        ' When LoadPage found no background shape, the position, size and brightness inputs stay
        ' disabled until a picture is inserted or an undo or redo brings one back.
        If _isSetBackGround = False Then
            _imageSizeAdjustmentGroupBox.Enabled = False
            _transparencyNumericUpDown.Enabled = False
            _transparencyTrackBar.Enabled = False
        End If
        _processMode = ProcessMode.ProcessEnd
    End Sub
#End Region

#Region "Toolbar Button"

    Private Sub InsertImageButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _insertImageButton.Click
        'inPageにShape等が存在する場合、「元に戻せません」ダイアログを出力
        Dim abandonThisProcess As Boolean = False

        ' True when any shape sits on the current background layer; replacing it then needs the
        ' user's consent, because ActivePageUndoBuffersClear empties the undo history.
        Dim shapePresence = Aggregate shapeItem In _sdoActivePage.Shapes _
                Let shape_layer = shapeItem.LayerKey _
                Where shape_layer = _layerKey _
                Into Any()
        ' ActivePageUndoBuffersClear returns True when the user pressed OK, so the negated flag is
        ' True only when the user cancelled.
        If shapePresence Then abandonThisProcess = Not ActivePageUndoBuffersClear()

        If abandonThisProcess = False Then
            Dim fileDialog As New OpenFileDialog()
            fileDialog.Title = getString("D0070F0001")
            fileDialog.FileName = ""

            ' The first open dialog starts in the configured current folder; later ones start
            ' where the last file was picked.
            If String.IsNullOrEmpty(_fileInitialDirectory) Then
                fileDialog.InitialDirectory = _root.AppConfig.CurrentFolderPath
            Else
                fileDialog.InitialDirectory = _fileInitialDirectory
            End If

            fileDialog.Filter = "All File (*.bmp;*.jpg;*.png;*.dwg;*.dxf)|*.bmp;*.jpg;*.png;*.dwg;*.dxf|" + _
                                       "Image File (*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png|" + _
                                       "CAD File (*.dwg;*.dxf)|*.dwg;*.dxf"

            If fileDialog.ShowDialog() = DialogResult.OK Then
                _fileInitialDirectory = Path.GetDirectoryName(fileDialog.FileName)
                Dim extension As String = Path.GetExtension(fileDialog.FileName)

                ' UpdateBackgroundFile swaps the picture on the working page and returns False,
                ' after showing its own message, when loading or inserting fails; the temp copy
                ' and enabling below happen only on success.
                If UpdateBackgroundFile(fileDialog.FileName) Then
                    _sdoActivePage.Saved = False

                    ''''''''''''''''''
                    '（追加）　透過度処理用オリジナルファイル登録
                    If _tempOriginFileName.Length > 0 AndAlso File.Exists(_tempOriginFileName) Then
                        File.Delete(_tempOriginFileName)
                    End If

                    Dim randomFileName As String = Path.GetFileNameWithoutExtension(Path.GetRandomFileName())
                    Dim filePath As String = Path.Combine(Path.GetTempPath, randomFileName & extension)

                    _tempOriginFileName = filePath
                    File.Copy(fileDialog.FileName, _tempOriginFileName)
                    ''''''''''''''''''

                    If _isSetBackGround = False Then
                        _imageSizeAdjustmentGroupBox.Enabled = True
                        _isSetBackGround = True
                        _transparencyNumericUpDown.Enabled = True
                        _transparencyTrackBar.Enabled = True
                    End If

                    ' Read by the caller through LoadedOriginFilePath.
                    _loadedOriginFilePath = fileDialog.FileName
                End If

                ' The report area is reset on every accepted pick, even a failed one: unchecked,
                ' no type selected, and SetReportAreaShapeSize then gives the rectangle an empty
                ' region, because index -1 matches no case in GetDrawTypeRectRegion.
                _reportAreaSettingCheck.Enabled = _isSetBackGround

                _reportAreaComboBox.SelectedIndex = -1

                _reportAreaSettingCheck.Checked = False

                SetReportAreaShapeSize()

            End If
            fileDialog.Dispose()
            ' Resets brightness for the new picture; the property setter does nothing when it is
            ' already 0.
            Brightness = 0
            ' Applies the checkbox's lock state to each top-level shape on the picture layers, as
            ' the checkbox handler does, so the new image follows the current setting.
            If _aspectRatioCheckBox.Checked Then
                Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
                Dim backgroundParentShapeKeys As New SdoShapeKeyList()
                For Each backgroundLayer As SdoLayer In layerList
                    For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                        If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                            _sdoActivePage.Shapes.Item(key).AspectLocked = True
                        End If
                    Next
                Next
                CheckAspectRatio()
            Else
                Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
                Dim backgroundParentShapeKeys As New SdoShapeKeyList()
                For Each backgroundLayer As SdoLayer In layerList
                    For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                        If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                            _sdoActivePage.Shapes.Item(key).AspectLocked = False
                        End If
                    Next
                Next
                _aspectRatio = New AspectRatio
            End If
        End If

    End Sub
    ''' <summary>
    ''' A failing undo empties the history instead of letting the exception escape.
    ''' </summary>
    Private Sub UndoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _undoToolStripButton.Click
        Try
            _sdoActivePage.Undo()
        Catch ex As Exception
            _sdoActivePage.UndoBuffers.Clear()
        End Try

        _sdoActivePage.Draw()
        ' アンドゥ、リドゥ、デリートボタンの使用可否を設定する
        _undoToolStripButton.Enabled = _sdoActivePage.CanUndo()
        _redoToolStripButton.Enabled = _sdoActivePage.CanRedo()
        _deleteToolStripButton.Enabled = _sdoActivePage.CanDelete()
        ' The image inputs follow whether any background layer still holds a shape after the undo,
        ' since undo can bring a picture back or remove it.
        If CheckExistBackgroundImage() Then
            _imageSizeAdjustmentGroupBox.Enabled = True
            _isSetBackGround = True
            _transparencyNumericUpDown.Enabled = True
            _transparencyTrackBar.Enabled = True
        Else
            _imageSizeAdjustmentGroupBox.Enabled = False
            _isSetBackGround = False
            _transparencyNumericUpDown.Enabled = False
            _transparencyTrackBar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same handling as undo: a failing redo clears the history, and the inputs follow
    ''' CheckExistBackgroundImage afterwards.
    ''' </summary>
    Private Sub RedoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _redoToolStripButton.Click
        Try

            _sdoActivePage.Redo()
        Catch ex As Exception
            _sdoActivePage.UndoBuffers.Clear()
        End Try

        _sdoActivePage.Draw()
        ' アンドゥ、リドゥ、デリートボタンの使用可否を設定する
        _undoToolStripButton.Enabled = _sdoActivePage.CanUndo()
        _redoToolStripButton.Enabled = _sdoActivePage.CanRedo()
        _deleteToolStripButton.Enabled = _sdoActivePage.CanDelete()
        If CheckExistBackgroundImage() Then
            _imageSizeAdjustmentGroupBox.Enabled = True
            _isSetBackGround = True
            _transparencyNumericUpDown.Enabled = True
            _transparencyTrackBar.Enabled = True
        Else
            _imageSizeAdjustmentGroupBox.Enabled = False
            _isSetBackGround = False
            _transparencyNumericUpDown.Enabled = False
            _transparencyTrackBar.Enabled = False
        End If
    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteToolStripButton.Click
        Dim abandonThisProcess As Boolean = False

        Dim shapePresence = Aggregate shapeItem In _sdoActivePage.Shapes _
                Let shape_layer = shapeItem.LayerKey _
                Where shape_layer = _layerKey _
                Into Any()

        If shapePresence Then abandonThisProcess = Not ActivePageUndoBuffersClear()

        If abandonThisProcess = False Then
            ' Runs after the user agreed to lose the history, or at once when the background layer
            ' was empty.
            _sdoActivePage.Delete()

            ' The report option is switched off and disabled here, because the picture its region
            ' may depend on can be gone.
            _reportAreaSettingCheck.Checked = False
            _reportAreaSettingCheck.Enabled = False
            _reportAreaComboBox.SelectedIndex = -1
            _reportAreaComboBox.Enabled = False

            SetReportAreaShapeSize()

            _sdoActivePage.Draw()
            ' アンドゥ、リドゥ、デリートボタンの使用可否を設定する
            _sdoActivePage.UndoBuffers.Clear()
            _undoToolStripButton.Enabled = _sdoActivePage.CanUndo()
            _redoToolStripButton.Enabled = _sdoActivePage.CanRedo()
            _deleteToolStripButton.Enabled = _sdoActivePage.CanDelete()
            _isSetBackGround = CheckExistBackgroundImage()
            _imageSizeAdjustmentGroupBox.Enabled = _isSetBackGround
            _transparencyNumericUpDown.Enabled = _isSetBackGround
            _transparencyTrackBar.Enabled = _isSetBackGround
        End If

    End Sub

    ''' <summary>
    ''' Asks the user to confirm losing the undo history. Returns True and clears the history and
    ''' disables undo and redo on OK; returns False on Cancel, and also when no working page exists.
    ''' </summary>
    Private Function ActivePageUndoBuffersClear() As Boolean
        Dim abandonThisProcess As Boolean = False

        If _sdoActivePage IsNot Nothing Then
            abandonThisProcess = MessageBox.Show(getString("D0001M0157"), _
                                                 Application.ProductName, _
                                                 MessageBoxButtons.OKCancel, _
                                                 MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK

            If abandonThisProcess = True Then
                _sdoActivePage.UndoBuffers.Clear()

                _undoToolStripButton.Enabled = False
                _redoToolStripButton.Enabled = False
            End If
        End If

        Return abandonThisProcess
    End Function

#Region "View Control"

    Private Sub FitPageToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _fitPageToolStripButton.Click
        _sdoActivePage.ZoomAll(False)
    End Sub

    Private Sub ZoomInToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _zoomInToolStripButton.Click
        _sdoActivePage.ZoomIn(0.0)
    End Sub

    Private Sub ZoomOutToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _zoomOutToolStripButton.Click
        _sdoActivePage.ZoomOut(0.0)
    End Sub

    Private Sub SpacifyAreaToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _spacifyAreaToolStripButton.Click
        _sdoActivePage.OperationMode = SdoOperationModes.AreaZoom
    End Sub

    Private Sub GripControlToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _gripControlToolStripButton.Click
        ' Toggles hand scrolling, going back to whatever mode was active before it.
        If _sdoActivePage.OperationMode = SdoOperationModes.HandScroll Then
            _sdoActivePage.OperationMode = _sdoActivePage.PreOperationMode
        Else
            _sdoActivePage.OperationMode = SdoOperationModes.HandScroll
        End If
    End Sub
    Private Sub ViewGridLineToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _viewGridLineToolStripButton.Click
        ' Both layers must exist; the grid layer's visibility decides the new state and the border
        ' layer is set to match it.
        If _sdoActivePage.Layers.Contains(_gridLayerKey) AndAlso _sdoActivePage.Layers.Contains(_systemBorderLayerKey) Then
            If _sdoActivePage.Layers(_gridLayerKey).Visible Then
                _sdoActivePage.Layers(_gridLayerKey).Visible = False
                _sdoActivePage.Layers(_systemBorderLayerKey).Visible = False
            Else
                _sdoActivePage.Layers(_gridLayerKey).Visible = True
                _sdoActivePage.Layers(_systemBorderLayerKey).Visible = True
            End If
            _sdoActivePage.Draw()
        End If


    End Sub


#End Region
#End Region


#Region "Multi-story setting"
    ''' <summary>
    ''' The current floor list is handed to the sub-dialog as its starting selection and replaced by
    ''' a copy of its result only on OK, so Cancel keeps the earlier choice; SaveData loops over
    ''' this list.
    ''' </summary>
    Private Sub _applyToMultiFloorButton_Click(sender As System.Object, e As System.EventArgs) Handles _applyToMultiFloorButton.Click
        Using multiFloorDialog As New BackGroundMultiFloorDialog(_activeTubingSystem, _saveFloorKeys)
            Dim dlgResult As DialogResult = multiFloorDialog.ShowDialog()
            If dlgResult = Windows.Forms.DialogResult.OK Then
                _saveFloorKeys = New List(Of Integer)(multiFloorDialog.SaveFloorKeys)
            End If
        End Using
    End Sub
#End Region

#Region "Drawing Image Input Control Event Handler"

    ''' <summary>
    ''' 倍率入力値：横が変更されたときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HorizontalMagnificationRatioNumericUpDown_Leave(sender As System.Object, e As System.EventArgs) Handles _horizontalMagnificationRatioNumericUpDown.Leave
        ''' アスペクト比ロックが有効な場合に処理
        If _aspectRatioCheckBox.Checked Then
            ''' バッファの幅、高さが両立している場合に処理
            If _aspectRatio.Width > 0 Then
                ''' 変更後の横の値
                Dim horizontalRatio As Decimal = _horizontalMagnificationRatioNumericUpDown.Value
                ''' アスペクト比（高さ/幅）
                Dim aspectHeigh As Double = _aspectRatio.Heigh / _aspectRatio.Width
                ''' アスペクト比（高さ/幅）に応じて変更後の縦の値をを求める
                Dim heigh As Decimal = horizontalRatio * aspectHeigh

                ''' 計算結果を反映する
                _vertivalMagnificationRatioNumericUpDown.Value = heigh
            End If
        End If

    End Sub

    ''' <summary>
    ''' 倍率入力値：縦が変更されたときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub VertivalMagnificationRatioNumericUpDown_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _vertivalMagnificationRatioNumericUpDown.Leave
        ''' アスペクト比ロックが有効な場合に処理
        If _aspectRatioCheckBox.Checked Then
            ''' バッファの幅、高さが両立している場合に処理
            If _aspectRatio.Heigh > 0 Then
                ''' 変更後の縦の値
                Dim verticalRatio As Decimal = _vertivalMagnificationRatioNumericUpDown.Value
                ''' アスペクト比（幅/高さ）
                Dim aspectWidth As Double = _aspectRatio.Width / _aspectRatio.Heigh
                ''' アスペクト比（幅/高さ）に応じて変更後の横の値をを求める
                Dim horizontalRatio As Decimal = verticalRatio * aspectWidth

                ''' 計算結果を反映する
                _horizontalMagnificationRatioNumericUpDown.Value = horizontalRatio
            End If
        End If

    End Sub

    ''' <summary>
    ''' アスペクト比ロック操作時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AspectRatioCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _aspectRatioCheckBox.CheckedChanged
        ' Skipped during construction: LoadData sets the checkbox before LoadPage creates
        ' _sdoActivePage, and LoadPage applies the lock itself.
        If _processMode = ProcessMode.Loading Then
            Exit Sub
        End If
        If _aspectRatioCheckBox.Checked = True Then
            ''' アスペクト比ロックが有効になった場合に処理

            ''' 入力部に表示されているイメージの幅と高さを求める
            Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
            Dim backgroundParentShapeKeys As New SdoShapeKeyList()
            For Each backgroundLayer As SdoLayer In layerList
                For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                    If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                        _sdoActivePage.Shapes.Item(key).AspectLocked = True
                    End If
                Next
            Next
            ' Captures the current magnification values as the ratio the Leave handlers keep:
            ' locked at 2 and 1, a later horizontal entry of 3 gives a vertical of 1.5.
            CheckAspectRatio()

        Else

            ''' アスペクト比ロックが無効になった場合に処理
            Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
            Dim backgroundParentShapeKeys As New SdoShapeKeyList()
            For Each backgroundLayer As SdoLayer In layerList
                For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                    If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                        _sdoActivePage.Shapes.Item(key).AspectLocked = False
                    End If
                Next
            Next
            ''' アスペクトロックバッファをリセットする
            _aspectRatio = New AspectRatio
        End If

    End Sub

#End Region

#Region "SdoPage Event Handler"
    ''' <summary>
    ''' shapeMovingハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdoActivePage_ShapeMoved(sender As Object, e As SdoShapesEventArgs)
        ' The report rectangle carries the TagReportsSheetArea tag; moving it selects combo index
        ' 3, which SetReportAreaShapeSize below passes to GetDrawTypeRectRegion as a
        ' ReportBGDrawType. Any other moved shape writes its pin into the position fields and
        ' marks the page unsaved.
        For Each item As SdoShape In e.ShapeList
            If TypeOf item.Tag Is String AndAlso item.Tag = TagReportsSheetArea Then
                _reportAreaComboBox.SelectedIndex = 3
            Else
                _xPositionNumericUpDown.Value = item.Pin.X
                _yPositionNumericUpDown.Value = item.Pin.Y
                _sdoActivePage.Saved = False
            End If
        Next
        SetReportAreaShapeSize()
    End Sub
    ''' <summary>
    ''' _sdoActivePage移動検知
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub sdoActivePage_ShapeMoving(sender As Object, e As SdoOffsetCancelShapesEventArgs)
        ' Only the first shape in the list is checked: a pin beyond -99999.9999 or 99999.9999 on
        ' either axis cancels the move, so ShapeMoved never writes such a value for that shape
        ' into the position fields.
        Dim shapeMinValue As Double = -99999.9999
        Dim shapeMaxValue As Double = 99999.9999
        If e.ShapeList.First.Pin.X < shapeMinValue OrElse shapeMaxValue < e.ShapeList.First.Pin.X OrElse _
            e.ShapeList.First.Pin.Y < shapeMinValue OrElse shapeMaxValue < e.ShapeList.First.Pin.Y Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Shape移動後に発生するイベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdoActivePage_ShapeEditHandleMoved(sender As Object, e As SdoShapeEditHandleEventArgs)
        ' Magnification is the current size over the size recorded at insert or load: an image
        ' inserted 400 wide and dragged to 600 shows 1.5 in the horizontal field.
        If e.Shape.ShapeType = SdoShapeTypes.イメージ Then
            _xPositionNumericUpDown.Value = e.Shape.Pin.X
            _yPositionNumericUpDown.Value = e.Shape.Pin.Y
            _horizontalMagnificationRatioNumericUpDown.Value = e.Shape.Width / _imageWidth
            _vertivalMagnificationRatioNumericUpDown.Value = e.Shape.Height / _imageHeight
            _sdoActivePage.Saved = False
        End If

        ' Resizing the report rectangle by its handles also switches the combo to index 3.
        If TypeOf e.Shape.Tag Is String AndAlso e.Shape.Tag = TagReportsSheetArea Then
            _reportAreaComboBox.SelectedIndex = 3
        End If

        SetReportAreaShapeSize()
    End Sub
    ''' <summary>
    ''' SdoPage移動中イベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdoActivePage_ShapeEditHandleMoving(sender As Object, e As SdoCancelShapeEditHandleEventArgs)
        Dim shapeMinValue As Double = -99999.9999
        Dim shapeMaxValue As Double = 99999.9999
        ' An image's ratios below 0.1, the minimum of the magnification fields, or above 99999.9999
        ' are refused while dragging, so ShapeEditHandleMoved can write them back into the fields.
        If e.Shape.ShapeType = SdoShapeTypes.イメージ AndAlso (0.1 > e.Shape.Width / _imageWidth OrElse shapeMaxValue < e.Shape.Width / _imageWidth OrElse 0.1 > e.Shape.Height / _imageHeight OrElse _
                shapeMaxValue < e.Shape.Height / _imageHeight) Then
            e.Cancel = True
        End If
        ' Same pin bounds as sdoActivePage_ShapeMoving, checked for any shape type.
        If e.Shape.Pin.X < shapeMinValue OrElse shapeMaxValue < e.Shape.Pin.X OrElse e.Shape.Pin.Y < shapeMinValue OrElse shapeMaxValue < e.Shape.Pin.Y Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' SdoPage Shape選択時のイベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdoActivePage_ShapeSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ignored during construction. Any selection enables the delete button, and
        ' RefreshToolButton then sets it again from CanDelete together with undo and redo.
        If _processMode <> ProcessMode.Loading Then
            If TypeOf sender Is SdoPage Then
                Dim sdoCurrentPage As SdoPage = sender
                If sdoCurrentPage.Selection.Count > 0 AndAlso sdoCurrentPage.Selection(0).ShapeType <> SdoShapeTypes.イメージ Then
                    If sdoCurrentPage.Shapes.GetCountOfLayerKey(_layerKey) <> 0 Then
                        Dim backgroundImageShape As SdoShape = _
                            (From item In sdoCurrentPage.Shapes _
                                Where item.LayerKey = _layerKey AndAlso item.ShapeType = SdoShapeTypes.イメージ).First
                        sdoCurrentPage.Selection.Contains(backgroundImageShape)
                    End If
                End If
            End If
            ' 削除ボタンの使用可否を設定する
            _deleteToolStripButton.Enabled = True
            RefreshToolButton()
        End If
    End Sub
    ''' <summary>
    ''' SdoPage Shape削除時のイベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdoActivePage_ShapeDeleted(ByVal sender As Object, ByVal e As SdoShapesEventArgs)
        ' Any deletion after load marks the working page unsaved, which makes FormClosing ask
        ' before closing.
        If _processMode <> ProcessMode.Loading Then
            _sdoActivePage.Saved = False
        End If
    End Sub
#End Region
#Region "Change Picture Setting"
    ''' <summary>
    ''' 設定ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _setButton.Click

        ' The field values are copied first because RunBackgroundAdjust reads _adjustValuePosition
        ' and _adjustMagnificationRatio, not the controls.
        _adjustValuePosition.XPosition = _xPositionNumericUpDown.Value
        _adjustValuePosition.YPosition = _yPositionNumericUpDown.Value
        _adjustMagnificationRatio.Horizontal = _horizontalMagnificationRatioNumericUpDown.Value
        _adjustMagnificationRatio.Vertical = _vertivalMagnificationRatioNumericUpDown.Value

        'inPageにBackGroundのShape等が存在する場合、「元に戻せません」ダイアログを出力
        Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
        ' Collects only top-level shapes on every picture layer; child shapes follow their parents
        ' when those are moved and scaled.
        Dim backgroundParentShapeKeys As New SdoShapeKeyList()
        For Each backgroundLayer As SdoLayer In layerList
            For Each backgroundParentShapeKey As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                If _sdoActivePage.Shapes.Item(backgroundParentShapeKey).ParentShapeKey = -1 Then
                    backgroundParentShapeKeys.Add(backgroundParentShapeKey)
                End If
            Next backgroundParentShapeKey
        Next backgroundLayer
        If backgroundParentShapeKeys.Count <> 0 Then
            ' The undo buffer joins the history only if the adjustment recorded something in it.
            Dim undoBuffer As SdoUndoBuffer = _sdoActivePage.UndoBuffers.Create()
            Dim shapeException As Exception = Nothing
            If RunBackgroundAdjust(backgroundParentShapeKeys, undoBuffer, shapeException) Then
                If undoBuffer.Count <> 0 Then
                    _sdoActivePage.UndoBuffers.Add(undoBuffer)
                End If
                _sdoActivePage.Selection.Clear()

                _sdoActivePage.Draw()

                _sdoActivePage.Saved = False
            Else
                MessageBox.Show(getString("D0070M0000"), _
                                Application.ProductName, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End If
        Else
            ' No background shape on any picture layer: a warning instead of an adjustment.
            MessageBox.Show(getString("D0070M0001"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        ' Runs in all three outcomes, so the toolbar and the report rectangle follow the image's
        ' new bounds.
        RefreshToolButton()
        SetReportAreaShapeSize()
        _sdoActivePage.Draw()
    End Sub
#End Region

#Region "Ok, Cancel Button"

    ''' <summary>
    ''' 保存ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click

        ' Moving focus to the button lets a numeric field that is still being edited raise its
        ' Leave handler before its value is saved.
        _okButton.Focus()

        ' SaveData leaves _sdoActivePage.Saved True, so the FormClosing prompt does not appear on
        ' this close. The result is set here, after SaveData, and not on the button: Mono raises the
        ' closing events as soon as a modal form's DialogResult is set, before the Click handler.
        SaveData()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' キャンセルボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _cancelButton_Click(sender As System.Object, e As System.EventArgs) Handles _cancelButton.Click
        ' Marking the working page saved keeps FormClosing from prompting, so Cancel discards
        ' edits without asking; clearing the path tells the caller through LoadedOriginFilePath
        ' that no new file applies.
        _sdoActivePage.Saved = True
        _loadedOriginFilePath = ""
        MyBase.Close()
    End Sub


    Private Sub me_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-started close with unsaved edits prompts: Yes saves and then closes, No
        ' closes without saving, Cancel keeps the dialog open.
        If e.CloseReason = CloseReason.UserClosing AndAlso _sdoActivePage.Saved = False Then
            Select Case MessageBox.Show(String.Format(getString("D0001M0010"), Me.Text), Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case DialogResult.Yes
                    ' ./OK
                    SaveData()
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Handlers come off before the working page is disposed; the temp copy of the picked file is
    ''' deleted here, so it lives only as long as the dialog.
    ''' </summary>
    Private Sub Me_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' _sdoActivePageのイベントハンドラの削除
        RemoveHandlerOfSdo(_sdoActivePage)

        ' 明るさ調整用のオブジェクトの不要化
        If _divideImage IsNot Nothing Then
            _divideImage.Dispose()
            _divideImage = Nothing
        End If

        ' _sdoActivePageの破棄
        If _sdoActivePage IsNot Nothing Then
            _sdoActivePage.Dispose()
            _sdoActivePage = Nothing
        End If

        ' 透過度処理用オリジナルファイルの削除
        If File.Exists(_tempOriginFileName) Then
            File.Delete(_tempOriginFileName)
        End If

        GC.Collect()
    End Sub
    
#End Region

    ''' <summary>
    ''' Wired only in tubing mode, by CreateDrawReportsSheetArea after the controls get their loaded
    ''' values. Checking selects combo index 2, unchecking clears the selection, and layer 0 is
    ''' shown or hidden together with the rectangle.
    ''' </summary>
    Private Sub _reportAreaSettingCheck_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Dim layerObj As SdoLayer = _sdoActivePage.Layers(0)
        If _reportAreaSettingCheck.Checked Then
            _reportAreaComboBox.Enabled = True
            _reportAreaComboBox.SelectedIndex = 2
            SetReportAreaShapeSize()
            layerObj.Visible = True
        Else
            _reportAreaComboBox.Enabled = False
            _reportAreaComboBox.SelectedIndex = -1
            SetReportAreaShapeSize()
            layerObj.Visible = False
        End If
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Each type change reshapes the rectangle through GetDrawTypeRectRegion and redraws.
    ''' </summary>
    Private Sub _reportAreaComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        SetReportAreaShapeSize()
        _sdoActivePage.Draw()
    End Sub

#Region "LoadPage"
    ''' <summary>
    ''' Formの文字表示を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFormText()

        Dim widgetString As String = getString("D0070F0000")
        Me.Text = widgetString

        ' onlyフローティングヘルプ文字列の設定
        ' 設定は仮文字列
        _undoToolStripButton.ToolTipText = getString("D0001F0039")
        _redoToolStripButton.ToolTipText = getString("D0001F0040")
        _deleteToolStripButton.ToolTipText = getString("D0001F0037")
        _fitPageToolStripButton.ToolTipText = getString("D0001F0280")
        _zoomInToolStripButton.ToolTipText = getString("D0001F0322")
        _zoomOutToolStripButton.ToolTipText = getString("D0001F0323")
        _spacifyAreaToolStripButton.ToolTipText = getString("D0070F0004")
        _gripControlToolStripButton.ToolTipText = getString("D0070F0005")
        _viewGridLineToolStripButton.ToolTipText = getString("D0070F0006")
    End Sub

    ''' <summary>
    ''' システムに登録されているBackground情報のデータ読込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()
        ' Finds the record for this system, floor and mode, or creates one, then loads its values
        ' into the controls. In tubing mode the floor key takes part in the match; for
        ' instrumentation diagrams only the system key and mode do.
        Dim backGroundExist As Boolean = False

        Select Case _toolMode
            Case ToolMode.TubingSystem
                '管路系

                '図面クラスからBACKGROUND情報の格納オブジェクトを取得
                If _activeTubingSystem.FloorStructure = FloorStructureKey.Single Then
                    _floorStructure = FloorStructure.Single
                    _applyToMultiFloorButton.Visible = False

                ElseIf _activeTubingSystem.Floors.Count = 0 Then
                    _floorStructure = FloorStructure.BuildingAndNoFloor
                    _applyToMultiFloorButton.Visible = False

                Else
                    _floorStructure = FloorStructure.BuildingAndMultipleFloors
                    _floorKey = _activeTubingSystem.ActiveFloorKey
                    _saveFloorKeys = New List(Of Integer)
                    _saveFloorKeys.Add(_floorKey)
                    _applyToMultiFloorButton.Visible = True
                End If
                _systemKey = _activeTubingSystem.Key


                If _backGroundCollection IsNot Nothing Then
                    For Each backGroundObject As BackGroundObject In _backGroundCollection
                        ' The first record matching every key wins; later matches are not looked
                        ' at.
                        If backGroundObject.SystemKey = _systemKey AndAlso
                                backGroundObject.FloorKey = _floorKey AndAlso
                                backGroundObject.ToolMode = _toolMode Then

                            _backGroundObject = _backGroundCollection.Item(backGroundObject.Key)
                            backGroundExist = True
                            Exit For
                        End If
                    Next backGroundObject

                End If

            Case ToolMode.InstrumentationDiagram
                '計装図
                _floorStructure = FloorStructure.Single
                _applyToMultiFloorButton.Visible = False

                _systemKey = _root.ActiveDocument.ActiveInstrumentKey
                If _backGroundCollection IsNot Nothing Then
                    For Each backGroundObject As BackGroundObject In _backGroundCollection
                        If backGroundObject.SystemKey = _systemKey AndAlso
                                backGroundObject.ToolMode = _toolMode Then

                            _backGroundObject = _backGroundCollection.Item(backGroundObject.Key)
                            backGroundExist = True
                            Exit For
                        End If
                    Next backGroundObject

                End If
        End Select

        ' With no match, a fresh record is added to the collection and tagged with this mode; its
        ' default values then feed the controls below.
        If backGroundExist = False Then
            _backGroundObject = _backGroundCollection.Add
            _backGroundObject.ToolMode = _toolMode
        End If

        _imageShapeKey = _backGroundObject.SdoImageShapeKey

        _xPositionNumericUpDown.Value = _backGroundObject.ShapePosition.XPosition
        _yPositionNumericUpDown.Value = _backGroundObject.ShapePosition.YPosition
        ' Magnification starts at 1 because LoadPage takes _imageWidth and _imageHeight from the
        ' shape's current size; the stored ratio is not read here.
        _horizontalMagnificationRatioNumericUpDown.Value = 1
        _vertivalMagnificationRatioNumericUpDown.Value = 1

        ''''''''''''''''''''''''''''
        _aspectRatioCheckBox.Checked = _backGroundObject.IsMaintainAspectRatio
        ' _sdoActivePage does not exist yet, so the setter can at most rebuild _divideImage from
        ' the stored picture; no shape is repainted at this point.
        Brightness = _backGroundObject.Brightness
        _toolMode = _backGroundObject.ToolMode
    End Sub

    Private Sub LoadPage()

        ' Sdo生成
        Dim newSdoRoot As SdoRoot = CreateSdoRoot(_root.ActiveDocument)

        ' The working page gets its own SdoRoot and a full import of the caller's page, which the
        ' loop below then prunes.
        _sdoActivePage = New SdoPage(newSdoRoot)

        _sdoActivePage.Import(_sourceSdoPage)
        _sdoActivePage.GridVisible = _sourceSdoPage.GridVisible

        ' Walks layers from last to first, so RemoveAt never shifts a layer that is still to be
        ' visited.
        For index As Integer = _sdoActivePage.Layers.Count - 1 To 0 Step -1

            Dim pageLayer As SdoLayer = _sdoActivePage.Layers.ItemAt(index)

            ' Grid and border layers stay but lose the Background flag, so
            ' CheckExistBackgroundImage and the background branch below never treat them as
            ' picture layers.
            If pageLayer.Key = _gridLayerKey OrElse pageLayer.Key = _systemBorderLayerKey Then
                pageLayer.Background = False
                Continue For
            End If

            If pageLayer.Background Then
                ' In a multi-floor building only the active floor's layer survives (floor key 3
                ' keeps 3500). In other structures each background layer is kept, and the last one
                ' visited, the lowest index, ends up in _layerKey.
                If _floorStructure = FloorStructure.BuildingAndMultipleFloors AndAlso
                        (500 + _floorKey * 1000) <> pageLayer.Key Then
                    _sdoActivePage.Layers.RemoveAt(index)
                Else
                    pageLayer.Visible = True
                    pageLayer.Enabled = True
                    _layerKey = pageLayer.Key
                    Dim shapeList As List(Of SdoShape) = _sdoActivePage.Shapes.GetLayerShapeList(pageLayer.Key)

                    ' A non-empty background layer marks the background as set even when the
                    ' recorded image key is not on the page.
                    If shapeList.Count > 0 Then
                        _isSetBackGround = True
                        If _sdoActivePage.Shapes.Contains(_imageShapeKey) Then
                            Dim sdoBackgroundShape As SdoShape = _sdoActivePage.Shapes(_imageShapeKey)
                            If TypeOf sdoBackgroundShape Is SdoImageShape Then
                                ' The image's size at load becomes the 1.0 reference for the
                                ' magnification fields and for the edit-handle ratio checks.
                                Dim imageShape As SdoImageShape = DirectCast(sdoBackgroundShape, SdoImageShape)
                                ''''''''''''''''''''''''''
                                ' ( ※暫定対応　本来は、Sdo側の対応で解決 )
                                _imageWidth = imageShape.Width
                                _imageHeight = imageShape.Height
                                ''''''''''''''''''''''''''
                                If imageShape.DivideImage IsNot Nothing Then
                                    ' Merges the shape's existing tiles into one bitmap and
                                    ' re-tiles it through FromImageInfo; if that throws, the shape
                                    ' keeps its tiles and a message is shown.
                                    Try
                                        ''''''''''''''''''
                                        ' 透過度用デバイドイメージ生成（※新規の縮小データからの生成で負荷軽減）
                                        imageShape.DivideImage = FromImageInfo(New SdoImageInfo(imageShape.DivideImage.ToOneImage()), Nothing)
                                        ''''''''''''''''''

                                    Catch ex As Exception
                                        MessageBox.Show(getString("D0070M0003"), _
                                                        Application.ProductName, MessageBoxButtons.OK, _
                                                        MessageBoxIcon.Exclamation)

                                    End Try
                                End If
                            End If

                        End If
                    End If
                End If
            Else
                ' Non-background layers lose their shapes; the layers themselves go too, except
                ' layer 0, which the report rectangle uses.
                If pageLayer.Key <> _gridLayerKey AndAlso pageLayer.Key <> _systemBorderLayerKey Then
                    _sdoActivePage.Shapes.RemoveAll(pageLayer.Key)
                    If pageLayer.Key <> 0 Then
                        _sdoActivePage.Layers.RemoveAt(index)
                    End If
                End If
            End If

        Next index

        ' Applies the loaded aspect-lock choice now that the page exists, since the checkbox
        ' handler skipped it while Loading.
        If _aspectRatioCheckBox.Checked = True Then
            ''' アスペクト比ロックが有効になった場合に処理

            ''' 入力部に表示されているイメージの幅と高さを求める
            Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
            Dim backgroundParentShapeKeys As New SdoShapeKeyList()
            For Each backgroundLayer As SdoLayer In layerList
                For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                    If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                        _sdoActivePage.Shapes.Item(key).AspectLocked = True
                    End If
                Next
            Next
            CheckAspectRatio()

        Else

            ''' アスペクト比ロックが無効になった場合に処理
            Dim layerList As List(Of SdoLayer) = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)
            Dim backgroundParentShapeKeys As New SdoShapeKeyList()
            For Each backgroundLayer As SdoLayer In layerList
                For Each key As Integer In _sdoActivePage.Shapes.GetLayerShapeKeys(backgroundLayer.Key)
                    If _sdoActivePage.Shapes.Item(key).ParentShapeKey = -1 Then
                        _sdoActivePage.Shapes.Item(key).AspectLocked = False
                    End If
                Next
            Next
            ''' アスペクトロックバッファをリセットする
            _aspectRatio = New AspectRatio
        End If
        ' sdoActivePageの状態をここで記録しておく
        _sdoActivePage.Saved = True


        ' sdoActivePageの表示コントロール設定
        _sdoActivePage.OwnerContainer = _drawingPanel
    End Sub
#End Region

#Region "method Private"

    ''' <summary>
    ''' プレビュー更新、背景図調整見直し
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdateBackgroundFile(ByVal filePath As String) As Boolean
        ' Returns True only when the file gave an image and InsertImageData succeeded. On any
        ' failure one message is shown, with the exception text appended after two line breaks
        ' when an exception was caught.
        Dim returnValue As Boolean = False
        Dim retException As Exception = Nothing
        Dim analyzeError As Boolean = False
        Dim defaultCursol = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        ' LoadImageInfo returns Nothing or an info without an image on failure, so both are
        ' checked.
        Dim sourceSdoImageInfo As SdoImageInfo = LoadImageInfo(filePath)

        If sourceSdoImageInfo IsNot Nothing AndAlso sourceSdoImageInfo.Image IsNot Nothing Then
            Dim undoBuffer As SdoUndoBuffer
            Me.Cursor = Cursors.WaitCursor

            _sdoActivePage.Selection.Clear()

            ' One undo entry covers both removing the old picture and adding the new one.
            undoBuffer = _sdoActivePage.UndoBuffers.Create

            ' Also disposes _divideImage, which InsertImageData then rebuilds from the new
            ' picture.
            DeleteBackgroundLayerAndShape(_sdoActivePage, undoBuffer, LayerOwnerDatas.BackgroundPicture)

            analyzeError = Not InsertImageData(_sdoActivePage, undoBuffer, sourceSdoImageInfo, retException)

            If undoBuffer.Count <> 0 Then
                _sdoActivePage.UndoBuffers.Add(undoBuffer)
            End If
            RefreshToolButton()
            ' 倍率の設定を残すために初期化（EventHandlerがあるので特に意味はない）
            _horizontalMagnificationRatioNumericUpDown.Value = 1
            _vertivalMagnificationRatioNumericUpDown.Value = 1

            _sdoActivePage.Draw()

            Me.Cursor = defaultCursol

            If analyzeError = False Then
                returnValue = True
            End If
            ' The loaded info is released once tiles exist, since FromImageInfo drew them into new
            ' bitmaps owned by the shape and by _divideImage.
            sourceSdoImageInfo.Dispose()
            sourceSdoImageInfo = Nothing
            GC.Collect()
        Else
            analyzeError = True
        End If

        If analyzeError OrElse retException IsNot Nothing Then
            Me.Cursor = defaultCursol
            Dim messageString As String = getString("D0070M0002")

            If retException IsNot Nothing Then
                messageString += Chr(&HD) & Chr(&HA)
                messageString += Chr(&HD) & Chr(&HA)
                messageString += retException.Message
            End If

            MessageBox.Show(messageString, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' 背景図イメージ情報
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadImageInfo(ByVal filePath As String) As SdoImageInfo
        ' Reads a raster file directly, or renders a .dwg or .dxf file to a bitmap, and returns it
        ' as SdoImageInfo in the default bitmap format and screen resolution. On failure the image
        ' is disposed and the info is returned with Image Nothing, or Nothing when no info was
        ' made yet.
        Dim pageCreateMode As Boolean = False

        Dim extension As String = Path.GetExtension(filePath).ToLower()
        ' The extension is compared in lower case, so .DWG and .DXF take the CAD path too.
        If extension = ".dwg" OrElse extension = ".dxf" Then
            pageCreateMode = True
        End If

        Dim resultSdoImageInfo As SdoImageInfo = Nothing
        Dim resizeBmp As System.Drawing.Bitmap = Nothing

        Try

            If pageCreateMode Then

                'dwg読込はGC.Collect()、Thread.Sleepを明示実行
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
                System.Threading.Thread.Sleep(500)


                ' The CAD file is drawn on a hidden 2500 × 2000 control with a white background,
                ' hosted in _drawingPanel while it loads, fitted to its page and captured with
                ' GetImage; the control is then taken out of the panel and closed.
                Using dwgPage As Belnedex.Win.Drawing.DrawingPage = New Belnedex.Win.Drawing.DrawingPage()
                    dwgPage.Width = 2500
                    dwgPage.Height = 2000
                    dwgPage.BackGroundColor = Color.White
                    _drawingPanel.Controls.Add(dwgPage)
                    dwgPage.Visible = False
                    ' ファイル読込み
                    dwgPage.FileOpen(filePath, False)
                    ' dwgPageのコントロール内にページ全体を表示
                    dwgPage.ZoomFitPage(1.0)

                    ' 読込んだイメージの作成
                    Using orgBmp As Bitmap = dwgPage.GetImage()
                        resultSdoImageInfo = SdoImageInfo.FromImage(orgBmp)
                    End Using
                    _drawingPanel.Controls.Remove(dwgPage)
                    dwgPage.Close()
                End Using
            Else
                resultSdoImageInfo = SdoImageInfo.FromFile(filePath)
            End If

            ' A new 1 × 1 bitmap supplies the default pixel format and resolution; an image that
            ' differs in any of them is redrawn into a fresh bitmap of the same pixel size, so
            ' later tiling works on one uniform format.
            Using newBmp As Bitmap = New Bitmap(1, 1)
                If newBmp.PixelFormat <> resultSdoImageInfo.Image.PixelFormat OrElse
                    newBmp.HorizontalResolution <> resultSdoImageInfo.Image.HorizontalResolution OrElse
                    newBmp.VerticalResolution <> resultSdoImageInfo.Image.VerticalResolution Then

                    resizeBmp = New Bitmap(resultSdoImageInfo.Image.Width, resultSdoImageInfo.Image.Height)
                    ' A new bitmap's own resolution reads 0 under Mono, which SetResolution refuses; its
                    ' Graphics gives the resolution it is drawn at (the screen's, as on Windows).
                    Using resolution As Graphics = Graphics.FromImage(newBmp)
                        resizeBmp.SetResolution(resolution.DpiX, resolution.DpiY)
                    End Using
                    Using gp As Graphics = Graphics.FromImage(resizeBmp)
                        gp.DrawImage(resultSdoImageInfo.Image, 0, 0, resizeBmp.Width, resizeBmp.Height)
                    End Using

                    resultSdoImageInfo.Image.Dispose()

                    resultSdoImageInfo.Image = resizeBmp
                End If
            End Using

        Catch ex As Exception
            ' The partly built image is released, but the info object itself is still returned,
            ' which is why callers test its Image as well.
            If resultSdoImageInfo IsNot Nothing AndAlso resultSdoImageInfo.Image IsNot Nothing Then
                resultSdoImageInfo.Image.Dispose()
                resultSdoImageInfo.Image = Nothing
            End If

            If resizeBmp IsNot Nothing Then
                resizeBmp.Dispose()
            End If
        Finally
            GC.Collect()
        End Try

        Return resultSdoImageInfo
    End Function

    ''' <summary>
    ''' ツールバー表示更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshToolButton()
        ' Sets the undo, redo and delete buttons from the working page; called after each change
        ' that can alter the history or the selection.
        _undoToolStripButton.Enabled = _sdoActivePage.CanUndo
        _redoToolStripButton.Enabled = _sdoActivePage.CanRedo
        _deleteToolStripButton.Enabled = _sdoActivePage.CanDelete
    End Sub

    ''' <summary>
    ''' Removes shapes, not layers: for each background layer owned by layerOwnerData it gathers
    ''' every shape's top-most ancestor once and removes those, so child shapes go with their
    ''' parents. It also releases _divideImage.
    ''' </summary>
    Public Sub DeleteBackgroundLayerAndShape(ByVal page As SdoPage, ByVal undoBuffer As SdoUndoBuffer, ByVal layerOwnerData As LayerOwnerDatas)
        For index As Integer = page.Layers.Count - 1 To 0 Step -1
            Dim pageLayer As SdoLayer = page.Layers.ItemAt(index)

            If pageLayer.Background AndAlso pageLayer.OwnerData = layerOwnerData Then

                Dim shapeKeyList As New SdoShapeKeyList

                ' Walks shapes from last to first with Previous; a key is added once even when
                ' several children share one top-most shape.
                Dim currentShape As SdoShape = page.Shapes.Last()
                While currentShape IsNot Nothing
                    If currentShape.LayerKey = pageLayer.Key Then
                        Dim topMostShape As SdoShape = currentShape.TopMost
                        If shapeKeyList.Contains(topMostShape.Key) = False Then shapeKeyList.Add(topMostShape.Key)
                    End If
                    currentShape = page.Shapes.Previous(currentShape)
                End While

                For Each sdoShapeKey As Integer In shapeKeyList
                    page.Shapes.Remove(sdoShapeKey, True)
                Next

                RefreshToolButton()
            End If
        Next

        ' レイヤー、図形は複数階のときに既存の図形があるので削除してはならない
        ' profile/master.xmlで定義しているデフォルトのレイヤーも削除してはならない

        If _divideImage IsNot Nothing Then
            _divideImage.Dispose()
            _divideImage = Nothing
        End If
        GC.Collect()
    End Sub

    ''' <summary>
    ''' 編集したイメージのバックグラウンドへの挿入
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="undoBuffer"></param>
    ''' <param name="imageInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertImageData(ByVal page As SdoPage, _
                            ByVal undoBuffer As SdoUndoBuffer, _
                            ByVal imageInfo As SdoImageInfo, _
                            ByRef retException As Exception) As Boolean
        ' Builds _divideImage from the image, adds a second, separate tile set as a new image
        ' shape on the floor's background layer, and records the Add in undoBuffer. Returns False
        ' when the first tiling fails, with retException holding the cause.
        Dim returnValue As Boolean = True

        _divideImage = FromImageInfo(imageInfo, retException)


        If _divideImage IsNot Nothing Then

            Dim screenRectangle As System.Drawing.RectangleF = New System.Drawing.RectangleF(0, 0, imageInfo.Width, imageInfo.Height)

            ' ※上記部分は確実に通る、例外処理は必要なし

            Dim resolutionScaleHorizontal As Double = page.PaperWorldSize.Width / page.PaperSize.Width
            Dim resolutionScaleVertical As Double = page.PaperWorldSize.Height / page.PaperSize.Height

            Dim imageHorizontalSize As Double = ConvertValue.Round(imageInfo.Width * 80 / imageInfo.Image.HorizontalResolution, 0)
            Dim imageVerticalSize As Double = ConvertValue.Round(imageInfo.Height * 80 / imageInfo.Image.VerticalResolution, 0)

            Dim pageMaxHorizontalSize As Double = page.PaperWorldSize.Width
            Dim pageMaxVerticalSize As Double = page.PaperWorldSize.Height

            ' The shape is sized from the page, not from the pixels: a 2000 × 1000 image has ratio
            ' 2 and becomes page height × 2 wide and page height tall; a 1000 × 2000 image becomes
            ' page width wide and page width × 2 tall.
            Dim dpiRatio As Double = imageInfo.Width / imageInfo.Height

            Dim zoomSize As SdoSize = Nothing
            If dpiRatio > 1 Then
                zoomSize = New SdoSize(pageMaxVerticalSize * dpiRatio, pageMaxVerticalSize)
            Else
                zoomSize = New SdoSize(pageMaxHorizontalSize, pageMaxHorizontalSize / dpiRatio)
            End If

            ' Centre chosen so the image's left edge lies at x = 0 and its top edge at the page's
            ' maximum y.
            Dim centerPosition As New Belnedex.DrawingObjects.SdoPoint(zoomSize.Width / 2, pageMaxVerticalSize - zoomSize.Height / 2)

            Dim newSdoImageShape As SdoImageShape

            ' ※上記部分は確実に通る、例外処理は必要なし

            If _floorStructure = FloorStructure.BuildingAndMultipleFloors Then
                _layerKey = 500 + _floorKey * 1000
            Else
                _layerKey = 500
            End If

            ' A missing layer is created visible and enabled as a background layer with OwnerData
            ' 0, the BackgroundPicture owner, so GetBackgroundLayerList finds it.
            If _sdoActivePage.Layers.Contains(_layerKey) = False Then
                Dim nomalBackGroundPictureLayer As SdoLayer = _sdoActivePage.Layers.Add(_layerKey, "BackGroundImage")
                nomalBackGroundPictureLayer.Background = True
                nomalBackGroundPictureLayer.GroupName = _layerGroupNameOfBackground
                nomalBackGroundPictureLayer.Visible = True
                nomalBackGroundPictureLayer.Enabled = True
                nomalBackGroundPictureLayer.OwnerData = 0
            End If

            ' FromImageInfo runs again so the shape owns tiles separate from _divideImage;
            ' brightness changes repaint the shape's tiles from the untouched _divideImage.
            newSdoImageShape = page.Shapes.AddImage(centerPosition, zoomSize, FromImageInfo(imageInfo, retException), _layerKey)
            newSdoImageShape.AspectLocked = True

            newSdoImageShape.PinType = SdoShapePinTypes.CenterMiddle
            newSdoImageShape.Pin = centerPosition
            newSdoImageShape.ZOrder(1)
            newSdoImageShape.Refresh()
            undoBuffer.AddShape(SdoUndoActionTypes.Add, newSdoImageShape.Key, True, False)

            newSdoImageShape.Select()

            ' The new shape's key, pin and size become the references for the position fields and
            ' for later magnification ratios.
            _imageShapeKey = newSdoImageShape.Key
            _xPositionNumericUpDown.Value = newSdoImageShape.Pin.X
            _yPositionNumericUpDown.Value = newSdoImageShape.Pin.Y

            _imageWidth = newSdoImageShape.Width
            _imageHeight = newSdoImageShape.Height
        Else
            returnValue = False
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' イメージ情報から分割イメージを生成する
    ''' </summary>
    ''' <param name="sourceImageInfo"></param>
    ''' <param name="retException"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function FromImageInfo(ByVal sourceImageInfo As SdoImageInfo, ByRef retException As Exception) As SdoDivideImage
        ' Splits an image into tiles of at most 1024 × 1024 pixels, each copied with up to 8 extra
        ' pixels from its neighbours on every side. On failure it disposes any tiles made, sets
        ' retException and returns Nothing.
        Dim divideWidth As Integer = 1024
        Dim divideHeight As Integer = 1024
        Dim overlap As Integer = 8

        retException = Nothing

        Dim resultDivideImage As New SdoDivideImage(sourceImageInfo.Width, sourceImageInfo.Height)
        Dim isConverted As Boolean = False
        Dim sourceBmp As Bitmap = Nothing

        Try
            ' Without a decoded image, one tile is built from the file bytes instead.
            If sourceImageInfo.Image IsNot Nothing Then
                Using newBmp As Bitmap = New Bitmap(1, 1)
                    If newBmp.PixelFormat <> sourceImageInfo.Image.PixelFormat OrElse
                        newBmp.HorizontalResolution <> sourceImageInfo.Image.HorizontalResolution OrElse
                        newBmp.VerticalResolution <> sourceImageInfo.Image.VerticalResolution Then

                        isConverted = True
                        sourceBmp = New Bitmap(sourceImageInfo.Image.Width, sourceImageInfo.Image.Height)
                        ' A new bitmap's own resolution reads 0 under Mono, which SetResolution refuses; its
                        ' Graphics gives the resolution it is drawn at (the screen's, as on Windows).
                        Using resolution As Graphics = Graphics.FromImage(newBmp)
                            sourceBmp.SetResolution(resolution.DpiX, resolution.DpiY)
                        End Using
                        Using gp As Graphics = Graphics.FromImage(sourceBmp)
                            gp.DrawImage(sourceImageInfo.Image, 0, 0, sourceBmp.Width, sourceBmp.Height)
                        End Using
                    Else
                        sourceBmp = sourceImageInfo.Image
                    End If
                End Using

                ' 指定サイズごとにイメージを分割する
                For y As Integer = 0 To resultDivideImage.Height - 1 Step divideHeight
                    Dim itemHeight As Integer = divideHeight
                    If resultDivideImage.Height - y < itemHeight Then
                        itemHeight = resultDivideImage.Height - y
                    End If

                    For x As Integer = 0 To resultDivideImage.Width - 1 Step divideWidth
                        Dim itemWidth As Integer = divideWidth
                        If resultDivideImage.Width - x < itemWidth Then
                            itemWidth = resultDivideImage.Width - x
                        End If

                        ' destRect marks where the tile's own area lies inside the copied bitmap.
                        ' At x = 0 the source starts at -8, is clipped to 0 and 1032 wide, and
                        ' destRect moves to 0; the last tile of a 2500-wide image, at x = 2048 and
                        ' 452 wide, copies 2040 to 2508, cut to 460 wide, with destRect left at 8.
                        Dim destRect As New Rectangle(overlap, overlap, itemWidth, itemHeight)
                        Dim srcRect As New Rectangle(x - overlap, y - overlap, itemWidth + overlap * 2, itemHeight + overlap * 2)

                        If srcRect.X < 0 Then
                            srcRect.Width = srcRect.Width + srcRect.X
                            destRect.X = destRect.X + srcRect.X
                            srcRect.X = 0
                        End If
                        If srcRect.Y < 0 Then
                            srcRect.Height = srcRect.Height + srcRect.Y
                            destRect.Y = destRect.Y + srcRect.Y
                            srcRect.Y = 0
                        End If
                        If srcRect.X + srcRect.Width > resultDivideImage.Width Then
                            srcRect.Width = srcRect.Width + (resultDivideImage.Width - (srcRect.X + srcRect.Width))
                        End If
                        If srcRect.Y + srcRect.Height > resultDivideImage.Height Then
                            srcRect.Height = srcRect.Height + (resultDivideImage.Height - (srcRect.Y + srcRect.Height))
                        End If

                        Dim itemBmp As New Bitmap(srcRect.Width, srcRect.Height)
                        Using g As Graphics = Graphics.FromImage(itemBmp)
                            g.DrawImage(sourceBmp, 0, 0, srcRect, GraphicsUnit.Pixel)
                        End Using

                        ' Each tile keeps its own position in the full image together with its
                        ' overlap rectangle.
                        resultDivideImage.Items.Add(New SdoDivideImageItem(x, y, New SdoImageInfo(itemBmp, Nothing), destRect))
                    Next
                Next

                ' Only the converted copy is released; an input bitmap used directly stays with
                ' the caller.
                If isConverted Then
                    sourceBmp.Dispose()
                End If
            Else
                Dim fileImageInfo As New SdoImageInfo(SdoImageInfo.CreateImage(sourceImageInfo.FileBytes), sourceImageInfo.FileBytes)
                resultDivideImage.Items.Add(New SdoDivideImageItem(0, 0, fileImageInfo))
            End If

        Catch ex As Exception
            If isConverted Then
                sourceBmp.Dispose()
            End If
            retException = ex

            If resultDivideImage IsNot Nothing Then
                For Each item As SdoDivideImageItem In resultDivideImage.Items
                    item.ImageInfo.Image.Dispose()
                Next
                resultDivideImage.Dispose()
            End If
            resultDivideImage = Nothing
        Finally
            GC.Collect()
        End Try

        Return resultDivideImage
    End Function

    ''' <summary>
    ''' 背景図設定変更処理
    ''' </summary>
    ''' <param name="backgroundParentShapeKeys"></param>
    ''' <param name="undoBuffer"></param>
    ''' <param name="retException"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RunBackgroundAdjust(ByVal backgroundParentShapeKeys As SdoShapeKeyList, _
                                         ByVal undoBuffer As SdoUndoBuffer, _
                                         ByRef retException As Exception) As Boolean
        ' Applies the fields' position and magnification to each listed shape in two passes. The
        ' first pass only converts a point per shape to device coordinates and stops at the first
        ' exception, leaving every shape unchanged; the second records an Edit undo entry, sets
        ' the pin and scales each shape.
        Dim returnValue As Boolean = False

        retException = Nothing

        Dim isException As Boolean = False

        For Each shapeKey As Integer In backgroundParentShapeKeys
            Dim targetShape As SdoShape = _sdoActivePage.Shapes(shapeKey)

            Try
                Dim devicePoint As Belnedex.DrawingObjects.SdoPoint
                Dim rectRegion As SdoRectRegion

                rectRegion = targetShape.RectRegion

                devicePoint = New Belnedex.DrawingObjects.SdoPoint( _
                                Convert.ToDouble(_adjustValuePosition.XPosition) + _
                                    rectRegion.Width * Convert.ToDouble(_adjustMagnificationRatio.Horizontal) _
                                , Convert.ToDouble(_adjustValuePosition.YPosition) + _
                                    rectRegion.Height * Convert.ToDouble(_adjustMagnificationRatio.Vertical))

                _sdoActivePage.ScreenDevice.GetDevicePoint(devicePoint)

            Catch ex As Exception
                Dim message As String = ex.Message
                retException = ex
            End Try

            If retException IsNot Nothing Then
                Exit For
            End If
        Next

        If retException Is Nothing Then

            For Each shapeKey As Integer In backgroundParentShapeKeys

                Dim targetShape As SdoShape = _sdoActivePage.Shapes(shapeKey)
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, shapeKey, True, False)

                targetShape.Pin = New Belnedex.DrawingObjects.SdoPoint(Convert.ToDouble(_adjustValuePosition.XPosition), Convert.ToDouble(_adjustValuePosition.YPosition))

                ' Scale factors are relative to the current size: with _imageWidth 400 and ratio
                ' 1.5 the target width is 600, so a shape now 300 wide gets xScale 2.
                Dim adjustWidth As Double = Convert.ToDouble(_imageWidth * _adjustMagnificationRatio.Horizontal)
                Dim adjustHeigh As Double = Convert.ToDouble(_imageHeight * _adjustMagnificationRatio.Vertical)

                Dim xScale As Double = adjustWidth / targetShape.Width
                Dim yScale As Double = adjustHeigh / targetShape.Height

                ' Scaling about the pin just set keeps that point where the position fields put
                ' it.
                targetShape.ChangeScale(targetShape.Pin, xScale, yScale)
                targetShape.Refresh()

                targetShape.ZOrder(1)
            Next

            returnValue = True
        End If
        Return returnValue
    End Function


    ''' <summary>
    ''' アスペクト比のロック（オン）状態でのロック値のチェック関数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckAspectRatio()
        ' Copies the magnification fields into _aspectRatio only when the image shape exists;
        ' otherwise the buffer keeps its last value, and a fresh all-zero buffer makes the Leave
        ' handlers skip their adjustment.
        If _sdoActivePage.Shapes.Contains(_imageShapeKey) = True Then
            Dim imageShape As SdoShape = _sdoActivePage.Shapes.Item(_imageShapeKey)

            ''' 背景図が存在している場合
            _aspectRatio.Width = _horizontalMagnificationRatioNumericUpDown.Value
            _aspectRatio.Heigh = _vertivalMagnificationRatioNumericUpDown.Value

        End If

    End Sub


    ''' <summary>
    ''' 公約数（GCD）を求める関数
    ''' </summary>
    ''' <param name="valueA"></param>
    ''' <param name="valueB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGcd(ByVal valueA As Integer, ByVal valueB As Integer) As Integer
        ' Euclid's method by recursion: GetGcd(12, 8) calls GetGcd(8, 4), then GetGcd(4, 0), which
        ' returns 4.
        If valueB <> 0 Then
            Return GetGcd(valueB, valueA Mod valueB)
        Else
            Return valueA
        End If
    End Function

    ''' <summary>
    ''' BackgroundPicture用のlayerを検索する
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="layerOwnerData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBackgroundLayerList(ByVal page As SdoPage, ByVal layerOwnerData As LayerOwnerDatas) As List(Of SdoLayer)

        ' Returns, in page order, the layers flagged Background whose OwnerData equals the given
        ' owner; the list is empty when none match.
        Dim layerList As New List(Of SdoLayer)

        For index As Integer = 0 To page.Layers.Count - 1
            Dim pageLayer As SdoLayer = page.Layers.ItemAt(index)

            If pageLayer.Background AndAlso pageLayer.OwnerData = layerOwnerData Then
                layerList.Add(pageLayer)
            End If

        Next index

        Return layerList
    End Function


    ''' <summary>
    ''' SdoRootを生成
    ''' </summary>
    ''' <param name="targetDocument"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSdoRoot(ByVal targetDocument As Document) As SdoRoot
        Dim newSdoRoot As New SdoRoot
        newSdoRoot.IsAutoImageAction = True
        newSdoRoot.IsAutoLineTipConnection = True
        newSdoRoot.IsSyncViewLocation = True
        newSdoRoot.IsKeybordActionShapeMove = True

        Return newSdoRoot
    End Function

    ''' <summary>
    ''' 背景レイヤーに画像Shapeが発見できた場合Trueを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckExistBackgroundImage() As Boolean
        ' Any shape on any Background layer counts, not only images; grid and border layers were
        ' unflagged in LoadPage and never count.
        Dim existImageShape As Boolean = False
        For Each layer As SdoLayer In _sdoActivePage.Layers
            ' 背景レイヤーのみ確認
            If layer.Background Then
                ' レイヤー内にShapeが1つでも発見できた場合反転
                If _sdoActivePage.Shapes.GetLayerShapeKeys(layer.Key).Count > 0 Then
                    existImageShape = True
                    Exit For
                End If
            End If
        Next
        Return existImageShape
    End Function

    ''' <summary>
    ''' 明るさの調整を行う
    ''' </summary>
    ''' <param name="brightnessValue"></param>
    ''' <remarks></remarks>
    Private Function UpdateOfBrightness(brightnessValue As Integer) As Boolean
        ' Redraws the background image shape's tiles from _divideImage with the given brightness.
        ' Returns False when the original file exists but cannot be loaded, or when the tiles
        ' cannot be redrawn; a missing file returns True and nothing is redrawn.
        Dim isException As Boolean = False

        '関数の中で_divideImageを一時使用しており、先に一時使用した場合解放してから処理を行っている
        'そのため、_divideImageがNothingなら前段にて一時使用されているため解放されているため再生成が必要である
        If _divideImage Is Nothing Then
            ' Source for the rebuild: the temp copy of a file picked in this session, otherwise
            ' the stored picture file in the collection's temporary folder.
            Dim tempOriginFileName As String = String.Empty
            If _tempOriginFileName = String.Empty Then
                tempOriginFileName = Path.Combine(_backGroundCollection.TemporaryFolderPath.FullPath, _backGroundObject.OriginImageFileName)
            Else
                tempOriginFileName = _tempOriginFileName
            End If
            If File.Exists(tempOriginFileName) = True Then
                Using loadInfo As SdoImageInfo = LoadImageInfo(tempOriginFileName)
                    If loadInfo Is Nothing OrElse loadInfo.Image Is Nothing Then
                        isException = True
                    Else
                        Me._divideImage = FromImageInfo(loadInfo, Nothing)
                    End If
                End Using
                GC.Collect()
            End If
        End If

        ' Only the first image shape on _layerKey is repainted, and the page is marked unsaved
        ' even when repainting failed.
        If _sdoActivePage IsNot Nothing AndAlso _divideImage IsNot Nothing Then
            For Each shape As SdoShape In _sdoActivePage.Shapes
                If shape.LayerKey = _layerKey AndAlso shape.ShapeType = SdoShapeTypes.イメージ Then
                    Dim imageShape As SdoImageShape = shape
                    If imageShape.DivideImage IsNot Nothing AndAlso SetDevideImage(imageShape.DivideImage, _divideImage, brightnessValue) Is Nothing Then
                        isException = True
                    End If
                    imageShape.Refresh()
                    _sdoActivePage.Saved = False
                    Exit For
                End If
            Next
            _sdoActivePage.Draw()
        End If
        Return Not isException
    End Function

    ''' <summary>
    ''' Repaints each tile of value from the tile with the same index in sourceNewBmp, so both must
    ''' come from images of equal size tiled the same way. Returns value, or Nothing when any step
    ''' throws.
    ''' </summary>
    Public Shared Function SetDevideImage(ByVal value As SdoDivideImage, ByVal sourceNewBmp As SdoDivideImage, brightnessValue As Integer) As SdoDivideImage
        Try
            If value IsNot Nothing AndAlso sourceNewBmp IsNot Nothing Then
                Dim i As Integer = 0
                For Each item As SdoDivideImageItem In value.Items
                    Using g As Graphics = Graphics.FromImage(item.ImageInfo.Image)
                        Dim originBmp As Bitmap = sourceNewBmp.Items(i).ImageInfo.Image
                        ' The last matrix row adds brightnessValue / 100 to red, green and blue:
                        ' 50 adds half of full intensity to each channel, a negative value
                        ' darkens, and alpha is left as it is.
                        Dim ratio As Single = CType(brightnessValue / 100, Single)
                        Dim cm As ColorMatrix = New ColorMatrix( _
                        New Single()() { _
                            New Single() {1, 0, 0, 0, 0}, _
                            New Single() {0, 1, 0, 0, 0}, _
                            New Single() {0, 0, 1, 0, 0}, _
                            New Single() {0, 0, 0, 1, 0}, _
                            New Single() {ratio, ratio, ratio, 0, 1} _
                    })
                        Dim m As ImageAttributes = New ImageAttributes
                        m.SetColorMatrix(cm)

                        ' White in the source tile is made transparent in place and the target
                        ' tile is cleared to white, so white areas stay white at any brightness.
                        originBmp.MakeTransparent(Color.White)
                        g.Clear(Color.White)
                        g.DrawImage(originBmp, New Rectangle(0, 0, originBmp.Width, originBmp.Height), 0, 0, originBmp.Width, _
                                    originBmp.Height, GraphicsUnit.Pixel, m)
                        m.Dispose()

                    End Using
                    i += 1
                Next
            End If
        Catch ex As Exception
            value = Nothing
        End Try
        Return value
    End Function
    ''' <summary>
    ''' ページ更新
    ''' </summary>
    Private Sub UpdatePage(ByVal layerKey As Integer, ByVal undoBuffer As SdoUndoBuffer, ByVal backGroundObject As BackGroundObject)
        ' Replaces the background shapes on one layer of the caller's page with copies of the
        ' working page's background layer and records the changes in undoBuffer. layerKey is the
        ' target layer, another floor's when applying to several floors, while _layerKey is the
        ' working layer the shapes come from.
        Dim backgroundImageShapeKeySet As New HashSet(Of Integer)

        Dim sourceBackgroundShape As SdoShape = _sourceSdoPage.Shapes.Last
        While sourceBackgroundShape IsNot Nothing
            If sourceBackgroundShape.Layer.Background AndAlso sourceBackgroundShape.LayerKey = layerKey Then
                ' With no background set, existing shapes are recorded as deleted; otherwise as
                ' edited, and their keys are kept so the re-created shapes are not recorded as
                ' added as well.
                If _isSetBackGround = False Then
                    undoBuffer.AddShape(SdoUndoActionTypes.Delete, sourceBackgroundShape.Key, False, False)
                Else
                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, sourceBackgroundShape.Key, False, False)
                    backgroundImageShapeKeySet.Add(sourceBackgroundShape.Key)
                End If
            End If
            sourceBackgroundShape = _sourceSdoPage.Shapes.Previous(sourceBackgroundShape)
        End While

        ' Every shape on the target layer is removed before copying.
        For Each sourceLayer As SdoLayer In _sourceSdoPage.Layers
            If sourceLayer.Background AndAlso sourceLayer.Key = layerKey Then
                _sourceSdoPage.Shapes.RemoveAll(sourceLayer.Key)
            End If
        Next

        Dim importLayerKeySet As New HashSet(Of Integer)
        ' The working layer's settings are copied onto the target layer, which is created, and its
        ' creation recorded, when missing. The target is disabled, and hidden when it belongs to
        ' another floor.
        If _isSetBackGround Then
            Dim importLayer As SdoLayer = _sdoActivePage.Layers.Item(_layerKey)
            Dim existLayer As SdoLayer = Nothing

            If _sourceSdoPage.Layers.Contains(layerKey) Then
                'InstrumentationDiagram対応
                existLayer = _sourceSdoPage.Layers.Item(layerKey)
                existLayer.Import(importLayer)
                existLayer.Enabled = False
                If layerKey <> _layerKey Then existLayer.Visible = False
            Else
                existLayer = _sourceSdoPage.Layers.Add(layerKey)
                existLayer.Import(importLayer)
                existLayer.Enabled = False
                If layerKey <> _layerKey Then existLayer.Visible = False
                If importLayerKeySet.Contains(existLayer.Key) = False Then
                    undoBuffer.AddLayer(SdoUndoActionTypes.Add, existLayer)
                End If
            End If
        End If

        Dim importList As SdoShapeList = New SdoShapeList
        Dim activeShape As SdoShape = _sdoActivePage.Shapes.Last
        Dim sdoImportShape As SdoShapeList
        Dim newShape As SdoShape

        While activeShape IsNot Nothing
            If activeShape.Layer.Key = _layerKey Then
                ' When the record has no image key, or that key is still taken on the caller's
                ' page, a copy with a new key is added; otherwise the shape is re-created under
                ' the record's key, so record and page keep pointing at the same shape.
                If backGroundObject.SdoImageShapeKey = -1 OrElse _sourceSdoPage.Shapes.Contains(backGroundObject.SdoImageShapeKey) Then
                    sdoImportShape = _sourceSdoPage.Shapes.AddShapeCopy(activeShape, Nothing, Nothing, True)
                    For Each importTargetShape As SdoShape In sdoImportShape
                        importTargetShape.Import(activeShape)
                        importTargetShape.LayerKey = layerKey
                        importList.Add(importTargetShape)
                    Next

                Else
                    newShape = _sourceSdoPage.Shapes.Add(activeShape.ShapeType, backGroundObject.SdoImageShapeKey, layerKey)
                    newShape.Import(activeShape)
                    newShape.LayerKey = layerKey
                    importList.Add(newShape)
                End If
            End If
            activeShape = _sdoActivePage.Shapes.Previous(activeShape)
        End While

        ' Only top-level copies are ordered, refreshed and, when new, recorded as added.
        For Each newShape In importList
            If newShape.ParentShapeKey = -1 Then
                newShape.ZOrder(1)
                newShape.Refresh(True)
                '上書き保存時にfalseで登録したShapeを登録しなおす形で処理
                If backgroundImageShapeKeySet.Contains(newShape.Key) = False Then
                    undoBuffer.AddShape(SdoUndoActionTypes.Add, newShape.Key, True, False)
                End If
            End If
        Next

        ' Grid and border visibility on the caller's page are reset to what the caller asked for
        ' at construction.
        If _isGridLineViewing Then
            If _sourceSdoPage.Layers.Contains(_gridLayerKey) Then
                _sourceSdoPage.Layers(_gridLayerKey).Visible = True
            End If
            If _sourceSdoPage.Layers.Contains(_systemBorderLayerKey) Then
                _sourceSdoPage.Layers(_systemBorderLayerKey).Visible = True
            End If
        Else
            If _sourceSdoPage.Layers.Contains(_gridLayerKey) Then
                _sourceSdoPage.Layers(_gridLayerKey).Visible = False
            End If
            If _sourceSdoPage.Layers.Contains(_systemBorderLayerKey) Then
                _sourceSdoPage.Layers(_systemBorderLayerKey).Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' データ登録
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveData()
        ' One undo buffer collects the changes for every floor written. In a multi-floor building
        ' each floor in _saveFloorKeys receives the background; other structures make one call
        ' with the current floor and layer.
        Dim undoBuffer As SdoUndoBuffer = _sourceSdoPage.UndoBuffers.Create()

        If _floorStructure = FloorStructure.BuildingAndMultipleFloors Then

            For Each floorKey As Integer In _saveFloorKeys
                ' The active floor uses the dialog's own record and layer, adding the record to
                ' the collection if it is missing.
                If floorKey = _floorKey Then
                    If _backGroundCollection IsNot Nothing Then
                        If _backGroundCollection.Contains(_backGroundObject.Key) = False Then
                            _backGroundCollection.Add(_backGroundObject)
                        End If
                    End If

                    UpdatePage(_layerKey, undoBuffer, _backGroundObject)
                    SaveData(_floorKey, _layerKey, _backGroundObject)

                Else
                    ' Other floors target layer 500 + floor key × 1000 (floor key 4 gives 4500)
                    ' and take the last record in the collection matching this system and floor,
                    ' adding a new one when none exists.
                    Dim layerKey As Integer = 500 + floorKey * 1000
                    Dim floorBackGroundObject As BackGroundObject = Nothing
                    If _backGroundCollection IsNot Nothing Then
                        For Each _backGroundObj As BackGroundObject In _backGroundCollection
                            If _backGroundObj.SystemKey = _activeTubingSystem.Key AndAlso _backGroundObj.FloorKey = floorKey Then
                                floorBackGroundObject = _backGroundObj
                            End If
                        Next

                        If floorBackGroundObject Is Nothing Then
                            floorBackGroundObject = _backGroundCollection.Add
                        End If
                    End If

                    UpdatePage(layerKey, undoBuffer, floorBackGroundObject)
                    SaveData(floorKey, layerKey, floorBackGroundObject)

                End If
            Next
        Else
            If _backGroundCollection IsNot Nothing Then
                If _backGroundCollection.Contains(_backGroundObject.Key) = False Then
                    _backGroundCollection.Add(_backGroundObject)
                End If
            End If

            UpdatePage(_layerKey, undoBuffer, _backGroundObject)
            SaveData(_floorKey, _layerKey, _backGroundObject)

        End If

        ' sourceSdoPageを再描画
        _sourceSdoPage.Draw()
        ' sourceSdoPageの状態記録
        _sourceSdoPage.Saved = False

        ' The caller's page is left unsaved to show it changed; the working page is marked saved
        ' so the closing prompt does not appear.
        _sdoActivePage.Saved = True
    End Sub

    ''' <summary>
    ''' データ登録
    ''' </summary>
    ''' <param name="floorKey"></param>
    ''' <param name="layerKey"></param>
    ''' <param name="backGroundObject"></param>
    ''' <remarks></remarks>
    Private Sub SaveData(floorKey As Integer, layerKey As Integer, backGroundObject As BackGroundObject)

        ' Takes the last shape on the caller's layer as the record's shape.
        If _isSetBackGround Then

            Dim imageShape As SdoShape = Nothing
            For Each shape As SdoShape In _sourceSdoPage.Shapes.GetLayerShapeList(layerKey)
                imageShape = shape
            Next

            If imageShape IsNot Nothing Then
                backGroundObject.Shape = imageShape

                ' Picture file stored with the record: the temp copy from this session when
                ' present; otherwise, for another floor's record whose stored file name differs,
                ' the active record's file from the collection's temporary folder.
                If _tempOriginFileName.Length > 0 AndAlso File.Exists(_tempOriginFileName) Then
                    backGroundObject.SetOriginImage(_tempOriginFileName)
                ElseIf _backGroundObject.OriginImageFileName.Length > 0 Then
                    If _backGroundObject.GetOriginImageFileName <> backGroundObject.GetOriginImageFileName Then
                        Dim filePath As String = Path.Combine(_backGroundCollection.TemporaryFolderPath.FullPath, _backGroundObject.OriginImageFileName)
                        If File.Exists(filePath) Then
                            backGroundObject.SetOriginImage(filePath)
                        End If
                    End If
                End If
            Else
                ' No shape on the layer, or no background set: the record's shape key, shape and
                ' picture are cleared.
                backGroundObject.SdoImageShapeKey = -1
                backGroundObject.Shape = Nothing
                backGroundObject.ClearOriginImage()
            End If

        Else

            backGroundObject.SdoImageShapeKey = -1
            backGroundObject.Shape = Nothing
            backGroundObject.ClearOriginImage()

        End If

        ' Position and magnification come straight from the fields, so every floor written gets
        ' the same values.
        Dim newShapePosition As New BackGroundObject.Position
        newShapePosition.XPosition = _xPositionNumericUpDown.Value
        newShapePosition.YPosition = _yPositionNumericUpDown.Value
        backGroundObject.ShapePosition = newShapePosition

        Dim newMagnification As New BackGroundObject.MagnificationRatio
        newMagnification.Horizontal = _horizontalMagnificationRatioNumericUpDown.Value
        newMagnification.Vertical = _vertivalMagnificationRatioNumericUpDown.Value
        backGroundObject.ShapeMagnificationRatio = newMagnification

        backGroundObject.SystemKey = _systemKey
        backGroundObject.FloorKey = floorKey

        backGroundObject.IsMaintainAspectRatio = _aspectRatioCheckBox.Checked
        backGroundObject.Brightness = _brightness
        backGroundObject.ToolMode = _toolMode
        backGroundObject.IsReportBGOn = _reportAreaSettingCheck.Checked
        ' The report type is the combo index; when the option is off, 背景図全体 is stored with an
        ' empty region.
        If _reportAreaSettingCheck.Checked Then
            backGroundObject.ReportBGDrawType = _reportAreaComboBox.SelectedIndex
            backGroundObject.ReportBGRect = _shapeReportsSheetArea.RectRegion
        Else
            backGroundObject.ReportBGDrawType = GlobalModule.ReportBGDrawType.背景図全体
            backGroundObject.ReportBGRect = New SdoRectRegion
        End If
    End Sub
    ''' <summary>
    ''' Sdoオブジェクトのイベントハンドラの削除
    ''' </summary>
    ''' <param name="page"></param>
    ''' <remarks></remarks>
    Private Sub RemoveHandlerOfSdo(ByVal page As SdoPage)
        RemoveHandler _sdoActivePage.ShapeSelected, AddressOf SdoActivePage_ShapeSelected
        RemoveHandler _sdoActivePage.ShapeDeleted, AddressOf SdoActivePage_ShapeDeleted
        RemoveHandler _sdoActivePage.ShapeMoved, AddressOf SdoActivePage_ShapeMoved
        RemoveHandler _sdoActivePage.ShapeEditHandleMoved, AddressOf SdoActivePage_ShapeEditHandleMoved
        RemoveHandler _sdoActivePage.ShapeEditHandleMoving, AddressOf SdoActivePage_ShapeEditHandleMoving
    End Sub

    ''' <summary>
    ''' 透過度トラックバーx値変更
    ''' </summary>
    Private Sub TransparencyTrackBar_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles _transparencyTrackBar.ValueChanged, _transparencyTrackBar.Scroll
        ' The Brightness setter writes its value back into both controls; their change events come
        ' back here with an equal value, which the setter ignores.
        Brightness = _transparencyTrackBar.Value
    End Sub

    ''' <summary>
    ''' 透過度横テキスト値変更
    ''' </summary>
    Private Sub TransparencyNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _transparencyNumericUpDown.ValueChanged, _transparencyNumericUpDown.Leave
        ' Fires on both value change and Leave; either way the setter only acts on a new value.
        Brightness = _transparencyNumericUpDown.Value
    End Sub

    ''' <summary>
    ''' 透過度プロパティ
    ''' </summary>
    Private Property Brightness As Integer
        Get
            Return _brightness
        End Get
        Set(value As Integer)
            ' Unchanged values are ignored, which also ends the loop between the two controls. If
            ' the repaint fails the previous value goes back into both controls and a message is
            ' shown: with 0 stored and 30 requested, both controls return to 0.
            If value <> _brightness Then
                Dim result As Boolean = UpdateOfBrightness(value)
                If result = False Then
                    value = _brightness
                End If
                _brightness = value
                _transparencyTrackBar.Value = value
                _transparencyNumericUpDown.Value = value
                If result = False Then
                    MessageBox.Show(getString("D0070M0003"), _
                                Application.ProductName, MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Path of the last file loaded successfully in this dialog; empty when none was picked or
    ''' after Cancel.
    ''' </summary>
    Public ReadOnly Property LoadedOriginFilePath As String
        Get
            Return _loadedOriginFilePath
        End Get
    End Property

#End Region

#Region "報告書表示範囲"

    ''' <summary>
    ''' 報告書表示範囲シェイプを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateDrawReportsSheetArea()

        '保持している図面でのBtCubeを含む座標配列を取得する
        Dim x1 As Double = _backGroundObject.ReportBGRect.X1
        ' Builds the report rectangle from the record's stored region on layer 0, fills the type
        ' combo, restores the saved settings when a background exists, and wires the report
        ' handlers only in tubing mode.
        Dim y1 As Double = _backGroundObject.ReportBGRect.Y1
        Dim x2 As Double = _backGroundObject.ReportBGRect.X2
        Dim y2 As Double = _backGroundObject.ReportBGRect.Y2

        Dim bkgShape As SdoShape = Nothing

        ''機器範囲だけ表示するShape
        For Each reportsSheetAreaShape As SdoShape In _sourceSdoPage.Shapes
            ' First shape on the caller's page whose layer key leaves 105 after division by 1000,
            ' such as 105 or 2105.
            If reportsSheetAreaShape.LayerKey Mod 1000 = 105 Then
                bkgShape = reportsSheetAreaShape
                Exit For
            End If
        Next

        _shapeReportsSheetArea = _sdoActivePage.Shapes.AddRectangle(x1, y1, x2, y2, _layerReportsSheetArea)
        _shapeReportsSheetArea.LineDraw = True
        _shapeReportsSheetArea.LineColor = Color.Red
        With _shapeReportsSheetArea
            .LinePrintWidth.Items.Clear()
            .LineWidth = 1.0F
            .FillDraw = False
            .Tag = TagReportsSheetArea
        End With
        ' The rectangle is ordered in front of that shape only when the working page holds it.
        If bkgShape IsNot Nothing AndAlso _sdoActivePage.Shapes.Contains(bkgShape) Then
            _sdoActivePage.Shapes.SetOrderFront(_shapeReportsSheetArea, bkgShape)
        End If

        _shapeReportsSheetArea.Refresh()

        Dim strArea01 As String = getString("D0070F0015")
        Dim strArea02 As String = getString("D0070F0016")
        Dim strArea03 As String = getString("D0070F0017")
        Dim strArea04 As String = getString("D0070F0018")
        _reportAreaComboBox.Items.Add(strArea01)
        _reportAreaComboBox.Items.Add(strArea02)
        _reportAreaComboBox.Items.Add(strArea03)
        _reportAreaComboBox.Items.Add(strArea04)

        ' The saved on/off state and type are restored only when a background exists; otherwise
        ' the option is switched off and disabled.
        If _isSetBackGround Then
            'シェイプ設定をコントロール値に設定
            _reportAreaSettingCheck.Checked = _backGroundObject.IsReportBGOn
            If _reportAreaSettingCheck.Checked Then
                ' The stored index is used directly as the combo index and then passed to
                ' GetDrawTypeRectRegion as a ReportBGDrawType.
                _reportAreaComboBox.SelectedIndex = _backGroundObject.ReportBGDrawType
                Dim grectArea As SdoRectRegion = GetDrawTypeRectRegion(_reportAreaComboBox.SelectedIndex)
                Me._shapeReportsSheetArea.Pin = grectArea.Center
                Me._shapeReportsSheetArea.Width = grectArea.Width
                Me._shapeReportsSheetArea.Height = grectArea.Height
                Me._shapeReportsSheetArea.Refresh()
            End If

        Else
            _reportAreaSettingCheck.Checked = False
            _reportAreaSettingCheck.Enabled = False
        End If

        ' Instrumentation diagrams hide the report option and never wire its handlers, and
        ' SetReportAreaShapeSize skips them too.
        If _toolMode = ToolMode.InstrumentationDiagram Then
            '計装の場合はエリア設定機能を削除
            _reportAreaSettingLabel.Visible = False
            _reportAreaSettingCheck.Visible = False
            _reportAreaComboBox.Visible = False
        Else
            Dim layerObj As SdoLayer = _sdoActivePage.Layers(0)
            If _reportAreaSettingCheck.Checked Then
                _reportAreaComboBox.Enabled = True
                'シェイプのドロー設定

                layerObj.Visible = True
            Else
                _reportAreaComboBox.Enabled = False

                layerObj.Visible = False
            End If

            ' Wired last, so the values set above do not trigger the handlers.
            AddHandler _reportAreaSettingCheck.CheckedChanged, AddressOf _reportAreaSettingCheck_CheckedChanged
            AddHandler _reportAreaComboBox.SelectedIndexChanged, AddressOf _reportAreaComboBox_SelectedIndexChanged
        End If

    End Sub


    ''' <summary>
    ''' 報告書表示範囲シェイプのサイズを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetReportAreaShapeSize()
        '保持している図面でのBtCubeを含む座標配列を取得する
        If _toolMode <> ToolMode.InstrumentationDiagram Then
            ' Index -1, the option switched off, matches no case and gives an empty region.
            Dim rectArea As SdoRectRegion = GetDrawTypeRectRegion(_reportAreaComboBox.SelectedIndex)
            Me._shapeReportsSheetArea.Pin = rectArea.Center
            Me._shapeReportsSheetArea.Width = rectArea.Width
            Me._shapeReportsSheetArea.Height = rectArea.Height
            Me._shapeReportsSheetArea.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' 範囲指定時に区画Btでまるめる関数
    ''' </summary>
    ''' <param name="rect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAdjustBlockRectRegion(ByVal rect As SdoRectRegion) As SdoRectRegion
        ' Widens the region outward to multiples of 200: X1 of 350 becomes 200, X2 of 350 becomes
        ' 400, and an X2 of 400 becomes 600, since the upper bound adds one block.
        rect.X1 = Math.Min(rect.X1, (rect.X1 \ 200) * 200)
        rect.X2 = Math.Max(rect.X2, (rect.X2 \ 200 + 1) * 200)
        rect.Y1 = Math.Min(rect.Y1, (rect.Y1 \ 200) * 200)
        rect.Y2 = Math.Max(rect.Y2, (rect.Y2 \ 200 + 1) * 200)
        Return rect

    End Function
    ''' <summary>
    ''' 表示タイプを元に区画範囲座標を取得する
    ''' </summary>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDrawTypeRectRegion(ByVal type As ReportBGDrawType) As SdoRectRegion
        ' Starts from an empty region, which is returned for an index matching no case or when the
        ' shape a case needs is absent.
        Dim rect As SdoRectRegion = New SdoRectRegion
        Select Case type
            Case ReportBGDrawType.機器設置範囲
                For Each bkgShape As SdoShape In _sourceSdoPage.Shapes
                    ' Region of the first caller-page shape on a layer whose key modulo 1000 is
                    ' 105.
                    If bkgShape.LayerKey Mod 1000 = 105 Then
                        rect = bkgShape.RectRegion
                        Exit For
                    End If
                Next
            Case ReportBGDrawType.ブロック全体
                ' The whole paper of the caller's page, from the origin to its size.
                rect.X1 = 0.0
                rect.X2 = _sourceSdoPage.PaperOriginalSize.Width
                rect.Y1 = 0.0
                rect.Y2 = _sourceSdoPage.PaperOriginalSize.Height
                rect.Optimize()
            Case ReportBGDrawType.背景図全体
                If _sdoActivePage.Shapes.Contains(_imageShapeKey) = True Then
                    Dim backgroundShape As SdoShape = _sdoActivePage.Shapes.Item(_imageShapeKey)
                    If TypeOf backgroundShape Is SdoImageShape Then
                        Dim imageShape As SdoImageShape = backgroundShape
                        rect = imageShape.RectRegion
                    End If
                End If
            Case ReportBGDrawType.手動設定
                ' Keeps the rectangle's own current region, so a position set by dragging survives
                ' the resize.
                rect = _shapeReportsSheetArea.RectRegion

            Case ReportBGDrawType.全表示物が映る範囲
                If _sdoActivePage.Shapes.Contains(_imageShapeKey) = True Then
                    Dim backgroundShape As SdoShape = _sdoActivePage.Shapes.Item(_imageShapeKey)
                    If TypeOf backgroundShape Is SdoImageShape Then
                        Dim imageShape As SdoImageShape = backgroundShape
                        ' Union of the image's region and the region of the first shape on a 105
                        ' layer.
                        rect.AddMaxMin(imageShape.RectRegion)
                    End If
                End If
                For Each bkgShape As SdoShape In _sourceSdoPage.Shapes
                    If bkgShape.LayerKey Mod 1000 = 105 Then
                        rect.AddMaxMin(bkgShape.RectRegion)
                        Exit For
                    End If
                Next
                rect.Optimize()
        End Select

        Return rect
    End Function
#End Region

#Region "Structure"
    ''' <summary>
    ''' Magnification pair captured by CheckAspectRatio; zero in both means no lock reference.
    ''' </summary>
    Public Structure AspectRatio
        Public Width As Decimal
        Public Heigh As Decimal
    End Structure


#End Region

End Class
