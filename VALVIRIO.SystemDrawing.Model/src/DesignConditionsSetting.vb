' A dialog for editing a list of design-condition profiles, each holding indoor, outdoor and
' fresh-air temperatures and humidity. The constructor copies the caller's DesignConditions into a
' working collection, and all edits go to that copy. The grid lists each named profile and keeps
' the profile object in the row's UserData. Choosing a row loads that profile into the numeric
' controls, and the save button writes the controls back into it. On closing, the working
' collection is imported back into the caller's collection. Two flags, _calcCancel and
' _rowChangeCancel, mute the value-change and row-change handlers while the code itself fills the
' controls or rebuilds the grid.
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility
Imports System.ComponentModel

Public Class DesignConditionsSetting

    ''' <summary>
    ''' The caller's collection; it receives the edits only in me_Closing, through Import.
    ''' </summary>
    Private _sourceDesignConditions As DesignConditions = Nothing
    ''' <summary>
    ''' The working collection that the grid shows and that add, remove and save act on.
    ''' </summary>
    Private _activeDesignConditions As DesignConditions = Nothing
    ''' <summary>
    ''' The profile the controls are showing and that SaveDesignConditions writes into; Nothing when
    ''' only New is available.
    ''' </summary>
    Private _activeDesignCondition As DesignCondition = Nothing
    ''' <summary>
    ''' False once the controls hold edits not yet written into _activeDesignCondition; it drives
    ''' setToolEnabled and the confirmation prompts.
    ''' </summary>
    Private _isSaved As Boolean = False
    ''' <summary>
    ''' The unit given to each profile made by the New button: Fahrenheit when True, Celsius
    ''' otherwise.
    ''' </summary>
    Private _isImpertal As Boolean = False
    Private _appConfig As AppConfig = Nothing
    Private _calcSub As CalcTemperature = Nothing
    ''' <summary>
    ''' While True, DesignConditionNumericUpDown_ValueChanged and Control_Validated do nothing, so
    ''' values set from code neither recompute related fields nor mark the form unsaved.
    ''' </summary>
    Private _calcCancel As Boolean = False
    ''' <summary>
    ''' While True, the grid's row-change handlers do nothing, so rebuilding the rows neither
    ''' prompts nor reloads a profile.
    ''' </summary>
    Private _rowChangeCancel As Boolean = False

    Private Enum Cols
        ProfileDescription
    End Enum

    ''' <summary>
    ''' Builds the working copy, removes nameless profiles, then either loads the first profile or
    ''' falls back to the New-only state.
    ''' </summary>
    Public Sub New(ByVal conditions As DesignConditions, ByVal isImpertal As Boolean, ByVal app As AppConfig)
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        initializeWindow(Me)
        Me.StartPosition = FormStartPosition.CenterScreen
        HighDpiInitialize.InitFlexGrid(_designConditionsGrid)
        _designConditionsGrid.Cols(Cols.ProfileDescription).Caption = getString("D0027F0001")

        _sourceDesignConditions = conditions
        _activeDesignConditions = New DesignConditions
        ' The form edits this copy, so the caller's collection stays unchanged until the dialog
        ' closes.
        Me._activeDesignConditions.Import(Me._sourceDesignConditions)
        _appConfig = app
        _calcSub = New CalcTemperature(app)
        _isSaved = True
        _isImpertal = isImpertal

        ' Every numeric field routes its ValueChanged through one handler, which picks what to
        ' recompute from the sender's Name.
        AddHandler _intCoolDBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolWBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolRHNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intHeatDBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outCoolDBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outHeatWBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged

        AddHandler _afaCoolWBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaHeatDBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaCoolDBNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaRHNum.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged

        Dim numUpList As New System.Collections.Generic.List(Of System.Windows.Forms.Control)
        numUpList.Add(Me._intBox)
        numUpList.Add(Me._outerBox)
        numUpList.Add(Me._freshAirBox)

        ' Hooks Leave on each NumericUpDown placed directly in the three group boxes; controls
        ' nested deeper are not reached.
        For Each container As System.Windows.Forms.Control In numUpList
            For Each isCon As Object In container.Controls
                'numbericUpDown処理
                If TypeOf isCon Is System.Windows.Forms.NumericUpDown Then
                    AddHandler CType(isCon, System.Windows.Forms.NumericUpDown).Leave, AddressOf NumericUD_Leave
                End If
            Next
        Next

        'Remove un informationprofileName
        Dim removeItems As New List(Of DesignCondition)
        ' The nameless items are collected first and removed afterwards, because removing them
        ' while looping over the same collection would break the enumeration.
        For Each item As DesignCondition In Me._activeDesignConditions
            If item.Name = "" Then
                removeItems.Add(item)
            End If
        Next
        For Each remove As DesignCondition In removeItems
            Me._activeDesignConditions.Remove(remove)
            ' A nameless profile is also dropped from the caller's collection when that collection
            ' contains the same item, so it does not return on close.
            If Me._sourceDesignConditions.Contains(remove) Then
                Me._sourceDesignConditions.Remove(remove)
            End If
        Next

        'DesignConditions指定
        If Me._activeDesignConditions.Count = 0 Then
            Me.EnableOnlyNew()
        Else
            Me.SetDesignConditions()
            ' The first profile is shown by default. Selecting the first data row below raises the
            ' row events, but _isSaved is True here, so no prompt appears.
            Me._activeDesignCondition = Me._activeDesignConditions.ItemAt(0)
            Me.LoadDesignConditions(Me._activeDesignCondition)
            If Me._designConditionsGrid.Rows.Count > Me._designConditionsGrid.Rows.Fixed Then
                Me._designConditionsGrid.Row = Me._designConditionsGrid.Rows.Fixed
            End If
            Me._newStripButton.Enabled = True
            Me._saveStripButton.Enabled = False
            Me._cancelStripButton.Enabled = False
            Me._removeStripButton.Enabled = True
            Me._isSaved = True
            Me.SetGridEnabled(Me._isSaved)
        End If

        ' The unit labels follow whichever unit radio button LoadDesignConditions checked above.
        Me.SetUnitSettingDesignConditions()
        Me.SetUnitSettingDecimalDesignConditions()

        ' Any unit switch by the user marks the profile unsaved; Control_Validated ignores
        ' switches made while _calcCancel is set.
        AddHandler _unitMetricRadioButton.CheckedChanged, AddressOf Control_Validated

        _freshAirBox.Text = ResourceUtility.GetInstance().GetString("D0005F0170")

    End Sub

