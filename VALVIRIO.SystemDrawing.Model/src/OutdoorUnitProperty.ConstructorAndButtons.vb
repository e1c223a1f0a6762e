' Implements the constructor, teardown, button handlers and selection handlers of a dialog that
' edits an outdoor unit's model, automatic sizing and accessory options within a tubing system.
' The constructor imports the first unit into _importOU and the whole tubing system into
' _tubingSystemCopy, which Dispose removes from the document again, while recalculation works on
' the live system held in _calcTubingSystem. Option edits stay in _importOU until OK copies them
' into the first unit of the passed list. Changes to the model, standard/high-efficiency, heat and
' auto-size controls all lead into RefreshCaluclation, which recalculates capacity, syncs UnitType
' and the selected fixed unit, rebuilds tube controls when the model changes, and raises
' RefreshInfo. Handlers are detached around programmatic control changes so that these paths do
' not re-enter each other.
Partial Public Class OutdoorUnitProperty
	Inherits DialogBaseBase

#Region "メンバー変数定義"

	''' <summary>
	''' Candidate fixed units behind _typeCombobox: ItemAt maps the combo's SelectedIndex to a unit,
	''' and IndexOf maps a unit back to an index.
	''' </summary>
	Private _fixedOutdoorUnits As New FixedOutdoorUnits

    ''' <summary>
    ''' Display text for an empty slot, loaded from the string resource in the constructor.
    ''' </summary>
    Private _slotNone As String = ""
    Private _slotLoading As Boolean = False    'slotコンボボックスを読込中を示すフラグ

    ''' <summary>
    ''' When one of these flags is True, the handlers below never enable, disable or check the
    ''' matching voltage radio button.
    ''' </summary>
    Private _isHasNot460V As Boolean = False        '460V無しの有無
    Private _isHasNot230V As Boolean = False        '230V無しの有無
    Private _isHasNotSinglePhase As Boolean = False '単独運転の有無

#End Region

#Region "Application Base classes and interfaces helper"

#End Region

    Private _freeCombLoad As Boolean = False     ' フリーコンビUI表示中は False

    ''' <summary>
    ''' 台数設定が変更されたか示すフラグ。
    ''' </summary>
    ''' <remarks>
    ''' 基本となる台数設定が変わり
    ''' 初期構成を設定しなおすときに、再度台数設定確認ダイアログを表示したくない場合に立てる。
    ''' </remarks>
    Private _chkCancel As Boolean = False   ' 台数設定を変更した時（構成が変わったとき）警告メッセージを表示 (true=表示）

    ''' <summary>
    ''' When True, RefreshCaluclation takes UnitType from the preset combo instead of the
    ''' standard/high-efficiency radio buttons.
    ''' </summary>
    Private _useFreeCombiPreset As Boolean = False

    ''' <summary>
    ''' Master key of the first unit as it was when the dialog opened.
    ''' </summary>
    Private _originOuKey As Integer = 0

    ''' <summary>
    ''' Set by GetLargePACPosition and sent with every RefreshInfo event.
    ''' </summary>
    Private _largePacPos As LargePACSysPos = LargePACSysPos.none    '一体型時の系統の位置

    Private _isLargePAC As Boolean = False

    Private _isR32JP As Boolean = False

#Region "Tubes definitions"
    ''' <summary>
    ''' Keyed by tube location, so enumeration follows the TubeLocationKeys order.
    ''' </summary>
    Private _tubeButtons As New SortedList(Of TubeLocationKeys, System.Windows.Forms.Button)
    Private _tubeLabels As New SortedList(Of TubeLocationKeys, System.Windows.Forms.Label)

    Private _outDoorUnitTexts As New Dictionary(Of Integer, TextBox)
    Private _outDoorUnitNumericUpDowns As New Dictionary(Of Integer, NumericUpDown)
#End Region

#Region "Heat Output calculation"

    ''' <summary>
    ''' Number format for the debug read-out, six decimal places.
    ''' </summary>
    Private _debugFormat As String = "0.000000"

#End Region

#Region "OUs dropdown content definition"

#End Region

#Region "Check numeric input"

#End Region

