' Implements the setup and main button handlers of a dialog for designing indoor units and their
' tubing-system combinations, working on a deep copy of the document so edits stay apart from the
' source. The constructor clones the document, collects the editable indoor units into _iuList,
' saves and overrides each system's operation mode, and then fills the grids and tree through
' LoadData. Rows of _iuGrid keep an index into _iuList in the user data of column 0, so the delete
' and copy handlers depend on that list's order staying stable. IsIu routes each button between
' the indoor-unit tab and the combination tab.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class DesignDialog : Inherits DialogBase

#Region "フィールド"


    ''' <summary>
    ''' Dialog-wide defaults taken from the first qualifying VRF system in the constructor; -1 for
    ''' the series marks that no system has supplied a value yet.
    ''' </summary>
    Private _maximumBuildingDiversity As Decimal = 0
    Private _pMVKitSeries As PmvSeriesKey = -1
    Private _equivalentLengthRatio As Decimal = 0
    Private _indoorunitAutoSize As Boolean = False
    Private _loadSharing As Boolean = False
    Private _isCancelGroupHeatExchange As Boolean = False
    Private _isCancelGroupERVkit As Boolean = False
    Private _SelectedTreeNode As TreeNode = Nothing
    ''' <summary>
    ''' Relative path made from the template folder and file name, not an absolute path.
    ''' </summary>
    Private _templateFileName As String = System.IO.Path.Combine("ExcelTemplates", "DesignImportTemplete.xlsx")

#End Region 'フィールド

#Region "プロパティ"

    ''' <summary>
    ''' Tab index 0 is the indoor-unit grid page, and any other index means the combination tree
    ''' page; every handler below branches on this.
    ''' </summary>
    Protected ReadOnly Property IsIu As Boolean
        Get
            Return _mainTabControl.SelectedIndex = 0
        End Get
    End Property

#End Region 'プロパティ

#Region "コンストラクタ"

    Public Sub New(ByVal root As Root, ByVal document As Document, ByVal isCreate As Boolean, ByVal isCallMain As Boolean)
        MyBase.New(root, False)

        ' The original document is kept so SaveData and the save handler can write back to it and
        ' store it, while all editing happens on _documentCopy.
        Me._document = document

        ' A new SdoRoot is created first so the copy has its own drawing root; Import then brings
        ' over the content from the original document.
        Dim copyRoot As SdoRoot = TubingSystem.CreateSdoRoot(_document.SdoRoot)
        Me._documentCopy = New Document(0, root.TemporaryFiles, _document.ImageManager, _document.AppConfig, copyRoot)
        Me._documentCopy.Import(_document)

        ' Load mode covers the whole setup, and the mode is switched to ProcessEnd only as the
        ' last step of the constructor.
        _processMode = ProcessMode.Load

        ' _iuList holds the units of VRF systems that are not ceiling-suspended, followed by the
        ' unattached design units. Grid rows refer to units by their position in this list.
        Me._iuList = New List(Of IndoorUnit)()
        For Each ts As TubingSystem In _documentCopy.TubingSystems
            If Not ts.FloorStructure = FloorStructureKey.CeilingSuspended Then
                If ts.IsVRF Then
                    ' Connections are refreshed before the system's units are read.
                    ts.Connection.RefreshConnections()
                    For Each iu As IndoorUnit In ts.IndoorUnits
                        _iuList.Add(iu)
                    Next
                End If
            End If
        Next
        For Each iu As IndoorUnit In _documentCopy.ForDesignIndoorUnits
            _iuList.Add(iu)
        Next
        Me._setDefaultTempIuList = New List(Of Integer)()

        InitializeComponent()
        Me._isCreate = isCreate

        Me.initializeWindow(Me)
        Dim title As String = getString("D0033F0000")
        Me.Text = title

        ' The stored splitter distance is rescaled to the current DPI.
        _comboSplitContainer.SplitterDistance = HighDpiInitialize.GetEnvDpiPixel(_comboSplitContainer.SplitterDistance)
        InitializeIuGrid()
        InitializeOuTreeView()

        ' When opened from the main flow, the combination tab (index 1) is chosen if at least one
        ' VRF system has an outdoor unit. For example, two VRF systems with 0 and 2 outdoor units
        ' give a count of 1, so tab 1 opens; with no tab 1, the indoor-unit tab is used.
        If isCallMain AndAlso _mainTabControl.TabCount > 1 Then
            Dim systemCountKey As Decimal = 0
            For Each ts As TubingSystem In _documentCopy.TubingSystems
                If ts.IsVRF Then
                    If ts.OutdoorUnits.Count > 0 Then
                        systemCountKey += 1
                    End If
                End If
            Next
            If systemCountKey > 0 Then
                _mainTabControl.SelectedIndex = 1
            Else
                _mainTabControl.SelectedIndex = 0
            End If
        Else
            _mainTabControl.SelectedIndex = 0
        End If

        Dim isCentral As Boolean = False
        _operationModeList = New Dictionary(Of Integer, OperationModeKeys)()
        ' Only the first system that passes the filters below sets the dialog-wide defaults and
        ' the units-per-row value.
        Dim _isFirstSystem As Boolean = True
        For Each ts As TubingSystem In _documentCopy.TubingSystems
            If ts.IsVRF Then
                If Not ts.FloorStructure = FloorStructureKey.CeilingSuspended Then
                    ' Systems with these reserved names are excluded from mode handling here and
                    ' from system copying.
                    If ts.Text <> "Central Controls" AndAlso
                       ts.Text <> "Ventilators" AndAlso
                       ts.Text <> "ERV" Then
                        If _isFirstSystem Then
                            _maximumBuildingDiversity = ts.MaximumBuildingDiversity
                            _pMVKitSeries = ts.PMVKitSeries
                            _equivalentLengthRatio = ts.EquivalentLengthRatio
                            _indoorunitAutoSize = ts.IndoorunitAutoSize
                            _loadSharing = ts.LoadSharing
                            _unitPerRowNumericUpDown.Value = ts.UnitPerLow
                            _isFirstSystem = False
                        End If
                        ' Reset for each system. The shape scan looks only at tagged shapes whose
                        ' layer key ends in 10 (2010 Mod 1000 = 10, for example), and it stops at
                        ' the first outdoor-unit shape it finds, whether or not that unit belongs
                        ' to this system.
                        isCentral = False
                        For Each shape As SdoShape In ts.SdoPage.Shapes
                            If shape.LayerKey Mod 1000 = 10 AndAlso shape.Tag IsNot Nothing Then
                                Select Case GetObjectType(shape.Tag)
                                    Case ObjectTypeKeys.室外機
                                        If ts.OutdoorUnits.Contains(CType(shape.Tag, OutdoorUnit).Key) Then
                                            isCentral = True
                                        End If
                                        GoTo JumpOut
                                End Select
                            End If
                        Next
JumpOut:
                        ' The original mode is stored by system key before being overwritten,
                        ' which keeps it recoverable. A repeated key would make Add throw.
                        _operationModeList.Add(ts.Key, ts.OperationMode)
                        ' A system whose page shows one of its own outdoor units is forced to
                        ' all-refrigeration mode, and any other system is forced to the
                        ' total-heat-exchange variant.
                        If isCentral Then
                            ts.OperationMode = OperationModeKeys.OperationModeTypeAllRefrigeration
                        Else
                            ts.OperationMode = OperationModeKeys.OperationModeTypeAllRefrigerationTotalHeatExchange
                        End If
                    End If
                End If
            End If
        Next

        LoadData()

        ' The create mode enables row settings, import, export and save. In edit mode these are
        ' hidden or disabled, and Add is also disabled when the combination grid has only its
        ' header row.
        If _isCreate Then
            _unitPerRowLabel.Visible = True
            _unitPerRowNumericUpDown.Visible = True
            _importButton.Enabled = True
            _exportButton.Enabled = True
            _saveBotton.Enabled = True
        Else
            _unitPerRowLabel.Visible = False
            _unitPerRowNumericUpDown.Visible = False
            _importButton.Enabled = False
            _exportButton.Enabled = False
            _saveBotton.Enabled = False
            If _comboIuGrid.Rows.Count = _comboIuGrid.Rows.Fixed Then
                _addButton.Enabled = False
            End If
        End If

        ' Design starts disabled whatever the mode.
        _designButton.Enabled = False

        ' All four capacity labels show the same indoor-side capacity unit from the original
        ' document's unit settings.
        _capaUnitLabel1.Text = UnitSetting.PhysicalUnitLongText(_document.UnitSetting.GetUnitType(PhysicalUnitType.CapacityIndoorSide))
        _capaUnitLabel2.Text = UnitSetting.PhysicalUnitLongText(_document.UnitSetting.GetUnitType(PhysicalUnitType.CapacityIndoorSide))
        _capaUnitLabel3.Text = UnitSetting.PhysicalUnitLongText(_document.UnitSetting.GetUnitType(PhysicalUnitType.CapacityIndoorSide))
        _capaUnitLabel4.Text = UnitSetting.PhysicalUnitLongText(_document.UnitSetting.GetUnitType(PhysicalUnitType.CapacityIndoorSide))

        _processMode = ProcessMode.ProcessEnd
    End Sub

#End Region 'コンストラクタ

#Region "メソッド"

    ''' <summary>
    ''' The indoor-unit grid starts with 24 columns and a single header row followed by one empty
    ''' data row. Column 0 keeps its caption, and every other column with a non-empty name gets the
    ''' localized string keyed by that name.
    ''' </summary>
    Private Sub InitializeIuGrid()
        HighDpiInitialize.InitFlexGrid(_iuGrid)
        _iuGrid.Cols.Count = 24
        _iuGrid.Rows.Count = 2
        _iuGrid.Rows.Fixed = 1

        For colIndex As Integer = 0 To _iuGrid.Cols.Count - 1 Step 1
            Select Case colIndex
                Case 0
                Case 24
                Case Else
                    If _iuGrid.Cols(colIndex).Name.Length > 0 Then
                        _iuGrid.Cols(colIndex).Caption = getString(_iuGrid.Cols(colIndex).Name)
                    End If
            End Select
        Next

        _iuGrid.Rows(0).Height = 36
        _iuGrid.AutoSizeCols()
        _iuGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        _iuGrid.AllowEditing = False

        ' The combination grid follows the same pattern with 4 columns, and it stays editable
        ' because AllowEditing is not changed here.
        HighDpiInitialize.InitFlexGrid(_comboIuGrid)
        _comboIuGrid.Cols.Count = 4
        _comboIuGrid.Rows.Count = 2
        _comboIuGrid.Rows.Fixed = 1

        For colIndex As Integer = 0 To _comboIuGrid.Cols.Count - 1 Step 1
            Select Case colIndex
                Case 0
                Case 4
                Case Else
                    If _comboIuGrid.Cols(colIndex).Name.Length > 0 Then
                        _comboIuGrid.Cols(colIndex).Caption = getString(_comboIuGrid.Cols(colIndex).Name)
                    End If
            End Select
        Next

        Dim showPmvKitColumns As Boolean = True

        ' PMV kit columns are hidden only when the second region is listed and flagged as
        ' PMV-less. A region that is not listed leaves them visible.
        If FixedDatas.Region_ModelEnums.ContainsKey(CInt(_document.Properties.SecondRegion)) = True AndAlso
            FixedDatas.Region_ModelEnums.Item(CInt(_document.Properties.SecondRegion)).PMVLess = True Then
            showPmvKitColumns = False
        End If

        If _document.ActiveSystem IsNot Nothing AndAlso _document.ActiveSystem.IsJPmini_1fan = True Then    'PDev5638対応(JPmini_1fanの場合は全機種に対して表示)
            showPmvKitColumns = True
        End If

        _iuGrid.Cols(IuCols.PMVKit).Visible = showPmvKitColumns
        _iuGrid.Cols(IuCols.PMVKitElevation).Visible = showPmvKitColumns
        _comboIuGrid.Rows(0).Height = 24
        _comboIuGrid.AutoSizeCols()
        _comboIuGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
    End Sub

    Private Sub InitializeOuTreeView()
        ' Each image is registered under a string key and shared by the whole tree through its
        ' ImageList.
        Dim il As ImageList = New ImageList()
        il.Images.Add("System", My.Resources.toolbox_autotubing)
        il.Images.Add("OutdoorUnitImage", My.Resources.toolbox_outdoorunit_pac)
        il.Images.Add("IndoorUnitImage", My.Resources.toolbox_indoorunit)
        _comboTree.ImageList = il
    End Sub

    ''' <summary>
    ''' The indoor-unit grid is refreshed first, then the combination tree, and then the combination
    ''' grid.
    ''' </summary>
    Private Sub LoadData()
        If Me._documentCopy IsNot Nothing Then
            RefreshIuGrid(False)
            RefreshComboTree()
            RefreshComboIuGrid()
        End If
    End Sub

    Private Sub _deleteButton_Click(sender As Object, e As EventArgs) Handles _deleteButton.Click
        If IsIu Then
            ' OrElse lets a selection that starts in the header row still proceed, and rows
            ' without user data are skipped.
            If _iuGrid.Selection.TopRow >= _iuGrid.Rows.Fixed OrElse _iuGrid.Selection.BottomRow >= _iuGrid.Rows.Fixed Then
                With _iuGrid
                    ' Rows are walked from bottom to top, so units at higher list positions are
                    ' removed first and the stored indexes of rows still to be visited keep
                    ' pointing at the right units. Each unit is detached from the design list,
                    ' from its tubing system and from _iuList.
                    For rowIndex As Integer = .Selection.BottomRow To .Selection.TopRow Step -1
                        Dim value As Object = .GetUserData(rowIndex, 0)
                        If value IsNot Nothing Then
                            Dim listIndex As Integer = DirectCast(value, Integer)
                            Dim selectedIu As IndoorUnit = _iuList(listIndex)
                            If selectedIu IsNot Nothing Then
                                If _documentCopy.ForDesignIndoorUnits.Contains(selectedIu) Then
                                    _documentCopy.ForDesignIndoorUnits.Remove(selectedIu)
                                End If
                                If selectedIu.TubingSystem IsNot Nothing Then
                                    selectedIu.TubingSystem.IndoorUnits.Remove(selectedIu)
                                End If
                                _iuList.Remove(selectedIu)
                            End If
                        End If
                    Next
                    ' Follower groups are re-optimized over the remaining units before the grid is
                    ' rebuilt.
                    FollowerGrpOptimize(_iuList, True)
                    RefreshIuGrid(False)
                End With
            End If
        Else
            If _comboTree.SelectedNode IsNot Nothing Then
                If _comboTree.SelectedNode.Tag IsNot Nothing Then
                    Dim delTubingSystem As TubingSystem = TryCast(_comboTree.SelectedNode.Tag, TubingSystem)
                    If delTubingSystem IsNot Nothing Then
                        ' Deleting a system keeps its indoor units. Each unit becomes a detached
                        ' copy without a room, is added to the design units, and replaces the
                        ' original at the same position in _iuList so indexes in the grid rows
                        ' stay valid.
                        For Each delIndoor As IndoorUnit In delTubingSystem.IndoorUnits
                            Dim indoor As IndoorUnit = New IndoorUnit(Nothing, 0)                               'SVキャパに表示されなくて追加分含めて初期化するために配列で保存　2011.09.01
                            indoor.Import(delIndoor, False, False)
                            indoor.Room = Nothing
                            _documentCopy.ForDesignIndoorUnits.Add(indoor)
                            Dim index As Integer = _iuList.IndexOf(delIndoor)
                            _iuList.Remove(delIndoor)
                            _iuList.Insert(index, indoor)
                        Next
                        ' The system is removed only after all of its units have been moved out.
                        _documentCopy.TubingSystems.Remove(delTubingSystem)
                        RefreshComboTree()
                        RefreshComboIuGrid()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub _copyButton_Click(sender As Object, e As EventArgs) Handles _copyButton.Click
        If IsIu Then
            ' Copying needs exactly one selected data row, and a multi-row selection shows a
            ' message instead.
            If _iuGrid.Selection.TopRow > 0 Then
                If _iuGrid.Selection.TopRow = _iuGrid.Selection.BottomRow Then
                    Dim value As Object = _iuGrid.GetUserData(_iuGrid.Selection.TopRow, 0)
                    If value IsNot Nothing AndAlso TypeOf value Is Integer Then
                        Dim listIndex As Integer = DirectCast(value, Integer)

                        If _iuList(listIndex) IsNot Nothing Then
                            ' The dialog receives the live _iuList and the original document.
                            Dim copyDialog As DeviceCopyDialog = New DeviceCopyDialog(_iuList(listIndex), _iuList, _document)
                            If copyDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' After OK, every unit in _iuList other than the source that has
                                ' no tubing system and is not yet a design unit is registered in
                                ' ForDesignIndoorUnits.
                                For Each iu As IndoorUnit In _iuList
                                    If _iuList(listIndex) IsNot iu Then
                                        If iu.TubingSystem Is Nothing Then
                                            If Not _documentCopy.ForDesignIndoorUnits.Contains(iu) Then
                                                _documentCopy.ForDesignIndoorUnits.Add(iu)
                                            End If
                                        End If
                                    End If
                                Next
                                RefreshIuGrid(False)
                            End If
                            copyDialog.Dispose()
                        End If
                    End If
                Else
                    MsgBox(getString("D0061M0008"))
                End If
            End If
        Else
            If _comboTree.SelectedNode IsNot Nothing Then
                If _comboTree.SelectedNode.Tag IsNot Nothing Then
                    Dim selectedTubingSystem As TubingSystem = TryCast(_comboTree.SelectedNode.Tag, TubingSystem)
                    If selectedTubingSystem IsNot Nothing Then
                        If selectedTubingSystem.Text <> "Central Controls" AndAlso
                           selectedTubingSystem.Text <> "Ventilators" AndAlso
                           selectedTubingSystem.Text <> "ERV" Then

                            ' Only ordinary systems can be copied, and the reserved-name systems
                            ' are ignored here.
                            Dim copyDialog As DeviceCopyDialog = New DeviceCopyDialog(selectedTubingSystem)

                            If copyDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' After the tree is rebuilt, the node whose Tag is the same system
                                ' object is reselected among the children of the first root node.
                                RefreshComboTree()
                                For Each node As TreeNode In _comboTree.Nodes(0).Nodes
                                    If (node.Tag Is selectedTubingSystem) Then
                                        _comboTree.SelectedNode = node
                                        Exit For
                                    End If
                                Next
                            End If
                            copyDialog.Dispose()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub _saveBotton_Click(sender As Object, e As EventArgs) Handles _saveBotton.Click
        If IsIu Then
            ' In create mode the data goes back to the original document, every system there is
            ' reset to all-refrigeration mode, and the document is saved. In edit mode only the
            ' indoor-unit tab writes back, without saving, and it sets _isSaved.
            If _isCreate Then
                SaveData(True)
                For Each ts As TubingSystem In Me._document.TubingSystems
                    ts.OperationMode = OperationModeKeys.OperationModeTypeAllRefrigeration
                Next
                Me._document.Save()
            Else
                SaveData(False)
                Me._isSaved = True
            End If
        Else
            If _isCreate Then
                SaveData(True)
                For Each ts As TubingSystem In Me._document.TubingSystems
                    ts.OperationMode = OperationModeKeys.OperationModeTypeAllRefrigeration
                Next
                Me._document.Save()
            End If
        End If
    End Sub

#End Region 'メソッド

End Class