#Region " 非同期コマンド "

#End Region

#Region " パブリック プロパティ & メソッド "

#End Region

#Region " プライベート プロパティ & メソッド "

    ''' <summary>
    ''' Temperature fields show one decimal and the fresh-air fields show whole numbers; the indoor
    ''' RH field keeps its designer setting.
    ''' </summary>
    Private Sub SetUnitSettingDecimalDesignConditions()

        _intCoolDBNum.DecimalPlaces = 1
        _intCoolWBNum.DecimalPlaces = 1
        _intHeatDBNum.DecimalPlaces = 1
        _outCoolDBNum.DecimalPlaces = 1
        _outHeatWBNum.DecimalPlaces = 1
        _afaCoolWBNum.DecimalPlaces = 0
        _afaHeatDBNum.DecimalPlaces = 0
        _afaCoolDBNum.DecimalPlaces = 0
        _afaRHNum.DecimalPlaces = 0


    End Sub


    ''' <summary>
    ''' Writes the Celsius or Fahrenheit text into every label named "_tempLabel..." inside the
    ''' sub-groups of _designConditionsBox. If neither radio button is checked, the labels are
    ''' cleared.
    ''' </summary>
    Private Sub SetUnitSettingDesignConditions()

        Dim UnitText As String = ""

        If _unitMetricRadioButton.Checked Then
            UnitText = UnitSetting.PhysicalUnitText(PhysicalUnit.Celsius)
        ElseIf _unitImperialRadioButton.Checked Then
            UnitText = UnitSetting.PhysicalUnitText(PhysicalUnit.FahrenHeit)
        End If

        For Each designConditionsGroup As Control In _designConditionsBox.Controls
            For Each designConditionsControl As Control In designConditionsGroup.Controls
                If TypeOf designConditionsControl Is Windows.Forms.Label AndAlso designConditionsControl.Name.StartsWith("_tempLabel") Then
                    designConditionsControl.Text = UnitText
                End If
            Next designConditionsControl
        Next designConditionsGroup

    End Sub

    ' 現在のPreferencesをフォームに読み込みます。
    Private Sub LoadDesignConditions(ByVal item As DesignCondition)

        ' Muting the value handlers keeps each SetNumValue below from recomputing RH or wet bulb
        ' from half-loaded values and from marking the form unsaved.
        _calcCancel = True

        _profNameTextBox.Text = item.Name
        ' The unit radio is set before the values. The unit-change handler converts whatever the
        ' controls hold at that moment, and the stored values written next overwrite that result.
        If item.isImperial Then
            _unitImperialRadioButton.Checked = True
        Else
            _unitMetricRadioButton.Checked = True
        End If

        TextTools.SetNumValue(_intCoolDBNum, item.Internal.DB.Cooling)
        TextTools.SetNumValue(_intCoolWBNum, item.Internal.WB.Cooling)
        TextTools.SetNumValue(_intHeatDBNum, item.Internal.DB.Heating)
        ' Indoor RH is not read from the profile. It is recalculated from the stored dry and wet
        ' bulb in the profile's own unit, while the fresh-air RH below is taken as stored.
        TextTools.SetNumValue(_intCoolRHNum, Me._calcSub.CalcRH(item.isImperial, item.Internal.DB.Cooling, item.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal))

        TextTools.SetNumValue(_outCoolDBNum, item.Outdoor.DB.Cooling)
        TextTools.SetNumValue(_outHeatWBNum, item.Outdoor.WB.Heating)
        TextTools.SetNumValue(_afaCoolWBNum, item.FreshAir.WB.Cooling)
        TextTools.SetNumValue(_afaHeatDBNum, item.FreshAir.DB.Heating)

        TextTools.SetNumValue(_afaCoolDBNum, item.FreshAir.DB.Cooling)
        TextTools.SetNumValue(_afaRHNum, item.FreshAir.RH.Cooling)

        ' Suppression ends before the checks, so later user edits are handled again.
        _calcCancel = False

        Dim unitText As String = _appConfig.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)

        Dim isMetric As Boolean = False
        ' CheckDesignConditions takes a metric flag, the inverse of the profile's isImperial.
        If item.isImperial = False Then
            isMetric = True
        End If

        TextTools.CheckDesignConditions(_intCoolDBNum, DesignConditionTypes.IndoorDBCooling, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_intCoolWBNum, DesignConditionTypes.IndoorWBCooling, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_intCoolRHNum, DesignConditionTypes.IndoorRHCooling, "%", isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_intHeatDBNum, DesignConditionTypes.IndoorDBHeating, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)

        TextTools.CheckDesignConditions(_outCoolDBNum, DesignConditionTypes.OutDoorDBCooling, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_outHeatWBNum, DesignConditionTypes.OutDoorWBHeating, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)

        TextTools.CheckDesignConditions(_afaCoolWBNum, DesignConditionTypes.IntakeAirWBCooling, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_afaHeatDBNum, DesignConditionTypes.IntakeAirDBHeating, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)

        TextTools.CheckDesignConditions(_afaCoolDBNum, DesignConditionTypes.IntakeAirDBCooling, unitText, isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        TextTools.CheckDesignConditions(_afaRHNum, DesignConditionTypes.IntakeAirRHCooling, "%", isMetric, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)


    End Sub

    ' データクラスの状態をグリッドに反映します。
    Private Sub SetDesignConditions()

        ' Rebuilds every data row from _activeDesignConditions. The current row index is kept and
        ' restored only if it still exists: with 1 fixed row and row 3 selected, removing a
        ' profile leaves Rows.Count at 3, so row 3 is not restored.
        _rowChangeCancel = True
        Dim currentRow As Integer = _designConditionsGrid.Row
        _designConditionsGrid.Rows.Count = _designConditionsGrid.Rows.Fixed
        For Each condition As DesignCondition In _activeDesignConditions

            ' Nameless profiles, such as one just created by New, get no grid row.
            If condition.Name = "" Then
                Continue For
            End If

            Dim r As Row = _designConditionsGrid.Rows.Add()
            _designConditionsGrid.SetData(r.Index, Cols.ProfileDescription, condition.Name)
            ' Each row keeps its DesignCondition object, and the row handlers, save, cancel and
            ' remove all read it back from here.
            _designConditionsGrid.SetUserData(r.Index, Cols.ProfileDescription, condition)

        Next condition
        If currentRow >= 0 AndAlso currentRow < _designConditionsGrid.Rows.Count Then
            _designConditionsGrid.Row = currentRow
        End If
        _rowChangeCancel = False
    End Sub

    ' フォームに設定されているプロフィールをダイアグラムに読み込み。
    Private Sub SaveDesignConditions(ByRef item As DesignCondition)

        ' With an empty name the profile is left untouched, so nothing is stored without a name.
        ' Otherwise all fields, including the unit flag and both RH values, are copied from the
        ' controls.
        If Not Me._profNameTextBox.Text = "" Then
            item.Name = Me._profNameTextBox.Text
            item.isImperial = Me._unitImperialRadioButton.Checked

            item.Internal.DB.Cooling = _intCoolDBNum.Value
            item.Internal.WB.Cooling = _intCoolWBNum.Value
            item.Internal.RH.Cooling = _intCoolRHNum.Value
            item.Internal.DB.Heating = _intHeatDBNum.Value

            item.Outdoor.DB.Cooling = _outCoolDBNum.Value
            item.Outdoor.WB.Heating = _outHeatWBNum.Value

            item.FreshAir.WB.Cooling = _afaCoolWBNum.Value
            item.FreshAir.DB.Heating = _afaHeatDBNum.Value

            item.FreshAir.DB.Cooling = _afaCoolDBNum.Value
            item.FreshAir.RH.Cooling = _afaRHNum.Value


        End If

    End Sub

#End Region

#Region " イベントハンドラ "

#Region " Designのイベント "


#End Region

#Region " グリッドのイベント "

    'Grid イベント
    Private Sub _grid_BeforRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _designConditionsGrid.BeforeRowColChange

        ' Before the selection leaves a data row with unsaved edits, the user is asked. Cancel
        ' keeps the current row, and OK writes the edits into the current profile before moving.
        If Not Me._rowChangeCancel Then
            If Me._designConditionsGrid.Row >= Me._designConditionsGrid.Rows.Fixed Then
                If Not Me._isSaved Then
                    Dim mMsg As String = getString("D0025M0000")
                    If MessageBox.Show(Me, mMsg, getString("D0061M0012"), MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                        e.Cancel = True
                    Else
                        Me.SaveDesignConditions(Me._activeDesignCondition)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub _grid_RowColChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _designConditionsGrid.RowColChange
        If Not Me._rowChangeCancel Then
            If Me._designConditionsGrid.Row >= Me._designConditionsGrid.Rows.Fixed Then
                ' The new row's UserData holds the profile to show. Fixed rows and Row = -1 are
                ' skipped by the check above.
                Dim condition As DesignCondition = TryCast(Me._designConditionsGrid.GetUserData(Me._designConditionsGrid.Row, Cols.ProfileDescription), DesignCondition)
                If condition IsNot Nothing Then
                    Me.LoadDesignConditions(condition)
                    Me._activeDesignCondition = condition
                    Me._isSaved = True
                End If

                ' The grid is rebuilt on every row change, so renamed profiles show their new
                ' name; the selected index is kept by SetDesignConditions.
                Me.SetDesignConditions()
            End If
        End If

    End Sub

#End Region

#Region " ボタンのイベント "

    Private Sub _saveStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveStripButton.Click
        If Not Me._activeDesignCondition Is Nothing Then
            ' Writes the controls into the active profile, then rebuilds the grid so a new or
            ' renamed profile appears.
            Me.SaveDesignConditions(Me._activeDesignCondition)
            Me._isSaved = True
            Me.setToolEnabled()
            Me.SetDesignConditions()
            ' After New, no row is selected. The rows are scanned for the one holding the active
            ' profile, and selecting it raises RowColChange, which reloads the profile.
            If Me._designConditionsGrid.Row = -1 Then
                For x As Integer = 0 To Me._designConditionsGrid.Rows.Count
                    Dim condition As DesignCondition = TryCast(Me._designConditionsGrid.GetUserData(x, Cols.ProfileDescription), DesignCondition)
                    If condition IsNot Nothing AndAlso condition.Equals(Me._activeDesignCondition) Then
                        Me._designConditionsGrid.Row = x
                        Exit For
                    End If
                Next
            End If

        End If
    End Sub

    Private Sub _newButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newStripButton.Click
        ' 新規作成の処理
        Me._activeDesignCondition = Nothing
        ' The collection's Add creates the profile and returns it; it gets a grid row only once it
        ' has a name.
        Me._activeDesignCondition = Me._activeDesignConditions.Add()
        ' The settings hold temperatures in the region's base unit, a profile in its own (°F when imperial).
        Dim inProfileUnit = Function(value As Decimal) ConvertValue.BaseUnitToUnit(Me._appConfig.FirstRegiron, value, If(Me._isImpertal, PhysicalUnit.FahrenHeit, PhysicalUnit.Celsius))
        With Me._activeDesignCondition
            .isImperial = Me._isImpertal

            .Internal.DB.Cooling = inProfileUnit(Me._appConfig.Internal.DB.Cooling)
            .Internal.WB.Cooling = inProfileUnit(Me._appConfig.Internal.WB.Cooling)
            .Internal.RH.Cooling = Me._appConfig.Internal.RH.Cooling
            .Internal.DB.Heating = inProfileUnit(Me._appConfig.Internal.DB.Heating)

            .Outdoor.DB.Cooling = inProfileUnit(Me._appConfig.Outdoor.DB.Cooling)
            .Outdoor.WB.Heating = inProfileUnit(Me._appConfig.Outdoor.WB.Heating)

            .FreshAir.WB.Cooling = inProfileUnit(Me._appConfig.FreshAir.WB.Cooling)
            .FreshAir.DB.Heating = inProfileUnit(Me._appConfig.FreshAir.DB.Heating)

            .FreshAir.DB.Cooling = inProfileUnit(Me._appConfig.FreshAir.DB.Cooling)
            .FreshAir.RH.Cooling = Me._appConfig.FreshAir.RH.Cooling

        End With

        Me.LoadDesignConditions(Me._activeDesignCondition)

        ' Clearing the selection makes the row handlers skip, and the unsaved new profile is not
        ' tied to any grid row.
        Me._designConditionsGrid.Row = -1

        Me.SetGridEnabled(False)
        Me._newStripButton.Enabled = False
        Me._cancelStripButton.Enabled = True
        Me._profNameTextBox.Enabled = True
        ' The name box is cleared from code, and _preparedTextBox_TextChanged ignores this because
        ' the box is not focused. The value boxes stay hidden until the user types a name.
        Me._profNameTextBox.Text = String.Empty
        Me._UnitBox.Enabled = False

        Me._designConditionsBox.Visible = False
        Me._isSaved = False

    End Sub

    ''' <summary>
    ''' For a named profile, cancel reloads its stored values and drops the edits. For an unsaved
    ''' new profile, it removes that profile and shows the last grid row's profile, or falls back to
    ''' the New-only state when the grid has no data rows.
    ''' </summary>
    Private Sub _cancelStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelStripButton.Click
        If Not Me._activeDesignCondition Is Nothing Then
            If Not Me._activeDesignCondition.Name = "" Then
                Me.LoadDesignConditions(Me._activeDesignCondition)
                Me._isSaved = True
                Me.setToolEnabled()


            Else ' Name がからの状態 = [New] の時

                If Me._activeDesignConditions.Count > 0 Then '設定ある場合（設定がデフォルト状態しかない。）

                    ' The last row is Rows.Count - 1. With 1 fixed row and two profiles this is
                    ' row 2; with only the fixed row, it is the fixed row and no profile is found.
                    Dim item As DesignCondition = TryCast(Me._designConditionsGrid.GetUserData(Me._designConditionsGrid.Rows.Count - 1, Cols.ProfileDescription), DesignCondition)
                    If item IsNot Nothing Then

                        If Me._activeDesignConditions.Contains(Me._activeDesignCondition) Then
                            Me._activeDesignConditions.Remove(Me._activeDesignCondition)
                            Me._activeDesignCondition = Nothing
                        End If

                        Me._activeDesignCondition = item
                        Me.LoadDesignConditions(Me._activeDesignCondition)
                        Me._designConditionsGrid.Row = Me._designConditionsGrid.Rows.Count - 1
                        Me._isSaved = True
                        Me._UnitBox.Enabled = True


                        Me._designConditionsBox.Visible = True
                        Me.setToolEnabled()
                    Else
                        Me.EnableOnlyNew()
                    End If
                Else
                    Me.EnableOnlyNew()
                End If

            End If


        End If


    End Sub

    ''' <summary>
    ''' After removing the selected profile, the same index is selected again, or the last row when
    ''' that index is gone. Example with 1 fixed row: removing row 3 of 3 moves to row 2; removing
    ''' the only profile leaves Rows.Count at 1, so Row becomes 0, which has no profile and leads to
    ''' EnableOnlyNew.
    ''' </summary>
    Private Sub _removeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeStripButton.Click
        If Me._designConditionsGrid.Rows.Count <> Me._designConditionsGrid.Rows.Fixed Then
            Dim currentRow As Integer = Me._designConditionsGrid.Row
            Dim condition As DesignCondition = TryCast(Me._designConditionsGrid.GetUserData(Me._designConditionsGrid.Row, Cols.ProfileDescription), DesignCondition)
            If condition IsNot Nothing Then
                Me._activeDesignConditions.Remove(condition)
            End If

            Me.SetDesignConditions()

            If currentRow >= 0 AndAlso currentRow < Me._designConditionsGrid.Rows.Count Then
                Me._designConditionsGrid.Row = currentRow
            ElseIf currentRow >= Me._designConditionsGrid.Rows.Count Then
                Me._designConditionsGrid.Row = Me._designConditionsGrid.Rows.Count - 1
            ElseIf Me._designConditionsGrid.Rows.Count > Me._designConditionsGrid.Rows.Fixed Then
                Me._designConditionsGrid.Row = Me._designConditionsGrid.Rows.Fixed
            End If

            condition = TryCast(Me._designConditionsGrid.GetUserData(Me._designConditionsGrid.Row, Cols.ProfileDescription), DesignCondition)
            If condition Is Nothing Then
                ' データがない
                Me.EnableOnlyNew()
            Else
                Me.LoadDesignConditions(condition)
                Me._activeDesignCondition = condition
                Me._isSaved = True
                Me.setToolEnabled()
            End If
        End If

    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The prompt appears only when edits are unsaved and either a data row is selected or a new
    ''' profile already has a typed name.
    ''' </summary>
    Private Sub me_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim mChk As Boolean = Me._designConditionsGrid.Row >= Me._designConditionsGrid.Rows.Fixed
        If Not mChk Then
            If Me._activeDesignCondition IsNot Nothing AndAlso Me._activeDesignCondition.Name = "" Then
                If Not Me._profNameTextBox.Text = "" Then
                    mChk = True
                End If
            End If
        End If

        If mChk AndAlso Not Me._isSaved Then
            Dim mMsg As String = getString("D0025M0000")
            ' OK lets the dialog close without calling SaveDesignConditions, so the edits in the
            ' controls are not written into the profile.
            If MessageBox.Show(Me, mMsg, getString("D0061M0012"), MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
                Return
            End If
        End If

        ' Each close that is not cancelled copies the working collection into the caller's
        ' collection and reports OK.
        Me._sourceDesignConditions.Import(Me._activeDesignConditions)
        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

#Region " ツールボタン "

    ''' <summary>
    ''' Sets the toolbar from _isSaved: while edits are pending only Save and Cancel work, otherwise
    ''' New, Remove and the grid work. Save also needs a non-empty name, and the grid stays disabled
    ''' when the collection is empty.
    ''' </summary>
    Private Sub setToolEnabled()
        If Me._profNameTextBox.Text.Length = 0 Then
            Me._saveStripButton.Enabled = False
        Else
            Me._saveStripButton.Enabled = Not Me._isSaved
        End If
        Me._cancelStripButton.Enabled = Not Me._isSaved
        Me._newStripButton.Enabled = Me._isSaved
        Me._removeStripButton.Enabled = Me._isSaved
        If Me._activeDesignConditions.Count > 0 Then
            Me.SetGridEnabled(Me._isSaved)
        Else
            Me.SetGridEnabled(False)
        End If
    End Sub

    ' New だけある状態にする
    Private Sub EnableOnlyNew()
        ' Drops the active profile from the working collection, which removes an unsaved new
        ' profile, before the form falls back to New only.
        If Me._activeDesignCondition IsNot Nothing Then
            If Me._activeDesignConditions.Contains(Me._activeDesignCondition) Then
                Me._activeDesignConditions.Remove(Me._activeDesignCondition)
            End If
            Me._activeDesignCondition = Nothing
        End If

        Me._newStripButton.Enabled = True
        Me._saveStripButton.Enabled = False
        Me._cancelStripButton.Enabled = False
        Me._removeStripButton.Enabled = False
        Me._isSaved = False
        Me._profNameTextBox.Text = ""
        Me._profNameTextBox.Enabled = False

        ' With profiles left, the rebuild is muted by SetDesignConditions itself. The direct
        ' truncation below needs its own muting, so that emptying the grid does not raise row
        ' events.
        If Me._activeDesignConditions.Count > 0 Then
            Me.SetDesignConditions()
        Else
            ' 一件も無くなった時のみはクリアが必要
            Me._rowChangeCancel = True
            Me._designConditionsGrid.Rows.Count = Me._designConditionsGrid.Rows.Fixed
            Me._rowChangeCancel = False
        End If
        Me.SetGridEnabled(False)
        Me._UnitBox.Enabled = False
        Me._designConditionsBox.Visible = False
    End Sub

    ''' <summary>
    ''' Besides disabling the grid, it greys its colours, so the user sees that rows cannot be
    ''' chosen while edits are pending.
    ''' </summary>
    Private Sub SetGridEnabled(ByVal enable As Boolean)
        If enable Then
            Me._designConditionsGrid.Enabled = True
            Me._designConditionsGrid.BackColor = System.Drawing.Color.White
            Me._designConditionsGrid.ForeColor = System.Drawing.Color.Black
        Else
            Me._designConditionsGrid.Enabled = False
            Me._designConditionsGrid.BackColor = System.Drawing.SystemColors.ControlLight
            Me._designConditionsGrid.ForeColor = System.Drawing.Color.DarkGray
        End If
    End Sub

    Private Sub _preparedTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _profNameTextBox.TextChanged
        ' Only typing by the user counts; text set from code while the box is not focused is
        ' ignored.
        If _profNameTextBox.Focused Then
            If Not Me._activeDesignCondition Is Nothing Then
                ' Clearing the box restores the active profile's name. For a new profile that name
                ' is empty, so the box stays empty.
                If Me._profNameTextBox.Text = "" Then
                    Me._profNameTextBox.Text = Me._activeDesignCondition.Name
                Else
                    If Not Me._activeDesignCondition.Name = Me._profNameTextBox.Text Then
                        If Me._isSaved Then
                            Me._isSaved = False
                        End If
                        ' An empty stored name means a new profile, so the first typed character
                        ' shows the unit choice and the value boxes that New hid.
                        If Me._activeDesignCondition.Name = "" Then
                            Me._UnitBox.Enabled = True
                            Me._designConditionsBox.Visible = True
                        End If
                        Me._saveStripButton.Enabled = True
                        Me._newStripButton.Enabled = False
                        Me._cancelStripButton.Enabled = True
                        Me._removeStripButton.Enabled = False
                    End If
                End If
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Handles a change in any of the ten numeric fields, chosen by the sender's Name. Indoor or
    ''' fresh-air cooling dry or wet bulb recomputes the matching RH, but only in metric. Indoor RH
    ''' recomputes indoor wet bulb in either unit. The form is then marked unsaved and the changed
    ''' field is checked.
    ''' </summary>
    Private Sub DesignConditionNumericUpDown_ValueChanged(sender As Object, e As EventArgs)

        'Metric Case
        If Not Me._calcCancel Then
            Dim UnitFlg As Boolean = False
            If _unitMetricRadioButton.Checked = True Then
                UnitFlg = True
            End If

            Dim thisUD As NumericUpDown = CType(sender, NumericUpDown)
            ' If the sender matches no case, this stays at the enum's zero value.
            Dim numCheckType As DesignConditionTypes = Nothing

            Dim unitText As String = _appConfig.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)

            ' Muted while dependent fields are set, so writing RH or wet bulb does not call this
            ' handler again and start a loop.
            Me._calcCancel = True
            Select Case thisUD.Name
                Case Me._intCoolDBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IndoorDBCooling
                    If UnitFlg Then '=true metric
                        SetRH(True)
                    End If
                Case Me._intCoolWBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IndoorWBCooling
                    If UnitFlg Then '=true metric
                        SetRH(True)
                    End If
                Case Me._intCoolRHNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IndoorRHCooling

                    Dim valDB As Decimal = Nothing

                    If Me._unitImperialRadioButton.Checked Then '=true Impe
                        ' CalcWetBulb is given Celsius, so an imperial dry bulb is converted first
                        ' and the result is converted back to Fahrenheit.
                        valDB = Me.TemperatureF2C(TextTools.GetNumValue(Me._intCoolDBNum, False))
                    Else
                        valDB = TextTools.GetNumValue(Me._intCoolDBNum, False)
                    End If
                    Dim result As Decimal = Me._calcSub.CalcWetBulb(valDB, TextTools.GetNumValue(Me._intCoolRHNum, False), CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
                    If Me._unitImperialRadioButton.Checked Then '=true Impe
                        result = Me.TemperatureC2F(result)
                    End If
                    TextTools.SetNumValue(Me._intCoolWBNum, result)
                    TextTools.CheckDesignConditions(Me._intCoolWBNum, DesignConditionTypes.IndoorWBCooling, unitText, UnitFlg, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)

                Case Me._intHeatDBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IndoorDBHeating

                Case Me._outCoolDBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.OutDoorDBCooling
                Case Me._outHeatWBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.OutDoorWBHeating

                Case Me._afaCoolDBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IntakeAirDBCooling
                    If UnitFlg Then '=true metric
                        SetRH(False)
                    End If
                Case Me._afaCoolWBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IntakeAirWBCooling
                    If UnitFlg Then '=true metric
                        SetRH(False)
                    End If
                Case Me._afaRHNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IntakeAirRHCooling
                Case Me._afaHeatDBNum.Name
                    numCheckType = VALVIRIO.SystemDrawing.Model.DesignConditionTypes.IntakeAirDBHeating
            End Select
            Me._calcCancel = False

            ' Only the first edit after a save changes the toolbar; later edits find _isSaved
            ' already False.
            If Me._isSaved Then
                Me._isSaved = False
                setToolEnabled()
            End If

            TextTools.CheckDesignConditions(thisUD, numCheckType, unitText, UnitFlg, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        End If


    End Sub

    ''' <summary>
    ''' Recalculates RH from the cooling dry and wet bulb, indoor when Indoor is True and fresh air
    ''' otherwise. Fahrenheit inputs are converted to Celsius first, which is why CalcRH is told the
    ''' values are not imperial.
    ''' </summary>
    Private Sub SetRH(Indoor As Boolean)
        If Indoor Then
            Dim valueDb As Decimal = Nothing
            Dim valueWb As Decimal = Nothing
            If Me._unitImperialRadioButton.Checked Then
                valueDb = Me.TemperatureF2C(TextTools.GetNumValue(Me._intCoolDBNum, False))
                valueWb = Me.TemperatureF2C(TextTools.GetNumValue(Me._intCoolWBNum, False))
            Else
                valueDb = TextTools.GetNumValue(Me._intCoolDBNum, False)
                valueWb = TextTools.GetNumValue(Me._intCoolWBNum, False)
            End If
            TextTools.SetNumValue(Me._intCoolRHNum, _calcSub.CalcRH(False, valueDb, valueWb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal))
            TextTools.CheckDesignConditions(Me._intCoolRHNum, DesignConditionTypes.IndoorRHCooling, "%", True, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        Else
            Dim valueDb As Decimal = Nothing
            Dim valueWb As Decimal = Nothing
            If Me._unitImperialRadioButton.Checked Then
                valueDb = Me.TemperatureF2C(TextTools.GetNumValue(Me._afaCoolDBNum, False))
                valueWb = Me.TemperatureF2C(TextTools.GetNumValue(Me._afaCoolWBNum, False))
            Else
                valueDb = TextTools.GetNumValue(Me._afaCoolDBNum, False)
                valueWb = TextTools.GetNumValue(Me._afaCoolWBNum, False)
            End If
            TextTools.SetNumValue(Me._afaRHNum, _calcSub.CalcRH(False, valueDb, valueWb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal))
            TextTools.CheckDesignConditions(Me._afaRHNum, DesignConditionTypes.IntakeAirRHCooling, "%", True, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Example: 25 °C gives 25 × 9 / 5 + 32 = 77 °F.
    ''' </summary>
    Private Function TemperatureC2F(value As Decimal) As Decimal
        Return (value * 9D / 5D) + 32D
    End Function

    ''' <summary>
    ''' Example: 77 °F gives (77 − 32) / 9 × 5 = 25 °C.
    ''' </summary>
    Private Function TemperatureF2C(value As Decimal) As Decimal
        Return (value - 32D) / 9D * 5D
    End Function

    ''' <summary>
    ''' Runs on every switch of the metric radio, and also when it is cleared by checking imperial.
    ''' If imperial is now checked, the eight temperature fields are converted with BaseUnitToUnit
    ''' into Fahrenheit; otherwise they are converted with UnitToBaseUnit from Fahrenheit back to
    ''' the region's base unit. The two RH fields are left as they are.
    ''' </summary>
    Private Sub _unitMetricRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles _unitMetricRadioButton.CheckedChanged

        Dim unitWName As Double = 0.0
        Dim unitWNet As Double = 0.0
        Dim unitHDBI As Double = 0.0
        Dim unitOCDBO As Double = 0.0
        Dim unitHWBO As Double = 0.0
        Dim unitOCDBI As Double = 0.0
        Dim unitHDBO As Double = 0.0
        Dim unitHWBI As Double = 0.0

        If _unitImperialRadioButton.Checked Then
            'Imperial to Metric
            unitWName = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _intCoolDBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitWNet = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _intCoolWBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitHDBI = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _intHeatDBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitOCDBO = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _outCoolDBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitHWBO = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _outHeatWBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitOCDBI = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _afaCoolDBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitHWBI = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _afaCoolWBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
            unitHDBO = Convert.ToDouble(ConvertValue.BaseUnitToUnit(_appConfig.FirstRegiron, _afaHeatDBNum.Value, GlobalModule.PhysicalUnit.FahrenHeit))
        Else
            'Metric to Imperial
            unitWName = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _intCoolDBNum.Value))
            unitWNet = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _intCoolWBNum.Value))
            unitHDBI = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _intHeatDBNum.Value))
            unitOCDBO = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _outCoolDBNum.Value))
            unitHWBO = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _outHeatWBNum.Value))
            unitOCDBI = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _afaCoolDBNum.Value))
            unitHWBI = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _afaCoolWBNum.Value))
            unitHDBO = Convert.ToDouble(ConvertValue.UnitToBaseUnit(_appConfig.FirstRegiron, GlobalModule.PhysicalUnit.FahrenHeit, _afaHeatDBNum.Value))
        End If

        ' The unit labels are updated before the converted values are written back.
        Me.SetUnitSettingDesignConditions()

        TextTools.SetNumValue(_intCoolDBNum, CDec(unitWName))
        TextTools.SetNumValue(_intCoolWBNum, CDec(unitWNet))
        TextTools.SetNumValue(_intHeatDBNum, CDec(unitHDBI))

        TextTools.SetNumValue(_outCoolDBNum, CDec(unitOCDBO))
        TextTools.SetNumValue(_outHeatWBNum, CDec(unitHWBO))

        TextTools.SetNumValue(_afaCoolDBNum, CDec(unitOCDBI))
        TextTools.SetNumValue(_afaCoolWBNum, CDec(unitHWBI))
        TextTools.SetNumValue(_afaHeatDBNum, CDec(unitHDBO))

    End Sub

    ''' <summary>
    ''' Attached to the metric radio's CheckedChanged, so a unit switch by the user marks the
    ''' profile unsaved. Switches made by LoadDesignConditions occur while _calcCancel is True and
    ''' are ignored.
    ''' </summary>
    Private Sub Control_Validated(ByVal sender As Object, ByVal e As EventArgs)

        If Not Me._calcCancel Then
            If Me._isSaved Then
                Me._isSaved = False
                setToolEnabled()
            End If
        End If

    End Sub

#End Region

End Class
