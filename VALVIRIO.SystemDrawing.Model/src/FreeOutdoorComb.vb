' Runs a dialog where the user builds an outdoor unit from several separately chosen outdoor units
' whose capacities must add up to a chosen total HP. Form load fills the HP list and the candidate
' units from FixedDatas, filtered by the tubing system and the document properties. Choosing an HP
' value, then a unit count by radio button, then one unit per combo box drives a chain of
' handlers. Each handler resets or refills the combo boxes further down the chain and ends in
' CombiCheck, which builds the combined model name and enables OK only when the selection is
' complete and exact. The caller reads the result through the ModelName, SelectOuList and
' DataChanged properties.
Imports VALVIRIO.SystemDrawing

''' <summary>
''' Throughout the class, UnitIndex values are used as unit counts: _selectCount is divided by,
''' compared with a count of filled slots, and compared with an Integer unit count, so IU1 to IU5
''' stand for one to five units and OU means no count has been chosen yet.
''' </summary>
Public Class FreeOutdoorComb

#Region "フィールド"
    '' <summary>設備ID</summary>
    Private _ts As TubingSystem = Nothing
    '' <summary>なしアイテム</summary>
    Private _noItem As String = ""
    '' <summary>HPラジオボタンとユニットインデックスの関係を記録するディクショナリ</summary>
    Private _unitRadios As Dictionary(Of RadioButton, UnitIndex)
    '' <summary>室外機コンボボックス</summary>
    Private _combos As Dictionary(Of UnitIndex, ComboBox)
    '' <summary>室外機ピクチャー</summary>
    Private _picts As Dictionary(Of UnitIndex, PictureBox)
    '' <summary>室外機リスト</summary>
    Private _ouList As Dictionary(Of String, FixedOutdoorUnit)
    '' <summary>選択された室外機リスト</summary>
    Private _selectList As SortedDictionary(Of UnitIndex, FixedOutdoorUnit)
    '' <summary>選択されたコンボ個数</summary>
    Private _selectCount As UnitIndex = UnitIndex.OU
    '' <summary>選んだときのモデル名</summary>
    Private _loadedModelName As String = ""

#End Region

    ' ''==========================================================================================
    '' <summary>
    '' コンストラクタ
    '' </summary>
    ''==========================================================================================
    Public Sub New(ByVal root As IDialogArgs, ByVal ts As TubingSystem,
                   ByVal doc As Document)

        ' The base constructor gets the dialog arguments before any designer controls exist; the
        ' initialisation below depends on InitializeComponent having created the controls.
        MyBase.new(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        initializeWindow(Me)
        ' SetFont changes only the controls contained in the form, not the form's own font.
        SetFont(Me)
        Me.StartPosition = FormStartPosition.CenterScreen

        'Document 
        If DialogBaseBase.CurrentDocument Is Nothing AndAlso doc IsNot Nothing Then
            ' An already set shared document is kept, so the passed document is used only when
            ' none is current yet; RefreshHPcombo and ouSelect read regions, cycle and images from
            ' CurrentDocument.
            DialogBaseBase.CurrentDocument = doc
        End If

        'システム選択のデータとャの設定
        Me._ts = ts

        'Windowタイトル
        Me.Text = getString("D0019F0088") 'フリー組み合わせ室外機設定

        '室外機なし
        _noItem = getString("D0019F0092")

        'Collectionの生成
        InitialLists()

        'Frame/ラベル
        _modelText.Text = ""


    End Sub

    '共通フォント
    Private Sub SetFont(ByVal item As Control)

        ' Each control gets a new Arial font that keeps its current size, so designer sizes stay
        ' the same while the typeface becomes uniform; nested containers are handled by recursion.
        For Each ctrl As Control In item.Controls

            '各コントロールにフォントを設定
            Dim newFont As New Font("Arial", ctrl.Font.Size)
            ctrl.Font = newFont

            '子要素があれば再帰呼び出し
            If ctrl.HasChildren Then
                SetFont(ctrl)
            End If

        Next
    End Sub

    '生成したobjectの初期設定
    Private Sub InitialLists()

        'OU候補リスト
        _ouList = New Dictionary(Of String, FixedOutdoorUnit)

        'OU選択リスト
        _selectList = New SortedDictionary(Of UnitIndex, FixedOutdoorUnit)
        ' All five slots are created up front with Nothing, so ouControl1 and ouSelect can
        ' overwrite them by key, and SelectOuList always exposes the keys IU1 to IU5 even when
        ' fewer units are used.
        For key As UnitIndex = UnitIndex.IU1 To UnitIndex.IU5
            _selectList.Add(key, Nothing)
        Next

        'ラジオボタンのインデックスリスト
        _unitRadios = New Dictionary(Of RadioButton, UnitIndex)
        ' The radio button of each position stands for a unit count; unitSelect looks up the
        ' clicked button here to set _selectCount.
        _unitRadios.Add(_ouRadio1, UnitIndex.IU1)
        _unitRadios.Add(_ouRadio2, UnitIndex.IU2)
        _unitRadios.Add(_ouRadio3, UnitIndex.IU3)
        _unitRadios.Add(_ouRadio4, UnitIndex.IU4)
        _unitRadios.Add(_ouRadio5, UnitIndex.IU5)

        ' Only buttons 2 to 5 get the handler, so checking button 1 never changes _selectCount;
        ' the event handlers also keep button 1 disabled once an HP value is chosen.
        AddHandler _ouRadio2.CheckedChanged, AddressOf unitSelect
        AddHandler _ouRadio3.CheckedChanged, AddressOf unitSelect
        AddHandler _ouRadio4.CheckedChanged, AddressOf unitSelect
        AddHandler _ouRadio5.CheckedChanged, AddressOf unitSelect

        'OU選択コンボボックスリスト
        _combos = New Dictionary(Of UnitIndex, ComboBox)
        _combos.Add(UnitIndex.IU1, _combo1)
        _combos.Add(UnitIndex.IU2, _combo2)
        _combos.Add(UnitIndex.IU3, _combo3)
        _combos.Add(UnitIndex.IU4, _combo4)
        _combos.Add(UnitIndex.IU5, _combo5)


        ' Every combo shares ouSelect, which works out from the sender which slot was changed.
        For Each cmb In _combos.Values
            cmb.DropDownWidth = 180
            AddHandler cmb.SelectedIndexChanged, AddressOf ouSelect
        Next

        'OUピクチャーボックス
        _picts = New Dictionary(Of UnitIndex, PictureBox)
        _picts.Add(UnitIndex.IU1, _pict1)
        _picts.Add(UnitIndex.IU2, _pict2)
        _picts.Add(UnitIndex.IU3, _pict3)
        _picts.Add(UnitIndex.IU4, _pict4)
        _picts.Add(UnitIndex.IU5, _pict5)

        'OKボタンの有効・無効
        _okBtn.Enabled = False

    End Sub

#Region "データ取得"

    '' <summary>
    '' フォームロード時の処理
    '' </summary>
    Private Sub meLoad(sender As Object, e As EventArgs) Handles Me.Load

        ' The HP list and unit candidates are built on load and not in the constructor, so the
        ' restore in LoadData runs with the form's controls ready and its handlers wired.
        LoadData()


    End Sub

    '' <summary>
    '' データ読み込み処理
    '' </summary>
    Private Sub LoadData()

        'ポテンシャル範囲の設定
        RefreshHPcombo()

        'HPコンボボックスが選択されるまでは室内機の選択を禁止
        _unitsTable.Enabled = False

        'ラジオボタンの初期化
        For Each rdo As RadioButton In _unitRadios.Keys
            ' Hidden radios keep their state; only count buttons still shown are greyed until an
            ' HP value is picked.
            If Not rdo.Visible Then Continue For
            rdo.BackColor = SystemColors.Control
            rdo.ForeColor = Color.Gainsboro
        Next

        'コンボボックスの初期化
        For Each cmb As ComboBox In _combos.Values
            cmb.Enabled = False
        Next

        ' The restore steps must run in this order, because each assignment fires a handler that
        ' fills the next control. Setting the HP item runs _hpCombo_SelectedIndexChanged. Checking
        ' a radio runs unitSelect, which fills _combo1. Each combo selection runs ouSelect, which
        ' fills the next combo. An assignment whose value is not among the current items cannot
        ' restore that step.
        If _ts.FreeCombination Then
            'フリー組み合わせの場合、すでに設定があればそれを復元する
            If _ts.SetOutdoorUnit IsNot Nothing AndAlso _ts.SetOutdoorUnit.Key = -100 Then

                ' The stored model name is kept so DataChanged can later compare it with the name
                ' CombiCheck rebuilds from the current selection.
                Dim setOu As FixedOutdoorUnit = _ts.SetOutdoorUnit
                _loadedModelName = setOu.ModelName

                'ポテンシャル
                _hpCombo.SelectedItem = setOu.CapacityCode

                '室内機数
                Select Case setOu.SetOutdoorUnits.Count
                    ' A count of 1 or above 5 checks no radio, so _selectCount stays OU and the
                    ' combos stay empty.
                    Case 2
                        _ouRadio2.Checked = True
                    Case 3
                        _ouRadio3.Checked = True
                    Case 4
                        _ouRadio4.Checked = True
                    Case 5
                        _ouRadio5.Checked = True
                End Select

                ' Model names are built with the same corrosion options that key _ouList, so they
                ' match the combo item strings.
                If setOu.SetUnit1 IsNot Nothing Then
                    _combo1.SelectedItem = setOu.SetUnit1.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
                End If
                If setOu.SetUnit2 IsNot Nothing Then
                    _combo2.SelectedItem = setOu.SetUnit2.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
                End If
                If setOu.SetUnit3 IsNot Nothing Then
                    _combo3.SelectedItem = setOu.SetUnit3.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
                End If
                If setOu.SetUnit4 IsNot Nothing Then
                    _combo4.SelectedItem = setOu.SetUnit4.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
                End If
                If setOu.SetUnit5 IsNot Nothing Then
                    _combo5.SelectedItem = setOu.SetUnit5.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
                End If

            End If

        End If

    End Sub

    '' <summary>
    '' HP候補設定処理
    '' </summary>
    Private Sub RefreshHPcombo()

        'OU候補を取得
        _hpCombo.Items.Clear()
        ' Both queries below use the same filter on division, region, cycle, cooling-only type
        ' and, for cold-region systems, cold-region units. Hidden units pass only for the SMMS-u
        ' standard cold-region case.
        Dim sysDiv As Integer = _ts.SystemDivisionKey
        Dim reg As SecondRegionKeys = Me.CurrentDocument.Properties.SecondRegion
        Dim cyc As CycleKeys = Me.CurrentDocument.Properties.Cycle
        Dim coolingOnly As Boolean = (_ts.UnitType = UnitTypeKeys.CoolOnly OrElse
                                      _ts.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency)
        Dim isSmms_u_standerd = _ts.IsSMMS_u_Standard AndAlso
                                _ts.UnitType = UnitTypeKeys.ColdRegionSpec
        Dim cold = (_ts.UnitType = UnitTypeKeys.ColdRegionSpec)

        ' The first query collects the single units allowed in a free combination; these fill the
        ' per-slot combo boxes.
        For Each unit As FixedOutdoorUnit In FixedDatas.OutdoorUnits.
            Where(Function(ou) (isSmms_u_standerd OrElse Not ou.HideFlag) AndAlso
                               ou.AllowFreeCombine AndAlso
                               ou.DivisionKey = sysDiv AndAlso
                               ou.RegionKeys.Contains(reg) AndAlso
                               ou.Cycle.Contains(cyc) AndAlso
                               ou.IsCoolingOnly = coolingOnly AndAlso
                               (Not cold OrElse ou.TypeEnum = UnitTypeKeys.ColdRegionSpec)
        ).OrderBy(Function(od) od.Order)

            Dim key As String = unit.ModelName(_ts.AntiCorrosion, _ts.HeavyAntiCorrosion)
            ' Several units can produce the same model name; because the query is sorted by Order,
            ' the first one by Order is kept and later ones are dropped.
            If Not _ouList.ContainsKey(key) Then
                _ouList.Add(key, unit)
            End If
        Next

        'リストアップされたラジオボタンに合わせてポテンシャルの選択肢を準備
        Dim capacityOrder As New List(Of Decimal)
        ' The second query looks only at set units that have free-combination data; their capacity
        ' codes become HP choices.
        For Each unit As FixedOutdoorUnit In FixedDatas.OutdoorUnits.
            Where(Function(ou) (isSmms_u_standerd OrElse Not ou.HideFlag) AndAlso
                               ou.SetFlag AndAlso
                               ou.DivisionKey = sysDiv AndAlso
                               ou.RegionKeys.Contains(reg) AndAlso
                               ou.Cycle.Contains(cyc) AndAlso
                               ou.IsCoolingOnly = coolingOnly AndAlso
                               (Not cold OrElse ou.TypeEnum = UnitTypeKeys.ColdRegionSpec)
                ).OrderBy(Function(od) od.Order)

            ' The True argument is passed to FreeCombiProperties.GetData unchanged; a unit for
            ' which it returns Nothing adds no HP choice.
            If FixedDatas.FreeCombiProperties.GetData(unit, True) Is Nothing Then Continue For
            If Not capacityOrder.Contains(unit.CapacityCode) Then capacityOrder.Add(unit.CapacityCode)
        Next

        ' maxUnCount ends as the largest UnitCount among this division's free-combination entries,
        ' or 0 if there are none.
        Dim maxUnCount As Integer = 0
        For Each p As FixedFreeCombiProperty In FixedDatas.FreeCombiProperties.
            Where(Function(pt) pt.DivisionKey = sysDiv)

            ' The minimum and maximum HP of each entry are also offered; for example, set units of
            ' 8 and 10 with an entry of HpMin 12 and HpMax 16 give the sorted list 8, 10, 12, 16.
            If Not capacityOrder.Contains(p.HpMin) Then capacityOrder.Add(p.HpMin)
            If p.HpMin <> p.HpMax AndAlso Not capacityOrder.Contains(p.HpMax) Then capacityOrder.Add(p.HpMax)

            If maxUnCount < p.UnitCount Then maxUnCount = p.UnitCount

        Next

        'リストアップされない室内機数は非表示にする
        For Each ru As KeyValuePair(Of RadioButton, UnitIndex) In _unitRadios
            ' With maxUnCount 3, the buttons for 4 and 5 units are hidden; with no entries every
            ' button is hidden. Nothing in this class makes them visible again.
            If ru.Value() > maxUnCount Then ru.Key.Visible = False
        Next

        'ポテンシャルを表示
        capacityOrder.Sort()
        For Each item As Decimal In capacityOrder
            _hpCombo.Items.Add(item)
        Next

    End Sub

#End Region

#Region "イベント"

    '' <summary>
    '' HPコンボボックス選択後
    '' </summary>
    Private Sub _hpCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _hpCombo.SelectedIndexChanged

        '初期処理
        If _hpCombo.SelectedItem IsNot Nothing AndAlso Not _unitsTable.Enabled Then
            '室内機選択ボタンを有効とする
            _unitsTable.Enabled = True
            '色を変更する
            For Each key As RadioButton In _unitRadios.Keys
                ' Radio 1 is skipped because a single unit is no free combination; it is disabled
                ' below.
                If key Is _ouRadio1 Then
                    Continue For
                End If
                If key.Visible = False Then
                    Continue For
                End If
                key.BackColor = Color.LimeGreen
                key.ForeColor = Color.Gray
            Next

            ' This block runs only on the first HP choice, while the table is still disabled.
            ' Later HP changes go straight to ouControl1, which clears all slots.
            _ouRadio1.Enabled = False
        End If

        'OUコンボボックスの設定
        ouControl1()

    End Sub

    '' <summary>
    '' 室内機選択ラジオボタンイベント
    '' </summary>
    Private Sub unitSelect(ByVal sender As Object, ByVal e As EventArgs)

        ' A switch between radios fires CheckedChanged for both the old and the new button; only
        ' the newly checked one passes the test below.
        Dim rdo As RadioButton = TryCast(sender, RadioButton)

        If rdo.Checked Then
            '押したボタンのインデックス値を取得し設定
            _selectCount = _unitRadios.Item(rdo)

            '色を変更する
            For Each pair As KeyValuePair(Of RadioButton, UnitIndex) In _unitRadios
                If pair.Key.Visible = False Then
                    Continue For
                End If

                ' Buttons up to the chosen count are dark, for example IU1 to IU3 for three units,
                ' so the colour shows how many slots are in use.
                If pair.Value <= _selectCount Then
                    pair.Key.BackColor = Color.DarkGreen
                    pair.Key.ForeColor = Color.White
                Else
                    pair.Key.BackColor = Color.LimeGreen
                    pair.Key.ForeColor = Color.Gray
                End If
            Next

            ' The chosen count still has to be entered; changing it always clears every slot in
            ' ouControl1.
            _ouRadio1.Enabled = False

            'OUコンボボックスの設定
            ouControl1()
        Else
            Exit Sub
        End If

    End Sub

    '' <summary>
    '' OUコンボボックスのアイテムの設定１
    '' </summary>
    Private Sub ouControl1()

        '初期化(室内機個数・ポテンシャルを変えた場合に行われる)
        For i As UnitIndex = UnitIndex.IU1 To UnitIndex.IU5
            ' Any change of HP or count first empties all five slots, images and lists, so no
            ' earlier selection survives under a new total or count.
            _selectList(i) = Nothing
            _combos(i).Items.Clear()
            _combos(i).Enabled = False
            _picts(i).Image = Nothing
            _picts(i).BackColor = SystemColors.Control
        Next

        '選ばれたポテンシャルから分割したポテンシャルを求める
        If _hpCombo.SelectedItem IsNot Nothing AndAlso _selectCount > UnitIndex.OU Then
            ' The first unit must be at least the average share. Later combos list only units no
            ' larger than the one before, so a smaller first unit could never reach the total. For
            ' example, 16 HP over 2 units gives 8, so only units of 8 HP or more are offered
            ' first.
            Dim ahp As Decimal = CDec(_hpCombo.SelectedItem) / _selectCount
            '１台目のポテンシャル
            _combo1.Enabled = True
            _combo1.ForeColor = Color.Black

            For Each od As KeyValuePair(Of String, FixedOutdoorUnit) In _ouList
                ' Candidates are checked in _ouList insertion order, which follows the data's
                ' Order value, not capacity.
                If od.Value.CapacityCode >= ahp Then
                    _combo1.Items.Add(od.Key)
                End If
            Next

            '背景色
            For key As UnitIndex = UnitIndex.IU1 To _selectCount
                ' White backgrounds mark the picture boxes of the slots in use; the others keep
                ' the control colour set in the loop above.
                _picts(key).BackColor = Color.White
            Next

        End If

        ' When no unit reaches the average, the "none" item is added and selected. Selecting it
        ' fires ouSelect, which ignores that item, so the first slot stays empty and OK stays
        ' disabled.
        If _selectCount > UnitIndex.OU AndAlso _combo1.Items.Count = 0 Then
            _combo1.Items.Add(_noItem)
            _combo1.SelectedIndex = 0
        End If

        ' The shortfall label is hidden here and shown again by CombiCheck only when the selection
        ' does not match.
        _remaining_Label.Visible = False

        'データ・有効▪無効の確認
        CombiCheck()

    End Sub

    '' <summary>
    '' OUコンボボックスのアイテムの設定２
    '' </summary>
    Private Sub ouSelect(ByVal sender As Object, ByVal e As EventArgs)

        ' Each selection stores the unit for its slot and shows its image. It then refills only
        ' the next combo and clears and disables every slot after it, so units are always chosen
        ' in order from first to last.
        Dim cmb As ComboBox = TryCast(sender, ComboBox)

        If cmb IsNot Nothing AndAlso cmb.SelectedItem IsNot Nothing AndAlso
           cmb.SelectedItem <> _noItem Then

            Dim ui As UnitIndex = UnitIndex.OU

            ' Select Case True picks the first Case whose comparison is True, mapping the sending
            ' combo to its slot.
            Select Case True
                Case cmb Is _combo1 : ui = UnitIndex.IU1
                Case cmb Is _combo2 : ui = UnitIndex.IU2
                Case cmb Is _combo3 : ui = UnitIndex.IU3
                Case cmb Is _combo4 : ui = UnitIndex.IU4
                Case cmb Is _combo5 : ui = UnitIndex.IU5
            End Select

            '選択分から高いポテンシャルのものをコンボの選択肢とする
            Dim ou As FixedOutdoorUnit = _ouList(cmb.SelectedItem.ToString())

            '画像の設定
            _picts(ui).Image = Me.CurrentDocument.ImageManager.GetImage(ou.ImageName)

            '選んだOUを設定
            _selectList(ui) = ou

            'その下は
            For key As UnitIndex = ui + 1 To _selectCount

                _selectList(key) = Nothing
                _picts(key).Image = Nothing

                ' Only the slot right after the changed one is enabled; slots further down wait
                ' until that one is chosen.
                If key <> ui + 1 Then
                    _combos(key).Items.Clear()
                    _combos(key).Enabled = False
                Else
                    _combos(key).Items.Clear()
                    _combos(key).Enabled = True

                    '選択分と同じか低いポテンシャルのものをコンボの選択肢とする( UI1は除外)
                    Dim hp As Decimal = ou.CapacityCode
                    ' Later units may not exceed the one before, so each combination is offered in
                    ' only one order. For example, after 10 HP the next combo offers 10 HP and
                    ' smaller units.
                    For Each od As KeyValuePair(Of String, FixedOutdoorUnit) In _ouList
                        If od.Value.CapacityCode <= hp Then
                            _combos(key).Items.Add(od.Key)
                        End If
                    Next

                End If

            Next

        End If

        'データ・有効▪無効の確認
        CombiCheck()

    End Sub

    '' <summary>
    '' データ・有効▪無効の確認
    '' </summary>
    Private Sub CombiCheck()

        'モデル名と個数を確認する
        Dim combiName As String = ""
        ' CombiCheck sums the capacities of the filled slots and compares them with the chosen HP.
        ' Slots with no selection or with the "none" item count as empty.
        Dim inputHp As Decimal = CDec(_hpCombo.SelectedItem)
        Dim outputHp As Decimal = 0
        Dim count As Integer = 0
        Dim hpText As String = "HP"

        For i As UnitIndex = UnitIndex.IU1 To _selectCount
            '機種が選ばれていて
            If _combos(i).SelectedItem Is Nothing Then Continue For
            '「なし」でない
            If _combos(i).SelectedItem = _noItem Then Continue For
            Dim od As FixedOutdoorUnit = _ouList(_combos(i).SelectedItem.ToString())
            Dim score As String = ""
            ' The first slot gets no "+", so the parts read for example "8HP+8HP".
            If i <> UnitIndex.IU1 Then
                score = "+"
            End If
            score += od.CapacityCode.ToString() + hpText

            outputHp += od.CapacityCode
            combiName += score
            count += 1

        Next

        ' The total is placed in front last, because it is known only after the loop: 8 and 8 give
        ' "16HP(8HP+8HP)".
        combiName += ")"
        combiName = outputHp.ToString() + hpText + "(" + combiName

        '全ての室外機が選ばれていなければ○○
        If _selectCount = UnitIndex.OU OrElse count = 0 Then
            ' With no count chosen or no slot filled, the name is cleared, so ModelName returns an
            ' empty string.
            _okBtn.Enabled = False
            _modelText.BackColor = SystemColors.Control
            _modelText.Text = ""
            Exit Sub
        Else
            _modelText.Text = combiName
        End If

        ' OK is enabled only when every slot up to the chosen count is filled and the capacities
        ' add up exactly to the chosen HP.
        If count = _selectCount AndAlso outputHp = inputHp Then
            _modelText.BackColor = Color.White
            _modelText.ForeColor = Color.Black
            _okBtn.Enabled = True
            _remaining_Label.Visible = False
        Else
            _modelText.BackColor = Color.Red
            _modelText.ForeColor = Color.White
            _okBtn.Enabled = False
            _remaining_Label.Visible = True
            Dim msg As String = getString("D0019F0099")
            ' The label shows the chosen HP minus the sum. For example, 16 HP with one 8 HP unit
            ' shows 8. If the units exceed the total, as with 10 and 10 for 12 HP, it shows -8.
            msg = (inputHp - outputHp).ToString() + " " + msg
            _remaining_Label.Text = msg
            ' The sum can match while a slot is still empty, for example 8 + 8 for 16 HP with
            ' three units. Then the label is hidden but OK stays disabled.
            If inputHp - outputHp = 0 Then
                _remaining_Label.Visible = False
            End If
        End If

    End Sub

    ''=========================================================================================
    '' <summary>
    '' 「OK」ボタンイベント
    '' </summary>
    ''=========================================================================================
    Private Sub _okBtn_Click(sender As System.Object, e As System.EventArgs) Handles _okBtn.Click

        ' OK is enabled only by CombiCheck, so an OK result means a complete selection with an
        ' exact HP total.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''=========================================================================================
    '' <summary>
    '' 「キャンセル」ボタンイベント
    '' </summary>
    ''=========================================================================================
    Private Sub _cancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles _cancelBtn.Click

        ' Cancel leaves the selection fields as they are; the caller tells the outcome apart by
        ' DialogResult.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

#End Region

#Region "プロパティ"

    '' <summary>
    '' 選択対象の生成元に提供するモデル名
    '' </summary>
    Public ReadOnly Property ModelName As String
        Get
            ' The combined name built by CombiCheck, for example "16HP(8HP+8HP)", or an empty
            ' string when nothing is filled.
            Return _modelText.Text
        End Get
    End Property

    '' <summary>
    '' 選択された室外機の辞書
    '' </summary>
    Public ReadOnly Property SelectOuList As SortedDictionary(Of UnitIndex, FixedOutdoorUnit)
        Get
            ' The field itself is returned, with all five keys; slots beyond the chosen count hold
            ' Nothing.
            Return _selectList
        End Get
    End Property

    '' <summary>
    '' 読み込んだデータと異なるデータを選択したのかどうか
    '' </summary>
    Public ReadOnly Property DataChanged As Boolean
        Get
            ' The rebuilt name is compared with the model name stored when an existing free
            ' combination was restored. With no restore that name is empty, so any shown
            ' combination counts as changed.
            Return ModelName <> _loadedModelName
        End Get
    End Property

#End Region

End Class