#Region "Constructor"

    ''' <summary>
    ''' ouList must hold at least one unit, because ouList(0) is read for the document, system and
    ''' master key before any count check; isFloorInfoReadOnly is only stored here.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal ouList As List(Of OutdoorUnit), Optional isFloorInfoReadOnly As Boolean = False)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '---------------------------------------------------' 2012/06/25 追加 ここから 
        ' NOTE: Application Base classes and interfaces helper

        _root = root

        ' Each tooltip is created before initializeWindow runs, so later setup can attach texts to
        ' them.
        Me._tipLa = New System.Windows.Forms.ToolTip
        Me._tipLb = New System.Windows.Forms.ToolTip
        Me._tipLc = New System.Windows.Forms.ToolTip
        Me._tip_LA = New System.Windows.Forms.ToolTip
        Me._elvToolTip = New System.Windows.Forms.ToolTip

        Me._tipLa.ToolTipTitle = "La"
        Me._tipLb.ToolTipTitle = "Lb"
        Me._tipLc.ToolTipTitle = "Lc"
        Me._tip_LA.ToolTipTitle = "LA"

        '---------------------------------------------------' 2012/06/25 追加 ここまで


        Me._slotNone = GetString("D0020F0101")

        '配管図―製品オプション辞書作成
        makeOptionDict()

        ' CurrentDocument is kept so that Dispose can remove the tubing-system copy from this
        ' document's collection.
        Me.CurrentDocument = ouList(0).TubingSystem.Document
        Me._activeSystem = ouList(0).OwnerCollection.TubingSystem
        Me._imageManager = root.ImageManager

        ' Records the master key of the unit being edited.
        Me._originOuKey = ouList(0).Master.Key

        '2018/8/18
        Me._importOU = New OutdoorUnit
        ' _importOU is the working copy whose Options the accessory dialog edits; the caller's
        ' unit only receives them when OK is pressed.
        Me._importOU.Import(ouList(0), False)

        Me._isR32JP = False

        Me.StartPosition = FormStartPosition.CenterScreen

        Me.initializeWindow(Me)

        ' Positive diff means the auto-size checkbox's right edge overlaps the numeric box.
        ' Example: checkbox Left 10, Width 120, numeric Left 125 gives diff 5, so the numeric box
        ' moves to 130 and its label is placed 2 pixels past the numeric box's new right edge.
        Dim diff As Integer = _autosizeCheckbox.Left + _autosizeCheckbox.Width - _autosizeNumericUpDown.Left
        If diff > 0 Then
            _autosizeNumericUpDown.Left += diff
            _autoSizeCapacityRatioLabel.Left = _autosizeNumericUpDown.Left + _autosizeNumericUpDown.Width + 2
        End If

        ' Same overlap check for the name header; the textbox moves right and shrinks by the same
        ' amount, so its right edge stays where it was.
        diff = _headOutdoorName.Left + _headOutdoorName.Width - _outdoornameTextbox.Left
        If diff > 0 Then
            _outdoornameTextbox.Left += diff
            _outdoornameTextbox.Width -= diff
        End If

        Me._paramRoot = root
        Me._paramOuList = ouList

        Me._paramIsFloorInfoReadOnly = isFloorInfoReadOnly

        Me._largePacPos = LargePACSysPos.none

        ' The large-PAC position is only looked up when the unit has exactly one outgoing item;
        ' otherwise it stays none.
        If CBool(Me._activeSystem.isLargePAC) Then
            Me._isLargePAC = True
            If ouList(0).OutItems.Count = 1 Then
                Call GetLargePACPosition(ouList(0).OutItems(0))
            End If
        End If

        If 0 < ouList.Count Then

            '2018/7/18 １図面内に配管系統が複数の場合の配管フィード防止処理
            '配管系統図を軽くするために使用されていないsdoは削除
            TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(ouList(0).OwnerCollection.TubingSystem.SdoPage.Root)
            ' The shared CustomSdoRoot is set only while Add creates the copy, so the new system
            ' is built on a root derived from the source page, and is cleared right away so later
            ' creations are unaffected.
            Me._tubingSystemCopy = ouList(0).OwnerCollection.TubingSystem.OwnerCollection.Add()    'インポートする転送先の配管系統
            TubingSystem.CustomSdoRoot = Nothing

            ' Fills the copy from the source system and rebuilds its connections before its master
            ' unit is read into _preFixedOu.
            Me._tubingSystemCopy.Import(ouList(0).OwnerCollection.TubingSystem, False, True, True)
            Me._tubingSystemCopy.Connection.RefreshConnections()
            Me._preFixedOu = Me._tubingSystemCopy.GetSystemOuMaster  'Setfocusを発生させるイベントがあるため
        End If

        ' All later recalculation and settings writes go to the live system, not to the copy.
        Me._calcTubingSystem = ouList(0).OwnerCollection.TubingSystem

        ' These initializers depend on the fields set above, chiefly _activeSystem,
        ' _calcTubingSystem and _preFixedOu.
        Call InitializeAutoSizeOptionAndHighHeating()

        Call SetFreeCombiVisible()

        Call Me.LoadData()

        Me.InitializeTubeButtonAndLabelsAndTextsAndNumericUpDown()

        Call Me.InitializeHeatCapacitySelect()

        '20110614 REDMINE314について
        Call Me.InithalAccTabs(Me._preFixedOu)

        Call loadSlotOption()

        ' The first figures shown come from the copy's calculation.
        Dim ret As CalculationActualCapacity = Me._tubingSystemCopy.Calculation

        Call Me.DisplayInformationDivision(ret)
        Me.refreshDebugBox(ret)

        InitializeAccGrid()

        ' Handlers are attached only after loading, so values set on the controls during
        ' initialization do not run recalculation or write settings back. The numeric box and all
        ' three voltage radios share the checkbox handler, so any of them rewrites the auto-size
        ' settings.
        AddHandler _autosizeCheckbox.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged
        AddHandler _typeCombobox.SelectedIndexChanged, AddressOf _typeCombobox_SelectedIndexChanged

        AddHandler _autosizeNumericUpDown.ValueChanged, AddressOf _autosizeCheckbox_CheckedChanged
        AddHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged

        AddHandler _autosize230VRadioButton.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged
        AddHandler _autosizeSinglePhaseRadioButton.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged
        AddHandler _autosize460VRadioButton.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged
        AddHandler _autosizeNumericUpDown.Leave, AddressOf NumericUD_Leave

        _typeCombobox.Select()

        ' In simple mode the accessory group is disabled and shrunk to zero size rather than
        ' hidden at the tab level, and the corrected and required capacity fields are hidden.
        If RootConstants.IsSimpleMode = True Then
            'Add START 2011/04/05 直管限定モードを追加
            ' タブ全体を無効にすると、以後、キーボードショートカットを使って構成品を入力することができないので、
            ' タブページ要素を非表示・縮小とする。

            ' 付属品タブを無効にする
            Me._accessoriesGroupbox.Enabled = False
            Me._accessoriesGroupbox.Size = New System.Drawing.Size(0, 0)
            'Add END

            'Add START 2011/04/05 直管限定モードを追加
            Me._headCorrectedCooling.Visible = False
            Me._correctedCooling.Visible = False
            Me._headCorrectedHeating.Visible = False
            Me._correctedHeating.Visible = False
            Me._headRequiredCooling.Visible = False
            Me._requiredCooling.Visible = False
            Me._headRequiredHeating.Visible = False
            Me._requiredHeating.Visible = False
            'Add END
        End If

        ' ImeMode.NoControl leaves input-method state untouched when the picture box gets focus.
        Me._outdoorPicturebox.ImeMode = ImeMode.NoControl

        '20210628 通信エラーの整合性が取れないので無効化
        If Me._activeSystem.IsCustom Then
            ' For custom systems both the basic-info and option panels are disabled in full.
            SetCtrlEnabled(Me._basicInfoPanel, False)
            SetCtrlEnabled(Me._optionCbxPanel, False)
        End If

    End Sub

    ''' <summary>
    ''' Removes the temporary tubing-system copy from the document before disposing it, so the copy
    ''' made in the constructor does not stay in the document's TubingSystems; this runs for either
    ''' value of disposing.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)

        If Not Me._tubingSystemCopy Is Nothing Then
            If Me.CurrentDocument IsNot Nothing Then
                Me.CurrentDocument.TubingSystems.Remove(Me._tubingSystemCopy)
            End If

            Me._tubingSystemCopy.Dispose()
            Me._tubingSystemCopy = Nothing
        End If


        If (disposing AndAlso (Not components Is Nothing)) Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)

    End Sub

    ''' <summary>
    ''' Walks downstream from obj. A main tube sets _largePacPos by matching it by reference against
    ''' PacMainTube_1, 2 and 3; any other tube follows only its first outgoing item, and a branch
    ''' follows every outgoing item. When several branch paths reach main tubes, the last match
    ''' visited wins; objects that are neither Tube nor Branch end the walk.
    ''' </summary>
    Private Sub GetLargePACPosition(ByVal obj As Object)

        Dim tubeItem As Tube = TryCast(obj, Tube)
        If Not tubeItem Is Nothing Then
            If tubeItem.IsMainTube Then
                Dim isMainTube As Boolean = True
                ' isMainTube is always True here, so each test holds exactly when tubeItem is that
                ' system's main tube; a main tube that matches none of the three leaves the
                ' position unchanged.
                If isMainTube = (tubeItem Is Me._activeSystem.PacMainTube_1) Then
                    Me._largePacPos = LargePACSysPos.System1
                Else
                    If isMainTube = (tubeItem Is Me._activeSystem.PacMainTube_2) Then
                        Me._largePacPos = LargePACSysPos.System2
                    Else
                        If isMainTube = (tubeItem Is Me._activeSystem.PacMainTube_3) Then
                            Me._largePacPos = LargePACSysPos.System3
                        End If
                    End If
                End If
            Else
                If tubeItem.OutItems.Count > 0 Then
                    Call Me.GetLargePACPosition(tubeItem.OutItems(0))
                End If
            End If
        End If

        Dim branchItem As Branch = TryCast(obj, Branch)
        If Not branchItem Is Nothing Then
            For Each tmp As Object In branchItem.OutItems
                Call Me.GetLargePACPosition(tmp)
            Next
        End If
    End Sub

#End Region

#Region "Button clicked"

    ''' <summary>
    ''' Replaces the caller's first unit's options with those collected in _importOU; only the
    ''' options are written back here.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me._paramOuList(0).Options.Clear()

        For Each kvp As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In Me._importOU.Options
            Me._paramOuList(0).Options.Add(kvp.Key, kvp.Value)
        Next

    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

        'キャンセルを押されたらNULLリターン
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Does nothing in simple mode or when the part-load entry is selected; the actual-capacity
    ''' entry opens a modal dialog on the live system, which is disposed once closed.
    ''' </summary>
    Private Sub _viewsalesdataButton_Click(sender As Object, e As EventArgs) Handles _viewsalesdataButton.Click

        If RootConstants.IsSimpleMode = True Then
            Exit Sub
        Else
            If Me._viewsalesdataComboBox.SelectedIndex = SalesDataTypeKeys.SDPartLoad Then
                '見ない時はなにもしない

                Exit Sub

            ElseIf Me._viewsalesdataComboBox.SelectedIndex = SalesDataTypeKeys.SDActural Then
                '実能力を表示

                Dim actualCapacityFrm As New actualCapacity_Dialog(Me._paramRoot, Me._calcTubingSystem.Document, Me._calcTubingSystem)

                actualCapacityFrm.ShowDialog()
                actualCapacityFrm.Dispose()

            End If
        End If

    End Sub

