''' <summary>
''' 分岐配管プロパティ
''' </summary>
Public Class BranchProperty
    Inherits DialogBaseBase

    ''' <summary>配管種類</summary>
    Private _targetType As ObjectTypeKeys
    ''' <summary>
    ''' The tube being edited. It is taken directly when the target is a pipe and from the target's
    ''' GetInTube otherwise. When it is Nothing, initialize disables every top-level control except
    ''' the cancel button.
    ''' </summary>
    Private _inTube As Tube = Nothing

    ''' <summary>
    ''' Kept so the OK handler can write the name back through the cast that matches _targetType.
    ''' </summary>
    Private _targetInstance As Object = Nothing

    Private _isCalcEquivalentLength As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard: while True, the TextChanged and Validated handlers return at once, so
    ''' values written by code do not set off recalculation or display changes. setNumericDisplay
    ''' and calcEquivalentLength save and restore it rather than clearing it, so they can run inside
    ''' a guarded section without ending it.
    ''' </summary>
    Private _txtChangeCancel As Boolean = False

    ''' <summary>
    ''' 等価長さ比の自動計算時の初期値保存用。
    ''' </summary>
    Private _autoChk As Decimal = FixedDatas.DefaultValues(1).Value


    ''' <summary>
    ''' Order matters: _targetType, _inTube and _autoChk must all be set before initialize, which
    ''' reads them and compares the tube's coefficient with _autoChk.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal target As Object)

        MyBase.New(root)

        ' Raised before InitializeComponent so designer-set values do not run the change handlers;
        ' initialize clears it at its end.
        _txtChangeCancel = True

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '１。ボタン処理用の変数等に事前の準備

        'デフォルトのプロパティを取得
        _targetType = GetObjectType(target)
        'Branchオブジェクトから、自分自身を取り出す。（対応Tubeの返還含めて）
        If _targetType = ObjectTypeKeys.配管 Then
            _inTube = CType(target, Tube)
        Else
            ' target is typed Object, so GetInTube is resolved late, at run time, for every
            ' non-pipe target type.
            _inTube = target.GetInTube()
        End If
        _targetInstance = target

        ' The dialog works on the active document the base constructor took from root.
        CurrentDocument = _adoc
        ' With no document or no active system, _autoChk keeps its default from
        ' FixedDatas.DefaultValues(1).
        If CurrentDocument IsNot Nothing Then
            If CurrentDocument.ActiveSystem IsNot Nothing Then
                _autoChk = CurrentDocument.ActiveSystem.EquivalentLengthRatio
            End If
        End If


        '２。フォーム初期化

        '初期化 
        initialize()

        'シンプルモードでは自動計算機能は無効
        If RootConstants.IsSimpleMode Then
            Me.UnitBox.Visible = False
            Me._nameTextBox.Visible = False
            Me._nameLabel.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the name field and the five numeric fields from the target. It then picks each field's
    ''' display state: a zero ratio means the bend counts drive the calculation, otherwise the ratio
    ''' does and the bend counts are blanked.
    ''' </summary>
    Private Sub initialize()

        '初期化 
        InitializeForm()

        Dim branch As VALVIRIO.SystemDrawing.Model.Branch

        '名前を返還
        Select Case _targetType
            Case ObjectTypeKeys.分岐菅
                branch = CType(_targetInstance, VALVIRIO.SystemDrawing.Model.Branch)
                _nameTextBox.Text = branch.Name
            Case ObjectTypeKeys.ヘッダー
                Dim j As VALVIRIO.SystemDrawing.Model.HeaderJoint = CType(_targetInstance, VALVIRIO.SystemDrawing.Model.HeaderJoint)
                _nameTextBox.Text = j.Name
            Case ObjectTypeKeys.電磁弁
                Dim j As VALVIRIO.SystemDrawing.Model.FlowSelector = CType(_targetInstance, VALVIRIO.SystemDrawing.Model.FlowSelector)
                _nameTextBox.Text = j.Name
            ' Pipes and riser pipes show no name here, so the name row is hidden; triples leave
            ' the field as the designer set it.
            Case ObjectTypeKeys.配管, ObjectTypeKeys.立ち管
                _nameLabel.Visible = False
                _nameTextBox.Visible = False
            Case ObjectTypeKeys.トリプル
                '分岐菅モデル(通常接続部)
        End Select

        'データタイプエディタ==========================================================

        _txtChangeCancel = True

        If _inTube IsNot Nothing Then
            ' Lengths are stored in base units and shown in the document's length unit. The
            ' equivalent length's Minimum is taken from the shown pipe length, so the equivalent
            ' length cannot go below it.
            TextTools.SetNumValue(_pipeLengthNumUpDown, CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, _inTube.Length))
            _equivalentLengthUpDown.Minimum = CType(_pipeLengthNumUpDown.Text, Decimal)
            TextTools.SetNumValue(_equivalentLengthUpDown, CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, _inTube.EquivalentLength))
            TextTools.SetNumValue(_equivalentRatioUpDown, _inTube.EquivalentCoef)
            TextTools.SetNumValue(_bendCountNormalUpDown, New Decimal(_inTube.BendCountNormal))
            TextTools.SetNumValue(_bendCountLongUpDown, New Decimal(_inTube.BendCountLong))

        Else
            ' With no tube there is nothing to edit; only the cancel button stays usable, and
            ' nested controls are disabled through their parent.
            For Each ctl As Windows.Forms.Control In Me.Controls
                If ctl Is _cancelButton Then
                    Continue For
                Else
                    ctl.Enabled = False
                End If
            Next

        End If

        ' Example: ratio 0, normal bends 2, long bends 0 gives a shown normal count, a blanked
        ' long count and a grayed (computed) equivalent length. Ratio 0 with both counts 0 blanks
        ' all three and leaves the equivalent length black as a plain input.
        If TextTools.GetNumValue(Me._equivalentRatioUpDown, True) = 0 Then
            '空白(歯車)
            setNumericDisplay(Me._equivalentRatioUpDown, False, True, False)

            If TextTools.GetNumValue(Me._bendCountNormalUpDown, True) = 0 _
                AndAlso TextTools.GetNumValue(Me._bendCountLongUpDown, True) = 0 Then
                '空白(歯車)
                setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
                setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
                '空白(入力)
                setNumericDisplay(Me._equivalentLengthUpDown, False, False, False)
            Else
                If TextTools.GetNumValue(Me._bendCountNormalUpDown, True) = 0 Then
                    '空白(歯車)
                    setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
                Else
                    '空白(入力)
                    setNumericDisplay(Me._bendCountNormalUpDown, False, False, False)
                End If
                If TextTools.GetNumValue(Me._bendCountLongUpDown, True) = 0 Then
                    '空白(歯車)
                    setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
                Else
                    '空白(入力)
                    setNumericDisplay(Me._bendCountLongUpDown, False, False, False)
                End If
                '空白(入力)
                setNumericDisplay(Me._equivalentLengthUpDown, True, False, False)
            End If

        Else


            If _inTube IsNot Nothing Then
                ' The auto state is shown only when the stored coefficient equals the system's
                ' auto ratio exactly; any other value gets the plain state.
                If _inTube.EquivalentCoef = _autoChk Then
                    '等価長さ比がオート値の場合のみオートボタンを押状態にする
                    setNumericDisplay(Me._equivalentRatioUpDown, True, False, True)
                Else
                    '通常
                    setNumericDisplay(Me._equivalentRatioUpDown, False, False, False)
                End If
            Else
                '通常
                setNumericDisplay(Me._equivalentRatioUpDown, False, False, False)
            End If

            '空白(歯車)
            setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
            setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
            '空白(入力)
            setNumericDisplay(Me._equivalentLengthUpDown, True, False, False)

        End If

        ' Released only after every initial value and display state is in place; from here on,
        ' text changes reach the handlers.
        _txtChangeCancel = False

        'フォームを適切に初期化
        Me.initializeWindow(Me)

        '15/02/02対応
        Label3.Text = UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length))
        ' Both unit labels show the long text of the document's current length unit, matching the
        ' converted values above.
        Label9.Text = UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length))

        '配管長さを選択状態にする
        _pipeLengthNumUpDown.Select(0, Integer.MaxValue)
        ' Adds the base NumericUD_Leave handler alongside the Handles-bound
        ' _pipeLengthNumUpDown_Leave, so both run when focus leaves the pipe length.
        AddHandler _pipeLengthNumUpDown.Leave, AddressOf NumericUD_Leave

    End Sub

    ''' <summary>
    ''' 配管の長さが変化された場合
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _pipeLengthNumUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipeLengthNumUpDown.TextChanged

        If _txtChangeCancel = True Then Exit Sub

        If Not Me._pipeLengthNumUpDown.Text = String.Empty AndAlso IsNumeric(Me._pipeLengthNumUpDown.Text) Then

            ' An entry above Maximum is replaced by Maximum. That assignment raises TextChanged
            ' again and takes the normal path, so returning here avoids doing the work twice.
            If TextTools.GetNumValue(Me._pipeLengthNumUpDown, True) > Me._pipeLengthNumUpDown.Maximum Then
                'MaxValueより大きな値を入力しようとした場合
                Me._pipeLengthNumUpDown.Text = CType(Me._pipeLengthNumUpDown.Maximum, String)
                Exit Sub
            End If

            ' Raising Minimum above the current value lifts the control's value to it. For
            ' example, with an equivalent length of 10 and a pipe length of 12 typed in, the
            ' equivalent length becomes 12. The guard stops that change from re-entering the
            ' handlers before the recalculation overwrites it.
            _txtChangeCancel = True
            Me._equivalentLengthUpDown.Minimum = CType(Me._pipeLengthNumUpDown.Text, Decimal)
            _txtChangeCancel = False

            '等価長さを計算する.
            calcEquivalentLength()

        End If

    End Sub

    ''' <summary>
    ''' 入力されていない状況で次のコントロールに進もうとすると、0を入力します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _pipeLengthNumUpDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipeLengthNumUpDown.Leave

        ' An empty field would stay empty after focus leaves; "0" gives later reads a numeric
        ' text.
        If Me._pipeLengthNumUpDown.Text = String.Empty Then
            Me._pipeLengthNumUpDown.Text = "0"
        End If

    End Sub

    ''' <summary>
    ''' Clearing the ratio restores the auto ratio; that assignment re-enters this handler with
    ''' numeric text. Non-numeric text is ignored until it becomes numeric.
    ''' </summary>
    Private Sub _equivalentRatioUpDown_TextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentRatioUpDown.TextChanged

        If _txtChangeCancel Then Exit Sub

        If Me._equivalentRatioUpDown.Text = String.Empty Then
            Me._equivalentRatioUpDown.Text = _autoChk
            Exit Sub
        ElseIf Not IsNumeric(Me._equivalentRatioUpDown.Text) Then
            Exit Sub
        End If

        ' The comparison is on strings, so a number equal to the auto ratio but written with
        ' different trailing zeros does not select the auto state.
        If Me._equivalentRatioUpDown.Text = _autoChk.ToString Then
            'オートチェックボタンを押状態に(ただし変化させない)
            setNumericDisplay(Me._equivalentRatioUpDown, True, False, True)
        Else
            '通常
            setNumericDisplay(Me._equivalentRatioUpDown, False, False, False)
        End If

        '空白(歯車)
        setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
        ' Editing the ratio puts it in control: the bend counts are blanked and the equivalent
        ' length becomes computed (gray).
        setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
        '空白(入力)
        setNumericDisplay(Me._equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()

    End Sub

    ''' <summary>
    ''' Shared by both bend count fields. Clearing both writes the auto ratio, whose TextChanged
    ''' then blanks the bend counts and recalculates. Any other bend count entry blanks the ratio
    ''' and grays the equivalent length as computed.
    ''' </summary>
    Private Sub EditBendCount(ByVal sender As Object, ByVal e As System.EventArgs) Handles _bendCountLongUpDown.TextChanged, _bendCountNormalUpDown.TextChanged

        If _txtChangeCancel Then Exit Sub
        If Me._bendCountNormalUpDown.Text = String.Empty AndAlso Me._bendCountLongUpDown.Text = String.Empty Then
            '通常-ビンホール 空白にすると等価長さ比をかける。
            Me._equivalentRatioUpDown.Text = _autoChk
            Exit Sub
        End If

        '等価長さ比-自動計算(歯車)
        setNumericDisplay(Me._equivalentRatioUpDown, False, True, False)
        '等価長さ-入力
        setNumericDisplay(Me._equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()

    End Sub

    ''' <summary>
    ''' A direct entry makes the equivalent length the user's value: it turns black, and the ratio
    ''' and bend counts are reset to 0 and shown blank. Writes from calcEquivalentLength happen
    ''' under the guard and do not reach here.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.TextChanged

        If _txtChangeCancel Then Exit Sub

        If Me._equivalentLengthUpDown.Text = String.Empty OrElse IsNumeric(Me._equivalentLengthUpDown.Text) Then
            '等価長さに入力

            If IsNumeric(Me._pipeLengthNumUpDown.Text) Then
                '等価長さ-空白
                setNumericDisplay(Me._equivalentLengthUpDown, False, False, False)
                '等価長さ自動計算-空白(歯車)
                setNumericDisplay(Me._equivalentRatioUpDown, False, True, False)
                '太短径-空白(歯車)
                setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
                setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaving an empty equivalent length fills it with the pipe length, the lowest value it may
    ''' take.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.Leave
        '空文字になっている場合  
        If Me._equivalentLengthUpDown.Text = String.Empty Then
            Me._equivalentLengthUpDown.Text = _pipeLengthNumUpDown.Text
        End If
    End Sub

    ''' <summary>
    ''' Both fields are in display units, so they are compared directly. For example, pipe 8 and
    ''' equivalent 5 lifts the equivalent length to 8.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_Varidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.Validated

        If _txtChangeCancel Then Exit Sub

        Dim pipelength = TextTools.GetNumValue(Me._pipeLengthNumUpDown, True)
        If TextTools.GetNumValue(Me._equivalentLengthUpDown, True) < pipelength Then
            Me._equivalentLengthUpDown.Text = Me._pipeLengthNumUpDown.Text
        End If

    End Sub

    ''' <summary>
    ''' コントロールの値をセット：グレーアウトの制御に使用
    ''' </summary>
    Private Sub setNumericDisplay(ByRef targetControl As NumericUpDown, ByVal isGrayOut As Boolean, ByVal isHideText As Boolean, ByVal autoCheck As Boolean)

        ' Restoring the saved value, instead of setting False at the end, keeps an outer caller's
        ' guard such as _autoButton_Click in force.
        Dim _beforeTxtChangeCancel As Boolean = _txtChangeCancel
        _txtChangeCancel = True

        ' Gray marks a computed value; black marks a value the user entered or a blank field.
        targetControl.ForeColor = If(isGrayOut = True, Color.Gray, Color.Black)

        ' Bend count fields are always black, whatever isGrayOut says.
        If targetControl Is Me._bendCountLongUpDown Then
            targetControl.ForeColor = Color.Black
        End If
        If targetControl Is Me._bendCountNormalUpDown Then
            targetControl.ForeColor = Color.Black
        End If


        ' Value is zeroed before the text is cleared, so the blank field still holds 0 underneath.
        If isHideText = True Then
            targetControl.Value = 0
            targetControl.Text = String.Empty
        End If

        If targetControl Is _equivalentRatioUpDown Then

            ' Only the ratio field has an auto button; autoCheck is ignored for other controls.
            If autoCheck = True Then
                _autoButton.BackgroundImage = My.Resources.Resources.autocheck_btn
            Else
                _autoButton.BackgroundImage = Nothing
            End If
        End If

        _txtChangeCancel = _beforeTxtChangeCancel

    End Sub

    ''' <summary>
    ''' 等価長さの再計算
    ''' </summary>
    Private Sub calcEquivalentLength()

        ' Builds a scratch Tube from the edited tube's pipe sizes and the current field texts,
        ' then lets Tube compute EquivalentLength. Blank or non-numeric texts come through as 0,
        ' because TryParse sets its result to 0 on failure and the property receives that value.
        Dim _beforeTxtChangeCancel As Boolean = _txtChangeCancel
        _txtChangeCancel = True

        Dim calcTube As New Tube(Nothing, 1)

        If _inTube IsNot Nothing Then
            calcTube.BasePipes = _inTube.GetPipeSize()
            calcTube.DummyDocument = CurrentDocument


            Dim workStr As String

            workStr = _pipeLengthNumUpDown.Text
            Decimal.TryParse(workStr, calcTube.Length)

            workStr = _equivalentRatioUpDown.Text
            Decimal.TryParse(workStr, calcTube.EquivalentCoef)

            workStr = _bendCountNormalUpDown.Text
            Decimal.TryParse(workStr, calcTube.BendCountNormal)

            workStr = _bendCountLongUpDown.Text
            Decimal.TryParse(workStr, calcTube.BendCountLong)

            ' Written under the guard so _equivalentLengthUpDown_TextChanged does not treat the
            ' result as a manual entry and turn it black.
            TextTools.SetNumValue(_equivalentLengthUpDown, calcTube.EquivalentLength)

        End If

        _txtChangeCancel = _beforeTxtChangeCancel

    End Sub

    ''' <summary>
    ''' Restores the auto ratio and sets ratio-driven mode: bend counts blanked and the equivalent
    ''' length computed and grayed. The guard covers the whole sequence, including the Value
    ''' assignment, so no handler reacts to it.
    ''' </summary>
    Private Sub _autoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _autoButton.Click

        _txtChangeCancel = True
        Me._equivalentRatioUpDown.Value = _autoChk

        '等価長さ比-自動計算(オート)
        setNumericDisplay(Me._equivalentRatioUpDown, True, False, True)
        '太短径口径-自動計算(歯車)
        setNumericDisplay(Me._bendCountNormalUpDown, False, True, False)
        setNumericDisplay(Me._bendCountLongUpDown, False, True, False)
        '等価長さ-入力
        setNumericDisplay(Me._equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()

        _txtChangeCancel = False

    End Sub

    ''' <summary>
    ''' Closes without writing anything, so the target and tube stay unchanged.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the name back only for branch, header and solenoid targets, the types whose name
    ''' initialize shows. It then stores all five numeric values on the tube, converting the two
    ''' lengths from display units back to base units.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click

        Select Case _targetType

            Case ObjectTypeKeys.分岐菅
                CType(_targetInstance, VALVIRIO.SystemDrawing.Model.Branch).Name = _nameTextBox.Text

            Case ObjectTypeKeys.ヘッダー
                CType(_targetInstance, VALVIRIO.SystemDrawing.Model.HeaderJoint).Name = _nameTextBox.Text

            Case ObjectTypeKeys.電磁弁
                CType(_targetInstance, VALVIRIO.SystemDrawing.Model.FlowSelector).Name = _nameTextBox.Text

        End Select


        _inTube.Length = CurrentDocument.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Length, TextTools.GetNumValue(Me._pipeLengthNumUpDown, True))
        _inTube.EquivalentLength = CurrentDocument.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Length, TextTools.GetNumValue(Me._equivalentLengthUpDown, True))
        _inTube.EquivalentCoef = TextTools.GetNumValue(Me._equivalentRatioUpDown, True)
        _inTube.BendCountNormal = TextTools.GetNumValue(Me._bendCountNormalUpDown, True)
        _inTube.BendCountLong = TextTools.GetNumValue(Me._bendCountLongUpDown, True)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


End Class
