''' <summary>
''' Edits one Ventilator. Combos for room, type, model, fan speed, two remotes and a schedule timer
''' are filled from FixedDatas and the active system. LoadData copies the unit into them, and
''' SaveData writes them back once OK passes isGroupCheck. A type rebuilds the models; a model
''' rebuilds the fan speeds, both remote lists, the picture and the accessory grid; the first remote
''' limits the second. The group radios and group combo read other members from IndoorUnitGroups,
''' and Boolean flags record what they found so SaveData and OK know where the second remote
''' belongs. _dataLoading and _disableEventGroupChangeControl skip parts of the handlers while
''' LoadData sets the controls.
''' </summary>
Public Class VentilatorProperty

#Region "Private Member(全熱交換ユニットプロパティ)"

    ''' <summary>
    ''' Text of the first "none" row in the room and remote combos. The literal is only an initial
    ''' value: the constructor replaces it with looked-up text before any combo is built. LoadData,
    ''' RefreshPicture and the remote handlers compare against whatever value it holds at that
    ''' point.
    ''' </summary>
    Private _itemNone As String = "- none -"
    ''' <summary>基本となる視形インターフェイス</summary>
    Private _root As IDialogArgs = Nothing
    ''' <summary>現在アクティブな配管系統</summary>
    Private _ts As TubingSystem = Nothing
    ''' <summary>編集対象ユニット</summary>
    Private _tarGetUnit As Ventilator = Nothing
    ''' <summary>入力可不可扱い</summary>
    Private _readOnly As Boolean = False
    ''' <summary>システム区分リスト</summary>
    Private _sysDivList As List(Of Integer)
    ''' <summary>部屋μリスト</summary>
    Private _roomList As Dictionary(Of String, Room)
    ''' <summary>プロダクト区分μリスト</summary>
    Private _typeList As Dictionary(Of String, FixedVentilatorDivision)
    ''' <summary>型式μリスト（プロダクト区分のすべて）</summary>
    Private _modelList As Dictionary(Of String, FixedVentilator)
    ''' <summary>1台目リモコンμリスト</summary>
    Private _1stRmList As Dictionary(Of String, FixedRemoteController)
    ''' <summary>2台目リモコンμリスト</summary>
    Private _2ndRmList As Dictionary(Of String, FixedRemoteController)
    ''' <summary>タイマーコントローラーμリスト</summary>
    Private _timerList As Dictionary(Of String, FixedCentralController)
    ''' <summary>内部で持つ案件を保持しておく</summary>
    Private _tempFanCoef As FanSpeedcoefficient = Nothing

    '変更履歴プロパティ
    Private _nodeStyle As C1.Win.C1FlexGrid.CellStyle = Nothing

    '単位処理
    Private _unitSet As UnitSetting = Nothing

    ''' <summary>
    ''' Group name held at construction, set only when the unit was a header, otherwise empty.
    ''' SaveData treats a non-empty value as "this unit headed a group" and resets and removes that
    ''' group when the unit leaves or renames it. The follower group list also leaves this name out.
    ''' </summary>
    Private _groupNameBack As String = ""

    ' #5295
    ' Save処理での更新用に、保持していた変数を使用
    Private _groupControlBack As GlobalModule.GroupControlStats = GlobalModule.GroupControlStats.Individual

    ' #5295 弊社不具合対応
    Private _followerNameBack As String = ""
#End Region

    ' 2015/09/10 2台目のリモコンが選択された場合の処理
    Private _followerRemoconSelect As Boolean = False

#Region "定数"

    ' 同じサイズにするため、適当なフォントを用意
    Private _fnt As Font = New Font("Arial", 8, FontStyle.Regular)

    ' リモコンComboの幅を定数化
    Private Const _remoteComboWidth As Integer = 329
#End Region

#Region "Smart型を追加した事で、それにより追加"

    ''' <summary>
    ''' Set by the group combo lookup when the chosen group's header carries two remotes. In
    ''' SaveData a follower then stores no second remote of its own, unless the group was changed to
    ''' one lacking a first or second remote.
    ''' </summary>
    Private _useHeaderRm2nd As Boolean = False
    ' Headerユニットでリモコンを２台利用していて追加済み
    Private _useGroupRm2nd As Boolean = False
    ' グループユニットが２台めの追加済み

    '#6751 より追加
    ' グループの変更によるリモコン変更使用時に使う保存変数
    ' コンストラクタで現在選択されているグループ名を設定。Headerの変更時に抜ける処理が入っているので可能
    Private _disableEventGroupChangeControl As Boolean = False
    ''' <summary>
    ''' Marks that the second remote of the group this unit headed was changed, either by a
    ''' first-remote commit or by a radio change while the original group name was shown. SaveData
    ''' then stores the second remote even when another unit supplies one, and the OK handler may
    ''' clear the remotes of that group's followers.
    ''' </summary>
    Private _changeHeadRm2nd As Boolean = False
    ''' <summary>
    ''' Group name the unit had at construction, whatever its control state. Unlike _groupNameBack
    ''' it is kept for followers too. checkGroupRcCondition and the OK handler compare against it,
    ''' and the OK handler uses it to find the followers whose remotes it clears.
    ''' </summary>
    Private _changeHeadRm2ndGroupName As String = ""
    ' グループの変更によるリモコン変更のチェック
    Private _changeFirstGroup As Boolean = False
    ' グループの変更により２台目のリモコンをつかっているがリセットされる
    Private _changeGroupUseRm2nd As Boolean = False
    ''' <summary>
    ''' This field, the next one, _changeFirstGroup and _changeGroupUseRm2nd are rewritten by
    ''' checkGroupRcCondition after every group combo change. _changeFirstGroup is set whenever a
    ''' group is chosen; with none chosen, only if the unit had a group name at construction.
    ''' _changeGroupUseRm2nd says the chosen group has both a first and a second remote.
    ''' </summary>
    Private _changeGroupRm2ndHeader As Boolean = False
    Private _changeGroupRm2ndFollowrer As Object = False

    '2023/07/06 #6105 データ読み込み時であるかを示すフラグ（データ読み込み時とデータを操作する事を出来るだけ区分）
    Private _dataLoading As Boolean = False

#End Region

#Region "Public Method"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">呼び出し元</param>
    ''' <param name="unitList">編集対象が乗ったリスト</param>
    ''' <remarks>一つのアイテムのみOK</remarks>
    Public Sub New(ByVal root As IDialogArgs, ByVal unitList As List(Of Ventilator), Optional ByVal isWiringCall As Boolean = False)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' Must run before any combo is filled, because every "none" row and every later comparison
        ' with _itemNone uses this value.
        _itemNone = getString("D0020F0101")

        '画面の初期化処理
        initializeWindow(Me)

        'アイテムが０ならキャンセルで強制終了
        If unitList.Count = 0 Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
        ' Kept for the child dialogs opened from the group-info, accessory and room buttons.
        _root = root
        ' The dialog works on the active document the base constructor took from root.
        CurrentDocument = _adoc
        ' Captured once. isGroupCheck limits its indoor header search to _ts.Key, even if the
        ' document's active system changes while the dialog is open.
        _ts = CurrentDocument.ActiveSystem
        _unitSet = CurrentDocument.UnitSetting
        '系統区分をリストにしておく
        _sysDivList = New List(Of Integer)()
        If CurrentDocument IsNot Nothing Then
            ' Adds the SystemDivision key of each tubing system that has one. Systems without a
            ' division add nothing, so the list can be shorter than TubingSystems.
            For Each sy As TubingSystem In CurrentDocument.TubingSystems
                If sy.SystemDivision IsNot Nothing Then
                    _sysDivList.Add(sy.SystemDivision.Key)
                End If
            Next
        End If
        ' Only the first unit is loaded and saved. Further entries only switch the dialog to
        ' read-only below.
        _tarGetUnit = unitList(0)
        ' These snapshots are taken before any control is touched. The radio and group handlers
        ' fired during LoadData read them, and SaveData compares the final choices with them.
        If unitList(0).GroupControl = GlobalModule.GroupControlStats.Header Then
            _groupNameBack = unitList(0).GroupName
        End If
        _groupControlBack = unitList(0).GroupControl

        ' Taken for every control state, unlike _groupNameBack and _followerNameBack, so the name
        ' is kept here even for an individual unit.
        _changeHeadRm2ndGroupName = unitList(0).GroupName

        'グループの処理
        If unitList(0).GroupControl = GlobalModule.GroupControlStats.Follwer Then
            _followerNameBack = unitList(0).GroupName
        Else
            _followerNameBack = String.Empty
        End If

        'エントリの数によって入力制限するか？
        _readOnly = unitList.Count > 1

        'ファンスピード係数のコピー
        _tempFanCoef = New FanSpeedcoefficient(Nothing)
        ' CopyFanCoef fills the new object value by value. Only SaveData copies it back into
        ' FanSpeedDetail, so closing with Cancel leaves the unit's coefficients as they were.
        CopyFanCoef(_tarGetUnit.FanSpeedDetail, _tempFanCoef)

        '各リストの作成（ほどよく、基準となるもののみのリスト）
        _roomList = New Dictionary(Of String, Room)()
        ' Each dictionary maps the text shown in a combo to the object it stands for. The Refresh
        ' methods rebuild a dictionary together with its combo items, and the GetSelect functions
        ' look the current selection up in it.
        _typeList = New Dictionary(Of String, FixedVentilatorDivision)()
        _modelList = New Dictionary(Of String, FixedVentilator)()
        _1stRmList = New Dictionary(Of String, FixedRemoteController)()
        _2ndRmList = New Dictionary(Of String, FixedRemoteController)()
        _timerList = New Dictionary(Of String, FixedCentralController)()

        'コンボボックスに対して選択肢を設定しておく
        '最初アクセサリーグリッドの作成
        initializeAccGrid()

        ' The remote combo columns must be laid out before Refresh1stRemoteCombo and
        ' Refresh2ndRemoteCombo add semicolon-separated rows to them.
        Call initRmHeaderCombo()
        Call initRmFollowerCombo()
        ' Disables every top-level group box when more than one unit was passed in.
        SetEnableState()

        '部屋
        RefreshRoomCombo()

        'ファン
        RefreshFanCombo()

        'タイプ
        RefreshTypeCombo()

        ' The elevation group is hidden. LoadData still fills the numeric box, and SaveData still
        ' writes its value back to the unit.
        _elevationGroupBox.Visible = False
        AddHandler _elevationNumeric.Leave, AddressOf NumericUD_Leave

        'エントリの内容を表示する
        LoadData()

    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Configures the accessory grid once. The tree is drawn in the Model column, node rows merge
    ''' across columns, and _nodeStyle is the style RefreshAccGrid gives each category header row.
    ''' </summary>
    Private Sub initializeAccGrid()

        HighDpiInitialize.InitFlexGrid(_accGrid)

        _accGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes
        _accGrid.Tree.Column = 1
        _accGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
        _accGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

        _nodeStyle = _accGrid.Styles.Add("noderow")
        _nodeStyle.BackColor = Color.AliceBlue
        _nodeStyle.ForeColor = Color.Blue

        ' Column numbers come from AccCols, which starts at 1, so column 0 gets no caption here.
        _accGrid.Cols(AccCols.Model).Caption = getString("D0050F0010")
        _accGrid.Cols(AccCols.Descript).Caption = getString("D0050F0009")
        _accGrid.Cols(AccCols.Qty).Caption = getString("D0050F0011")

        Call GlobalModule.SetC1FlexGridEllipsisCharacter(_accGrid)

    End Sub

    ''' <summary>
    ''' Copies fifteen values, five speed levels for each of Cool, Sensible and Heat, into an
    ''' existing target. The target is changed in place and must not be Nothing. The constructor
    ''' uses it from unit to copy, and SaveData uses it from copy to unit.
    ''' </summary>
    Private Sub CopyFanCoef(ByVal refItem As FanSpeedcoefficient, ByRef target As FanSpeedcoefficient)

        With target
            .Cool.High = refItem.Cool.High
            .Sensible.High = refItem.Sensible.High
            .Heat.High = refItem.Heat.High

            .Cool.MidPlus = refItem.Cool.MidPlus
            .Sensible.MidPlus = refItem.Sensible.MidPlus
            .Heat.MidPlus = refItem.Heat.MidPlus

            .Cool.Middle = refItem.Cool.Middle
            .Sensible.Middle = refItem.Sensible.Middle
            .Heat.Middle = refItem.Heat.Middle

            .Cool.LowPlus = refItem.Cool.LowPlus
            .Sensible.LowPlus = refItem.Sensible.LowPlus
            .Heat.LowPlus = refItem.Heat.LowPlus

            .Cool.Low = refItem.Cool.Low
            .Sensible.Low = refItem.Sensible.Low
            .Heat.Low = refItem.Heat.Low
        End With
    End Sub

    Private Sub SetEnableState()
        ' Walks only the form's direct children, so only top-level group boxes follow _readOnly;
        ' controls placed directly on the form stay as they are.
        For Each ctrl As Control In Controls
            If TypeOf ctrl Is GroupBox Then
                ctrl.Enabled = Not _readOnly
            End If
        Next
    End Sub

    Private Sub initRmHeaderCombo()

        ' The four columns match the four semicolon-separated fields Refresh1stRemoteCombo adds
        ' per row: model number, name, max count and the schedule-timer flag. Widths are logical
        ' pixels scaled for the screen DPI, 573 in total before scaling.
        With _rmHeaderC1Combo

            .ColumnCaptionHeight = HighDpiInitialize.GetEnvDpiPixel(.ColumnCaptionHeight)
            .DropDownWidth = HighDpiInitialize.GetEnvDpiPixel(.DropDownWidth)
            .Splits(0).DisplayColumns(0).Width = HighDpiInitialize.GetEnvDpiPixel(120)
            .Splits(0).DisplayColumns(1).Width = HighDpiInitialize.GetEnvDpiPixel(220)
            .Splits(0).DisplayColumns(2).Width = HighDpiInitialize.GetEnvDpiPixel(100)
            .Splits(0).DisplayColumns(3).Width = HighDpiInitialize.GetEnvDpiPixel(133)

            .Splits(0).DisplayColumns(0).Style.Trimming = StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(1).Style.Trimming = StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(2).Style.Trimming = StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(3).Style.Trimming = StringTrimming.EllipsisCharacter

            .Splits(0).DisplayColumns(0).Style.Font = _fnt
            .Splits(0).DisplayColumns(1).Style.Font = _fnt
            .Splits(0).DisplayColumns(2).Style.Font = _fnt
            .Splits(0).DisplayColumns(3).Style.Font = _fnt

            .Splits(0).DisplayColumns(0).DataColumn.Caption = getString("D0001F0219")
            .Splits(0).DisplayColumns(1).DataColumn.Caption = getString("D0025F0018")
            .Splits(0).DisplayColumns(2).DataColumn.Caption = getString("D0020F0112")
            .Splits(0).DisplayColumns(3).DataColumn.Caption = getString("D0020F0113")

            ' Every style of the combo gets the same font as the columns, so rows and captions
            ' measure alike.
            For Each ocb As C1.Win.C1List.Style In .Styles
                ocb.Font = _fnt
            Next

            .CellTips = C1.Win.C1List.CellTipEnum.Floating

            ' Called after the columns are configured, so the layout set above is kept when rows
            ' are added.
            .HoldFields()

        End With

    End Sub

    Private Sub initRmFollowerCombo()

        ' Same layout as the header combo without the fourth column, because Refresh2ndRemoteCombo
        ' adds only model number, name and max count. The widths total 440 logical pixels before
        ' scaling.
        With _rmFollwerC1Combo

            .ColumnCaptionHeight = HighDpiInitialize.GetEnvDpiPixel(.ColumnCaptionHeight)
            .DropDownWidth = HighDpiInitialize.GetEnvDpiPixel(.DropDownWidth)
            .Splits(0).DisplayColumns(0).Width = HighDpiInitialize.GetEnvDpiPixel(120)
            .Splits(0).DisplayColumns(1).Width = HighDpiInitialize.GetEnvDpiPixel(220)
            .Splits(0).DisplayColumns(2).Width = HighDpiInitialize.GetEnvDpiPixel(100)

            .Splits(0).DisplayColumns(0).Style.Trimming = StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(1).Style.Trimming = StringTrimming.EllipsisCharacter
            .Splits(0).DisplayColumns(2).Style.Trimming = StringTrimming.EllipsisCharacter

            .Splits(0).DisplayColumns(0).Style.Font = _fnt
            .Splits(0).DisplayColumns(1).Style.Font = _fnt
            .Splits(0).DisplayColumns(2).Style.Font = _fnt

            .Splits(0).DisplayColumns(0).DataColumn.Caption = getString("D0001F0219")
            .Splits(0).DisplayColumns(1).DataColumn.Caption = getString("D0025F0018")
            .Splits(0).DisplayColumns(2).DataColumn.Caption = getString("D0020F0112")

            For Each ocb As C1.Win.C1List.Style In .Styles
                ocb.Font = _fnt
            Next

            .CellTips = C1.Win.C1List.CellTipEnum.Floating

            .HoldFields()

        End With

    End Sub

    Private Sub RefreshRoomCombo()

        ' 項目初期化
        _roomComboBox.Items.Clear()
        ' 底面に「なし」を挿入しておく
        _roomComboBox.Items.Add(_itemNone)
        '選択ユニットの静音区分をキーにして 部屋の数だけ列を構築する
        ' 再構築の場合は一度クリア
        _roomList.Clear()
        ' Room names are both the combo text and the dictionary key, so they must be unique within
        ' the active system; Dictionary.Add throws on a repeated name.
        For Each rm As Room In CurrentDocument.ActiveSystem.Rooms
            _roomComboBox.Items.Add(rm.RoomName)
            _roomList.Add(rm.RoomName, rm)
        Next
        Me.SetComboBoxEnabled(_roomComboBox, True)

    End Sub

    Private Sub RefreshTypeCombo()

        '選択ユニットの静音区分をキーにして 部屋の数だけ列を構築する
        _typeComboBox.Items.Clear()
        ' 再構築の場合は一度クリア
        _typeList.Clear()
        'FCUの分類でリストを作る

        For Each item As FixedVentilatorDivision In FixedDatas.VentilatorDivisions
            ' A division is offered only if it is not hidden and at least one non-hidden
            ' ventilator of that division lists the document's second region. For example, a
            ' division whose only model is hidden, or whose models list only other regions, is
            ' left out.
            If item.HideFlag = False Then
                Dim _isFind As Boolean = False
                For Each unit As FixedVentilator In FixedDatas.Ventilators
                    If unit.HideFlag = False Then
                        If unit.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) Then
                            If unit.DivisionKey = item.Key Then
                                _isFind = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If _isFind = True Then
                    ' Type names key _typeList, so they must be unique among the offered
                    ' divisions.
                    _typeComboBox.Items.Add(item.TypeName)
                    _typeList.Add(item.TypeName, item)
                End If
            End If
        Next
        ' The combo is enabled even when no division qualified, which leaves an empty list.
        Me.SetComboBoxEnabled(_typeComboBox, True)

    End Sub

    Private Sub RefreshModelCombo()

        '選択ユニットのタイプをキーにしてモデルをリスト
        _modelComboBox.Items.Clear()
        _modelList.Clear()
        Dim _selectedType As FixedVentilatorDivision
        'タイプリストから選択されているタイプデータを取得して操作
        If _typeComboBox.SelectedItem IsNot Nothing Then
            _selectedType = Nothing
            ' The selected text always comes from _typeList keys, so the lookup finds an entry.
            ' With no type selected, the model list stays empty but is still enabled.
            _selectedType = _typeList(CStr(_typeComboBox.SelectedItem))
            If _selectedType IsNot Nothing Then
                'モデルリストの項目追加
                For Each item As FixedVentilator In FixedDatas.Ventilators
                    If item.HideFlag = False Then
                        If item.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) Then
                            If item.DivisionKey = _selectedType.Key Then
                                _modelComboBox.Items.Add(item.ModelName)
                                _modelList.Add(item.ModelName, item)
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Me.SetComboBoxEnabled(_modelComboBox, True)

    End Sub

    Private Sub RefreshFanCombo()

        '選択ユニットの風量とをキーにしてモデルをリスト
        _fanSpeedComboBox.Items.Clear()
        ' GetSelectModel reads the model combo, so this must run after a model is chosen. During
        ' the constructor no model exists yet, so the fan combo starts disabled.
        Dim _selectModel As FixedVentilator = Me.GetSelectModel()
        If _selectModel IsNot Nothing Then
            Me.SetComboBoxEnabled(_fanSpeedComboBox, True)
            ' Only 2-, 3- and 5-speed models get entries; any other count leaves the combo enabled
            ' but empty. Items are FanSpeeds values displayed through fanCmbo_Format. Example: a
            ' 3-speed model lists High, Medium and Low in that order.
            If _selectModel.FanSpeeds = 2 Then
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.High)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.Low)
            ElseIf _selectModel.FanSpeeds = 3 Then
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.High)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.Medium)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.Low)
            ElseIf _selectModel.FanSpeeds = 5 Then
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.High)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.MediumPlus)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.Medium)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.LowPlus)
                _fanSpeedComboBox.Items.Add(GlobalModule.FanSpeeds.Low)
            End If
        Else
            Me.SetComboBoxEnabled(_fanSpeedComboBox, False)
        End If

    End Sub

    Private Sub Refresh1stRemoteCombo()

        ' 項目初期化
        _1stRmList.Clear()
        ' The none row added next carries four fields to fill all four columns.
        ' SetComboBoxFirstItem and the handlers rely on it being row 0.
        _rmHeaderC1Combo.ClearItems()

        ''構築するリストは選択＞指定されるコントローラー、コンビ対象制御対象外、コンビ対象所得オプション排除

        ''「なし」項目追加
        _rmHeaderC1Combo.AddItem(_itemNone & ";" & _itemNone & ";;")

        ''コンビ判定用の情報を調べる
        Dim _targetProduct As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None
        ' Product and region stay None when no document or system is available, and the cycle
        ' stays none for every check in this method.
        Dim _targetSecondRegion As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None
        Dim _targetCycle As CycleKeys = CycleKeys.none
        If CurrentDocument IsNot Nothing Then
            _targetSecondRegion = CurrentDocument.Properties.SecondRegion
            If CurrentDocument.ActiveSystem IsNot Nothing Then
                _targetProduct = CurrentDocument.ActiveSystem.Product
            End If
        End If

        'アイテムの表示
        Dim _ventilator As FixedVentilator = Me.GetSelectModel
        ' Becomes True once any offered remote supports a schedule timer; only then is the timer
        ' list below filled.
        Dim _sdTimerList As Boolean = False

        If _ventilator IsNot Nothing Then
            For Each rm As FixedRemoteController In FixedDatas.RemoteControllers
                ' A remote is offered only if three checks pass: CheckCombined accepts the product
                ' and region, none of the unit's current accessories appears in the remote's
                ' NotCombiOptions, and the selected model's RemoteControllers contains its key.
                Dim _isOk As Boolean = rm.CheckCombined(_targetProduct, _targetSecondRegion, _targetCycle, False)
                If _isOk Then
                    For Each opt As FixedIndoorUnit_Option In _tarGetUnit.Accessories
                        If rm.NotCombiOptions.ContainsKey(opt.Key) Then
                            _isOk = False
                            Exit For
                        End If
                    Next
                End If
                If _isOk Then
                    ' Both branches run the same test. When the model lists no remotes,
                    ' ContainsKey never matches, so only the none row is left.
                    If _ventilator.RemoteControllers.Count > 0 Then
                        '2台目のリモコン取得 2018/11/26
                        If _ventilator.RemoteControllers.ContainsKey(rm.Key) Then
                            ' Keyed by model number, which is also the first column and so the
                            ' combo's Text after a pick; GetSelect1stRm looks that Text up here.
                            _1stRmList.Add(rm.ModelNumber, rm)
                            If rm.ScheduleTimerSupport Then
                                _sdTimerList = True
                            End If
                            ' Example row: a remote with max count 2 and timer support gives its
                            ' model number, its name, "2" and "Yes" separated by semicolons.
                            ' Without timer support the last field stays empty.
                            Dim str As String = rm.ModelNumber & ";"
                            str += rm.Name & ";"
                            str += rm.Maxcount.ToString & ";"
                            If rm.ScheduleTimerSupport Then
                                str += "Yes"
                            End If
                            _rmHeaderC1Combo.AddItem(str)
                        End If
                    Else
                        If _ventilator.RemoteControllers.ContainsKey(rm.Key) Then
                            _1stRmList.Add(rm.ModelNumber, rm)
                            If rm.ScheduleTimerSupport Then
                                _sdTimerList = True
                            End If
                            Dim str As String = rm.ModelNumber & ";"
                            str += rm.Name & ";"
                            str += rm.Maxcount.ToString & ";"
                            If rm.ScheduleTimerSupport Then
                                str += "Yes"
                            End If
                            _rmHeaderC1Combo.AddItem(str)
                        End If
                    End If

                End If
            Next
        End If

        'スケジュールタイマー更新
        _scheduleComboBox.Items.Clear()
        ' The timer list is rebuilt together with the remote list, so no timer is offered when no
        ' listed remote supports one.
        _timerList.Clear()

        If _sdTimerList Then
            For Each tm As FixedCentralController In FixedDatas.CentralControllers
                If tm.HideFlag = False Then
                    If tm.IsScheduleTimer Then
                        ' Timers are filtered by product and region here, unlike the check-box
                        ' handler, which lists every visible schedule timer.
                        If tm.CheckCombined(_targetProduct, _targetSecondRegion, False) Then
                            _scheduleComboBox.Items.Add(tm.ModelNumber)
                            _timerList.Add(tm.ModelNumber, tm)
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub Refresh2ndRemoteCombo()

        ' 項目初期化
        _2ndRmList.Clear()
        ' The none row added next has three fields for the three columns.
        _rmFollwerC1Combo.ClearItems()

        ''構築するリストは選択＞指定されるコントローラー、コンビ対象制御対象外、コンビ対象所得オプション排除

        ''「なし」項目追加
        _rmFollwerC1Combo.AddItem(_itemNone & ";;")

        ''コンビ判定用の情報を調べる
        Dim _targetProduct As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None
        Dim _targetSecondRegion As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None
        Dim _targetCycle As CycleKeys = CycleKeys.none
        If CurrentDocument IsNot Nothing Then
            _targetSecondRegion = CurrentDocument.Properties.SecondRegion
            If CurrentDocument.ActiveSystem IsNot Nothing Then
                _targetProduct = CurrentDocument.ActiveSystem.Product
            End If
        End If

        'アイテムの表示
        Dim _ventilator As FixedVentilator = Me.GetSelectModel
        '2018/11/26 Comboは常に更新。選択により１台目のリモコンを決定で流れを変更
        If _ventilator IsNot Nothing Then
            ' Enabled first; the branches below disable it again when no first remote can be found
            ' or the group already supplies a second one.
            Me.SetC1ComboEnabled(_rmFollwerC1Combo, True)

            '#6967
            ' Init化しているので、初めに取得して、１台目のリモコンを取得する。
            ' フォローや普通のリモコンも考慮する必要が……
            '2024/10/29
            Dim _1stRemocon As FixedRemoteController = Me.GetSelect1stRm()
            Dim _2ndRemocon As FixedRemoteController = Nothing
            If _1stRemocon Is Nothing Then
                If _followerRadio.Checked Then

                    Dim _groupName As String = _groupComboBox.Text
                    Dim _indoors As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupName, -1)
                    For Each _unit As IndoorUnit In _indoors
                        ' A header indoor unit gives the first remote and, if it has two, the
                        ' second. A follower indoor unit gives its own single remote as the
                        ' second. A later unit can overwrite an earlier one's result until both
                        ' are known.
                        If _unit.GroupControl = GroupControlStats.Header Then
                            If _unit.RemoteControllers.Count >= 1 Then
                                _1stRemocon = _unit.RemoteControllers.Item(0)
                                If _unit.RemoteControllers.Count >= 2 Then
                                    _2ndRemocon = _unit.RemoteControllers.Item(1)
                                End If
                            End If
                        ElseIf _unit.GroupControl = GroupControlStats.Follwer Then
                            If _unit.RemoteControllers.Count >= 1 Then
                                _2ndRemocon = _unit.RemoteControllers.Item(0)
                            End If
                        End If
                        If _1stRemocon IsNot Nothing AndAlso _2ndRemocon IsNot Nothing Then
                            Exit For
                        End If
                    Next

                    If _1stRemocon Is Nothing OrElse _2ndRemocon Is Nothing Then
                        ' FlexAir inner units only fill what is still missing. The first remote
                        ' must come from a header; the second can come from any inner unit that
                        ' has one.
                        Dim _flexairs As List(Of IndoorUnit.FlexAirUnit) = CurrentDocument.IndoorUnitGroups.GetFlexAirInnerUnits(_groupName, -1)
                        For Each _unit As IndoorUnit.FlexAirUnit In _flexairs
                            If _1stRemocon Is Nothing AndAlso _unit.GroupState = GroupControlStats.Header Then
                                If _unit.Remocon1st IsNot Nothing Then
                                    _1stRemocon = _unit.Remocon1st
                                End If
                            End If
                            If _2ndRemocon Is Nothing Then
                                If _unit.Remocon2nd IsNot Nothing Then
                                    _2ndRemocon = _unit.Remocon2nd
                                End If
                            End If
                            If _1stRemocon IsNot Nothing AndAlso _2ndRemocon IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    End If
                    If _1stRemocon Is Nothing OrElse _2ndRemocon Is Nothing Then
                        ' Ventilators are searched last with the same rule. The unit being edited
                        ' is among them if it already belongs to the group.
                        Dim _vents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupName, -1)
                        For Each _vent As Ventilator In _vents
                            If _1stRemocon Is Nothing AndAlso _vent.GroupControl = GroupControlStats.Header Then
                                If _vent.RemoteControllers.Count >= 1 Then
                                    _1stRemocon = _vent.RemoteControllers.Item(0)
                                    If _2ndRemocon Is Nothing AndAlso _vent.RemoteControllers.Count >= 2 Then
                                        _2ndRemocon = _vent.RemoteControllers.Item(1)
                                    End If
                                End If
                            End If
                            If _2ndRemocon Is Nothing AndAlso _vent.GroupControl = GroupControlStats.Follwer Then
                                If _vent.RemoteControllers.Count >= 1 Then
                                    _2ndRemocon = _vent.RemoteControllers.Item(0)
                                End If
                            End If
                            If _1stRemocon IsNot Nothing AndAlso _2ndRemocon IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    End If
                End If

            End If

            ' With a first remote known, a catalogue remote is offered if all of these hold:
            ' CheckCombined accepts it, the first remote does not list it in NotCombiRemocons, no
            ' current accessory excludes it, it is not HeaderOnly, and the selected model lists
            ' it.
            If _1stRemocon IsNot Nothing Then
                For Each rm As FixedRemoteController In FixedDatas.RemoteControllers

                    Dim _isOk As Boolean = rm.CheckCombined(_targetProduct, _targetSecondRegion, _targetCycle, False)
                    If _isOk Then
                        If _1stRemocon.NotCombiRemocons.ContainsKey(rm.Key) Then
                            _isOk = False
                        End If
                    End If
                    If _isOk Then
                        For Each opt As FixedIndoorUnit_Option In _tarGetUnit.Accessories
                            If rm.NotCombiOptions.ContainsKey(opt.Key) Then
                                _isOk = False
                                Exit For
                            End If
                        Next
                    End If
                    If _isOk Then

                        '2台目のリモコン追加されている
                        If _ventilator.RemoteControllers.Count > 0 Then

                            If rm.HeaderOnly = False Then

                                If _ventilator.RemoteControllers.ContainsKey(rm.Key) Then
                                    '☆変更　選択された１台目と同じリモコンを選択の場合最大４台まで設置できるため、２台のみを対象に
                                    'コンボ変更をしないように
                                    Dim _twoFlg As Boolean = False
                                    ' Repeating the first remote as the second is allowed unless
                                    ' its Maxcount is 1. Example: a first remote with Maxcount 1
                                    ' is left out of this list, while one with Maxcount 2 appears
                                    ' again as a possible second.
                                    If _1stRemocon Is rm Then
                                        If rm.Maxcount = 1 Then
                                            _twoFlg = True
                                        End If
                                    End If
                                    If _twoFlg = False Then
                                        Dim str As String = rm.ModelNumber & ";"
                                        str += rm.Name & ";"
                                        str += rm.Maxcount.ToString
                                        _rmFollwerC1Combo.AddItem(str)
                                        _2ndRmList.Add(rm.ModelNumber, rm)
                                    End If
                                End If
                            End If
                        Else
                            If rm.HeaderOnly = False Then
                                If _ventilator.RemoteControllers.ContainsKey(rm.Key) Then
                                    '☆変更　選択された１台目と同じリモコンを選択の場合最大４台まで設置できるため、２台のみを対象に
                                    'または、維持を選択されているとき
                                    'コンボ変更をしないように
                                    Dim _twoFlg As Boolean = False
                                    If _1stRemocon Is rm Then
                                        If rm.Maxcount = 1 Then
                                            _twoFlg = True
                                        End If
                                    End If

                                    If _twoFlg = False Then
                                        Dim str As String = rm.ModelNumber & ";"
                                        str += rm.Name & ";"
                                        str += rm.Maxcount.ToString
                                        _rmFollwerC1Combo.AddItem(str)
                                        _2ndRmList.Add(rm.ModelNumber, rm)
                                    End If
                                End If

                            End If
                        End If
                    End If
                Next
                ' A second remote that the group already holds is locked in, so this unit cannot
                ' choose another.
                If _2ndRemocon IsNot Nothing Then
                    Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
                End If

            Else
                Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
            End If
        Else
            Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
        End If

    End Sub

    Private Sub Refresh1stRemoteCombo_OLD()

    End Sub

    Private Sub Refresh2ndRemoteCombo_OLD()

    End Sub

    Private Sub RefreshPicture()

        _imagePictureBox.Image = Nothing
        ' The model combo holds only _modelList keys, so the lookup below finds an entry for any
        ' selection.
        If _modelComboBox.SelectedItem IsNot Nothing Then
            If _modelComboBox.SelectedItem IsNot _itemNone Then
                _imagePictureBox.Image = CurrentDocument.ImageManager.GetImage(_modelList(CStr(_modelComboBox.SelectedItem)).ImageName)
            End If
        End If
    End Sub

    Private Sub RefreshAccGrid()

        'アクセサリーグリッドの構成
        '室内機タイプ毎にアクセサリーを分ける
        'Connector = 6, 7, 8, 9, 10, 11
        'Local Operation = 3
        'Option = 4
        '機能によってアクセサリキット（セレクタスイッチ）もOption内に含める(Categoryコード12を追加) - 2018/05/10

        Dim _accessorieHead As String = "Type: "

        ' _row is the index of the last filled row. Setting Rows.Count to it keeps row 0 as the
        ' header and drops every earlier entry.
        Dim _row As Integer = 1

        ' 行数セット
        _accGrid.Rows.Count = _row

        Dim _selectModel As FixedVentilator = Me.GetSelectModel()

        If _selectModel IsNot Nothing Then

            'リストの作成
            Dim _conList As New List(Of FixedIndoorUnit_Option)
            Dim _locList As New List(Of FixedIndoorUnit_Option)
            Dim _optList As New List(Of FixedIndoorUnit_Option)
            Dim _noList As New List(Of FixedIndoorUnit_Option)

            'リスト作成時の制限項目
            Dim _product As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None
            Dim _region As GlobalModule.SecondRegionKeys = GlobalModule.SecondRegionKeys.None
            Dim _sysDiv As Integer = 0
            If CurrentDocument IsNot Nothing Then
                _region = CurrentDocument.Properties.SecondRegion
                If CurrentDocument.ActiveSystem IsNot Nothing Then
                    _product = CurrentDocument.ActiveSystem.Product
                    _sysDiv = CurrentDocument.ActiveSystem.SystemDivisionKey
                End If
            End If

            '各リストに選択対象アイテムを入れる
            For Each op As FixedIndoorUnit_Option In _tarGetUnit.Accessories

                ' Only accessories that pass CheckCombined for the current product, region and
                ' system division are sorted. The others are neither shown nor removed.
                If op.CheckCombined(_product, _region, _sysDiv, False) Then

                    ' Within these category groups, an accessory goes to its grid list if the
                    ' selected model offers it, otherwise to _noList. Categories other than 3, 4,
                    ' 6 to 11 and 12 are ignored.
                    Select Case op.CategoryKey
                        Case 6 To 11
                            'Connector
                            If _selectModel.Connector.ContainsValue(op) Then
                                _conList.Add(op)
                            Else
                                _noList.Add(op)
                            End If

                        Case 3
                            'Localops
                            If _selectModel.Localops.ContainsValue(op) Then
                                _locList.Add(op)
                            Else
                                _noList.Add(op)
                            End If

                        Case 4, 12
                            'Option及びアクセサリキットを含める
                            If _selectModel.Options.ContainsValue(op) Then
                                _optList.Add(op)
                            Else
                                _noList.Add(op)
                            End If

                    End Select

                End If

            Next

            '動作中にコレクション内部を操作しないため、リストにして一気に削除
            For Each _op As FixedIndoorUnit_Option In _noList
                ' The removal changes the unit's own Accessories immediately rather than in
                ' SaveData, so it stays in effect when the dialog is later cancelled.
                _tarGetUnit.Accessories.Remove(_op)
            Next

            'リストにアイテムがあればグリッドに表示
            If _conList.Count > 0 Then
                '項目追加
                _accGrid.Rows.Count += 1
                ' Each section writes a level-0 node row with _nodeStyle, then one row per
                ' accessory with quantity 1. Example with two connectors and one option: connector
                ' header at row 1, items at rows 2 and 3, option header at row 4, item at row 5,
                ' and Rows.Count ends at 6.
                _accGrid.Rows(_row).IsNode = True
                _accGrid.Rows(_row).Node.Level = 0
                _accGrid.Rows(_row).Style = _nodeStyle
                _accGrid(_row, AccCols.Model) = _accessorieHead & FixedDatas.CategoriesEnum(2).TypeName
                For Each con As FixedIndoorUnit_Option In _conList
                    _row += 1
                    _accGrid.Rows.Count += 1
                    _accGrid(_row, AccCols.Model) = con.ModelNumber
                    _accGrid(_row, AccCols.Descript) = con.Name
                    _accGrid(_row, AccCols.Qty) = 1
                Next
            End If

            If _locList.Count > 0 Then
                ' _row advances before a header only when an earlier section filled rows. Before
                ' that, it already points at the first free row.
                If _conList.Count > 0 Then
                    _row += 1
                End If
                'タイトル追加
                _accGrid.Rows.Count += 1
                _accGrid.Rows(_row).IsNode = True
                _accGrid.Rows(_row).Node.Level = 0
                _accGrid.Rows(_row).Style = _nodeStyle
                _accGrid(_row, AccCols.Model) = _accessorieHead & FixedDatas.CategoriesEnum(3).TypeName
                For Each lop As FixedIndoorUnit_Option In _locList
                    _row += 1
                    ' 項目追加
                    _accGrid.Rows.Count += 1
                    _accGrid(_row, AccCols.Model) = lop.ModelNumber
                    _accGrid(_row, AccCols.Descript) = lop.Name
                    _accGrid(_row, AccCols.Qty) = 1
                Next
            End If

            If _optList.Count > 0 Then
                If _conList.Count > 0 OrElse _locList.Count > 0 Then
                    _row += 1
                End If

                'タイトル追加
                _accGrid.Rows.Count += 1
                _accGrid.Rows(_row).IsNode = True
                _accGrid.Rows(_row).Node.Level = 0
                _accGrid.Rows(_row).Style = _nodeStyle
                _accGrid(_row, AccCols.Model) = _accessorieHead & FixedDatas.CategoriesEnum(4).TypeName
                For Each opt As FixedIndoorUnit_Option In _optList
                    _row += 1
                    ' 項目追加
                    _accGrid.Rows.Count += 1
                    _accGrid(_row, AccCols.Model) = opt.ModelNumber
                    _accGrid(_row, AccCols.Descript) = opt.Name
                    _accGrid(_row, AccCols.Qty) = 1
                Next
            End If

        Else
            ' model選択なしならオプションはクリア
            If _tarGetUnit IsNot Nothing Then
                ' With no model selected, every accessory is removed from the unit.
                _tarGetUnit.Accessories.Clear()
            End If
        End If


    End Sub

    Private Sub SetComboBoxEnabled(ByVal cb As ComboBox, ByVal enable As Boolean)

        ' Both branches use DropDownList, so the list can never be typed into; only Enabled
        ' follows the argument.
        If enable = True Then
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        Else
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        End If
        cb.Enabled = enable
    End Sub

    ''' <summary>
    ''' C1ComboBoxを編集不可能にする。表示としては、ComboBoxのEnableをすると、複数選択可能に!なるため。
    ''' </summary>
    ''' <param name="cb">C1ComBox</param>
    ''' <param name="enable">使用</param>
    ''' <remarks></remarks>
    Private Sub SetC1ComboEnabled(ByVal cb As C1.Win.C1List.C1Combo, ByVal enable As Boolean)

        ' The enabled state uses DropdownList, so a value can only be picked, not typed. The
        ' disabled state switches ComboStyle and VisualStyle along with Enabled.
        If enable = True Then
            cb.VisualStyle = CType(1, C1.Win.C1List.VisualStyle)
            cb.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Else
            cb.VisualStyle = CType(6, C1.Win.C1List.VisualStyle)
            cb.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownCombo
        End If
        cb.Enabled = enable

    End Sub
    ''' <summary>
    ''' ユニットデータを表示
    ''' </summary>
    ''' <remarks>各表示スペース（コンボ、テキスト、チェック）に値を出力する</remarks>
    Private Sub LoadData()
        '対象を取り出しておく
        Dim target As Ventilator = _tarGetUnit
        ' While _dataLoading is True the model handler returns at once. The type selection below
        ' therefore fills the model list without rebuilding fan, remote, picture and accessory
        ' data for a model that is about to be replaced.
        _dataLoading = True
        If target.Room Is Nothing Then
            _roomComboBox.SelectedItem = _itemNone
        Else
            _roomComboBox.SelectedItem = target.Room.RoomName
        End If
        ' Checking the header or follower radio raises groupRadio_CheckedChanged, which clears the
        ' group combo. The name written just after is cleared again below and restored only after
        ' the explicit radio-handler call.
        Select Case target.GroupControl
            Case GlobalModule.GroupControlStats.Individual
                _individualRadio.Checked = True
            Case GlobalModule.GroupControlStats.Header
                _headerRadio.Checked = True
            Case GlobalModule.GroupControlStats.Follwer
                _followerRadio.Checked = True
        End Select
        _groupComboBox.Text = target.GroupName

        ' Raises _typeComboBox_SelectedIndexChanged, which fills the model list and picks its
        ' first entry. The model handler does nothing at this point because loading is still
        ' flagged.
        _typeComboBox.SelectedItem = target.MasterDivision.TypeName

        ''グループの最初の１台が選択される「何もない」が追加された
        _groupComboBox.Text = ""
        ' Loading is switched off before the model is set, so from here on the model handler's
        ' work runs.
        _dataLoading = False

        '最初にモデルを選択すれば、ファン選択も動く
        _modelComboBox.SelectedItem = target.Master.ModelName
        '旧データの中には、同じモデル名でタイプの異なるものがあった為、コンボの選択後処理を呼び出す
        Call _modelComboBox_SelectedIndexChanged(_modelComboBox, Nothing)

        _nameTextBox.Text = target.UnitName

        '再作成
        Call RefreshFanCombo()

        ' The stored fan speed is kept if the model offers it, else the first speed is chosen.
        ' Example: Medium stored on a 2-speed model becomes High, the first item.
        If _fanSpeedComboBox.Items.Contains(target.FanSpeed) Then
            _fanSpeedComboBox.SelectedItem = target.FanSpeed
        ElseIf _fanSpeedComboBox.Items.Count > 0 Then
            _fanSpeedComboBox.SelectedIndex = 0
        End If

        'グループ関係の処理は function の追加か GroupRadioの内容を 関数化してから考慮する
        Call groupRadio_CheckedChanged(Nothing, Nothing)

        '#6751 より　追加
        '' 警告要素を含むグループ選択時の_rmHeaderC1Combo再設定メソッドを不可にする
        _disableEventGroupChangeControl = True

        'フォローの処理も考慮
        If target.GroupControl = GlobalModule.GroupControlStats.Header Then
            ' The radio handler above, called with sender Nothing, skips its follower-leaving
            ' reset and rebuilds the group list for the current radio; only then can the stored
            ' name be shown. Because _disableEventGroupChangeControl is True, the group combo
            ' handler fills the remote combos but leaves their enabling and lists untouched.
            _groupComboBox.Text = target.GroupName
        ElseIf target.GroupControl = GlobalModule.GroupControlStats.Follwer Then
            ' A follower's group is selected only if the radio handler listed it. Groups without a
            ' header unit, or headed by a concealed floor-standing indoor unit, are not in the
            ' list.
            If _groupComboBox.Items.Contains(target.GroupName) Then
                _groupComboBox.SelectedItem = target.GroupName
            End If
        End If

        '' 警告要素を含むグループ選択時の_rmHeaderC1Combo再設定メソッドを可能にする
        _disableEventGroupChangeControl = False

        'リモコンが複数の場合
        If target.RemoteControllers.Count > 0 Then
            '1台目
            If target.GroupControl = GlobalModule.GroupControlStats.Header OrElse target.GroupControl = GlobalModule.GroupControlStats.Individual Then
                ' A stored remote is restored only if the rebuilt list still contains it. The
                ' header handler is called directly so the second-remote list is rebuilt for this
                ' first remote before the second is restored.
                If _1stRmList.ContainsValue(target.RemoteControllers.Item(0)) Then
                    _rmHeaderC1Combo.Text = target.RemoteControllers.Item(0).ModelNumber
                    Call _headerRemoteComboBox_SelectedIndexChanged(Nothing, Nothing)
                End If

                '2台目
                If target.RemoteControllers.Count > 1 Then
                    If _2ndRmList.ContainsValue(target.RemoteControllers.Item(1)) Then
                        _rmFollwerC1Combo.Text = target.RemoteControllers.Item(1).ModelNumber
                    End If
                End If

            ElseIf target.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                ' A follower keeps a single remote, which is shown in the second combo.
                If _2ndRmList.ContainsValue(target.RemoteControllers.Item(0)) Then
                    _rmFollwerC1Combo.Text = target.RemoteControllers.Item(0).ModelNumber
                End If
            End If

        End If

        '2台目のリモコンを持つグループユニットの処理
        If _rmFollwerC1Combo.Text = _itemNone Then

            ''2台目の追加処理　グループユニットかもち、リモコンを持っている時
            '#6286 No1
            If ((target.GroupControl = GroupControlStats.Header) OrElse (target.GroupControl = GroupControlStats.Follwer)) AndAlso CurrentDocument.IndoorUnitGroups.ContaintsName(target.GroupName) Then
                ' When no second remote was restored, a group unit owning one is looked up, indoor
                ' units first, then ventilators. If that unit is a follower, its remote is shown
                ' here, the combo is locked and _useGroupRm2nd is set.
                Dim _oneUseRm2Unit As Object = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(target.GroupName, ObjectTypeKeys.室内機, -1)
                If _oneUseRm2Unit Is Nothing Then
                    '全熱交換機の処理追加 2018/10/11
                    _oneUseRm2Unit = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(target.GroupName, ObjectTypeKeys.全熱交換ユニット, -1)
                End If

                If _oneUseRm2Unit IsNot Nothing Then
                    '室内機、全熱交換機を取り出してから対象とする
                    Dim _indoor As IndoorUnit = TryCast(_oneUseRm2Unit, IndoorUnit)
                    If _indoor IsNot Nothing AndAlso _indoor.GroupControl = GroupControlStats.Follwer Then
                        _rmFollwerC1Combo.Text = _indoor.RemoteControllers.Item(0).ModelNumber
                        'コンボにてリモコン２台目は変更不可
                        Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        '2機種目の利用
                        _useGroupRm2nd = True
                    Else

                        '全熱交換の場合
                        Dim _ventil As Ventilator = TryCast(_oneUseRm2Unit, Ventilator)
                        If _ventil IsNot Nothing Then
                            If _ventil.GroupControl = GroupControlStats.Follwer Then
                                _rmFollwerC1Combo.Text = _ventil.RemoteControllers.Item(0).ModelNumber
                                'コンボにてリモコン２台目は変更不可
                                Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
                                '2機種目の利用
                                _useGroupRm2nd = True
                            End If
                        End If
                    End If

                End If

            End If
        ElseIf _useGroupRm2nd OrElse _useHeaderRm2nd OrElse ((target.GroupControl = GroupControlStats.Follwer OrElse target.RemoteControllers.Count < 2) AndAlso (target.GroupControl <> GroupControlStats.Follwer OrElse target.RemoteControllers.Count < 1)) Then
            ' Reached when a second remote is shown: the combo is also locked when the unit lacks
            ' the remotes its role needs. Example: a header with one remote gives (False or True)
            ' and (True or False), which is True, so it is locked; a follower with one remote
            ' gives True and False, which is False, so it stays editable.
            SetC1ComboEnabled(_rmFollwerC1Combo, False)
        End If

        'エレベーションの数値
        _elevationNumeric.Value = BtoDLength(target.Elevation)

        RefreshAccGrid()

        ' Without unit settings the length label keeps its designer text, and BtoDLength has
        ' returned 0 for the elevation.
        If _unitSet IsNot Nothing Then
            _lengthLabel.Text = _unitSet.GetUnitText(GlobalModule.PhysicalUnitType.Length, True)
        End If

        'リモコンの無線重複チェック
        doubleIRCheck()

        'last
        target = Nothing

    End Sub

    ''' <summary>
    ''' データセーブ
    ''' </summary>
    ''' <remarks>コントロールから値を吸い出す</remarks>
    Private Sub SaveData()

        ' Writes in a fixed order: selections and name, fan speed and coefficients, group
        ' membership, remotes, then elevation. The remote step reads the radios and the flags set
        ' by the group handlers.
        Dim target As Ventilator = _tarGetUnit

        ' GetSelectRoom returns Nothing for the none row, which clears the room.
        target.Room = GetSelectRoom()       '部屋情報参照の設定

        target.MasterDivision = GetSelectType()
        target.Master = GetSelectModel()
        target.UnitName = _nameTextBox.Text

        '#7434
        target.FanSpeed = GetSelectFanSpeed()
        ' Copies the working coefficients back into the unit's existing FanSpeedDetail object.
        CopyFanCoef(_tempFanCoef, _tarGetUnit.FanSpeedDetail)

        'グループの状態
        '変更されているか
        Dim _isGroupNameChange As Boolean = False
        ' Select Case True takes the first radio that is checked.
        Select Case True
            Case _individualRadio.Checked
                '個別運転選択
                target.GroupControl = GlobalModule.GroupControlStats.Individual
                target.GroupName = ""
                ' A non-empty _groupNameBack means the unit headed a group at construction;
                ' becoming individual dissolves that group in the block after this Select.
                If _groupNameBack <> String.Empty Then
                    ' group更新
                    _isGroupNameChange = True
                    ' 追加していたデータがあれば削除
                    ' 複数台選択なので、このタイミングだと内部のデータは削除できない "_groupNameBack"
                End If
            Case _headerRadio.Checked
                'Headerを加えれば問題ないとする
                If _groupComboBox.Text <> String.Empty AndAlso Me.isGroupCheck(True) Then
                    target.GroupControl = GlobalModule.GroupControlStats.Header
                    ' Keeping the same group name needs no further work.
                    If _groupNameBack = _groupComboBox.Text Then
                        target.GroupName = _groupComboBox.Text
                    Else
                        ' #5295
                        ' Saveの更新にて、Backの内容のデータを更新できるようにする
                        If (_groupControlBack = GlobalModule.GroupControlStats.Header) Then
                            ' 追加していたデータがあれば削除
                            ' 複数台選択なので、このタイミングだと内部のデータは削除できない "_groupNameBack"
                            ' 以下、削除処理記入
                            ' 同じグループ名を持つボックスは削除

                            ' 室内機に値を持たせる
                            Dim lunitCount As Integer = -1
                            ' The system key is read only when the unit sits in a collection with
                            ' a tubing system; otherwise lunitCount stays -1 and no indoor list is
                            ' fetched.
                            If (Not target.OwnerCollection Is Nothing) AndAlso (Not target.OwnerCollection.TubingSystem Is Nothing) Then
                                lunitCount = target.OwnerCollection.TubingSystem.Key
                            End If
                            Dim lindoors As List(Of IndoorUnit) = Nothing
                            If (Not lunitCount = -1) Then
                                ' Both member lists are read while target.GroupName still holds
                                ' the old header name, before the rename below.
                                lindoors = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(target.GroupName, lunitCount)
                            End If
                            Dim lvents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(target.GroupName, -1)

                            ' 先にデータを更新する処理を行う必要あり
                            ' 複数台選択なので、このタイミングだと内部のデータは削除できない "_groupNameBack"
                            target.GroupName = _groupComboBox.Text

                            'indoorの更新
                            Dim _systemList = New List(Of TubingSystem)
                            ' Every indoor unit of the old group in this system moves to the new
                            ' name, whatever its role. Each distinct system is collected for one
                            ' control-wire refresh.
                            For Each lindoor As IndoorUnit In lindoors
                                lindoor.GroupName = _groupComboBox.Text
                                If Not _systemList.Contains(lindoor.TubingSystem) Then
                                    _systemList.Add(lindoor.TubingSystem)
                                End If
                            Next
                            ' Only follower ventilators are renamed; the edited unit received its
                            ' new name above.
                            For Each lent As Ventilator In lvents
                                If lent.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                                    lent.GroupName = _groupComboBox.Text
                                End If
                            Next

                            'drawingの更新
                            For Each sy As TubingSystem In _systemList
                                sy.Drawing.RefreshControlWire()
                            Next

                            'グループ名の削除
                            CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)

                        Else
                            ' A unit that was a follower or individual becomes a header here. Its
                            ' central-control address is blanked and then recomputed for the new
                            ' group.
                            _tarGetUnit.GroupName = _groupComboBox.Text
                            _tarGetUnit.Address.CentralizationAddress = ""
                            'センターコントロールの番号等を初期化して再設定が必要
                            CentralControl.UpdateControllerAddress(_tarGetUnit)
                        End If
                    End If

                Else
                    target.GroupControl = GlobalModule.GroupControlStats.Individual
                    target.GroupName = ""
                End If

            Case _followerRadio.Checked
                ' A follower with no group selected falls back to individual.
                If _groupComboBox.SelectedItem Is Nothing Then
                    target.GroupControl = GlobalModule.GroupControlStats.Individual
                    target.GroupName = ""
                Else
                    target.GroupControl = GlobalModule.GroupControlStats.Follwer
                    target.GroupName = CStr(_groupComboBox.SelectedItem)
                End If
                ' A former header that becomes a follower dissolves its old group below, even when
                ' it joins another group.
                If _groupNameBack <> String.Empty Then
                    'Group更新
                    _isGroupNameChange = True

                    ' 追加していたデータがあれば削除
                    ' 複数台選択なので、このタイミングだと内部のデータは削除できない
                End If
        End Select

        'グループ名が変更されていれば、対象を纏めてそちらの値を更新する
        If _isGroupNameChange = True Then

            'HEADERのデータがlistで消されているのでBACKデータを使って処理
            CurrentDocument.IndoorUnitGroups.ResetGroupControl(_groupNameBack)

            'IndoorUnitGroupsから、対象名のデータを室内機データに移し 各データのグループ設定を更新
            Dim indoors As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupNameBack, target.OwnerCollection.TubingSystem.Key)

            'フォロワーを取り出しておく
            For Each idunit As IndoorUnit In target.OwnerCollection.TubingSystem.IndoorUnits
                ' Followers of the old group in the unit's own system are added to the list
                ' returned by the registry. A unit found in both is reset twice, which changes
                ' nothing.
                If idunit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If idunit.GroupName = (_groupNameBack) Then
                        indoors.Add(idunit)
                    End If
                End If
            Next

            ' Follower ventilators of the old group in this system become individual with no group
            ' name.
            For Each idVentilator As Ventilator In target.OwnerCollection.TubingSystem.Ventilators
                If idVentilator.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If idVentilator.GroupName = (_groupNameBack) Then
                        idVentilator.GroupName = String.Empty
                        idVentilator.GroupControl = GroupControlStats.Individual
                    End If
                End If
            Next

            '室内機のGroupNameをクリアしておく
            Dim _systemList = New List(Of TubingSystem)
            For Each lindoor As IndoorUnit In indoors
                lindoor.GroupName = String.Empty
                lindoor.GroupControl = GroupControlStats.Individual
                If Not _systemList.Contains(lindoor.TubingSystem) Then
                    _systemList.Add(lindoor.TubingSystem)
                End If
            Next

            '再描画
            'drawingの更新
            For Each sy As TubingSystem In _systemList
                sy.Drawing.RefreshControlWire()
            Next

            'グループ名の削除
            CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)

        End If

        ' Remotes are rebuilt from scratch, so any remote not added again below is dropped from
        ' the unit.
        target.RemoteControllers.Clear()

        ' Individual and header units store the first remote, then the second unless another group
        ' unit already supplies it. _changeHeadRm2nd overrides that exception when the header's
        ' second remote was changed.
        If _followerRadio.Checked = False Then
            Dim _remoteC As FixedRemoteController = Me.GetSelect1stRm()
            If _remoteC IsNot Nothing Then
                target.RemoteControllers.Add(_remoteC)
            End If

            _remoteC = Me.GetSelect2ndRm()
            If _remoteC IsNot Nothing Then
                If _useGroupRm2nd = False OrElse _changeHeadRm2nd Then
                    target.RemoteControllers.Add(_remoteC)
                End If
            End If

            ' GetSelectTimer returns Nothing when the schedule combo has no selection, which is
            ' the case after the check box is unticked and its handler clears the items.
            target.ScheduleTimer = Me.GetSelectTimer()


        Else
            ' A follower stores only the second-combo remote, and only when the group supplies no
            ' second remote, or the group was changed to one lacking a first or second remote.
            ' Example: joining a group whose header has two remotes sets _useHeaderRm2nd and
            ' _changeGroupUseRm2nd, so nothing is stored.
            Dim _remoteC As FixedRemoteController = Me.GetSelect2ndRm()
            If _remoteC IsNot Nothing Then
                If _useGroupRm2nd = False AndAlso _useHeaderRm2nd = False Then
                    target.RemoteControllers.Add(_remoteC)
                Else
                    If _changeFirstGroup And _changeGroupUseRm2nd = False Then
                        target.RemoteControllers.Add(_remoteC)
                    End If
                End If
            End If
        End If

        'Elevation
        target.Elevation = DtoBLength(_elevationNumeric.Value)

        'last
        target = Nothing

    End Sub

    ''' <summary>
    ''' ヘッダー選択でID重複していないか？
    ''' </summary>
    ''' <returns></returns>
    Private Function isGroupCheck(ByVal isOkButton As Boolean) As Boolean

        ' Only the header role is checked; individual and follower always pass.
        If _headerRadio.Checked Then

            ' VB evaluates AndAlso before OrElse. The check below therefore runs when the unit was
            ' a header under another name, or was not a header at all; re-saving a header under
            ' its own name skips it.
            Dim _newGroupName As String = _groupComboBox.Text

            '2015/07/16 #3451　修正
            If _tarGetUnit.GroupControl = GlobalModule.GroupControlStats.Header AndAlso _tarGetUnit.GroupName <> _newGroupName _
             OrElse _tarGetUnit.GroupControl <> GlobalModule.GroupControlStats.Header Then
                '                   ▲同じグループ名のヘッダを選択している時は、チェックを行わない
                '2015/07/17 #3470
                ' 同じグループ名を持つボックスは削除
                If CurrentDocument.IndoorUnitGroups.ContaintsName(_groupComboBox.Text) Then
                    ' Indoor headers are counted only in the system captured in _ts. Ventilator
                    ' headers are counted in all systems when the unit headed no group, otherwise
                    ' in _ts as well.
                    Dim lindoors As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_newGroupName, _ts.Key)
                    '2017/5/12 #3708 Ventilator(全熱交換)を追加対応
                    Dim lvents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_newGroupName, If(_groupNameBack = String.Empty, -1, _ts.Key))
                    Dim _chkCounter As Integer = 0
                    For Each indoor As IndoorUnit In lindoors
                        If indoor.GroupControl = GlobalModule.GroupControlStats.Header Then
                            _chkCounter += 1
                        End If
                    Next
                    For Each vent As Ventilator In lvents
                        If vent.GroupControl = GlobalModule.GroupControlStats.Header Then
                            _chkCounter += 1
                        End If
                    Next

                    ' Any existing header in the named group blocks the choice with a message.
                    If _chkCounter > 0 Then
                        MsgBox(getString("D0020M0006"), vbExclamation, Me.Name)
                        Return False
                    End If
                Else
                    '新しいグループ名を登録
                    If Not String.IsNullOrEmpty(_newGroupName) Then
                        ' A new name is registered only on OK. The group-info button passes False,
                        ' so browsing never adds names.
                        If isOkButton Then
                            CurrentDocument.IndoorUnitGroups.AddNewName(_newGroupName)
                        End If
                    Else
                        ' An empty name for a header is refused with a message.
                        MsgBox(getString("D0020M0007"), vbExclamation, Me.Name)
                        Return False
                    End If
                End If
            End If
        End If

        ' An existing name with no header also passes, without being registered again.
        Return True

    End Function

    ''' <summary>
    ''' Attached to the header and follower radios only. LoadData also calls it with Nothing
    ''' arguments after setting the radios.
    ''' </summary>
    Private Sub groupRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _followerRadio.CheckedChanged, _headerRadio.CheckedChanged

        'すでにグループが選択されているか控えておく
        Dim _groupName As String = _groupComboBox.Text

        'stateCheck
        Dim _stBool As Boolean = Not _individualRadio.Checked

        ' The group controls are shown for header and follower and hidden for individual.
        _groupLabel.Visible = _stBool
        _groupComboBox.Visible = _stBool
        _groupInfoButton.Visible = _stBool

        ' The group list and text are rebuilt on every radio change. The earlier text was saved
        ' above for the second-remote check at the end.
        _groupComboBox.Items.Clear()
        _groupComboBox.Text = ""

        'インデックスの作成
        Dim _indexMaker As Boolean = False
        Dim _RemostMotion As Boolean = False

        ' _RemostMotion is True only when the follower radio itself raised the event by being
        ' unchecked, that is, when leaving the follower role; both remote combos are then reset to
        ' their first row.
        If sender Is _followerRadio Then
            _RemostMotion = Not _followerRadio.Checked
        End If

        Select Case True
            Case _individualRadio.Checked, _headerRadio.Checked
                '  グループのコントロール設定　or   ヘッダー設定するのか
                _indexMaker = True
                ' For individual and header the group name is typed, not picked, so the drop-down
                ' shows at most one row and autocomplete is off.
                _groupComboBox.MaxDropDownItems = 1
                _groupComboBox.AutoCompleteMode = AutoCompleteMode.None
                'グループが選択されていたら（操作中にラジオが変わった場合）
                If _headerRadio.Checked Then
                    ' A unit that headed a group gets that name back when the header radio is
                    ' checked.
                    If _groupNameBack <> String.Empty Then
                        _groupComboBox.Text = _groupNameBack
                    End If
                End If

                _groupInfoButton.Enabled = True
                'リストの列挙
                _groupComboBox.Enabled = True
                'Follower -> Individual or header case
                If _RemostMotion Then
                    Call SetComboBoxFirstItem(_rmHeaderC1Combo)
                    Call SetComboBoxFirstItem(_rmFollwerC1Combo)
                End If
            Case _followerRadio.Checked

                ' Followers can join any registered group other than the one this unit heads,
                ' provided it has a header unit. That header can be an indoor unit of any type
                ' except concealed floor-standing, a ventilator or a FlexAir inner unit.
                For Each nm As String In (CurrentDocument.IndoorUnitGroups.Dict.Keys)
                    If nm <> _groupNameBack Then
                        Dim unit As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(nm, -1)
                        If unit IsNot Nothing Then
                            GetObjectType(unit)
                            Select Case GetObjectType(unit)
                                Case ObjectTypeKeys.室内機
                                    Dim indoor As IndoorUnit = DirectCast(unit, IndoorUnit)
                                    If indoor.MasterDivision.TypeEnum = FixedIndoorUnitDivision.TypeEnums.Concealed_Floor_Standig Then '2017/11/28
                                        'Concealed_Floor_Standig 配管と連結の電線の金額考慮が必要
                                        Continue For
                                    End If
                                    _groupComboBox.Items.Add(nm)

                                Case ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.FLEXAIR内部室内機
                                    _groupComboBox.Items.Add(nm)
                            End Select
                        End If
                    End If
                Next

                ' With no joinable group, the combo and the info button are disabled, and the
                ' combo shows looked-up text instead of a name.
                If _groupComboBox.Items.Count = 0 Then
                    _groupInfoButton.Enabled = False
                    _groupComboBox.Enabled = False
                    _groupComboBox.Text = getString("D0020F0116")

                Else
                    _groupComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    _groupComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                    _groupInfoButton.Enabled = True
                End If
        End Select

        '１台目のリモコン選択状況によって残りが決まる
        If _indexMaker Then
            'ヘッダー選択なら
            SetC1ComboEnabled(_rmHeaderC1Combo, True)
            ' Header and individual: the first combo is editable. The second combo and the
            ' schedule timer become usable only once a first remote is chosen, and the timer only
            ' if that remote supports one.
            If Me.GetSelect1stRm() Is Nothing Then
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                Call SetComboBoxFirstItem(_rmFollwerC1Combo)
                _scheduleCheckBox.Enabled = False
                _scheduleCheckBox.Checked = False
                SetComboBoxEnabled(_scheduleComboBox, False)
                _scheduleComboBox.SelectedIndex = -1
            Else
                If Me.GetSelect1stRm().ScheduleTimerSupport Then
                    _scheduleCheckBox.Enabled = True

                    SetComboBoxEnabled(_scheduleComboBox, True)
                Else
                    _scheduleCheckBox.Enabled = False
                    _scheduleCheckBox.Checked = False
                    SetComboBoxEnabled(_scheduleComboBox, False)
                    _scheduleComboBox.SelectedIndex = -1
                End If
                SetC1ComboEnabled(_rmFollwerC1Combo, True)
            End If

        Else
            'フォロワー選択なら
            SetC1ComboEnabled(_rmHeaderC1Combo, False)
            ' Follower: the unit has no first remote of its own and no timer. The second combo is
            ' editable only if it holds something besides the none row, that is, a ListCount of 2
            ' or more.
            _rmHeaderC1Combo.Text = ""
            _scheduleCheckBox.Enabled = False
            _scheduleCheckBox.Checked = False
            SetComboBoxEnabled(_scheduleComboBox, False)
            _scheduleComboBox.SelectedIndex = -1
            If _rmFollwerC1Combo.ListCount >= 2 Then
                SetC1ComboEnabled(_rmFollwerC1Combo, True)
            Else
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
            End If
            _rmFollwerC1Combo.Text = ""
        End If

        'グループを変更した
        If (_useGroupRm2nd) Then
            ' When the unit relies on another unit's second remote and the radio changes while the
            ' original group name was shown, the header's second remote is treated as changed.
            If (_groupName <> "") Then
                If (_changeHeadRm2ndGroupName = _groupName) Then
                    _changeHeadRm2nd = True
                End If
            End If
        End If
    End Sub

    Private Sub _groupComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _groupComboBox.SelectedIndexChanged

        ' Only a picked list item counts. Typed header names leave SelectedItem as Nothing and go
        ' straight to checkGroupRcCondition.
        If _groupComboBox.SelectedItem IsNot Nothing Then
            'リモコンの２台目を持っているグループリモコンがある場合
            Dim _createGroup As String = CStr(_groupComboBox.SelectedItem)
            Dim _groupHead1stRemocon As String = ""

            Dim _groupHead2ndRemocon As String = ""
            Dim _groupUseRm2nd As Boolean = False
            Dim _groupUseHeadRm2nd As Boolean = False
            Dim _groupTimer As String = ""

            ' Collects the group's first remote, second remote and timer as model numbers. Indoor
            ' units come first: a header gives the first remote, a second if it has exactly two,
            ' and its timer; a follower gives its remote as the second. Later units overwrite
            ' earlier ones.
            Dim _indoors As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_createGroup, -1)
            For Each _unit As IndoorUnit In _indoors
                If _unit.GroupControl = GlobalModule.GroupControlStats.Header Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead1stRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        If _unit.RemoteControllers.Count = 2 Then
                            _groupHead2ndRemocon = _unit.RemoteControllers.Item(1).ModelNumber
                            _groupUseRm2nd = True
                            _groupUseHeadRm2nd = True
                        End If
                        If _unit.ScheduleTimer IsNot Nothing Then
                            _groupTimer = _unit.ScheduleTimer.ModelNumber
                        End If
                    End If
                ElseIf _unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead2ndRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        _groupUseRm2nd = True
                    End If
                End If
            Next
            If String.IsNullOrEmpty(_groupHead1stRemocon) OrElse String.IsNullOrEmpty(_groupHead2ndRemocon) Then
                ' FlexAir inner units fill only what is still empty. Any inner unit's second
                ' remote counts as used by the group.
                Dim _flexairs As List(Of IndoorUnit.FlexAirUnit) = CurrentDocument.IndoorUnitGroups.GetFlexAirInnerUnits(_createGroup, -1)
                For Each _unit As IndoorUnit.FlexAirUnit In _flexairs
                    If String.IsNullOrEmpty(_groupHead1stRemocon) AndAlso _unit.GroupState = GroupControlStats.Header Then
                        If _unit.Remocon1st IsNot Nothing Then
                            _groupHead1stRemocon = _unit.Remocon1st.ModelNumber
                        End If
                    End If
                    If String.IsNullOrEmpty(_groupHead2ndRemocon) Then
                        If _unit.Remocon2nd IsNot Nothing Then
                            _groupHead2ndRemocon = _unit.Remocon2nd.ModelNumber
                            _groupUseRm2nd = True
                        End If
                    End If
                    If Not String.IsNullOrEmpty(_groupHead1stRemocon) AndAlso Not String.IsNullOrEmpty(_groupHead2ndRemocon) Then
                        Exit For
                    End If
                Next
            End If
            If String.IsNullOrEmpty(_groupHead1stRemocon) OrElse String.IsNullOrEmpty(_groupHead2ndRemocon) OrElse String.IsNullOrEmpty(_groupTimer) Then
                ' Ventilators fill whatever is still empty, including a missing timer. A remote
                ' found on the edited unit itself does not count as used by another unit, so
                ' _groupUseRm2nd is False for it.
                Dim _vents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_createGroup, 0)
                For Each _vent As Ventilator In _vents
                    Dim _unit As Ventilator = _vent     '2022/03/22
                    If String.IsNullOrEmpty(_groupHead1stRemocon) AndAlso _unit.GroupControl = GlobalModule.GroupControlStats.Header Then
                        If _unit.RemoteControllers.Count > 0 Then
                            _groupHead1stRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                            If String.IsNullOrEmpty(_groupHead2ndRemocon) Then
                                If _unit.RemoteControllers.Count = 2 Then
                                    _groupHead2ndRemocon = _unit.RemoteControllers.Item(1).ModelNumber
                                    _groupUseHeadRm2nd = True
                                    _groupUseRm2nd = Not _vent Is _tarGetUnit
                                End If
                            End If
                            If _unit.ScheduleTimer IsNot Nothing Then
                                _groupTimer = _unit.ScheduleTimer.ModelNumber
                            End If
                        End If
                    End If
                    If String.IsNullOrEmpty(_groupHead2ndRemocon) AndAlso _unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                        If _unit.RemoteControllers.Count > 0 Then
                            _groupHead2ndRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                            _groupUseRm2nd = Not _vent Is _tarGetUnit
                        End If
                    End If
                    If Not String.IsNullOrEmpty(_groupHead1stRemocon) AndAlso Not String.IsNullOrEmpty(_groupHead2ndRemocon) AndAlso Not String.IsNullOrEmpty(_groupTimer) Then
                        Exit For
                    End If
                Next

            End If
            ' Results are written into the combos before the lists are rebuilt below. The rebuild
            ' keeps a text only if it is in the new list.
            If _groupHead1stRemocon <> "" Then
                _rmHeaderC1Combo.Text = _groupHead1stRemocon
            Else
                SetComboBoxFirstItem(_rmHeaderC1Combo)
            End If

            ' A group timer is forced on and locked. With no group timer, the check box stays as
            ' it was.
            If _groupTimer <> "" Then
                _scheduleCheckBox.Checked = True
                _scheduleComboBox.Text = _groupTimer
                _scheduleComboBox.Enabled = False
            End If

            ' The lookup flags are stored only when a second remote was found; otherwise they keep
            ' their earlier values.
            If _groupHead2ndRemocon <> "" Then
                _rmFollwerC1Combo.Text = _groupHead2ndRemocon
                _useHeaderRm2nd = _groupUseHeadRm2nd
                _useGroupRm2nd = _groupUseRm2nd
            Else
                SetComboBoxFirstItem(_rmFollwerC1Combo)
            End If

            'グループの設定時処理 #6751
            ' コンボ使用制限
            If _disableEventGroupChangeControl = False Then
                ' Header and individual: the first combo is editable and the second is locked,
                ' whichever branch runs. Follower: the first combo is locked, and the second is
                ' editable when the group has a first remote and either no second one or a second
                ' held only by the edited unit.
                If (_individualRadio.Checked) OrElse (_headerRadio.Checked) Then
                    SetC1ComboEnabled(_rmHeaderC1Combo, True)
                    If _groupHead1stRemocon <> "" Then
                        SetC1ComboEnabled(_rmFollwerC1Combo, False)
                    Else
                        SetC1ComboEnabled(_rmFollwerC1Combo, False)
                    End If
                Else
                    SetC1ComboEnabled(_rmHeaderC1Combo, False)
                    If _groupHead1stRemocon <> "" Then
                        If _groupHead2ndRemocon <> "" Then
                            If _groupUseRm2nd Then
                                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                            Else
                                SetC1ComboEnabled(_rmFollwerC1Combo, True)
                            End If
                        Else
                            SetC1ComboEnabled(_rmFollwerC1Combo, True)
                        End If
                    Else
                        SetC1ComboEnabled(_rmFollwerC1Combo, False)
                    End If
                End If

                '更新
                If _rmHeaderC1Combo.Enabled Then
                    ' Rebuilds the first list and keeps the shown model number if it is still
                    ' offered; otherwise the none row is selected.
                    Dim _selected As String = _rmHeaderC1Combo.Text
                    Call Me.Refresh1stRemoteCombo()
                    If _selected = String.Empty Then
                        _rmHeaderC1Combo.SelectedIndex = 0
                    Else

                        If _1stRmList.ContainsKey(_selected) Then
                            _rmHeaderC1Combo.Text = _selected  '選択
                        Else
                            _rmHeaderC1Combo.SelectedIndex = 0   '押下＝何もしない
                        End If
                    End If
                End If
                If _rmFollwerC1Combo.Enabled Then
                    Dim _selected As String = _rmFollwerC1Combo.Text
                    ' Does the same for the second list; a selection no longer offered falls back
                    ' to the none row.
                    Call Me.Refresh2ndRemoteCombo()
                    If _2ndRmList.ContainsKey(_selected) Then
                        _rmFollwerC1Combo.Text = _selected  '選択
                    Else
                        _rmFollwerC1Combo.SelectedIndex = 0   '押下＝何もしない
                    End If
                End If
            End If

        End If
        ' Runs on every selection change, including when nothing is selected, so the change flags
        ' always match the current group.
        checkGroupRcCondition()
    End Sub

    Private Sub _typeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _typeComboBox.SelectedIndexChanged
        '選択済みのモデルとタイプをキーリストを割出して、選択してからモデルコンボボックスを更新する

        ' 再構築の場合は一度クリアしてデータを追加し最初の項目
        Call RefreshModelCombo()

        ' Selecting the first model raises the model handler, which rebuilds fan speeds, remotes,
        ' picture and accessories for it.
        If _modelComboBox.Items.Count > 0 Then
            _modelComboBox.SelectedIndex = 0
        End If

    End Sub

    Private Sub _modelComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _modelComboBox.SelectedIndexChanged
        'モデルファン選択
        If _dataLoading = True Then
            ' During LoadData the model is set later, and this handler is then called directly.
            Exit Sub
        End If

        ' GetSelectFanSpeed may itself select the first item when nothing is selected. Its value
        ' survives the rebuild if the new model offers it; otherwise High is chosen, and failing
        ' that the first entry. Example: Medium on a 3-speed model becomes High on a 2-speed
        ' model.
        Dim bkFan As GlobalModule.FanSpeeds = Me.GetSelectFanSpeed()

        'ファンコンボの更新（同時にファン最大選択肢作成）

        Call RefreshFanCombo()

        If _fanSpeedComboBox.Items.Contains(CObj(bkFan)) Then
            _fanSpeedComboBox.SelectedItem = CObj(bkFan)
        Else
            _fanSpeedComboBox.SelectedItem = GlobalModule.FanSpeeds.High
            If _fanSpeedComboBox.SelectedItem Is Nothing Then
                _fanSpeedComboBox.SelectedItem = _fanSpeedComboBox.Items.Cast(Of Object)().FirstOrDefault()

            End If
        End If
        'リモコンコンボの更新
        Dim _selected As String = _rmHeaderC1Combo.Text
        ' The first remote list is rebuilt for the new model, and the shown remote is kept if
        ' still offered; otherwise the none row is selected.
        Call Me.Refresh1stRemoteCombo()
        If _selected = String.Empty Then
            _rmHeaderC1Combo.SelectedIndex = 0
        Else

            If _1stRmList.ContainsKey(_selected) Then
                _rmHeaderC1Combo.Text = _selected  '選択
            Else
                _rmHeaderC1Combo.SelectedIndex = 0   '押下＝何もしない
            End If
        End If
        _selected = _rmFollwerC1Combo.Text
        ' The second remote is kept only if still offered; otherwise the combo keeps whatever the
        ' rebuild left.
        Call Me.Refresh2ndRemoteCombo()
        If _2ndRmList.ContainsKey(_selected) Then
            _rmFollwerC1Combo.Text = _selected  '選択
        End If

        RefreshPicture()
        ' Must follow the model change, because it drops accessories the new model does not offer
        ' from the unit.
        RefreshAccGrid()


    End Sub


    Private Sub _groupInfoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _groupInfoButton.Click

        'メンバー表示
        'タイプと型式が選ばれている事
        If isGroupCheck(False) Then
            ' Runs only after isGroupCheck(False), which validates without registering names. A
            ' temporary Ventilator carries the dialog's current, unsaved choices so the
            ' information dialog can show the group with them; it is disposed afterwards.
            Dim tempUnit As New Ventilator(Nothing, 0)

            If _headerRadio.Checked Then
                tempUnit.GroupControl = GlobalModule.GroupControlStats.Header
                tempUnit.GroupName = _groupComboBox.Text
            ElseIf _followerRadio.Checked Then
                If _groupComboBox.SelectedItem IsNot Nothing Then
                    ' The none text is not a group name, so it is never given to the temporary
                    ' unit.
                    If _groupComboBox.SelectedItem IsNot _itemNone Then
                        tempUnit.GroupControl = GlobalModule.GroupControlStats.Follwer
                        tempUnit.GroupName = DirectCast(_groupComboBox.SelectedItem, String)
                    End If
                End If
            Else
                'グループの利用なしのまま
            End If

            tempUnit.Room = GetSelectRoom()
            tempUnit.UnitName = _nameTextBox.Text
            tempUnit.MasterDivision = GetSelectType()
            tempUnit.Master = GetSelectModel()

            'ダイアログ実行
            Dim infoForm As New GroupInformationDialog(_root, _tarGetUnit.Key, _tarGetUnit.OwnerCollection.TubingSystem.Key, Nothing, tempUnit, Nothing, Nothing, Nothing)
            ' The edited unit must belong to a collection with a tubing system, whose key is
            ' passed to the dialog.
            infoForm.ShowDialog(Me)

            'last
            infoForm.Dispose()
            infoForm = Nothing
            tempUnit.Dispose()
            tempUnit = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Raised when the user commits a first remote, and called directly from LoadData. Rebuilds the
    ''' second list and keeps the previous second selection if the new first remote allows it;
    ''' otherwise the none text is shown.
    ''' </summary>
    Private Sub _headerRemoteComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rmHeaderC1Combo.SelectionChangeCommitted
        '1台目が選択された時　２台目をさらに選択しなおせ

        '選択中の２台目を控えておいて、リストを作り直したら再選択

        Dim _selected As String = _rmFollwerC1Combo.Text
        Call Me.Refresh2ndRemoteCombo()
        ' Only individual and header units use the first remote and the timer. For followers, only
        ' the list rebuild and the wireless check happen.
        If Not _followerRadio.Checked Then
            Dim _1stRemote As FixedRemoteController = GetSelect1stRm()

            Dim _scheduleTimerAvailable As Boolean = False
            If _1stRemote IsNot Nothing Then
                _scheduleTimerAvailable = _1stRemote.ScheduleTimerSupport
                Me.SetC1ComboEnabled(_rmFollwerC1Combo, True)
                If _2ndRmList.ContainsKey(_selected) Then
                    _rmFollwerC1Combo.Text = _selected  '選択
                Else
                    _rmFollwerC1Combo.Text = _itemNone   '押下＝何もしない
                End If
            Else
                Me.SetC1ComboEnabled(_rmFollwerC1Combo, False)
            End If

            ' Losing timer support unticks the check box, whose handler then clears the timer
            ' list.
            _scheduleCheckBox.Enabled = _scheduleTimerAvailable
            If _scheduleTimerAvailable = False Then
                _scheduleCheckBox.Checked = False
                _scheduleComboBox.SelectedIndex = -1
            End If
        End If

        Call doubleIRCheck()

        '#6751 より追加

        If (_headerRadio.Checked) AndAlso (_useGroupRm2nd = True) AndAlso (_rmFollwerC1Combo.Text <> _selected) Then
            ' A header whose group already uses another unit's second remote marks it as changed
            ' when this commit altered the second selection. SaveData then stores it, and the OK
            ' handler may clear the followers' remotes.
            _changeHeadRm2nd = True
        End If

    End Sub

    Private Sub _rmFollwerC1Combo_SelectChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rmFollwerC1Combo.SelectionChangeCommitted
        ' Only the wireless check reacts to a second-remote commit.
        Call doubleIRCheck()
    End Sub
    Private Sub doubleIRCheck()
        'リモコンを２つとも無線にしないか判断する

        Dim _1stRemote As FixedRemoteController = GetSelect1stRm()
        Dim _2ndRemote As FixedRemoteController = GetSelect2ndRm()
        ' Two wireless remotes on one unit show warning icons on both combos with a shared
        ' tooltip. One wired or missing remote hides them.
        Dim _doubleIRFlg As Boolean = False

        If _1stRemote IsNot Nothing AndAlso _2ndRemote IsNot Nothing Then
            If _1stRemote.IsWireless AndAlso _2ndRemote.IsWireless Then
                _doubleIRFlg = True
            End If
        End If

        If _doubleIRFlg Then
            '表示
            _rmHeaderC1Combo.Width = 309
            ' Both combos shrink by 20 pixels, from 329 to 309, while the icons are shown, and
            ' return to _remoteComboWidth when they are hidden.
            _rmFollwerC1Combo.Width = 309
            _headerErrorPicture.Show()
            _follwerErrorPicture.Show()
            Dim tStr As String = getString("D0063M0213")
            _ToolTip.SetToolTip(_headerErrorPicture, tStr)
            _ToolTip.SetToolTip(_follwerErrorPicture, tStr)
        Else
            _rmHeaderC1Combo.Width = _remoteComboWidth
            _rmFollwerC1Combo.Width = _remoteComboWidth
            _headerErrorPicture.Hide()
            _follwerErrorPicture.Hide()
        End If


    End Sub

    Private Sub _scheduleCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _scheduleCheckBox.CheckedChanged

        ' Ticking lists every visible schedule timer and selects the first. Unticking leaves the
        ' list empty, so GetSelectTimer returns Nothing. Unlike Refresh1stRemoteCombo, no product
        ' or region check applies here.
        _scheduleComboBox.Items.Clear()
        _timerList.Clear()
        If _scheduleCheckBox.Checked Then

            'タイマーリモコンを表示
            For Each tm As FixedCentralController In FixedDatas.CentralControllers
                If tm.HideFlag = False Then
                    If tm.IsScheduleTimer Then
                        _scheduleComboBox.Items.Add(tm.ModelNumber)
                        _timerList.Add(tm.ModelNumber, tm)
                    End If
                End If
            Next
            If _timerList.Count > 0 Then
                _scheduleComboBox.SelectedIndex = 0
            End If
        End If
        SetComboBoxEnabled(_scheduleComboBox, _scheduleCheckBox.Checked)

    End Sub

    'グループ条件を確かめる
    Private Sub checkGroupRcCondition()

        'チェックが必要なら
        'ヘッダが複数のリモコンで動作している
        'フォロワを１つで行っているグループ

        'indoorのみならず、全熱交換器パッケージも考慮する必要あり
        'グループのHeader情報とFollower情報を取り出すか、Flag立てておいて後続処理を行う必要あり

        '2台目の有線がないグループは選択対象として残す必要がある。無線は一つに収める事
        If _groupComboBox.SelectedItem Is Nothing OrElse _groupComboBox.SelectedItem = "" Then
            ' With no group chosen, the change counts only if the unit started with a group name,
            ' and no group remotes apply.
            _changeFirstGroup = ((_changeHeadRm2ndGroupName) <> "")
            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False
            Exit Sub
        End If
        If (_groupComboBox.SelectedItem = _changeHeadRm2ndGroupName) Then
            _changeFirstGroup = False
            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False
        End If

        ' Searches the group like the combo handler does, but without timers: indoor units with a
        ' known system first, then ventilators. A ventilator's remote counts as used by another
        ' unit only if that ventilator is not the edited unit.
        Dim _groupName As String = CStr(_groupComboBox.SelectedItem)
        Dim _groupHead1stRemocon As String = ""
        Dim _groupHead2ndRemocon As String = ""
        Dim _groupUseRm2nd As Boolean = False
        Dim _groupUseHeadRm2nd As Boolean = False
        Dim _indoors As List(Of IndoorUnit) = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupName, 0)
        For Each _unit As IndoorUnit In _indoors
            ' Indoor units are skipped when their own system or _ts is Nothing.
            If Not (_ts Is Nothing) AndAlso Not (_unit.TubingSystem Is Nothing) Then
                If _unit.GroupControl = GlobalModule.GroupControlStats.Header Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead1stRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        If _unit.RemoteControllers.Count = 2 Then
                            _groupHead2ndRemocon = _unit.RemoteControllers.Item(1).ModelNumber
                            _groupUseRm2nd = True
                            _groupUseHeadRm2nd = True
                        End If
                    End If
                ElseIf _unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead2ndRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        _groupUseRm2nd = True
                    End If
                End If
            End If
        Next

        ' Without a first remote from an indoor unit, ventilators can supply both remotes. With
        ' one, they can supply only the second, and only from a follower.
        If _groupHead1stRemocon = "" Then
            Dim _vents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupName, 0)
            For Each _unit As Ventilator In _vents
                If _unit.GroupControl = GlobalModule.GroupControlStats.Header Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead1stRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        If _unit.RemoteControllers.Count = 2 Then
                            _groupHead2ndRemocon = _unit.RemoteControllers.Item(1).ModelNumber
                            _groupUseHeadRm2nd = True
                            _groupUseRm2nd = Not _unit Is _tarGetUnit
                        End If
                    End If
                ElseIf _unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead2ndRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        _groupUseRm2nd = Not _unit Is _tarGetUnit
                    End If
                End If

            Next
        Else
            Dim _vents As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupName, 0)
            For Each _unit As Ventilator In _vents
                If _unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If _unit.RemoteControllers.Count > 0 Then
                        _groupHead2ndRemocon = _unit.RemoteControllers.Item(0).ModelNumber
                        _groupUseRm2nd = Not _unit Is _tarGetUnit
                    End If
                End If
            Next
        End If

        ' Any chosen group counts as a change. _changeGroupUseRm2nd is True only when the group
        ' has both a first and a second remote, and SaveData uses it to stop a follower from
        ' storing its own.
        _changeFirstGroup = True
        If _groupHead1stRemocon <> "" AndAlso _groupHead2ndRemocon <> "" Then
            _changeGroupUseRm2nd = True
            _changeGroupRm2ndHeader = _groupUseHeadRm2nd
            _changeGroupRm2ndFollowrer = _groupUseRm2nd

        Else
            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False
        End If

    End Sub

    Private Sub _roomsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _roomsButton.Click
        '図の部屋を追加する為、ファイルプロパティを利用するため、分離が必要

        '表示をもどしておく
        Dim _brm As Integer = -1
        ' The room is remembered by key, not name, so a room renamed in the properties dialog is
        ' selected again after the rebuild.
        If _roomComboBox.SelectedItem IsNot Nothing AndAlso _roomList.ContainsKey(_roomComboBox.SelectedItem) Then
            _brm = _roomList(_roomComboBox.SelectedItem).Key
        End If

        'ダイアログを開く
        Dim infoForm As New FileProperty(_root, PropertyMode.Room, CurrentDocument, Nothing, Nothing)
        infoForm._propertyTab.SelectedIndex = 4
        infoForm.ShowDialog(Me)

        'last
        infoForm.Dispose()
        infoForm = Nothing

        'コンボボックスの更新
        RefreshRoomCombo()

        ' A room deleted in the dialog falls back to the none row. With nothing selected before,
        ' the rebuilt combo has no selection.
        If _brm <> -1 Then
            If CurrentDocument.ActiveSystem.Rooms.Contains(_brm) Then
                _roomComboBox.SelectedItem = CurrentDocument.ActiveSystem.Rooms(_brm).RoomName
            Else
                _roomComboBox.SelectedItem = _itemNone
            End If
        End If

    End Sub

    Private Sub _accButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _accButton.Click

        'アクセサリー
        Dim targetFanCoil As FixedVentilator = Me.GetSelectModel()

        ' Accessories can be edited only with a model chosen. The grid is refreshed only on OK,
        ' and that refresh may drop accessories the model does not offer.
        If targetFanCoil IsNot Nothing Then

            Dim _form As New UnitAccessorieDialog(_root, _tarGetUnit, targetFanCoil)
            If _form.ShowDialog(Me) = DialogResult.OK Then
                'Gridの更新
                RefreshAccGrid()
            End If
            _form.Dispose()
            _form = Nothing
        End If

    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click

        ' Type and model are required; without either, the dialog stays open.
        If _typeComboBox.SelectedItem Is Nothing Then
            MsgBox(getString("D0082M0000"))
            Exit Sub
        End If
        If _modelComboBox.SelectedItem Is Nothing Then
            MsgBox(getString("D0082M0001"))
            Exit Sub
        End If


        'ダイアログ終了

        If Me.isGroupCheck(True) Then

            ' ヘッダーの２台目対応を削除
            If (_changeHeadRm2nd) AndAlso (_groupControlBack = GroupControlStats.Header) Then
                'ヘッダーのまま同じグループで、１台目を使い２台目を外した場合以外は
                'グループのフォロワーが持つリモコンを削除する
                If Not ((_headerRadio.Checked) AndAlso (_changeHeadRm2ndGroupName = _tarGetUnit.GroupName) _
                    AndAlso (_rmHeaderC1Combo.Text <> "") AndAlso (_rmHeaderC1Combo.Text <> _itemNone) _
                    AndAlso ((_rmFollwerC1Combo.Text = "") OrElse (_rmFollwerC1Combo.Text = _itemNone))) Then

                    ' Runs only when the unit was a header at construction and its second remote
                    ' was marked changed. Followers of the original group, whether indoor units,
                    ' ventilators or ERV kits, lose all remotes unless the unit stays header of
                    ' that group with a first remote and no second. Example: keeping the group and
                    ' setting the second to none spares them; picking another second remote clears
                    ' them.
                    For Each idunit As IndoorUnit In CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_changeHeadRm2ndGroupName, 0)
                        'データがグループである
                        If idunit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                            idunit.RemoteControllers.Clear()
                        End If
                    Next

                    For Each iVoUnit As Ventilator In CurrentDocument.IndoorUnitGroups.GetVentilatorList(_changeHeadRm2ndGroupName, 0)
                        'データがグループである
                        If iVoUnit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                            iVoUnit.RemoteControllers.Clear()
                        End If
                    Next

                    For Each iErvUnit As ERVKit In CurrentDocument.IndoorUnitGroups.GetERVKitList(_changeHeadRm2ndGroupName, 0)
                        'データがグループである
                        If iErvUnit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                            iErvUnit.RemoteControllers.Clear()
                        End If
                    Next

                End If

            End If

            'データの保存
            Call SaveData()
            ' Reached only after the group check passed, which may have registered a new group
            ' name, and after SaveData; a failed check leaves the dialog open with nothing saved.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        ' SaveData is not called, but accessory removals already made by RefreshAccGrid stay on
        ' the unit.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub fanCmbo_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _fanSpeedComboBox.Format

        'ファンスピードの表示をモデル定義に合わせる
        Dim _fanSpeed As GlobalModule.FanSpeeds = 0

        ' Items are FanSpeeds values. The text ID is chosen from the speed and the selected
        ' model's speed count; without a model, the default text is kept.
        If TypeOf (e.ListItem) Is GlobalModule.FanSpeeds Then
            _fanSpeed = CType(e.ListItem, GlobalModule.FanSpeeds)
            Dim _selModel As FixedVentilator = Me.GetSelectModel
            If _selModel IsNot Nothing Then

                'modelの定義ファンスピード→選択中のファンスピードへ
                e.Value = getString(FixedDatas.GetFanSpdNameID(_fanSpeed, _selModel.FanSpeeds))
            End If
        End If


    End Sub

#Region "サブ関数"

    Private Function BtoDLength(ByVal value As Decimal) As Decimal

        ' Converts a length from the base unit to the display unit. Without unit settings the
        ' result is 0, so the elevation shows as 0.
        If _unitSet IsNot Nothing Then
            Return _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, value)
        Else
            Return 0
        End If

    End Function

    Private Function DtoBLength(ByVal value As Decimal) As Decimal

        ' Reverses BtoDLength. Without unit settings, 0 is saved as the elevation.
        If _unitSet IsNot Nothing Then
            Return _unitSet.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Length, value)
        Else
            Return 0
        End If

    End Function

    Private Function GetSelectRoom() As Room

        Dim rmx As Room = Nothing
        ' The none row, or any text not in _roomList, gives Nothing.
        If _roomComboBox.SelectedItem IsNot Nothing Then
            If _roomList.ContainsKey(CStr(_roomComboBox.SelectedItem)) Then
                rmx = _roomList(CStr(_roomComboBox.SelectedItem))
            End If
        End If

        Return rmx
    End Function

    Private Function GetSelectType() As FixedVentilatorDivision

        Dim fxd As FixedVentilatorDivision = Nothing
        With _typeComboBox
            If .SelectedItem IsNot Nothing Then
                If _typeList.ContainsKey(CStr(.SelectedItem)) Then
                    fxd = _typeList(CStr(.SelectedItem))
                End If
            End If
        End With

        Return fxd
    End Function

    ''' <summary>
    ''' Most refresh methods depend on this. It returns Nothing until a model from the current
    ''' _modelList is selected.
    ''' </summary>
    Private Function GetSelectModel() As FixedVentilator

        Dim fxdm As FixedVentilator = Nothing
        With _modelComboBox
            If .SelectedItem IsNot Nothing Then
                If _modelList.ContainsKey(CStr(.SelectedItem)) Then
                    fxdm = _modelList(CStr(.SelectedItem))
                End If
            End If
        End With

        Return fxdm

    End Function

    Private Function GetSelect1stRm() As FixedRemoteController

        Dim fxdr As FixedRemoteController = Nothing

        With _rmHeaderC1Combo
            ' Reads Text, which after a pick holds the first column, the model number. The none
            ' text and blank text are not keys and give Nothing.
            If .Text IsNot Nothing Then
                If _1stRmList.ContainsKey(.Text) Then
                    fxdr = _1stRmList(.Text)
                End If
            End If
        End With

        Return fxdr

    End Function

    Private Function GetSelect2ndRm() As FixedRemoteController

        Dim fxdr As FixedRemoteController = Nothing

        With _rmFollwerC1Combo
            ' Same lookup against _2ndRmList. The none text gives Nothing, which SaveData treats
            ' as no second remote.
            If .Text IsNot Nothing Then
                If _2ndRmList.ContainsKey(.Text) Then
                    fxdr = _2ndRmList(.Text)
                End If
            End If
        End With

        Return fxdr

    End Function

    Private Function GetSelectTimer() As FixedCentralController

        Dim fxdt As FixedCentralController = Nothing
        With _scheduleComboBox
            ' The check box handler clears the items when unticked, so this then returns Nothing.
            If .SelectedItem IsNot Nothing Then
                If _timerList.ContainsKey(CStr(.SelectedItem)) Then
                    fxdt = _timerList(CStr(.SelectedItem))
                End If
            End If
        End With

        Return fxdt

    End Function

    Private Function GetSelectFanSpeed() As GlobalModule.FanSpeeds

        Dim fns As GlobalModule.FanSpeeds = 0

        With _fanSpeedComboBox
            ' Reading has a side effect: with items but no selection, it selects the first item
            ' and returns it. With an empty list it returns 0.
            If .SelectedItem IsNot Nothing Then
                fns = CType(.SelectedItem, GlobalModule.FanSpeeds)
            Else
                'No Select
                If _fanSpeedComboBox.Items.Count > 0 Then
                    _fanSpeedComboBox.SelectedIndex = 0
                    fns = CType(_fanSpeedComboBox.Items(0), GlobalModule.FanSpeeds)
                End If
            End If
        End With

        Return fns

    End Function

#End Region

    ''' <summary>
    ''' コンテンツ確認（長い文字があった場合tooltipで表示）
    ''' </summary>
    Private Sub _accGrid_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _accGrid.MouseEnterCell

        'マウスがアイテム上にいる時にツールチップ表示
        If e.Col = AccCols.Model OrElse e.Col = AccCols.Descript Then

            ' Cells in the Model and Description columns show their full text as a tooltip. An
            ' empty cell reads as Nothing, which VB's <> treats as equal to an empty string, so no
            ' tooltip is set for it.
            Dim _toolTipText As String = CType(_accGrid.Item(e.Row, e.Col), String)
            If _toolTipText <> "" Then
                _ToolTip.SetToolTip(_accGrid, _toolTipText)
            End If
        End If

    End Sub

    Private Sub _accGrid_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _accGrid.MouseLeaveCell
        ' Clears the tooltip when the mouse leaves any cell, including quantity cells that never
        ' set one.
        _ToolTip.SetToolTip(_accGrid, "")
    End Sub

    Private Sub SetComboBoxFirstItem(ByVal cbx As C1.Win.C1List.C1Combo)
        ' Row 0 of each remote combo is the none row, so this resets the selection to none. An
        ' empty combo gets no selection.
        If cbx.ListCount > 0 Then
            '先頭行を選択
            cbx.SelectedIndex = 0
        Else
            cbx.SelectedIndex = -1
        End If
    End Sub

    Private Enum AccCols
        ''' <summary>
        ''' Numbering starts at 1 so that Model matches Tree.Column = 1, where the category node
        ''' rows are drawn.
        ''' </summary>
        Model = 1
        Descript
        Qty
    End Enum

#End Region

End Class