#End Region

    '将来的にはフリコンはこちらのタブ処理に移行予定

    Private WithEvents _accGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' The selected fixed unit comes from the combo index; with no match nothing happens. copyOu
    ''' imports _importOU's state before the dialog opens, so that a cancelled dialog can have its
    ''' option edits undone.
    ''' </summary>
    Private Sub _buttonBuyOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _buttonBuyOption.Click


        Dim fixedIndex As Integer = Me._typeCombobox.SelectedIndex
        Dim fixedOu As FixedOutdoorUnit = _fixedOutdoorUnits.ItemAt(fixedIndex)

        If fixedOu Is Nothing Then Exit Sub

        Dim dlg As OutdoorUnitAccessorieDialog = _
              New OutdoorUnitAccessorieDialog(Me._paramRoot, Me._importOU, fixedOu, Me._paramOuList(0).TubingSystem.SystemDivisionKey)

        Dim copyOu As OutdoorUnit = New OutdoorUnit
        copyOu.Import(Me._importOU, False)

        ' On OK the grid is rebuilt from the edited options; on any other result, _importOU's
        ' options are cleared and refilled from copyOu's entries.
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            dlg.Dispose()
            Call RefreshAccGrid()
            Exit Sub
        Else
            dlg.Dispose()
            'キャンセル時は情報を元に戻す。
            Me._importOU.Options.Clear()
            For Each kvp As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In copyOu.Options
                Me._importOU.Options.Add(kvp.Key, kvp.Value)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs when the fixed unit changes. Work is done only when free combination is on or the
    ''' selected key differs from _preFixedOu; RefreshCaluclation updates _preFixedOu before it sets
    ''' the index, so its own index change ends here without work.
    ''' </summary>
    Private Sub _typeCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        'Add STart 2012/03/21 Colinparent変更対応
        If Me._typeCombobox.SelectedIndex = -1 Then
            Exit Sub
        End If
        'Add END 2012/03/21 Colinparent変更対応

        Dim defaultOU As FixedOutdoorUnit = Nothing
        If (Me._typeCombobox.SelectedIndex <> -1) Then
            defaultOU = Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex)
        End If

        Dim chkFreeComb As Boolean = Me._freeCombiCheck.Checked

        If chkFreeComb OrElse Me._preFixedOu.Key <> defaultOU.Key _
                OrElse defaultOU Is Nothing Then

            ' The auto-size controls are only reset for VRF and FlexAir systems, and only when
            ' free combination is off or the auto-size checkbox is enabled.
            If Me._calcTubingSystem.IsVRF = True OrElse Me._calcTubingSystem.isFlexAir = True Then

                If chkFreeComb = False OrElse Me._autosizeCheckbox.Enabled = True Then

                    ' The handler is detached while unchecking so its unchecked branch does not
                    ' write system settings or raise RefreshInfo partway through the reset.
                    RemoveHandler _autosizeCheckbox.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged
                    Me._autosizeCheckbox.Checked = False
                    'Bug:6557 自動サイズの％が他画面をクリックした後に変換する
                    'repair start
                    Call Me.SetAutoSizeMaxRatio(defaultOU)
                    'repair end
                    Me._autosizeNumericUpDown.Enabled = False

                    If (Me._isHasNot230V = False) Then
                        Me._autosize230VRadioButton.Enabled = False

                    End If

                    If (Me._isHasNotSinglePhase = False) Then
                        Me._autosizeSinglePhaseRadioButton.Enabled = False
                    End If

                    If (Me._isHasNot460V = False) Then
                        Me._autosize460VRadioButton.Enabled = False
                    End If


                    ' Picks the voltage radio that matches the new unit. Example: Voltage V230
                    ' with TriplePhase checks the 230V radio, V230 with SinglePhase checks the
                    ' single-phase radio, and V460 checks the 460V radio; each is skipped when its
                    ' _isHasNot flag is True.
                    If defaultOU.Voltage = VoltageKeys.V230 Then

                        If (Me._isHasNot230V = False) AndAlso defaultOU.Phase = PhaseKeys.TriplePhase Then
                            Me._autosize230VRadioButton.Checked = True
                        ElseIf (Me._isHasNotSinglePhase = False) AndAlso defaultOU.Phase = PhaseKeys.SinglePhase Then
                            Me._autosizeSinglePhaseRadioButton.Checked = True
                        End If

                    ElseIf (Me._isHasNot460V = False) AndAlso defaultOU.Voltage = VoltageKeys.V460 Then
                        Me._autosize460VRadioButton.Checked = True
                    End If

                    AddHandler _autosizeCheckbox.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged

                End If

                If defaultOU IsNot Nothing Then
                    ' Applies the chosen unit to the live system, then rebuilds the outdoor-unit
                    ' connection tubes before the general connections.
                    Me._calcTubingSystem.SetTypicalFixedOutdoorUnit(defaultOU)
                    'Modify Start 2017/01/15 Redmine#50942
                    Me._calcTubingSystem.Connection.RefreshOutdoorUnitConnectionTubes()
                    'Modify End 2017/01/15 Redmine#50942
                    Me._calcTubingSystem.Connection.RefreshConnections()
                End If

                ' フリコンのデフォルトOU構成ではデータを上書きしてはならない。

                If chkFreeComb = False Then

                    '当系統のデータに戻して

                    Me._calcTubingSystem.OutdoorunitAutoSize = Me._autosizeCheckbox.Checked
                    ' With free combination off, the reset auto-size state is written back to the
                    ' system; with it on, the system data is left as is.
                    Me._calcTubingSystem.AutoSizeCapacityRatio = TextTools.GetNumValue(Me._autosizeNumericUpDown, False)

                    Me._calcTubingSystem.AutosizeOptionKey = Me.GetAutosizeOption()

                    'Modify Start 2015/03/30
                    Me._calcTubingSystem.HighHeating = Me._highHeating.Checked
                    'Modify End 2015/03/30

                End If

            ElseIf Me._calcTubingSystem.IsLC OrElse Me._calcTubingSystem.IsRAC Then

                If defaultOU IsNot Nothing Then
                    Me._calcTubingSystem.SetTypicalFixedOutdoorUnit(defaultOU)
                    ' LC and RAC systems only get the unit applied and their connections
                    ' refreshed; no auto-size controls are touched.
                    Me._calcTubingSystem.Connection.RefreshConnections()    '配置されている室内機数に応じて適切な管台数を設定する
                End If

            End If

            '先行して、選択内容を反映
            Me._outdoorPicturebox.Refresh()

            ' Recalculates after the picture shows the new selection, then refocuses the combo and
            ' rebuilds the accessory tabs for the chosen unit.
            Call Me.RefreshCaluclation()

            'データラバーで確実にフォーカスを戻す
            Me._typeCombobox.Focus()

            'Add START 2011/01/14 付属品まわりタブ再構成
            Call Me.InithalAccTabs(defaultOU)
            'Add END 2011/01/14

            Call Me.SetEnableViewSalesDataButton()

        End If '2012/02/28 追加
    End Sub

    ''' <summary>
    ''' Exits until the constructor has stored the unit list. Auto-size is switched off during the
    ''' switch; since its handler is attached, that runs the unchecked branch, and restoring the old
    ''' state afterwards runs the checked branch again, which rewrites the settings and
    ''' recalculates.
    ''' </summary>
    Private Sub _stdRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If (Me._paramOuList Is Nothing) Then
            Exit Sub
        End If

        'set型がVRFの時,自動容量にしてあると、おまかせを変更した時に、運転モードまで変わってしまうので、一旦自動容量が有効なら、解除する。
        Dim checked As Boolean = Me._autosizeCheckbox.Checked
        Me._autosizeCheckbox.Checked = False

		' 標準品PAC おまかせor高効率
		Call Me.InitializeFormLayoutDivision()

        ' 標準品PAC おまかせor高効率
        Dim fixedOu As FixedOutdoorUnit = Me._calcTubingSystem.GetSystemOuMaster()
        ' The combo is set to the system's current master unit, or to the first entry when there
        ' is no master or the list does not hold it; changing the index fires
        ' _typeCombobox_SelectedIndexChanged.
        If (fixedOu Is Nothing) Then
            ' 標準品PAC以外
            Me._typeCombobox.SelectedIndex = 0
        Else
            ' 標準品PAC
            If Me._fixedOutdoorUnits.Contains(fixedOu) Then
                Me._typeCombobox.SelectedIndex = Me._fixedOutdoorUnits.IndexOf(fixedOu)
            Else
                Me._typeCombobox.SelectedIndex = 0
            End If
        End If

        'value changeの時,自動容量にしていたら、変更後に、有効にする。
        Me._autosizeCheckbox.Checked = checked

        Call Me.RefreshCaluclation()
        Call Me.SetFreeCombiVisible()
    End Sub

    Private Sub _highHeating_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _highHeating.CheckedChanged
        Call Me.RefreshCaluclation()
    End Sub

    ''' <summary>
    ''' 自動容量にチェックを変更した時に呼ばれる
    ''' </summary>
    Private Sub _autosizeCheckbox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me._autosizeCheckbox.Checked Then    '自動容量にチェックが入った時//

            '2018/11/22 OnlyAutoSizeOutdoorUnitがTrueの時、自動容量比は１００％固定
            If Not Me._activeSystem.OnlyAutoSizeOutdoorUnit Then
                ' When OnlyAutoSizeOutdoorUnit is set, the ratio box stays disabled even with
                ' auto-size on.
                Me._autosizeNumericUpDown.Enabled = True
            Else
                Me._autosizeNumericUpDown.Enabled = False
            End If

            If (Me._isHasNot230V = False) Then
                Me._autosize230VRadioButton.Enabled = True

            End If

            If (Me._isHasNotSinglePhase = False) Then
                Me._autosizeSinglePhaseRadioButton.Enabled = True
            End If

            If (Me._isHasNot460V = False) Then
                Me._autosize460VRadioButton.Enabled = True
            End If

            Me._calcTubingSystem.OutdoorunitAutoSize = Me._autosizeCheckbox.Checked
            Me._calcTubingSystem.AutoSizeCapacityRatio = TextTools.GetNumValue(Me._autosizeNumericUpDown, False)
            'Add STart 2011/11/19 自動容量の設定が保存されない件に対する対策
            Me._calcTubingSystem.AutosizeOptionKey = Me.GetAutosizeOption()

            ' Shows the committed Value as the box's text after it has been sent to the system.
            Me._autosizeNumericUpDown.Text = Me._autosizeNumericUpDown.Value.ToString()

            'MOD START 2010/04/29 2010秋モデルの自動サイズ対応
            Call Me.RefreshCaluclation()
            'MOD END   2010/04/29 2010秋モデルの自動サイズ対応

        Else    '自動容量のチェックが外れた時//
            Me._autosizeNumericUpDown.Enabled = False

            If (Me._isHasNot230V = False) Then
                Me._autosize230VRadioButton.Enabled = False
            End If

            If (Me._isHasNotSinglePhase = False) Then
                Me._autosizeSinglePhaseRadioButton.Enabled = False
            End If

            If (Me._isHasNot460V = False) Then
                Me._autosize460VRadioButton.Enabled = False
            End If

            Me._calcTubingSystem.OutdoorunitAutoSize = Me._autosizeCheckbox.Checked
            Me._calcTubingSystem.AutosizeOptionKey = GlobalModule.AutoSizeOptionKey.None

            RaiseEvent RefreshInfo(_largePacPos)

        End If
    End Sub

    ''' <summary>
    ''' Both radios fire this handler when the choice changes, so UseHeatMax is compared first.
    ''' Example: going from Std to Max, whichever event comes first sets UseHeatMax to True and
    ''' recalculates; the second finds it already True and does nothing, giving one recalculation.
    ''' </summary>
    Private Sub _useHeatMax_CheckedChanged(sender As Object, e As EventArgs) Handles _heatMaxRadioButton.CheckedChanged, _heatStdRadioButton.CheckedChanged
        If Me._heatStdRadioButton.Checked = True Then
            ' Std 選択

            If Me._calcTubingSystem.UseHeatMax = True Then
                Me._calcTubingSystem.UseHeatMax = False
                Me.RefreshCaluclation()
            Else
                ' Heat Std -> Std の場合は何もしない
            End If

        Else
            ' Max 選択

            If Me._calcTubingSystem.UseHeatMax = False Then
                Me._calcTubingSystem.UseHeatMax = True
                Me.RefreshCaluclation()
            Else
                ' Heat Max -> Max の場合は何もしない
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the actual-capacity dialog on the live system, passing the document kept in
    ''' CurrentDocument.
    ''' </summary>
    Private Sub _debugActualCapacityButton_Click(sender As Object, e As EventArgs) Handles _debugActualCapacityButton.Click

        Dim actualCapacityFrm As New actualCapacity_Dialog(Me._paramRoot, Me.CurrentDocument, Me._calcTubingSystem)

        actualCapacityFrm.ShowDialog()
        actualCapacityFrm.Dispose()

    End Sub

    Private Sub _viewsalesdataComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _viewsalesdataComboBox.SelectedIndexChanged
        Me.SetEnableViewSalesDataButton()
    End Sub

