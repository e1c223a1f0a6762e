' Shows a dialog for editing the accessories of one of four kinds of equipment: an IndoorUnit, a
' Ventilator, a FlowSelector or a ShutoffValve. The constructor that runs picks the mode. Me_Load
' then fills the connector combo boxes and the tree-style accessory grid from
' FixedDatas.IndoorUnit_Options, keeping only entries that the fixed data and the document's
' active system allow. It also builds the small options grid that carries the within710mofLD flag.
' The check handlers keep exclusion groups, UseWith partners, a single leak detector and the
' within710mofLD row consistent with one another. Nothing reaches the target object until OK runs
' SaveData, so Cancel leaves it as it was.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Public Class UnitAccessorieDialog
    Inherits DialogBaseBase

    ''' <summary>
    ''' Set to True by a loader as soon as one leak detector option passes its compatibility check.
    ''' LoadOptionsData reads it to decide whether the within710mofLD row is shown at all, so it
    ''' must be settled before that method runs.
    ''' </summary>
    Private _connectableLD As Boolean = False

    ''' <summary>
    ''' Holds each text column's share of the options grid width after the check and scrollbar
    ''' allowances are taken off. It stays Nothing until InitializeOptionsGrid runs, and
    ''' optionsGrid_Reize uses that to skip resizes that arrive earlier.
    ''' </summary>
    Private _optColCoefs As Dictionary(Of OptGridCol, Decimal)

    ''' <summary>
    ''' Each constructor fills exactly one target/fixed pair, and the other pairs stay Nothing. The
    ''' target object is the one that gets edited, while the fixed object supplies the keys that may
    ''' be offered.
    ''' </summary>
    Private _targetIu As IndoorUnit = Nothing
    Private _fixedIu As FixedIndoorUnit = Nothing
    Private _targetEx As Ventilator = Nothing
    Private _fixedEx As FixedVentilator = Nothing
    Private _targetFs As FlowSelector = Nothing
    Private _fixedFs As FixedFlowSelector = Nothing
    Private _targetSv As ShutoffValve = Nothing
    Private _fixedSv As FixedShutoffValve = Nothing
    ''' <summary>
    ''' Passed to CheckLeakDetectorOption and used in the LeakDetectorViaIF branch. The Ventilator
    ''' constructor never sets it, so it stays False in that mode.
    ''' </summary>
    Private _isEN378 As Boolean = False

    ''' <summary>
    ''' Builds the dialog in IndoorUnit mode, with none of _isEx, _isFs or _isSv set. The fixedIu
    ''' argument must not be Nothing, because LoadDataIu reads its Connects, LocalOps and Options
    ''' without a check.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByRef targetIu As IndoorUnit, fixedIu As FixedIndoorUnit, ByVal isEN378 As Boolean, Optional ByVal groupState As Integer = -1)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.StartPosition = FormStartPosition.CenterParent

        ' The value -1 means "use the unit's own setting". For example, passing -1 copies
        ' targetIu.GroupControl, while any other number is cast straight to GroupControlStats. The
        ' result only decides whether TCC-link options are listed.
        If groupState = -1 Then
            _groupState = targetIu.GroupControl
        Else
            _groupState = CType(groupState, GlobalModule.GroupControlStats)
        End If

        ' SaveData and SaveOptionsData write into this same object, so the caller sees the edits
        ' through its own reference once OK is pressed.
        _targetIu = targetIu
        _fixedIu = fixedIu
        _isEN378 = isEN378

    End Sub

    ''' <summary>
    ''' Builds the dialog in Ventilator mode. No isEN378 or group state is taken, so _isEN378 stays
    ''' False and _groupState keeps its Individual default.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByRef targetEx As Ventilator, fixedEx As FixedVentilator)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' Me.InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.StartPosition = FormStartPosition.CenterParent

        _targetEx = targetEx
        _fixedEx = fixedEx
        _isEx = True

    End Sub

    ''' <summary>
    ''' Builds the dialog in FlowSelector mode. Only leak detector options are listed in this mode,
    ''' and the connector panel is hidden later by LoadDataFs.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByRef targetFs As FlowSelector, fixedFs As FixedFlowSelector, ByVal isEN378 As Boolean)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' Me.InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.StartPosition = FormStartPosition.CenterParent

        _targetFs = targetFs
        _fixedFs = fixedFs
        _isEN378 = isEN378
        _isFs = True

    End Sub

    ''' <summary>
    ''' Builds the dialog in ShutoffValve mode. It mirrors the FlowSelector constructor but points
    ''' LoadDataSv at the valve's fixed data.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByRef targetSv As ShutoffValve, fixedSv As FixedShutoffValve, ByVal isEN378 As Boolean)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' Me.InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.StartPosition = FormStartPosition.CenterParent

        _targetSv = targetSv
        _fixedSv = fixedSv
        _isEN378 = isEN378
        _isSv = True

    End Sub

    ''' <summary>
    ''' Serves as the first item of every connector combo box. Me_Load replaces it with a localized
    ''' string before any loader runs. The text is never a key in _connectorList, so picking it
    ''' makes GetConnector return Nothing and no connector is saved for that slot.
    ''' </summary>
    Private _item_None As String = "- none -"
    ''' <summary>
    ''' Maps the combo display text "ModelNumber - Name" back to its option. Because the text is the
    ''' key, two options with identical text in one load would make Dictionary.Add throw.
    ''' </summary>
    Private _connectorList As Dictionary(Of String, FixedIndoorUnit_Option)
    ''' <summary>
    ''' A shared style for the grid's group header rows. It is created in Me_Load, which must run
    ''' before any loader assigns it to a row.
    ''' </summary>
    Private _nodeStyle As CellStyle = Nothing

    ''' <summary>
    ''' These values are used directly as grid column indexes, so their order must match the
    ''' designer's column order. The check column, at 0, also acts as the tree column and holds each
    ''' row's user data.
    ''' </summary>
    Private Enum GridCol
        check
        Model
        Descript
        Notes
        UseWith
        Qty
    End Enum

    ''' <summary>
    ''' At most one of these flags becomes True, because only one constructor runs. When all three
    ''' are False, every branch falls through to IndoorUnit mode.
    ''' </summary>
    Private _isEx As Boolean = False
    Private _isFs As Boolean = False
    Private _isSv As Boolean = False

    ''' <summary>
    ''' LoadOptionsData makes one options-grid row per value here, and each row stores its value as
    ''' user data in column 0.
    ''' </summary>
    Private Enum OptionsKey
        within710mofLD
    End Enum
    ''' <summary>
    ''' Gives the options grid's column order. Code elsewhere also writes to columns 0, 1 and 2 by
    ''' number, so those numbers must stay in line with these values.
    ''' </summary>
    Private Enum OptGridCol
        check
        Options
        Notes
    End Enum

    ''' <summary>
    ''' The order of steps matters. The styles, the _item_None text and the options grid are
    ''' prepared first, then the loader for the current mode fills the combos and the grid.
    ''' LoadOptionsData runs last because it depends on _connectableLD, which the loaders set.
    ''' </summary>
    Private Sub me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        HighDpiInitialize.InitFlexGrid(_accGrid)

        '元SIZE変更時のカラム幅調整用に保存。
        Me._colCoefs = New Dictionary(Of GridCol, Decimal)
        ' The width coefficients are taken from the designer widths. For example, a grid 597 wide
        ' leaves 597 - (35 + 40 + 22) = 500, so a Model column 150 wide is stored as 0.3 and is
        ' rescaled by accGrid_Reize.
        Dim gridWidth = Me._accGrid.Width - (_chkWidth + _qtyWidth + _scrWidth)

        Me._colCoefs.Add(GridCol.Model, _accGrid.Cols.Item(GridCol.Model).Width / gridWidth)
        Me._colCoefs.Add(GridCol.Descript, _accGrid.Cols.Item(GridCol.Descript).Width / gridWidth)
        Me._colCoefs.Add(GridCol.Notes, _accGrid.Cols.Item(GridCol.Notes).Width / gridWidth)
        Me._colCoefs.Add(GridCol.UseWith, _accGrid.Cols.Item(GridCol.UseWith).Width / gridWidth)

        ' Node merging and tree column 0 let each group header row show its caption and a collapse
        ' symbol in the check column.
        Me._accGrid.AllowMerging = AllowMergingEnum.Nodes
        'ツリーモード
        Me._accGrid.Tree.Column = 0
        Me._accGrid.Tree.Style = TreeStyleFlags.SimpleLeaf _
                                Or TreeStyleFlags.Symbols

        _nodeStyle = _accGrid.Styles.Add("noderow")
        _nodeStyle.BackColor = SystemColors.ControlLight

        _connectorList = New Dictionary(Of String, FixedIndoorUnit_Option)

        SetC1FlexGridEllipsisCharacter(_accGrid)

        ' Every column except the check column is read-only, so the check box is the only cell a
        ' user can change.
        _accGrid.Cols(GridCol.Model).AllowEditing = False
        _accGrid.Cols(GridCol.Descript).AllowEditing = False
        _accGrid.Cols(GridCol.Notes).AllowEditing = False
        _accGrid.Cols(GridCol.UseWith).AllowEditing = False
        _accGrid.Cols(GridCol.Qty).AllowEditing = False

        _accGrid.FocusRect = FocusRectEnum.None

        _accGrid.Cols(GridCol.Model).Caption = getString("D0050F0010")
        _accGrid.Cols(GridCol.Descript).Caption = getString("D0050F0009")
        _accGrid.Cols(GridCol.Notes).Caption = getString("D0050F0019")
        _accGrid.Cols(GridCol.UseWith).Caption = getString("D0084F0001")
        _accGrid.Cols(GridCol.Qty).Caption = getString("D0050F0011")

        ' This must happen before the loaders add _item_None to the combos, so that the combo
        ' items and the later SelectedItem assignments use the same string.
        _item_None = getString("D0020F0101")

        '基本Options用初期化
        InitializeOptionsGrid()

        'コントロール初期化（生成したコントロール用）
        Me.initializeWindow(CType(Me, Control))

        ' Dispatches on the mode flags. A missing target makes the dialog close with Cancel.
        ' Execution still goes on to LoadOptionsData, which adds no row on that path because
        ' _connectableLD is still False.
        If _isEx Then
            If Not _targetEx Is Nothing Then
                LoadDataEx()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        ElseIf _isFs Then
            If Not _targetFs Is Nothing Then
                LoadDataFs()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        ElseIf _isSv Then
            If Not _targetSv Is Nothing Then
                LoadDataSv()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Else
            If Not _targetIu Is Nothing Then
                LoadDataIu()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        End If


        ' Runs after the loaders because the within710mofLD row is shown only if a loader set
        ' _connectableLD.
        LoadOptionsData()
    End Sub

    ''' <summary>
    ''' Rebuilds the connector combos, the accessory grid and the initial visibility for an indoor
    ''' unit. Each catalogue option is filtered against the active system, the refrigerant and the
    ''' keys allowed by _fixedIu, then prepared for display. Local operations and options are
    ''' collected into two sorted lists before any grid row is written.
    ''' </summary>
    Private Sub LoadDataIu()
        ' Every combo is cut back to the single _item_None entry, so repeated loads do not pile up
        ' items.
        For Each c As Control In Me._topPanel.Controls

            If TypeOf c Is ComboBox Then
                Dim cb As ComboBox = CType(c, ComboBox)

                cb.Items.Clear()
                cb.Items.Add(_item_None)
            End If
        Next

        _connectorList.Clear()

        ' Keys are built as Key * 1000 + Order, so rows sort by Key first and by Order within a
        ' key as long as Order stays below 1000. For example, Key 12 with Order 3 gives 12003. A
        ' repeated key makes SortedList.Add throw.
        Dim iuLOs As New SortedList(Of Integer, FixedIndoorUnit_Option)
        Dim iuOs As New SortedList(Of Integer, FixedIndoorUnit_Option)

        '接続口選択コンボボックス
        For Each local As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options

            ' The selection context is rebuilt for each option from the document. Without a
            ' document or an active system, the None values and 0 are passed to CheckCombined.
            Dim productSelected As ProductEnum = ProductEnum.None
            Dim regionSelected As SecondRegionKeys = SecondRegionKeys.None
            Dim ageNumberSelected As Integer = 0
            Dim CheckMaxVol As Boolean = False
            If Me._adoc IsNot Nothing Then
                '先行したモデル種別に合わせて他の機種を切り替える
                regionSelected = Me._adoc.Properties.SecondRegion
                If Me._adoc.ActiveSystem IsNot Nothing Then
                    productSelected = Me._adoc.ActiveSystem.Product
                    ageNumberSelected = Me._adoc.ActiveSystem.SystemDivisionKey
                End If
            End If

            ' CheckMaxVol is always False here. Options that fail CheckCombined are dropped before
            ' any category handling.
            If local.CheckCombined(productSelected, regionSelected, ageNumberSelected, CheckMaxVol) Then
                ' An option with a nonzero AgeNumber is listed only while
                ' Me._adoc.AgeNumber is 0.
                If Me._adoc.AgeNumber = 0 OrElse local.AgeNumber = 0 Then
                    ' An option with no gas restriction is always accepted. Otherwise the active
                    ' system's division must exist and use the same refrigerant type.
                    If local.CombiedGas = RefrigerantTypeKeys.None OrElse (Me._adoc IsNot Nothing AndAlso Me._adoc.ActiveSystem IsNot Nothing AndAlso Me._adoc.ActiveSystem.SystemDivision IsNot Nothing AndAlso Me._adoc.ActiveSystem.SystemDivision.RefrigerantType = local.CombiedGas) Then
                        ' Each connector category feeds its own combo box, but only if
                        ' _fixedIu.Connects lists the option's key. The text added to the combo is
                        ' the same text that becomes the _connectorList key.
                        Select Case local.CategoryKey
                            Case OptionCategory.CN61
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn61ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If
                            Case OptionCategory.CN32
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn32ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If
                            Case OptionCategory.CN60
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn60ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If
                            Case OptionCategory.CN70
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn70ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If
                            Case OptionCategory.CN73
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn73ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If
                            Case OptionCategory.CN80
                                If _fixedIu.Connects.ContainsKey(local.Key) Then
                                    Dim addStr As String = local.ModelNumber + " - " + local.Name
                                    Me._cn80ComboBox.Items.Add(addStr)
                                    _connectorList.Add(addStr, local)
                                End If

                            ' Local operations allowed by _fixedIu.LocalOps go under the first
                            ' grid group. They are not checked for leak detector compatibility.
                            Case OptionCategory.LocalOp
                                If _fixedIu.LocalOps.ContainsKey(local.Key) Then
                                    iuLOs.Add(local.Key * 1000 + local.Order, local)
                                End If

                            ' A TCC-link option is listed by this branch only when the unit's
                            ' master is present with TCCmountFlag set and the group state is
                            ' Header or None. A TCC-link option on a unit without that flag falls
                            ' to the Else branch and is handled like any other option.
                            Case OptionCategory.IuOp, OptionCategory.BatteryKit
                                If local.IsTCCLink AndAlso _targetIu.Master IsNot Nothing AndAlso _targetIu.Master.TCCmountFlag Then
                                    If (_groupState = GroupControlStats.Header OrElse _groupState = GroupControlStats.None) Then
                                        If _fixedIu.Options.ContainsKey(local.Key) Then
                                            iuOs.Add(local.Key * 1000 + local.Order, local)
                                        End If
                                    End If
                                Else
                                    ' Leak detectors, leak detector interfaces and battery kits
                                    ' that fail CheckLeakDetectorOption are skipped entirely. This
                                    ' is done with Continue For, so the remaining handling of that
                                    ' option does not run.
                                    If local.IsLeakDetector OrElse local.IsLeakDetectorInterface OrElse local.IsBatteryKit Then
                                        If local.CheckLeakDetectorOption(_isEN378, False) = False Then
                                            '漏洩検知器・インターフェース・バッテリーキットはR410Aの一部バージョンでのみサポート
                                            Continue For
                                        Else
                                            ' The flag is set before the Options key check. So a
                                            ' compatible leak detector that this unit does not
                                            ' offer still makes the within710mofLD row appear.
                                            _connectableLD = True
                                        End If
                                    End If

                                    If _fixedIu.Options.ContainsKey(local.Key) Then
                                        iuOs.Add(local.Key * 1000 + local.Order, local)
                                    End If
                                End If
                            ' Kit options and all other categories are ignored in this dialog.
                            Case OptionCategory.Kit
                            Case Else
                        End Select
                    End If
                End If
            End If
        Next

        '使用不可能なロジック削除
        Dim removeList As New List(Of Integer)
        ' Drops options whose UseWith partners are all missing from iuOs. For example, an option
        ' whose only partner was filtered out above is removed. The check runs against iuOs as it
        ' stood before any removal in this pass.
        For Each kvp As KeyValuePair(Of Integer, FixedIndoorUnit_Option) In iuOs
            Dim id As Integer = kvp.Key
            Dim fio As FixedIndoorUnit_Option = kvp.Value

            ' When not in EN378 mode, an option used as LeakDetectorViaIF skips the partner check
            ' and stays in the list.
            If fio.SpecificUse = IuOp_Specifics.LeakDetectorViaIF _
            AndAlso _isEN378 = False Then
                '漏洩検知機インターフェースはR410Aの一部バージョンのみ有効

            ElseIf fio.UseWithOptions.Count > 0 Then
                Dim chk As Boolean = False
                For Each fiuo2 As FixedIndoorUnit_Option In fio.UseWithOptions.Values
                    ' ContainsValue matches the partner object against the collected options, not
                    ' the partner's key.
                    If iuOs.ContainsValue(fiuo2) Then
                        chk = True
                        Exit For
                    End If
                Next
                If Not chk Then
                    If Not removeList.Contains(id) Then removeList.Add(id)
                End If
            End If
        Next

        ' Removal happens after the loop because a SortedList cannot be changed while it is being
        ' enumerated.
        For Each r As Integer In removeList
            If iuOs.ContainsKey(r) Then

                iuOs.Remove(r)
            End If
        Next

        ' When the master unit is RAC or IMS, the connector panel is disabled and its combos are
        ' emptied. The grid stays editable.
        Dim unEditable As Boolean = False
        '編集可不可（RACはRAC用のUnitAccessorie引数以外受け付けない）
        If _targetIu.Master(False) IsNot Nothing Then
            If _targetIu.Master(False).isRAC OrElse _targetIu.Master(False).isIMS Then
                unEditable = True
                Me._topPanel.Enabled = False
            End If
        End If

        'All None
        For Each c As Control In Me._topPanel.Controls
            ' Combos of an uneditable unit lose even the _item_None entry. As a result, SaveData
            ' re-adds no connector for such a unit.
            If TypeOf c Is ComboBox Then
                Dim cb As ComboBox = CType(c, ComboBox)
                If unEditable Then
                    cb.Items.Clear()
                Else
                    ' Editable combos are switched to the typing style with autocomplete and reset
                    ' to _item_None before the saved accessories are applied.
                    SetComboBoxEnabled(cb, True)
                    cb.SelectedItem = _item_None
                End If
            End If
        Next

        ' Restores the saved connector selections by matching the display text. Accessories whose
        ' text appears in no combo, such as grid options, simply find no match here.
        If Not unEditable Then
            For Each fic As FixedIndoorUnit_Option In _targetIu.Accessories
                Dim addStr As String = fic.ModelNumber + " - " + fic.Name
                ' The ElseIf chain puts each accessory into the first combo that lists it. A later
                ' accessory that matches the same combo overwrites the earlier pick.
                If _cn61ComboBox.Items.Contains(addStr) Then
                    _cn61ComboBox.SelectedItem = addStr
                ElseIf _cn32ComboBox.Items.Contains(addStr) Then
                    _cn32ComboBox.SelectedItem = addStr
                ElseIf _cn60ComboBox.Items.Contains(addStr) Then
                    _cn60ComboBox.SelectedItem = addStr
                ElseIf _cn70ComboBox.Items.Contains(addStr) Then
                    _cn70ComboBox.SelectedItem = addStr
                ElseIf _cn73ComboBox.Items.Contains(addStr) Then
                    _cn73ComboBox.SelectedItem = addStr
                ElseIf _cn80ComboBox.Items.Contains(addStr) Then
                    _cn80ComboBox.SelectedItem = addStr

                End If
            Next
        End If

        'LoadOps (Ops)
        Me._accGrid.Rows.Count = 1

        ' The variable row always equals the last row index, because each row added raises
        ' Rows.Count by one. The first group therefore starts at row 1, just below the single
        ' fixed header row.
        Dim row As Integer = 0
        ' A group header row is written only when the group has entries. It carries no user data,
        ' so SaveData and the check handlers pass over it.
        If Not iuLOs.Count = 0 Then
            row += 1

            Me._accGrid.Rows.Count += 1

            ' The header uses node level 0 and the shared grey style. Its caption goes in the
            ' check column, which is also the tree column.
            Me._accGrid.Rows(row).IsNode = True
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0002")

            For Each fiop As FixedIndoorUnit_Option In iuLOs.Values
                ' Options that a chosen remote controller cannot be combined with are left out of
                ' the grid altogether, so they can never be checked.
                If isEnableItem(fiop.Key) = True Then
                    row += 1

                    Me._accGrid.Rows.Count += 1

                    ' A row starts checked when the option is already in the unit's accessories.
                    ' The comparison is done by object, not by key.
                    If _targetIu.Accessories.Contains(fiop) = True Then
                        Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                    Else
                        Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                    End If
                    Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                    Me._accGrid.Item(row, GridCol.Descript) = fiop.Name

                    ' The option object is stored on the check cell. SaveData and every check
                    ' handler read it back from there.
                    Me._accGrid.SetUserData(row, GridCol.check, fiop)
                End If
            Next
        End If

        'LoadOps (Options)
        If Not iuOs.Count = 0 Then
            ' The options group uses the same layout as the local operations group and also fills
            ' the Notes, UseWith and Qty columns.
            row += 1

            Me._accGrid.Rows.Count += 1
            Me._accGrid.Rows(row).IsNode = True

            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0003")

            ' Each option must pass isEnableItem here too, so forbidden combinations are hidden
            ' from both groups.
            For Each fiop As FixedIndoorUnit_Option In iuOs.Values
                If isEnableItem(fiop.Key) = True Then

                    row += 1

                    Me._accGrid.Rows.Count += 1

                    If _targetIu.Accessories.Contains(fiop) Then
                        Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                    Else
                        Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                    End If
                    Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                    Dim descrStr As String = ""
                    ' The option's DescriptionName is shown when it has one, and the plain Name
                    ' otherwise.
                    If Not fiop.DescriptionName = "" Then
                        descrStr = fiop.DescriptionName
                    Else
                        descrStr = fiop.Name
                    End If
                    Me._accGrid.Item(row, GridCol.Descript) = descrStr
                    Me._accGrid.Item(row, GridCol.Notes) = fiop.NotesName

                    descrStr = ""
                    ' Only partners still present in iuOs are listed, joined by commas. For
                    ' example, partners whose model numbers are A and B, both listed, give "A,B",
                    ' while a filtered-out partner is left out.
                    For Each op As FixedIndoorUnit_Option In fiop.UseWithOptions.Values
                        If iuOs.Values.Contains(op) Then
                            If descrStr.Length = 0 Then
                                descrStr += op.ModelNumber
                            Else
                                descrStr += String.Concat(",", op.ModelNumber)
                            End If
                        End If
                    Next
                    Me._accGrid.Item(row, GridCol.UseWith) = descrStr
                    ' The quantity shown is always 1 and the user cannot edit it.
                    Me._accGrid.Item(row, GridCol.Qty) = 1

                    Me._accGrid.SetUserData(row, GridCol.check, fiop)
                End If
            Next
        End If

        ' Applies the exclusion rules to the checks that were just restored, so rows blocked by a
        ' saved choice open hidden.
        SetOptionExclusive()
    End Sub


    ''' <summary>
    ''' Does the same job as LoadDataIu for a ventilator, using _fixedEx's Connector, Localops and
    ''' Options tables. It adds no refrigerant, age, TCC, leak detector or remote controller
    ''' filtering and no UseWith pruning.
    ''' </summary>
    Private Sub LoadDataEx()
        For Each c As Control In Me._topPanel.Controls
            If TypeOf c Is ComboBox Then
                Dim cb As ComboBox = CType(c, ComboBox)

                cb.Items.Clear()
                cb.Items.Add(_item_None)
            End If
        Next

        _connectorList.Clear()

        ' Replaces the form title with the ventilator caption.
        Me.Text = getString("D0084F0004")

        Dim iuLOs As New SortedList(Of Integer, FixedIndoorUnit_Option)
        Dim iuOs As New SortedList(Of Integer, FixedIndoorUnit_Option)

        '接続口選択コンボボックス
        For Each local As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options
            Dim productSelected As ProductEnum = ProductEnum.None
            Dim regionSelected As SecondRegionKeys = SecondRegionKeys.None
            Dim ageNumberSelected As Integer = 0
            Dim CheckMaxVol As Boolean = False
            If Me._adoc IsNot Nothing Then
                '先行したモデル種別に合わせて他の機種を切り替える
                regionSelected = Me._adoc.Properties.SecondRegion
                If Me._adoc.ActiveSystem IsNot Nothing Then
                    productSelected = Me._adoc.ActiveSystem.Product
                    ageNumberSelected = Me._adoc.ActiveSystem.SystemDivisionKey
                End If
            End If

            ' Only the CheckCombined filter applies before the categories are sorted into the
            ' combos and the two grid groups.
            If local.CheckCombined(productSelected, regionSelected, ageNumberSelected, CheckMaxVol) Then
                Select Case local.CategoryKey
                    Case OptionCategory.CN61
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn61ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If
                    Case OptionCategory.CN32
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn32ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If
                    Case OptionCategory.CN60
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn60ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If
                    Case OptionCategory.CN70
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn70ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If
                    Case OptionCategory.CN73
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn73ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If
                    Case OptionCategory.CN80
                        If _fixedEx.Connector.ContainsKey(local.Key) Then
                            Dim addStr As String = local.ModelNumber + " - " + local.Name
                            Me._cn80ComboBox.Items.Add(addStr)
                            _connectorList.Add(addStr, local)
                        End If

                    Case OptionCategory.LocalOp
                        If _fixedEx.Localops.ContainsKey(local.Key) Then
                            iuLOs.Add(local.Key * 1000 + local.Order, local)
                        End If

                    ' Nothing here sets _connectableLD, so in Ventilator mode the options panel
                    ' ends up hidden.
                    Case OptionCategory.IuOp, OptionCategory.BatteryKit
                        If _fixedEx.Options.ContainsKey(local.Key) Then
                            iuOs.Add(local.Key * 1000 + local.Order, local)
                        End If

                    Case OptionCategory.Kit
                    Case Else
                End Select
            End If
        Next

        'All None
        For Each c As Control In Me._topPanel.Controls
            ' Every combo is switched to the typing style and reset to _item_None before the saved
            ' accessories are applied.
            If TypeOf c Is ComboBox Then
                SetComboBoxEnabled(DirectCast(c, ComboBox), True)
                CType(c, ComboBox).SelectedItem = _item_None
            End If
        Next

        ' Unlike the IndoorUnit path, each combo is tested on its own. An accessory whose text
        ' appears in more than one combo is therefore selected in each of them.
        For Each fic As FixedIndoorUnit_Option In _targetEx.Accessories
            Dim addStr As String = fic.ModelNumber + " - " + fic.Name
            If _cn61ComboBox.Items.Contains(addStr) Then
                _cn61ComboBox.SelectedItem = addStr
            End If
            If _cn32ComboBox.Items.Contains(addStr) Then
                _cn32ComboBox.SelectedItem = addStr
            End If
            If _cn60ComboBox.Items.Contains(addStr) Then
                _cn60ComboBox.SelectedItem = addStr
            End If
            If _cn70ComboBox.Items.Contains(addStr) Then
                _cn70ComboBox.SelectedItem = addStr
            End If
            If _cn73ComboBox.Items.Contains(addStr) Then
                _cn73ComboBox.SelectedItem = addStr
            End If
            If _cn80ComboBox.Items.Contains(addStr) Then
                _cn80ComboBox.SelectedItem = addStr
            End If
        Next
        'LoadOps (Ops)
        Me._accGrid.Rows.Count = 1

        ' The same invariant holds here: row always names the last row index.
        Dim row As Integer = 0
        If Not iuLOs.Count = 0 Then
            row += 1

            Me._accGrid.Rows.Count += 1
            Me._accGrid.Rows(row).IsNode = True
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0002")

            ' No isEnableItem filter runs in this mode, so every local operation that passed the
            ' checks above gets a row.
            For Each fiop As FixedIndoorUnit_Option In iuLOs.Values
                row += 1

                Me._accGrid.Rows.Count += 1

                If _targetEx.Accessories.Contains(fiop) = True Then
                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                Else
                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                End If
                Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                Me._accGrid.Item(row, GridCol.Descript) = fiop.Name


                Me._accGrid.SetUserData(row, GridCol.check, fiop)
            Next
        End If

        'LoadOps (Options)
        If Not iuOs.Count = 0 Then
            row += 1

            Me._accGrid.Rows.Count += 1
            Me._accGrid.Rows(row).IsNode = True

            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0003")

            For Each fiop As FixedIndoorUnit_Option In iuOs.Values
                row += 1

                Me._accGrid.Rows.Count += 1

                If _targetEx.Accessories.Contains(fiop) Then

                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                Else
                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                End If
                Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                Dim descrStr As String = ""
                If Not fiop.DescriptionName = "" Then
                    descrStr = fiop.DescriptionName
                Else
                    descrStr = fiop.Name
                End If
                Me._accGrid.Item(row, GridCol.Descript) = descrStr
                Me._accGrid.Item(row, GridCol.Notes) = fiop.NotesName

                descrStr = ""
                ' All UseWith partners are listed here, whether or not they appear in the grid.
                For Each op As FixedIndoorUnit_Option In fiop.UseWithOptions.Values
                    If descrStr.Length = 0 Then
                        descrStr += op.ModelNumber
                    Else
                        descrStr += String.Concat(",", op.ModelNumber)
                    End If
                Next
                Me._accGrid.Item(row, GridCol.UseWith) = descrStr
                Me._accGrid.Item(row, GridCol.Qty) = 1

                Me._accGrid.SetUserData(row, GridCol.check, fiop)
            Next
        End If

        ' Hides the rows that conflict with the restored checks, as in IndoorUnit mode.
        SetOptionExclusive()
    End Sub

    ''' <summary>
    ''' Lists only the leak detector options a flow selector accepts. The connector panel is hidden
    ''' and the checks come from _targetFs.LeakDetectors. Exclusion visibility is not applied at
    ''' load.
    ''' </summary>
    Private Sub LoadDataFs()
        ' With the panel hidden, its combos keep whatever items the designer gave them. SaveData
        ' does not read combos in this mode.
        Me._topPanel.Visible = False

        _connectorList.Clear()

        Me.Text = getString("D0001F1511")

        Dim fsLD As New SortedList(Of Integer, FixedIndoorUnit_Option)

        '接続口選択コンボボックス
        For Each local As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options
            Dim productSelected As ProductEnum = ProductEnum.None
            Dim regionSelected As SecondRegionKeys = SecondRegionKeys.None
            Dim ageNumberSelected As Integer = 0
            Dim CheckMaxVol As Boolean = False
            If Me._adoc IsNot Nothing Then
                '先行したモデル種別に合わせて他の機種を切り替える
                regionSelected = Me._adoc.Properties.SecondRegion
                If Me._adoc.ActiveSystem IsNot Nothing Then
                    productSelected = Me._adoc.ActiveSystem.Product
                    ageNumberSelected = Me._adoc.ActiveSystem.SystemDivisionKey
                End If
            End If

            If local.CheckCombined(productSelected, regionSelected, ageNumberSelected, CheckMaxVol) Then
                Select Case local.CategoryKey
                    ' Only IuOp entries are considered, and only when _fixedFs.LDs has an entry
                    ' with the same key whose value passes CheckLeakDetectorOption with its second
                    ' argument True.
                    Case OptionCategory.IuOp
                        If _fixedFs.LDs.Any(Function(x)
                                                Return x.Key = local.Key _
                                                AndAlso x.Value.CheckLeakDetectorOption(_isEN378, True)
                                            End Function) Then
                            fsLD.Add(local.Key * 1000 + local.Order, local)
                            ' Every detector listed here also sets _connectableLD, so the
                            ' within710mofLD row appears whenever this grid has at least one row.
                            _connectableLD = True
                        End If
                End Select
            End If
        Next

        'LoadOps (Local Ops)
        Me._accGrid.Rows.Count = 1

        Dim row As Integer = 0
        If Not fsLD.Count = 0 Then
            row += 1

            Me._accGrid.Rows.Count += 1
            Me._accGrid.Rows(row).IsNode = True
            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            ' The single group uses the options caption, because these detectors are stored as
            ' options.
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0003")

            For Each fiop As FixedIndoorUnit_Option In fsLD.Values
                row += 1

                Me._accGrid.Rows.Count += 1

                ' A row starts checked when the detector is already in the selector's
                ' LeakDetectors list.
                If _targetFs.LeakDetectors.Contains(fiop) Then

                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                Else
                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                End If
                Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                Dim descrStr As String = ""
                If Not fiop.DescriptionName = "" Then
                    descrStr = fiop.DescriptionName
                Else
                    descrStr = fiop.Name
                End If
                Me._accGrid.Item(row, GridCol.Descript) = descrStr
                Me._accGrid.Item(row, GridCol.Notes) = fiop.NotesName

                descrStr = ""
                For Each op As FixedIndoorUnit_Option In fiop.UseWithOptions.Values
                    ' Partners count only if they are also listed in this grid, which keeps the
                    ' UseWith column down to choices that can actually be made here.
                    If fsLD.Values.Contains(op) Then
                        If descrStr.Length = 0 Then
                            descrStr += op.ModelNumber
                        Else
                            descrStr += String.Concat(",", op.ModelNumber)
                        End If
                    End If
                Next
                Me._accGrid.Item(row, GridCol.UseWith) = descrStr
                Me._accGrid.Item(row, GridCol.Qty) = 1

                Me._accGrid.SetUserData(row, GridCol.check, fiop)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Mirrors LoadDataFs for a shutoff valve, with one difference. In the MiNi_SMMS_R32 system
    ''' category, compatible detectors are not listed, but they still enable the options row.
    ''' </summary>
    Private Sub LoadDataSv()
        Me._topPanel.Visible = False

        _connectorList.Clear()

        Me.Text = getString("D0001F1511")

        Dim svLD As New SortedList(Of Integer, FixedIndoorUnit_Option)

        '接続口選択コンボボックス
        For Each local As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options

            Dim productSelected As ProductEnum = ProductEnum.None
            Dim regionSelected As SecondRegionKeys = SecondRegionKeys.None
            Dim ageNumberSelected As Integer = 0
            Dim SystemCategoryKeySelected As SystemTypeKeys = SystemTypeKeys.None
            Dim CheckMaxVol As Boolean = False
            If Me._adoc IsNot Nothing Then
                '先行したモデル種別に合わせて他の機種を切り替える
                regionSelected = Me._adoc.Properties.SecondRegion
                If Me._adoc.ActiveSystem IsNot Nothing Then
                    productSelected = Me._adoc.ActiveSystem.Product
                    ageNumberSelected = Me._adoc.ActiveSystem.SystemDivisionKey
                    ' Reading SystemDivision here assumes the active system has one. The product
                    ' and division key are read from the same object.
                    SystemCategoryKeySelected = Me._adoc.ActiveSystem.SystemDivision.SystemCategoryKey
                End If
            End If

            If local.CheckCombined(productSelected, regionSelected, ageNumberSelected, CheckMaxVol) Then
                Select Case local.CategoryKey
                    Case OptionCategory.IuOp
                        If _fixedSv.LDs.Any(Function(x)
                                                Return x.Key = local.Key _
                                                AndAlso x.Value.CheckLeakDetectorOption(_isEN378, True)
                                            End Function) Then
                            ' For this category the flag is raised without adding a row. The
                            ' dialog then shows only the within710mofLD option, with an empty
                            ' accessory grid.
                            If SystemCategoryKeySelected = SystemTypeKeys.MiNi_SMMS_R32 Then
                                '2種MiNi_SMMSの場合は1秒してラインからRCへ内部接続 (10HP未満）
                                _connectableLD = True
                            Else
                                svLD.Add(local.Key * 1000 + local.Order, local)
                                _connectableLD = True
                            End If
                        End If
                End Select
            End If
        Next

        'LoadOps (Local Ops)
        Me._accGrid.Rows.Count = 1

        Dim row As Integer = 0
        If Not svLD.Count = 0 Then
            row += 1

            Me._accGrid.Rows.Count += 1
            Me._accGrid.Rows(row).IsNode = True
            Me._accGrid.Rows(row).Node.Level = 0
            Me._accGrid.Rows(row).Style = Me._nodeStyle
            Me._accGrid.Item(row, GridCol.check) = getString("D0084F0003")

            For Each fiop As FixedIndoorUnit_Option In svLD.Values
                row += 1

                Me._accGrid.Rows.Count += 1

                If _targetSv.LeakDetectors.Contains(fiop) Then

                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Checked)
                Else
                    Me._accGrid.SetCellCheck(row, GridCol.check, CheckEnum.Unchecked)
                End If
                Me._accGrid.Item(row, GridCol.Model) = fiop.ModelNumber
                Dim descrStr As String = ""
                If Not fiop.DescriptionName = "" Then
                    descrStr = fiop.DescriptionName
                Else
                    descrStr = fiop.Name
                End If
                Me._accGrid.Item(row, GridCol.Descript) = descrStr
                Me._accGrid.Item(row, GridCol.Notes) = fiop.NotesName

                descrStr = ""
                For Each op As FixedIndoorUnit_Option In fiop.UseWithOptions.Values
                    If svLD.Values.Contains(op) Then
                        If descrStr.Length = 0 Then
                            descrStr += op.ModelNumber
                        Else
                            descrStr += String.Concat(",", op.ModelNumber)
                        End If
                    End If
                Next
                Me._accGrid.Item(row, GridCol.UseWith) = descrStr
                Me._accGrid.Item(row, GridCol.Qty) = 1

                Me._accGrid.SetUserData(row, GridCol.check, fiop)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Hides rows that conflict with checks already present at load time. An option whose
    ''' ExclusionCount is 0 hides every other row in its group. Otherwise, once ExclusionCount
    ''' checked rows with the same group and count are found, the rest of that set are hidden.
    ''' Hiding does not clear a check, and SaveData reads every row whether or not it is visible.
    ''' </summary>
    Private Sub SetOptionExclusive()
        For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
            ' Rows hidden earlier in this same pass are skipped. So with two checked count-0 rows
            ' in one group, only the first one acts.
            If Me._accGrid.Rows(i).Visible Then
                If Me._accGrid.GetCellCheck(i, GridCol.check) = CheckEnum.Checked Then
                    Dim fio1 As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                    If Not fio1 Is Nothing Then
                        ' Group 0 means the option belongs to no exclusion group.
                        If fio1.ExclusionGroup = 0 Then
                        Else
                            'ExclusionCount = 0 ⇒ グループ内の他のオプションは選択できない
                            If fio1.ExclusionCount = 0 Then
                                ' Every other row in the group is hidden, whatever its own
                                ' ExclusionCount is.
                                For j As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                                    If Not j = i Then
                                        Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(j, GridCol.check), FixedIndoorUnit_Option)
                                        If Not checkingOpt Is Nothing Then
                                            If checkingOpt.ExclusionGroup = fio1.ExclusionGroup Then
                                                Me._accGrid.Rows.Item(j).Visible = False
                                            End If
                                        End If
                                    End If
                                Next
                            Else
                                '選択されている ExclusionCount数分のオプションのみ選択可能。
                                '他の項目は非活性化。
                                Dim shownRows As New List(Of Integer)
                                ' The checked row counts itself first, so a count of 1 is already
                                ' reached by that row alone.
                                shownRows.Add(i) 'まず、自分を表示する・しない設定よけさせる。
                                For j As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                                    If shownRows.Contains(j) Then

                                    Else
                                        Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(j, GridCol.check), FixedIndoorUnit_Option)
                                        If Not checkingOpt Is Nothing Then
                                            ' Only rows with the same group and the same count
                                            ' take part. Rows in the group with a different count
                                            ' are left alone.
                                            If checkingOpt.ExclusionGroup = fio1.ExclusionGroup AndAlso checkingOpt.ExclusionCount = fio1.ExclusionCount Then
                                                If Me._accGrid.GetCellCheck(j, GridCol.check) = CheckEnum.Checked Then
                                                    shownRows.Add(j)
                                                    ' The scan stops as soon as the quota is reached.
                                                    ' For example, with ExclusionCount 2, the second
                                                    ' checked match ends the loop.
                                                    If shownRows.Count = fio1.ExclusionCount Then
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                'あと、チェックされている数を代入
                                Dim hideOther As Boolean = (shownRows.Count = fio1.ExclusionCount)
                                ' The same-set rows outside shownRows are hidden when the quota is
                                ' full and shown otherwise. For example, with count 2 and only one
                                ' checked row, the unchecked rows stay visible.
                                For j As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                                    If shownRows.Contains(j) Then
                                    Else
                                        Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(j, GridCol.check), FixedIndoorUnit_Option)
                                        If Not checkingOpt Is Nothing Then
                                            If checkingOpt.ExclusionGroup = fio1.ExclusionGroup AndAlso checkingOpt.ExclusionCount = fio1.ExclusionCount Then
                                                Me._accGrid.Rows.Item(j).Visible = Not hideOther
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enabling gives an editable drop-down with suggest-and-append completion from the item list.
    ''' Disabling falls back to the list-only style.
    ''' </summary>
    Private Sub SetComboBoxEnabled(ByVal cb As ComboBox, ByVal enable As Boolean)
        If enable Then
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb.AutoCompleteSource = AutoCompleteSource.ListItems
        Else
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        End If

        cb.Enabled = enable
    End Sub

    ''' <summary>
    ''' Opening the list on a single click saves the user a second click on the arrow.
    ''' </summary>
    Private Sub comboBox_Click(sender As Object, e As EventArgs) Handles _cn32ComboBox.Click, _cn60ComboBox.Click, _cn61ComboBox.Click, _cn70ComboBox.Click, _cn73ComboBox.Click, _cn80ComboBox.Click
        '一度のクリックで選択リストを開く。
        DirectCast(sender, ComboBox).DroppedDown = True
    End Sub


    ''' <summary>
    ''' Returns the option behind the combo's current selection, or Nothing for _item_None, for an
    ''' empty selection, or for typed text that matches no item.
    ''' </summary>
    Private Function GetConnector(ByVal cmb As ComboBox) As FixedIndoorUnit_Option
        Dim ret As FixedIndoorUnit_Option = Nothing
        With cmb
            ' The selected item is looked up by its display text. This works because the loaders
            ' used the same text for the combo item and the dictionary key.
            If .SelectedItem IsNot Nothing AndAlso _connectorList.ContainsKey(CType(.SelectedItem, String)) Then
                ret = _connectorList(CType(.SelectedItem, String))
            End If
        End With
        Return ret
    End Function

    ''' <summary>
    ''' Rebuilds the target's accessory list from scratch. Connectors from the combos are added
    ''' first, then every checked grid row that carries an option. For FlowSelector and ShutoffValve
    ''' only LeakDetectors are rebuilt. SaveOptionsData runs last in every mode.
    ''' </summary>
    Private Sub SaveData()
        'Connector
        If _isEx Then
            ' The list is cleared first, so any accessory not selected in the dialog is removed
            ' from the ventilator.
            _targetEx.Accessories.Clear()
            For Each c As Control In Me._topPanel.Controls
                If TypeOf c Is ComboBox Then
                    Dim cb As ComboBox = CType(c, ComboBox)
                    Dim fic As FixedIndoorUnit_Option = GetConnector(cb)
                    If Not fic Is Nothing Then
                        _targetEx.Accessories.Add(fic)
                    End If
                End If
            Next
            'Ops
            For row As Integer = 1 To Me._accGrid.Rows.Count - 1
                ' The loop starts at row 1, assuming a single fixed header row. Header rows fail
                ' the type test on their user data and are skipped.
                If Me._accGrid.GetCellCheck(row, GridCol.check) = CheckEnum.Checked Then
                    Dim userdata As Object = Me._accGrid.GetUserData(row, GridCol.check)
                    ' Hidden rows that are still checked are saved too, because visibility is
                    ' never tested here.
                    If Not userdata Is Nothing AndAlso TypeOf userdata Is FixedIndoorUnit_Option Then
                        _targetEx.Accessories.Add(CType(userdata, FixedIndoorUnit_Option))
                    End If
                End If
            Next
        ElseIf _isFs Then
            'LeakDetectors
            _targetFs.LeakDetectors.Clear()

            For row As Integer = 1 To Me._accGrid.Rows.Count - 1
                If Me._accGrid.GetCellCheck(row, GridCol.check) = CheckEnum.Checked Then
                    Dim userdata As Object = Me._accGrid.GetUserData(row, GridCol.check)
                    If Not userdata Is Nothing AndAlso TypeOf userdata Is FixedIndoorUnit_Option Then
                        _targetFs.LeakDetectors.Add(CType(userdata, FixedIndoorUnit_Option))
                    End If
                End If
            Next
        ElseIf _isSv Then
            'LeakDetectors
            _targetSv.LeakDetectors.Clear()

            For row As Integer = 1 To Me._accGrid.Rows.Count - 1
                If Me._accGrid.GetCellCheck(row, GridCol.check) = CheckEnum.Checked Then
                    Dim userdata As Object = Me._accGrid.GetUserData(row, GridCol.check)
                    If Not userdata Is Nothing AndAlso TypeOf userdata Is FixedIndoorUnit_Option Then
                        _targetSv.LeakDetectors.Add(CType(userdata, FixedIndoorUnit_Option))
                    End If
                End If
            Next
        Else
            'Connector
            _targetIu.Accessories.Clear()
            For Each c As Control In Me._topPanel.Controls
                If TypeOf c Is ComboBox Then
                    Dim cb As ComboBox = CType(c, ComboBox)
                    Dim fic As FixedIndoorUnit_Option = GetConnector(cb)
                    If Not fic Is Nothing Then
                        _targetIu.Accessories.Add(fic)
                    End If
                End If
            Next
            'Ops
            For row As Integer = 1 To Me._accGrid.Rows.Count - 1
                If Me._accGrid.GetCellCheck(row, GridCol.check) = CheckEnum.Checked Then
                    Dim userdata As Object = Me._accGrid.GetUserData(row, GridCol.check)
                    If Not userdata Is Nothing AndAlso TypeOf userdata Is FixedIndoorUnit_Option Then
                        _targetIu.Accessories.Add(CType(userdata, FixedIndoorUnit_Option))
                    End If
                End If
            Next
        End If

        'Within710への反映
        SaveOptionsData()
    End Sub

    ''' <summary>
    ''' Data is saved before the dialog result is set, so the caller sees the updated object as soon
    ''' as ShowDialog returns OK.
    ''' </summary>
    Private Sub _okButton_Click(sender As System.Object, e As System.EventArgs) Handles _okButton.Click
        SaveData()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel writes nothing back. Every edit so far lives only in the dialog's controls.
    ''' </summary>
    Private Sub _cancelButton_Click(sender As System.Object, e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

#Region "Grid Display Columns Width"
    '操作性をよくするための処理。

    Private _colCoefs As Dictionary(Of GridCol, Decimal)

    ''' <summary>
    ''' These are fixed pixel widths for the check column, the quantity column and the room left for
    ''' a vertical scrollbar. Both resize handlers take them off before sharing out the rest.
    ''' </summary>
    Private _chkWidth As Integer = 35
    Private _qtyWidth As Integer = 40
    Private _scrWidth As Integer = 22

    ''' <summary>
    ''' Keeps the fixed columns at their fixed widths and shares the remaining width using the
    ''' coefficients from Me_Load. Resize events that arrive before those coefficients exist, for
    ''' example during InitializeComponent, are ignored.
    ''' </summary>
    Private Sub accGrid_Reize(sender As Object, e As EventArgs) Handles _accGrid.Resize
        If Not Me._colCoefs Is Nothing Then
            With Me._accGrid
                ' For example, growing the grid to 797 gives 797 - 97 = 700, and a Model
                ' coefficient of 0.3 then yields a column 210 wide.
                Dim gridWidth As Integer = .Width - (_chkWidth + _qtyWidth + _scrWidth)
                .SuspendLayout()
                .Cols.Item(GridCol.check).Width = _chkWidth
                .Cols.Item(GridCol.Qty).Width = _qtyWidth
                .Cols.Item(GridCol.Model).Width = Convert.ToInt32(gridWidth * Me._colCoefs(GridCol.Model))
                .Cols.Item(GridCol.Descript).Width = Convert.ToInt32(gridWidth * Me._colCoefs(GridCol.Descript))
                .Cols.Item(GridCol.Notes).Width = Convert.ToInt32(gridWidth * Me._colCoefs(GridCol.Notes))
                .Cols.Item(GridCol.UseWith).Width = Convert.ToInt32(gridWidth * Me._colCoefs(GridCol.UseWith))
                .ResumeLayout()
            End With
        End If
    End Sub
#End Region

    ''' <summary>
    ''' These are read only by isEnableItem during loading, so the caller must set them before the
    ''' dialog is shown. When both are Nothing, the unit's own remote controllers are used instead.
    ''' </summary>
    Public Property Remote1st As FixedRemoteController = Nothing

    Public Property Remote2nd As FixedRemoteController = Nothing

    ''' <summary>
    ''' Consulted only for TCC-link options in LoadDataIu. The IndoorUnit constructor overwrites
    ''' this default.
    ''' </summary>
    Private _groupState As GroupControlStats = GroupControlStats.Individual

    ''' <summary>
    ''' Reacts to a check change in the accessory grid. In order, it applies the exclusion
    ''' visibility, checks UseWith partners, leaves at most one leak detector checked, and unchecks
    ''' the within710mofLD row when a detector-type item is checked. The same handler is called
    ''' directly by _accGrid_DoubleClick.
    ''' </summary>
    Private Sub accGrid_CellCheck(sender As Object, e As RowColEventArgs) Handles _accGrid.CellChecked
        'Exclusive
        Dim iuo1 As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(e.Row, GridCol.check), FixedIndoorUnit_Option)
        If Not iuo1 Is Nothing Then
            ' Options with group 0 skip the exclusion step but still go through the UseWith and
            ' leak detector steps below.
            If iuo1.ExclusionGroup = 0 Then
            Else
                'ExclusionCount = 0 ⇒ グループ内の他のオプションは選択できない
                If iuo1.ExclusionCount <= 1 Then
                    ' With a count of 0 or 1, checking hides every other row in the group and
                    ' unchecking shows them all again. Their own checks are left as they were.
                    Dim isChecked As Boolean = (Me._accGrid.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked)
                    For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                        If Not i = e.Row Then
                            Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                            If Not checkingOpt Is Nothing Then
                                If checkingOpt.ExclusionGroup = iuo1.ExclusionGroup Then
                                    If isChecked Then
                                        Me._accGrid.Rows.Item(i).Visible = False
                                    Else
                                        Me._accGrid.Rows.Item(i).Visible = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    '選択されている ExclusionCount数分のオプションのみ選択可能。
                    '他の項目は非活性化。
                    Dim shownRows As New List(Of Integer)
                    ' An unchecked row is not put in shownRows. It is therefore treated like any
                    ' other member of its set in the visibility loop below.
                    If (Me._accGrid.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked) Then
                        shownRows.Add(e.Row) 'まず、自分を表示する・しない設定よけさせる。
                    End If
                    For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                        If shownRows.Contains(i) Then

                        Else
                            Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                            If Not checkingOpt Is Nothing Then
                                If checkingOpt.ExclusionGroup = iuo1.ExclusionGroup AndAlso checkingOpt.ExclusionCount = iuo1.ExclusionCount Then
                                    If Me._accGrid.GetCellCheck(i, GridCol.check) = CheckEnum.Checked Then
                                        shownRows.Add(i)
                                        ' Counting stops when the quota is met. For example, with
                                        ' count 2, checking a second row fills the quota and hides
                                        ' the remaining same-set rows.
                                        If shownRows.Count = iuo1.ExclusionCount Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    'あと、チェックされている数を代入
                    Dim hideOther As Boolean = (shownRows.Count = iuo1.ExclusionCount)
                    For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                        If shownRows.Contains(i) Then
                        Else
                            Dim checkingOpt As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                            If Not checkingOpt Is Nothing Then
                                If checkingOpt.ExclusionGroup = iuo1.ExclusionGroup AndAlso checkingOpt.ExclusionCount = iuo1.ExclusionCount Then
                                    ' The row just unchecked is included in this update. If other
                                    ' checked rows still fill the quota, it becomes hidden.
                                    Me._accGrid.Rows.Item(i).Visible = Not hideOther
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

        If Not iuo1 Is Nothing Then
            'UseWith

            Dim dic As New Dictionary(Of Integer, FixedIndoorUnit_Option)
            ' Collects every other row that holds an option, keyed by row index, for the two
            ' UseWith passes below.
            For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                If Not i = e.Row Then
                    Dim iop As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                    If Not iop Is Nothing Then dic.Add(i, iop)
                End If
            Next

            ' Partners are only ever checked automatically. Unchecking an option never unchecks
            ' its partners.
            Dim defaultCheckState As Boolean = (Me._accGrid.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked)

            If defaultCheckState Then
                If iuo1.UseWithOptions.Count > 0 Then
                    For Each iuO As FixedIndoorUnit_Option In iuo1.UseWithOptions.Values
                        For Each kvp As KeyValuePair(Of Integer, FixedIndoorUnit_Option) In dic
                            Dim op As FixedIndoorUnit_Option = kvp.Value
                            Dim id As Integer = kvp.Key
                            ' Partners are matched by Key, not by object, so every row whose
                            ' option has the partner's key gets checked.
                            If op.Key = iuO.Key Then
                                Me._accGrid.SetCellCheck(id, GridCol.check, CheckEnum.Checked)
                            End If
                        Next
                    Next
                End If
            End If

            ' For a TCC-link option the link also works in the other direction. Any row that lists
            ' this option's key among its own UseWith partners is checked too.
            If iuo1.IsTCCLink Then
                For Each kvp In dic
                    Dim uwo As FixedIndoorUnit_Option = kvp.Value
                    Dim id As Integer = kvp.Key
                    If uwo.UseWithOptions.Values.Where(Function(iuO)
                                                           Return iuO.Key = iuo1.Key
                                                       End Function).Count > 0 Then
                        If defaultCheckState Then
                            Me._accGrid.SetCellCheck(id, GridCol.check, CheckEnum.Checked)
                        End If
                    End If
                Next

            End If
        End If

        'LeakDetector
        If Not iuo1 Is Nothing _
        AndAlso Me._accGrid.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked Then
            ' Checking a leak detector unchecks every other checked leak detector, so at most one
            ' stays selected. Interfaces and battery kits are not affected by this step.
            If iuo1.IsLeakDetector Then
                'check other leak detectors 
                For i As Integer = Me._accGrid.Rows.Fixed To Me._accGrid.Rows.Count - 1
                    If Not i = e.Row Then
                        Dim isChecked As Boolean = (Me._accGrid.GetCellCheck(i, GridCol.check) = CheckEnum.Checked)
                        Dim iuop As FixedIndoorUnit_Option = TryCast(Me._accGrid.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                        If isChecked AndAlso iuop.IsLeakDetector Then
                            Me._accGrid.SetCellCheck(i, GridCol.check, CheckEnum.Unchecked)
                        End If
                    End If
                Next
            End If
        End If

        'LeakDetector Check （オプション）
        If Not iuo1 Is Nothing _
        AndAlso Me._accGrid.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked Then
            ' A checked detector, interface or battery kit clears the within710mofLD option.
            ' optionsGrid_CellCheck does the reverse, so the two choices exclude each other.
            If iuo1.IsLeakDetector OrElse iuo1.IsLeakDetectorInterface OrElse iuo1.IsBatteryKit Then
                With Me._optionsGrid
                    For i As Integer = .Rows.Fixed To .Rows.Count - 1
                        If .GetCellCheck(i, 0) = CheckEnum.Checked _
                        AndAlso TypeOf .GetUserData(i, 0) Is OptionsKey _
                        AndAlso CType(.GetUserData(i, 0), Integer) = OptionsKey.within710mofLD Then
                            .SetCellCheck(i, 0, CheckEnum.Unchecked)
                        End If
                    Next
                End With
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns False when any remote controller in play lists itemKey among its NotCombiOptions.
    ''' Remote1st and Remote2nd take priority, and the unit's own controllers are used only when
    ''' neither is set. With no controllers at all, every item is allowed.
    ''' </summary>
    Private Function isEnableItem(itemKey As Integer) As Boolean
        '選択不能Remoteは選択できない。

        Dim rclist As New List(Of FixedRemoteController)

        If Not Remote1st Is Nothing Then
            rclist.Add(Remote1st)
        End If
        If Not Remote2nd Is Nothing Then
            rclist.Add(Remote2nd)
        End If

        ' Falls back to _targetIu's controllers, so this function relies on IndoorUnit mode, which
        ' is the only mode that calls it.
        If Not rclist.Any Then
            For Each ir As FixedRemoteController In Me._targetIu.RemoteControllers
                rclist.Add(ir)
            Next
        End If

        For Each rc As FixedRemoteController In rclist

            ' Controllers that have no objection are skipped. The first one that lists the key
            ' ends the search with False.
            If Not rc.NotCombiOptions.ContainsKey(itemKey) Then
                Continue For
            End If

            Return False

        Next

        Return True

    End Function

    ''' <summary>
    ''' Toggles the check of the current row on a double-click, then runs the same rules as a click
    ''' by calling accGrid_CellCheck directly.
    ''' </summary>
    Private Sub _accGrid_DoubleClick(sender As Object, e As EventArgs) Handles _accGrid.DoubleClick
        ' Rows at or above the fixed count, and header rows without an option, are ignored.
        If (Me._accGrid.Row > Me._accGrid.Rows.Fixed) _
        AndAlso (TypeOf Me._accGrid.GetUserData(Me._accGrid.Row, GridCol.check) Is FixedIndoorUnit_Option) Then
            Dim chk As CheckEnum = CheckEnum.None
            If Me._accGrid.GetCellCheck(Me._accGrid.Row, GridCol.check) = CheckEnum.Checked Then
                chk = CheckEnum.Unchecked
            Else
                chk = CheckEnum.Checked
            End If

            Me._accGrid.SetCellCheck(Me._accGrid.Row, GridCol.check, chk)

            ' A synthetic event for the check column is passed, so the handler reads the row's new
            ' state.
            accGrid_CellCheck(Me._accGrid, New RowColEventArgs(Me._accGrid.Row, GridCol.check))
        End If
    End Sub


    ''' <summary>
    ''' 情報グリッド設定用初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeOptionsGrid()
        ' Prepares the options grid's width coefficients, styles and merged header. It runs from
        ' Me_Load before any row is added.
        HighDpiInitialize.InitFlexGrid(Me._optionsGrid)

        Me._optColCoefs = New Dictionary(Of OptGridCol, Decimal)

        With Me._optionsGrid
            ' For example, an options grid 557 wide leaves 557 - (35 + 22) = 500, so a Notes
            ' column 200 wide is stored as 0.4.
            Dim gridWidth As Integer = .Width - (_chkWidth + _scrWidth)
            Me._optColCoefs.Add(OptGridCol.Options, .Cols(OptGridCol.Options).Width / gridWidth)
            Me._optColCoefs.Add(OptGridCol.Notes, .Cols(OptGridCol.Notes).Width / gridWidth)

            '######################################################################
            '表示値以外が変わると自動で縦幅広がる不都合への対処
            'Speclist参照。
            Dim chkCellStyle As CellStyle = .Styles.Add("check")
            ' The check column centres its image. The two text columns wrap, which lets
            ' AutoSizeRow grow a row to fit long text.
            chkCellStyle.ImageAlign = ImageAlignEnum.CenterCenter
            chkCellStyle.TextAlign = TextAlignEnum.LeftTop
            Dim dispCellStyle As CellStyle = .Styles.Add("str")
            dispCellStyle.WordWrap = True
            dispCellStyle.TextAlign = TextAlignEnum.LeftCenter

            .Cols.Item(OptGridCol.check).Style = chkCellStyle
            .Cols.Item(OptGridCol.Options).Style = dispCellStyle
            .Cols.Item(OptGridCol.Options).AllowEditing = False
            .Cols.Item(OptGridCol.Notes).Style = dispCellStyle
            .Cols.Item(OptGridCol.Notes).AllowEditing = False
            '######################################################################

            .FocusRect = FocusRectEnum.None

            ' Only fixed cells may merge. Header cells (0,0) and (0,1) are joined under one
            ' caption, and the Notes header keeps its own caption.
            .AllowMerging = AllowMergingEnum.FixedOnly
            Dim cr As CellRange = .GetCellRange(0, 0, 0, 1)
            cr.Data = getString("D0020F0059")
            .MergedRanges.Add(cr)

            .Cols.Item(OptGridCol.Notes).Caption = getString("D0050F0019")
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the options grid with one row per OptionsKey that applies to the current target.
    ''' The panel is hidden when no row remains.
    ''' </summary>
    Private Sub LoadOptionsData()
        ' Cutting the grid back to its fixed rows removes the rows of any earlier load.
        Me._optionsGrid.Rows.Count = Me._optionsGrid.Rows.Fixed

        ' Each enum value gets one chance to add a row. Continue For skips it without adding
        ' anything.
        For Each val As OptionsKey In [Enum].GetValues(GetType(OptionsKey))
            With Me._optionsGrid
                Dim ck As Boolean = False
                Dim dispVal As String = ""
                Dim notesVal As String = ""

                Select Case val
                    Case OptionsKey.within710mofLD
                        ' Without a compatible leak detector, the row is left out. In Ventilator
                        ' mode the flag is never set, so the row never appears there.
                        If Not _connectableLD Then
                            '漏洩検知器選択可能な車でない場合は表示しない。
                            Continue For

                        Else
                            ' The initial check comes from the first target that is present, in
                            ' the order FlowSelector, ShutoffValve, IndoorUnit. The constructors
                            ' set only one of them.
                            If Not _targetFs Is Nothing Then
                                ck = _targetFs.RoomWithin710mofLD

                            ElseIf Not _targetSv Is Nothing Then
                                ck = _targetSv.RoomWithin710mofLD

                            ElseIf Not _targetIu Is Nothing Then
                                ck = _targetIu.RoomWithin710mofLD

                            Else
                                '漏洩検知器ではない場合表示しない
                                Continue For
                            End If

                        End If

                        dispVal = getString("D0084F0005")
                        notesVal = getString("D0084F0006")

                End Select

                ' The new row is always the last one. Its index is taken from the updated count.
                .Rows.Count += 1

                Dim row As Integer = .Rows.Count - 1

                ' The enum value stored here is what SaveOptionsData and both options handlers
                ' test for.
                .SetUserData(row, 0, val)

                If ck Then
                    .SetCellCheck(row, 0, CheckEnum.Checked)
                Else
                    .SetCellCheck(row, 0, CheckEnum.Unchecked)
                End If
                .SetData(row, 1, dispVal)
                .SetData(row, 2, notesVal)

                ' Row height is fitted to the wrapped text. The resize handler repeats this
                ' whenever the column widths change.
                .AutoSizeRow(row)
            End With
        Next

        ' An empty grid hides the whole panel. SaveOptionsData then saves False for the flag.
        If Me._optionsGrid.Rows.Count <= Me._optionsGrid.Rows.Fixed Then
            Me._optionsPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the within710mofLD check back to the current target, unless the mode is Ventilator.
    ''' The value defaults to False, so a hidden panel or a missing row clears the target's flag.
    ''' </summary>
    Private Sub SaveOptionsData()
        Dim witin710 As Boolean = False
        With Me._optionsGrid
            ' The grid is read only while its panel is visible and it holds rows past the fixed
            ' ones.
            If Me._optionsPanel.Visible AndAlso .Rows.Count > .Rows.Fixed Then
                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                    If TypeOf .GetUserData(i, 0) Is OptionsKey Then
                        Dim k As OptionsKey = .GetUserData(i, 0)
                        Select Case k
                            Case OptionsKey.within710mofLD
                                witin710 = (.GetCellCheck(i, 0) = CheckEnum.Checked)
                        End Select
                    End If
                Next
            End If
        End With

        ' Ventilator mode has no such flag to write. The other modes write to their own target,
        ' with IndoorUnit as the fallback.
        If Not Me._isEx Then
            If Me._isFs Then
                Me._targetFs.RoomWithin710mofLD = witin710

            ElseIf Me._isSv Then
                Me._targetSv.RoomWithin710mofLD = witin710

            Else
                Me._targetIu.RoomWithin710mofLD = witin710
            End If
        End If
    End Sub

#Region "Grid Display Columns Width"
    '操作性をよくするための処理。

    Private Sub optionsGrid_Reize(sender As Object, e As EventArgs) Handles _optionsGrid.Resize
        ' Works like accGrid_Reize, but without a quantity column. Row heights are fitted again
        ' because wrapping changes with the width.
        If Not Me._optColCoefs Is Nothing Then
            With Me._optionsGrid
                Dim gridWidth As Integer = .Width - (_chkWidth + _scrWidth)
                .SuspendLayout()
                .Cols.Item(OptGridCol.check).Width = _chkWidth
                .Cols.Item(OptGridCol.Options).Width = Convert.ToInt32(gridWidth * Me._optColCoefs(OptGridCol.Options))
                .Cols.Item(OptGridCol.Notes).Width = Convert.ToInt32(gridWidth * Me._optColCoefs(OptGridCol.Notes))
                '行のHeightは計算し直す。（行高を間違える事があるため？）
                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                    ' Each data row is fitted to its wrapped text again at the new column width.
                    .AutoSizeRow(i)
                Next
                .ResumeLayout()
            End With
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Checking within710mofLD unchecks every detector, interface or battery kit in the accessory
    ''' grid. This is the reverse of the rule at the end of accGrid_CellCheck. Unchecking it changes
    ''' nothing else.
    ''' </summary>
    Private Sub optionsGrid_CellCheck(sender As Object, e As RowColEventArgs) Handles _optionsGrid.CellChecked
        Dim opt As OptionsKey = Nothing
        With Me._optionsGrid
            ' Rows without an OptionsKey in their user data are ignored.
            If TypeOf .GetUserData(e.Row, 0) Is OptionsKey _
            Then
                opt = CType(.GetUserData(e.Row, 0), OptionsKey)
                Dim bl As Boolean = (.GetCellCheck(e.Row, e.Col) = CheckEnum.Checked)


                Select Case opt
                    Case OptionsKey.within710mofLD
                        If bl Then
                            'check other leak detectors 
                            With Me._accGrid
                                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                                    ' Only checked rows are looked at. The check column is column
                                    ' 0, the same as GridCol.check.
                                    If .GetCellCheck(i, GridCol.check) = CheckEnum.Checked Then
                                        Dim iuop As FixedIndoorUnit_Option = TryCast(.GetUserData(i, GridCol.check), FixedIndoorUnit_Option)
                                        If iuop.IsLeakDetector OrElse iuop.IsLeakDetectorInterface OrElse iuop.IsBatteryKit Then
                                            .SetCellCheck(i, 0, CheckEnum.Unchecked)
                                        End If
                                    End If
                                Next

                            End With
                        End If
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' Toggles the option row under the mouse on a double-click and then runs the click rules. The
    ''' event arguments are cast to MouseEventArgs to get the pointer position.
    ''' </summary>
    Private Sub optionsGrid_DoubleClick(sender As Object, e As EventArgs) Handles _optionsGrid.DoubleClick
        Dim mev As MouseEventArgs = CType(e, MouseEventArgs)
        With Me._optionsGrid
            ' HitTest turns the pointer position into a row. A header row, or a row without an
            ' OptionsKey, is left unchanged.
            Dim row As Integer = .HitTest(mev.X, mev.Y).Row
            If (row >= .Rows.Fixed) _
            AndAlso (TypeOf .GetUserData(row, 0) Is OptionsKey) Then
                Dim chk As CheckEnum = CheckEnum.None
                If .GetCellCheck(row, 0) = CheckEnum.Checked Then
                    chk = CheckEnum.Unchecked
                Else
                    chk = CheckEnum.Checked
                End If
                .SetCellCheck(row, 0, chk)
                optionsGrid_CellCheck(Me._optionsGrid, New RowColEventArgs(row, 0))
            End If
        End With
    End Sub


End Class
