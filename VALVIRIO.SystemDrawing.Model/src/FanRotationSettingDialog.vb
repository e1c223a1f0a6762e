' Shows a dialog for editing fan speed coefficients: three modes (Cool, Sensible, Heat) each with
' up to five levels (High, MidPlus, Middle, LowPlus, Low). The constructor copies the caller's
' coefficients into a private working object, and setFanSpeedData loads that copy into the spin
' boxes, hiding the rows the fan speed count does not use. While the user edits,
' NumUD_ValueChanged keeps each value between its visible neighbours in the same mode, or between
' configured limits at either end. The caller's object is changed only when the caller passes it
' to ReflectionInputData, which reads the spin boxes back. The _editFlag field is shared by every
' method and must be True whenever code sets values that should skip clamping.
Imports VALVIRIO.Common

Public Class FanRotationSettingDialog
    Inherits DialogBaseBase

    ''' <summary>
    ''' Working copy of the coefficients that the controls are filled from. Reset and Ctrl+0
    ''' overwrite it with defaults, and it is never written back to the caller.
    ''' </summary>
    Private _fanSpeed As FanSpeedcoefficient = Nothing          ''//< _fanSpeed

    ''' <summary>
    ''' Fan speed counts that setFanSpeedData and the clamping logic handle specially. Any other
    ''' count is treated like five for visibility, but gets no neighbour pairing when clamping.
    ''' </summary>
    Private Const FAN_ONE As Integer = 1
    Private Const FAN_TWO As Integer = 2
    Private Const FAN_THREE As Integer = 3
    Private Const FAN_FIVE As Integer = 5

    ''' <summary>
    ''' Number of fan speeds in use, which decides the visible rows and the neighbour each value is
    ''' clamped against. The constructor replaces the initial value.
    ''' </summary>
    Private _fanSpeedCount As Integer = FAN_FIVE                ''//< _fanSpeedCount
    ''' <summary>
    ''' Re-entry guard for NumUD_ValueChanged. While it is True, value changes are not clamped. It
    ''' is False only while the user is editing or during a deliberate clamping call.
    ''' </summary>
    Private _editFlag As Boolean = False                        ''//< _editFlag

    Private _root As IDialogArgs = Nothing                      ''//< _root


    ' @(f)FanRotationSettingDialog
    ' @(s)FanRotationSettingDialog
    ' @(DT) 2-May-2007
    '
    ' brief FanRotationSettingDialogコンストラクタ
    ' param[in]  root
    ' param[in]  _fanSpeedDetail
    ' param[in]  _fanSpeeds
    ' par 処理概要
    ' par 処理詳細
    ' par 特記・制約事項
    ' par 備考（修正履歴）
    '
    Public Sub New(ByVal root As IDialogArgs, ByVal _fanSpeedDetail As FanSpeedcoefficient, ByVal _fanSpeeds As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' この呼び出しの後で初期化を追加します。
        _root = root
        ' Set before setFanSpeedData runs, because that method reads the count to choose which
        ' rows to hide.
        _fanSpeedCount = _fanSpeeds

        ' Copies all fifteen values field by field into a new object, so edits made in the dialog
        ' never reach the caller's object until ReflectionInputData is called.
        _fanSpeed = New FanSpeedcoefficient(root.ActiveDocument)                ''//< _fanSpeed
        _fanSpeed.Cool.High = _fanSpeedDetail.Cool.High
        _fanSpeed.Sensible.High = _fanSpeedDetail.Sensible.High
        _fanSpeed.Heat.High = _fanSpeedDetail.Heat.High
        _fanSpeed.Cool.MidPlus = _fanSpeedDetail.Cool.MidPlus
        _fanSpeed.Sensible.MidPlus = _fanSpeedDetail.Sensible.MidPlus
        _fanSpeed.Heat.MidPlus = _fanSpeedDetail.Heat.MidPlus
        _fanSpeed.Cool.Middle = _fanSpeedDetail.Cool.Middle
        _fanSpeed.Sensible.Middle = _fanSpeedDetail.Sensible.Middle
        _fanSpeed.Heat.Middle = _fanSpeedDetail.Heat.Middle
        _fanSpeed.Cool.LowPlus = _fanSpeedDetail.Cool.LowPlus
        _fanSpeed.Sensible.LowPlus = _fanSpeedDetail.Sensible.LowPlus
        _fanSpeed.Heat.LowPlus = _fanSpeedDetail.Heat.LowPlus
        _fanSpeed.Cool.Low = _fanSpeedDetail.Cool.Low
        _fanSpeed.Sensible.Low = _fanSpeedDetail.Sensible.Low
        _fanSpeed.Heat.Low = _fanSpeedDetail.Heat.Low

        ' Must follow InitializeComponent and the copy above, because it writes into the
        ' designer-created controls from _fanSpeed.
        setFanSpeedData()

        initializeWindow(Me)

        '' Language
        Dim strMsg As String = getString("D0036F0000")
        ' The caption is taken from the localized string table by key.
        Me.Text = strMsg
    End Sub

    ' @(f)_okButton_Click
    ' @(s)OKボタン押下
    ' @(DT) 2-May-2007
    '
    ' brief OKボタンが押下された場合の処理
    ' param[in]    sender
    ' param[in]    e
    ' par 処理概要
    ' par 処理詳細
    ' par 特記・制約事項
    ' par 備考（修正履歴）
    '
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' Setting DialogResult closes a modal dialog. No values are copied here: after OK the
        ' caller has to call ReflectionInputData.
        Me.DialogResult = DialogResult.OK
    End Sub

	' @(f)_resetButton_Click
	' @(s)リセットボタン押下
	' @(DT) 2-May-2007
	'
	' brief [Reset to defaults]が押下された場合の処理
	' param[in]    sender
	' param[in]    e
	' par 処理概要
	' par 処理詳細
    ' par 特記・制約事項
    ' par 備考（修正履歴）   
    '
    Private Sub _resetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resetButton.Click
      
        ' Replaces every value in the working copy with defaults, then reruns the full load,
        ' including the re-clamping of the MidPlus and LowPlus rows.
        _fanSpeed.GetDefaultValues()
        setFanSpeedData()

    End Sub

    ' @(f)setFanSpeedData
    ' @(s)ファンスピードデータの設定
    ' @(DT) 2-May-2007
    '
    ' brief
    ' par 処理概要
    ' par 処理詳細
    ' par 特記・制約事項
    ' par 備考（修正履歴）
    '
    Private Sub setFanSpeedData()

        ' Raised first so that the plain Value assignments below fire ValueChanged without being
        ' clamped against neighbours that are not loaded yet.
        _editFlag = True

        _highCoolingNumUD.Value = _fanSpeed.Cool.High
        _highSensibleNumUD.Value = _fanSpeed.Sensible.High
        _highHeatingNumUD.Value = _fanSpeed.Heat.High

        ' Row visibility flags: midH is the MidPlus row, midL the Middle row, lowH the LowPlus row
        ' and lowL the Low row. The High row is always shown.
        Dim midH As Boolean = True          ''//< midH
        Dim midL As Boolean = True          ''//< midL
        Dim lowH As Boolean = True          ''//< lowH
        Dim lowL As Boolean = True          ''//< lowL

        ' Example: a count of 3 clears midH and lowH, leaving High, Middle and Low; 2 leaves High
        ' and Low; 1 leaves only High. A count of 5, or any other value, keeps all five rows.
        Select Case _fanSpeedCount
            Case FAN_ONE
                midH = False
                midL = False
                lowH = False
                lowL = False
            Case FAN_TWO
                midH = False
                midL = False
                lowH = False
            Case FAN_THREE
                midH = False
                lowH = False
        End Select

        ' Middle and Low are loaded before MidPlus and LowPlus, because clamping those rows reads
        ' Middle and Low as their neighbours.
        _mediumCoolingNumUD.Value = _fanSpeed.Cool.Middle
        _mediumSensibleNumUD.Value = _fanSpeed.Sensible.Middle
        _mediumHeatingNumUD.Value = _fanSpeed.Heat.Middle
        ' Controls are only hidden, never shown again. That works because the count is fixed for
        ' the lifetime of the dialog.
        If Not midL Then
            _mediumLabel.Hide()
            _mediumCoolingNumUD.Hide()
            _mediumSensibleNumUD.Hide()
            _mediumHeatingNumUD.Hide()
        End If

        _lowCoolingNumUD.Value = _fanSpeed.Cool.Low
        _lowSensibleNumUD.Value = _fanSpeed.Sensible.Low
        _lowHeatingNumUD.Value = _fanSpeed.Heat.Low
        If Not lowL Then
            _lowLabel.Hide()
            _lowCoolingNumUD.Hide()
            _lowSensibleNumUD.Hide()
            _lowHeatingNumUD.Hide()
        End If

        ' Each value is set with the guard raised. The guard is then dropped just long enough for
        ' a direct NumUD_ValueChanged call that clamps the value between High and Middle, and
        ' raised again before the next control is set.
        If midH Then
            TextTools.SetNumValue(_mediumPlusCoolingNumUD, _fanSpeed.Cool.MidPlus)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusCoolingNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_mediumPlusSensibleNumUD, _fanSpeed.Sensible.MidPlus)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusSensibleNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_mediumPlusHeatingNumUD, _fanSpeed.Heat.MidPlus)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusHeatingNumUD, New System.EventArgs())
            _editFlag = True
        Else
            ' A hidden MidPlus row is set to 0 and then clamped. With High above 0 and Middle at
            ' 0.6, for example, the 0 is raised to 0.6, so the hidden value matches Middle.
            _mediumPlusLabel.Hide()
            _mediumPlusCoolingNumUD.Hide()
            _mediumPlusSensibleNumUD.Hide()
            _mediumPlusHeatingNumUD.Hide()
            TextTools.SetNumValue(_mediumPlusCoolingNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusCoolingNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_mediumPlusSensibleNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusSensibleNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_mediumPlusHeatingNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_mediumPlusHeatingNumUD, New System.EventArgs())
            _editFlag = True
        End If

        ' The same set-then-clamp sequence as MidPlus, with Middle and Low as the neighbours of
        ' LowPlus.
        If lowH Then
            TextTools.SetNumValue(_lowPlusCoolingNumUD, _fanSpeed.Cool.LowPlus)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusCoolingNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_lowPlusSensibleNumUD, _fanSpeed.Sensible.LowPlus)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusSensibleNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_lowPlusHeatingNumUD, _fanSpeed.Heat.LowPlus)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusHeatingNumUD, New System.EventArgs())
            _editFlag = True
        Else
            ' A hidden LowPlus row starts at 0 and is raised to the Low value by the
            ' lower-neighbour check.
            _lowPlusLabel.Hide()
            _lowPlusCoolingNumUD.Hide()
            _lowPlusSensibleNumUD.Hide()
            _lowPlusHeatingNumUD.Hide()
            TextTools.SetNumValue(_lowPlusCoolingNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusCoolingNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_lowPlusSensibleNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusSensibleNumUD, New System.EventArgs())
            _editFlag = True
            TextTools.SetNumValue(_lowPlusHeatingNumUD, 0)
            _editFlag = False
            NumUD_ValueChanged(_lowPlusHeatingNumUD, New System.EventArgs())
            _editFlag = True
        End If

        ' The handler is removed before it is added so that repeated loads, from the constructor
        ' and then from Reset, do not attach the Leave handler more than once.
        For Each ctrl As Control In GroupBox1.Controls
            If TypeOf (ctrl) Is NumericUpDown Then
                Dim num As NumericUpDown = TryCast(ctrl, NumericUpDown)
                RemoveHandler num.Leave, AddressOf NumericUD_Leave
                AddHandler num.Leave, AddressOf NumericUD_Leave
            End If
        Next

        ' Lowering the guard here is what enables clamping for later user edits.
        _editFlag = False
    End Sub

	' @(f)ReflectionInputData
	' @(s)ファンスピードデータの反映
	' @(DT) 8-Nov-2018
	'
	' brief 
	' param[out]    fs
	' par 処理概要
	' par 処理詳細
	' par 特記・制約事項
	' par 備考（修正履歴）
	'
	Public Sub ReflectionInputData(ByVal fs As FanSpeedcoefficient)
        ' High, Middle and Low are always written from the controls into fs.
        fs.Cool.High = _highCoolingNumUD.Value
        fs.Sensible.High = _highSensibleNumUD.Value
        fs.Heat.High = _highHeatingNumUD.Value

        ' MidPlus and LowPlus are written only when the count is five. For other counts, fs keeps
        ' whatever values it already had in those slots.
        If _fanSpeedCount = FAN_FIVE Then
            fs.Cool.MidPlus = _mediumPlusCoolingNumUD.Value
            fs.Sensible.MidPlus = _mediumPlusSensibleNumUD.Value
            fs.Heat.MidPlus = _mediumPlusHeatingNumUD.Value
        End If
        fs.Cool.Middle = _mediumCoolingNumUD.Value
        fs.Sensible.Middle = _mediumSensibleNumUD.Value
        fs.Heat.Middle = _mediumHeatingNumUD.Value

        If _fanSpeedCount = FAN_FIVE Then
            fs.Cool.LowPlus = _lowPlusCoolingNumUD.Value
            fs.Sensible.LowPlus = _lowPlusSensibleNumUD.Value
            fs.Heat.LowPlus = _lowPlusHeatingNumUD.Value
        End If
        fs.Cool.Low = _lowCoolingNumUD.Value
        fs.Sensible.Low = _lowSensibleNumUD.Value

        fs.Heat.Low = _lowHeatingNumUD.Value
    End Sub

	' @(f)NumUD_ValueChanged
	' @(s)NumericUpDown 値が変化したときのイベント
	' @(DT) 8-Nov-2018
	'
	' brief 
	' param[in]    sender
	' param[in]    e
	' par 処理概要
	' par 処理詳細
	' par 特記・制約事項
	' par 備考（修正履歴）
	'
	Private Sub NumUD_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
	Handles _mediumCoolingNumUD.ValueChanged, _highCoolingNumUD.ValueChanged, _
	_mediumSensibleNumUD.ValueChanged, _highSensibleNumUD.ValueChanged, _
	_mediumHeatingNumUD.ValueChanged, _highHeatingNumUD.ValueChanged, _
	_mediumPlusCoolingNumUD.ValueChanged, _mediumPlusSensibleNumUD.ValueChanged, _
	_mediumPlusHeatingNumUD.ValueChanged, _
	_lowCoolingNumUD.ValueChanged, _lowSensibleNumUD.ValueChanged, _lowHeatingNumUD.ValueChanged, _
	_lowPlusCoolingNumUD.ValueChanged, _lowPlusSensibleNumUD.ValueChanged, _lowPlusHeatingNumUD.ValueChanged

        ' Skips clamping during loads and during this handler's own assignments to Value. Those
        ' assignments raise ValueChanged again, so without the guard the handler would recurse.
        If _editFlag Then
            Exit Sub
        End If

        ' Raised for the whole handler, so clamping currentNumUD below does not re-enter.
        _editFlag = True

        Dim currentNumUD As NumericUpDown = CType(sender, NumericUpDown)                ''//< 変更されたコントロール

        Dim UDHeightValue As NumericUpDown                                              ''//< 上部の値
        Dim UDLowValue As NumericUpDown                                                 ''//< 下部の値

        UDHeightValue = Nothing
        UDLowValue = Nothing

        ' Limit keys used when the edited value has no neighbour on one side: maximums cap the
        ' top, minimums floor the bottom.
        Dim coolingUpperKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighCoolMax
        Dim sensibleUpperKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighSensMax
        Dim heatingUpperKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighHeatMax
        Dim coolingLowerKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowCoolMin
        Dim sensibleLowerKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowSensMin
        Dim heatingLowerKey As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowHeatMin

        ' Pro mode swaps in separate limit keys for every mode.
        If RootConstants.IsProMode Then
            ' PRO専用
            coolingUpperKey = FixedDefaultValue.AppSetTempLimits.FanCoefHighCoolMax_Pro
            sensibleUpperKey = FixedDefaultValue.AppSetTempLimits.FanCoefHighSensMax_Pro
            heatingUpperKey = FixedDefaultValue.AppSetTempLimits.FanCoefHighHeatMax_Pro
            coolingLowerKey = FixedDefaultValue.AppSetTempLimits.FanCoefLowCoolMin_Pro
            sensibleLowerKey = FixedDefaultValue.AppSetTempLimits.FanCoefLowSensMin_Pro
            heatingLowerKey = FixedDefaultValue.AppSetTempLimits.FanCoefLowHeatMin_Pro
        End If

        Dim coolingUpperVal As Decimal = FixedDatas.DefaultValues(coolingUpperKey).Value
        Dim sensibleUpperVal As Decimal = FixedDatas.DefaultValues(sensibleUpperKey).Value
        Dim heatingUpperVal As Decimal = FixedDatas.DefaultValues(heatingUpperKey).Value
        Dim coolingLowerVal As Decimal = FixedDatas.DefaultValues(coolingLowerKey).Value
        Dim sensibleLowerVal As Decimal = FixedDatas.DefaultValues(sensibleLowerKey).Value
        Dim heatingLowerVal As Decimal = FixedDatas.DefaultValues(heatingLowerKey).Value

        ' Fallback bounds that remain only if the sender is not one of the fifteen spin boxes.
        Const DefaultUPValue As Decimal = 1                                              '' デフォルト(UP)
        Const DefaultDOWNValue As Decimal = 0                                            '' デフォルト(DOWN)


        ' 2008.12.18
        ' ファン速度係数の制限値の条件を変更（全て0～1の範囲）
        '--------START
        Select Case True

            ' Chooses the visible neighbours of the edited control in the same mode. UDHeightValue
            ' is the level above and UDLowValue the level below. Nothing means the configured
            ' limit applies on that side.
            Case CBool(currentNumUD Is _highCoolingNumUD)
                ' High has no upper neighbour, and its lower neighbour is the next visible level
                ' for the count. Counts of 1, or ones not listed, leave both sides unset, so High
                ' is bounded only by the configured limits.
                If _fanSpeedCount = FAN_FIVE Then
                    UDLowValue = _mediumPlusCoolingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDLowValue = _mediumCoolingNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDLowValue = _lowCoolingNumUD
                End If
            Case CBool(currentNumUD Is _mediumPlusCoolingNumUD)
                UDHeightValue = _highCoolingNumUD
                UDLowValue = _mediumCoolingNumUD
            ' Middle is visible only for counts of 3 and 5. Other counts leave both neighbours
            ' unset.
            Case CBool(currentNumUD Is _mediumCoolingNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _mediumPlusCoolingNumUD
                    UDLowValue = _lowPlusCoolingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _highCoolingNumUD
                    UDLowValue = _lowCoolingNumUD
                End If
            Case CBool(currentNumUD Is _lowPlusCoolingNumUD)
                UDHeightValue = _mediumCoolingNumUD
                UDLowValue = _lowCoolingNumUD
            ' Low has no lower neighbour, so it is floored by the configured minimum and capped by
            ' the next visible level above it.
            Case CBool(currentNumUD Is _lowCoolingNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _lowPlusCoolingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _mediumCoolingNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDHeightValue = _highCoolingNumUD
                End If

            ' Sensible mode repeats the cooling neighbour rules on its own controls.
            Case CBool(currentNumUD Is _highSensibleNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDLowValue = _mediumPlusSensibleNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDLowValue = _mediumSensibleNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDLowValue = _lowSensibleNumUD
                End If
            Case CBool(currentNumUD Is _mediumPlusSensibleNumUD)
                UDHeightValue = _highSensibleNumUD
                UDLowValue = _mediumSensibleNumUD
            Case CBool(currentNumUD Is _mediumSensibleNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _mediumPlusSensibleNumUD
                    UDLowValue = _lowPlusSensibleNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _highSensibleNumUD
                    UDLowValue = _lowSensibleNumUD
                End If
            Case CBool(currentNumUD Is _lowPlusSensibleNumUD)
                UDHeightValue = _mediumSensibleNumUD
                UDLowValue = _lowSensibleNumUD
            Case CBool(currentNumUD Is _lowSensibleNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _lowPlusSensibleNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _mediumSensibleNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDHeightValue = _highSensibleNumUD
                End If

            ' Heating mode repeats the cooling neighbour rules on its own controls.
            Case CBool(currentNumUD Is _highHeatingNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDLowValue = _mediumPlusHeatingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDLowValue = _mediumHeatingNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDLowValue = _lowHeatingNumUD
                End If
            Case CBool(currentNumUD Is _mediumPlusHeatingNumUD)
                UDHeightValue = _highHeatingNumUD
                UDLowValue = _mediumHeatingNumUD
            Case CBool(currentNumUD Is _mediumHeatingNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _mediumPlusHeatingNumUD
                    UDLowValue = _lowPlusHeatingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _highHeatingNumUD
                    UDLowValue = _lowHeatingNumUD
                End If
            Case CBool(currentNumUD Is _lowPlusHeatingNumUD)
                UDHeightValue = _mediumHeatingNumUD
                UDLowValue = _lowHeatingNumUD
            Case CBool(currentNumUD Is _lowHeatingNumUD)
                If _fanSpeedCount = FAN_FIVE Then
                    UDHeightValue = _lowPlusHeatingNumUD
                ElseIf _fanSpeedCount = FAN_THREE Then
                    UDHeightValue = _mediumHeatingNumUD
                ElseIf _fanSpeedCount = FAN_TWO Then
                    UDHeightValue = _highHeatingNumUD
                End If
        End Select

        Dim UpperVal As Decimal                                                          '' 上限値
        Dim LowerVal As Decimal                                 '' 下限値

        UpperVal = DefaultUPValue
        LowerVal = DefaultDOWNValue

        ' Chooses the mode's configured limits. They are used only on a side where no neighbour
        ' was found.
        Select Case True
            Case CBool(currentNumUD Is _highCoolingNumUD OrElse currentNumUD Is _mediumPlusCoolingNumUD OrElse _
                        currentNumUD Is _mediumCoolingNumUD OrElse currentNumUD Is _lowPlusCoolingNumUD OrElse _
                        currentNumUD Is _lowCoolingNumUD)
                UpperVal = coolingUpperVal
                LowerVal = coolingLowerVal
            Case CBool(currentNumUD Is _highSensibleNumUD OrElse currentNumUD Is _mediumPlusSensibleNumUD OrElse _
                        currentNumUD Is _mediumSensibleNumUD OrElse currentNumUD Is _lowPlusSensibleNumUD OrElse _
                        currentNumUD Is _lowSensibleNumUD)
                UpperVal = sensibleUpperVal
                LowerVal = sensibleLowerVal
            Case CBool(currentNumUD Is _highHeatingNumUD OrElse currentNumUD Is _mediumPlusHeatingNumUD OrElse _
                        currentNumUD Is _mediumHeatingNumUD OrElse currentNumUD Is _lowPlusHeatingNumUD OrElse _
                        currentNumUD Is _lowHeatingNumUD)
                UpperVal = heatingUpperVal
                LowerVal = heatingLowerVal
        End Select

        ' Caps the value from above first. Example: count 3, High 0.8, and Middle typed as 0.9
        ' gives 0.8 <= 0.9, so Middle becomes 0.8.
        If UDHeightValue Is Nothing Then
            If UpperVal <= currentNumUD.Value Then
                currentNumUD.Value = UpperVal
            End If
        Else
            If UDHeightValue.Value <= currentNumUD.Value Then
                currentNumUD.Value = UDHeightValue.Value
            End If
        End If
        ' The lower bound is applied after the upper one, so if the neighbours are out of order
        ' the lower neighbour wins. Example: Low 0.3 and Middle 0.2 raises Middle to 0.3.
        If UDLowValue Is Nothing Then
            If LowerVal >= currentNumUD.Value Then
                currentNumUD.Value = LowerVal
            End If
        Else
            If UDLowValue.Value >= currentNumUD.Value Then
                currentNumUD.Value = UDLowValue.Value
            End If
        End If
        '-- END

        _editFlag = False
    End Sub

    ' @(f)_NumUD_KeyDown
    ' @(s)NumericUpDown キー操作が発生したときのイベント
    ' @(DT) 8-Nov-2018
    '
    ' brief 
    ' param[in]    sender
    ' param[in]    e
    ' par 処理概要
    ' par 処理詳細
    ' par 特記・制約事項
    ' par 備考（修正履歴）
    '
    Private Sub _NumUD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _mediumCoolingNumUD.KeyDown, _highCoolingNumUD.KeyDown, _mediumSensibleNumUD.KeyDown, _highSensibleNumUD.KeyDown, _mediumHeatingNumUD.KeyDown, _highHeatingNumUD.KeyDown, _mediumPlusCoolingNumUD.KeyDown, _mediumPlusSensibleNumUD.KeyDown, _mediumPlusHeatingNumUD.KeyDown, _lowCoolingNumUD.KeyDown, _lowSensibleNumUD.KeyDown, _lowHeatingNumUD.KeyDown, _lowPlusCoolingNumUD.KeyDown, _lowPlusSensibleNumUD.KeyDown, _lowPlusHeatingNumUD.KeyDown
        ' Ctrl+0, on the main keyboard or the number pad, restores the default for just the
        ' focused spin box.
        If e.Control = True And (e.KeyCode = Keys.D0 Or e.KeyCode = Keys.NumPad0) Then

            ' Loads defaults into the entire working copy, not only the focused value. A later
            ' reload would therefore also show defaults for every row.
            _fanSpeed.GetDefaultValues()

            ' The restored default is written without clamping, so it can sit outside its
            ' neighbours until the next user edit of that control.
            _editFlag = True
            Dim ud As NumericUpDown = TryCast(sender, NumericUpDown)
            If Not ud Is Nothing Then
                Select Case True
                    Case CBool(ud Is _highCoolingNumUD)
                        _highCoolingNumUD.Value = _fanSpeed.Cool.High
                    Case CBool(ud Is _mediumPlusCoolingNumUD)
                        _mediumPlusCoolingNumUD.Value = _fanSpeed.Cool.MidPlus
                    Case CBool(ud Is _mediumCoolingNumUD)
                        _mediumCoolingNumUD.Value = _fanSpeed.Cool.Middle
                    Case CBool(ud Is _lowPlusCoolingNumUD)
                        _lowPlusCoolingNumUD.Value = _fanSpeed.Cool.LowPlus
                    Case CBool(ud Is _lowCoolingNumUD)
                        _lowCoolingNumUD.Value = _fanSpeed.Cool.Low

                    Case CBool(ud Is _highSensibleNumUD)
                        _highSensibleNumUD.Value = _fanSpeed.Sensible.High
                    Case CBool(ud Is _mediumPlusSensibleNumUD)
                        _mediumPlusSensibleNumUD.Value = _fanSpeed.Sensible.MidPlus
                    Case CBool(ud Is _mediumSensibleNumUD)
                        _mediumSensibleNumUD.Value = _fanSpeed.Sensible.Middle
                    Case CBool(ud Is _lowPlusSensibleNumUD)
                        _lowPlusSensibleNumUD.Value = _fanSpeed.Sensible.LowPlus
                    Case CBool(ud Is _lowSensibleNumUD)
                        _lowSensibleNumUD.Value = _fanSpeed.Sensible.Low

                    Case CBool(ud Is _highHeatingNumUD)
                        _highHeatingNumUD.Value = _fanSpeed.Heat.High
                    Case CBool(ud Is _mediumPlusHeatingNumUD)
                        _mediumPlusHeatingNumUD.Value = _fanSpeed.Heat.MidPlus
                    Case CBool(ud Is _mediumHeatingNumUD)
                        _mediumHeatingNumUD.Value = _fanSpeed.Heat.Middle
                    Case CBool(ud Is _lowPlusHeatingNumUD)
                        _lowPlusHeatingNumUD.Value = _fanSpeed.Heat.LowPlus
                    Case CBool(ud Is _lowHeatingNumUD)
                        _lowHeatingNumUD.Value = _fanSpeed.Heat.Low
                End Select
            End If
            ' Lowered again so that later user edits are clamped.
            _editFlag = False
        End If
    End Sub

End Class