#Region "Selections changed"

    ''' <summary>
    ''' Central recalculation. LC/RAC systems are recalculated and shown, and the tube controls are
    ''' rebuilt when the combo's unit key differs from _preFixedOu. VRF systems first sync UnitType
    ''' from the controls, then recalculate and take the system's master unit as the result.
    ''' </summary>
    Private Sub RefreshCaluclation()

        If Me._activeSystem.IsLC OrElse Me._activeSystem.IsRAC Then

            ' 標準品PAC、RAC
            Dim ret As CalculationActualCapacity = Me._calcTubingSystem.Calculation
            Call Me.DisplayInformationDivision(ret)

            ' The combo selection must be valid here; its unit becomes the new _preFixedOu only
            ' after the key comparison.
            Dim defaultOU As FixedOutdoorUnit = Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex)
            If Me._preFixedOu.Key <> defaultOU.Key Then
                Me._outdoorPicturebox.Refresh()
                Me.InitializeTubeButtonAndLabelsAndTextsAndNumericUpDown()
            End If
            Me._preFixedOu = defaultOU

            RaiseEvent RefreshInfo(_largePacPos)

        Else
            ' VRF

            Dim chkFreeComb As Boolean = Me._freeCombiCheck.Checked

            If chkFreeComb = False Then

                ' << フリコンでは無いタイプの場合:参照読み >>

                Dim currentUnitType As UnitTypeKeys = Me._calcTubingSystem.UnitType

                ' Preset mode sets UnitType only when the selected preset item is a UnitTypeKeys
                ' value.
                If Me._useFreeCombiPreset = True Then
                    ' フリコン基準読み
                    If Me._presetCombo.SelectedItem IsNot Nothing Then

                        '値を強制的に決定
                        If (TypeOf (Me._presetCombo.SelectedItem) Is UnitTypeKeys) Then
                            Me._calcTubingSystem.UnitType = CInt(Me._presetCombo.SelectedItem)
                        End If
                    End If

                Else

                    'VRF、寒冷地モデルの場合
                    If Me._ouSelectGroupBox.Visible = True Then
                        ' Maps the radios onto UnitType while keeping the cooling-only and
                        ' cold-region families. Example: CoolOnly_with_HighEfficiency with the
                        ' standard radio becomes CoolOnly, and None with the high-efficiency radio
                        ' becomes HighEfficiency; ColdRegionSpec is kept with either radio.
                        If Me._stdRadioButton.Checked = True Then
                            ' おまかせor標準品
                            If currentUnitType = UnitTypeKeys.CoolOnly OrElse currentUnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly
                            ElseIf currentUnitType = UnitTypeKeys.ColdRegionSpec Then
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.ColdRegionSpec
                            Else
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.None
                            End If
                        ElseIf Me._highEffRadioButton.Checked = True Then
                            ' 高効率
                            If currentUnitType = UnitTypeKeys.CoolOnly OrElse currentUnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency
                            ElseIf currentUnitType = UnitTypeKeys.ColdRegionSpec Then
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.ColdRegionSpec
                            Else
                                Me._calcTubingSystem.UnitType = UnitTypeKeys.HighEfficiency
                            End If
                        End If
                    End If

                    'ヒートマックスモデルの場合
                    If Me._highHeating.Visible Then
                        Me._calcTubingSystem.HighHeating = Me._highHeating.Checked
                    End If

                End If

            End If

            ' The calculation runs before the master is read, so the master reflects the UnitType
            ' and auto-size settings just applied.
            Dim ret As CalculationActualCapacity = Me._calcTubingSystem.Calculation
            Dim defaultOU As FixedOutdoorUnit = Me._calcTubingSystem.GetSystemOuMaster

            ' VRF/VRF寒冷地
            If Not (defaultOU Is Nothing) Then
                'setされている場合

                'Modify Start 2017/01/15 Redmine#50942
                If Me._preFixedOu.SetOutdoorUnits.Count <> defaultOU.SetOutdoorUnits.Count Then
                    Me._calcTubingSystem.Connection.RefreshOutdoorUnitConnectionTubes()
                    Me._calcTubingSystem.Connection.RefreshConnections()
                End If
                'Modify End 2017/01/15 Redmine#50942

                Me._calcTubingSystem.RefreshModelNumbers()

                Call Me.DisplayInformationDivision(ret)
                Call Me.refreshDebugBox(ret)

                If chkFreeComb = False Then
                    ' << フリコンでは無いタイプの場合 >>
                    'Add Start 2012/08/02 Colder/高効率の判定処理を見直し
                    If Me._preFixedOu.TypeEnum <> defaultOU.TypeEnum Then
                        'set機の自動の時は、容量によって、機種が変わるため、ラジオボタンお状態をかえる。

                        RemoveHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged

                        If defaultOU.TypeEnum = GlobalModule.OutdoorUnitType.Standard OrElse defaultOU.TypeEnum = GlobalModule.OutdoorUnitType.Standard_Colder Then
                            '標準品が選択されたときは、スタートでも高効率でも標準品にする。 

                            If Me._stdRadioButton.Checked = False Then
                                Me._stdRadioButton.Checked = True
                                Me.InitializeFormLayoutDivision()
                            End If
                        Else

                            If Me._stdRadioButton.Checked = True Then
                                Me._stdRadioButton.Checked = False
                                Me.InitializeFormLayoutDivision()
                            End If
                        End If

                        AddHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
                    End If
                End If

                Dim isInit As Boolean = False
                Dim isChanged As Boolean = False

                ' With free combination the tube controls are rebuilt only when the set-unit count
                ' changes; otherwise when the model key changes. Without a change only tube sizes
                ' are refreshed.
                If chkFreeComb = True Then
                    '台数を検査する
                    isChanged = Not (Me._preFixedOu.SetOutdoorUnits.Count = defaultOU.SetOutdoorUnits.Count)
                Else
                    ' 機種を検査する
                    isChanged = Not (Me._preFixedOu.Key = defaultOU.Key)
                End If

                If isChanged Then
                    Me._outdoorPicturebox.Refresh()
                    Me.InitializeTubeButtonAndLabelsAndTextsAndNumericUpDown()
                    isInit = True
                Else
                    Me.RefreshTubeSize()
                End If
                'change start 12/4/17 自動サイズの最大値を毎回セットする（画面から出るたびcmaxratioの初期化がされる為）
                Me.SetAutoSizeMaxRatio(defaultOU)
                'change end 12/4/17 自動サイズの最大値を毎回指示機種に切り替える（画面から出るたびcmaxratioの初期化がされる為）

                If isChanged Then
                    ' Accessory selections made for the previous model are dropped when the model
                    ' changes.
                    Me._importOU.Options.Clear()
                End If

                Call Me.RefreshAccGrid()

                ' _preFixedOu is updated only after every comparison above, and before the combo
                ' index is set, so the index change handler sees matching keys.
                Me._preFixedOu = defaultOU
                'Add STart 2011/03/03 TecRedmine226について

                Me._typeCombobox.SelectedIndex = Me._fixedOutdoorUnits.IndexOf(defaultOU)
                'Add END 2011/03/03 TecRedmine226について

                'Add START 2011/02/10　付属品タブのタブ再構成
                If isInit Then
                    ' Accessory tabs are rebuilt only when the tube controls were rebuilt above.
                    Me.InithalAccTabs(Me._preFixedOu)
                End If
                'Add END 2011/02/10　付属品タブのタブ再構成

                RaiseEvent RefreshInfo(_largePacPos)

            End If

        End If

    End Sub

#End Region

End Class
