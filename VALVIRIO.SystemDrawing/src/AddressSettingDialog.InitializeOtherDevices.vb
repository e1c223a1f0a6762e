' Sets up the address-setting dialog's grid in one of three modes: for a single ventilator, for a
' single ERV kit, or for a central controller's address items. Each Initialize overload rebuilds
' the _cols dictionary, which fixes which columns exist, their header text from getString, their
' alignment and a set of flags and numeric values per column. Each overload then registers cell
' styles, fills the rows, sizes the form to the grid width capped at 1280 pixels and centres it.
' The ventilator and ERV overloads add one row for the unit and, when it is a 親機, one row for each
' 子機 in the same collection with the same GroupName. The controller overload chooses columns by
' controller type and leaves row loading to ReadAddresses.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog


#Region " Constants "

#End Region

#Region " Fields "

    '#####################################################
    ' エアコンアドレス設定ダイアログ起動時に必要となる情報を保持するフィールド
    '#####################################################

    ' 全熱交換器アドレス設定ダイアログ起動時に必要となる情報を保持するフィールド

#End Region

#Region " Methods "

    ''' <summary>
    ''' Ventilator entry point. It sets _dialogMode to the same 全熱交換 value as the ERV overload, so
    ''' the two are told apart only by whether _ventilator or _ervKit was assigned.
    ''' </summary>
    Public Sub Initialize(ByVal ventilator As Ventilator) Implements IAddressSettingDialog.Initialize

        ' Link system numbers on the document are refreshed before any unit addresses are read, so
        ' the rows built below are based on the refreshed numbering.
        _document.RefreshLinkSystemNumbers()

        _dialogMode = DialogModeKeys.全熱交換
        ' 表示する情報を格納
        _ventilator = ventilator

        ' A fresh dictionary is created on every call, so columns from an earlier Initialize call
        ' never carry over. The grid's column count is later taken from this dictionary's size.
        Me._cols = New Dictionary(Of ColumnKeys, CellInformation)

        ' 表示列数とヘッダー名を定義
        Me._cols.Add(ColumnKeys.No, New CellInformation(ColumnKeys.No, getString("D0004F0004"), True, CellInformationAlignTypes.Center, False, 0, 0))
        Me._cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, getString("D0004F0005"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0006"), True, CellInformationAlignTypes.Right, True, 0, 0))
        Me._cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, getString("D0004F0007"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, getString("D0004F0008"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.室外機器名称, New CellInformation(ColumnKeys.室外機器名称, getString("D0004F0009"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.親室内ユニット番号, New CellInformation(ColumnKeys.親室内ユニット番号, getString("D0004F0010"), True, CellInformationAlignTypes.Right, True, 0, 0))
        Me._cols.Add(ColumnKeys.グループアドレス, New CellInformation(ColumnKeys.グループアドレス, getString("D0004F0011"), True, CellInformationAlignTypes.Right, True, 0, 0))
        ' Only the system-address and indoor-address columns get non-zero values for the last two
        ' arguments: the adapter system-address constant and CentralMaxAddressOld, each paired
        ' with 1. Every other column passes 0, 0.
        Me._cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0012"), True, CellInformationAlignTypes.Right, False, Model.ControllerAddressItem.TCC_LINK_Adapter_SystemAddress, 1))
        Me._cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0013"), True, CellInformationAlignTypes.Right, False, CentralMaxAddressOld, 1))

        ' settings for c1fleGrid.
        ' セルの色分けを初期化
        RegistCellStyles()

        ' Redraw is suspended while rows are built. Both the early-return path and the normal path
        ' call EndUpdate, so any new exit added here must call it too.
        Me._mainGrid.BeginUpdate()
        ' 列数/行数
        Me._mainGrid.Rows.Count = 1
        ' The row count is reset to just the header row, which drops any rows from an earlier
        ' load. All data rows come from AddRow.
        Me._mainGrid.Rows.Fixed = 1
        ' 最初の行だけ高さ２倍に
        Me._mainGrid.Rows(0).HeightDisplay *= 2
        ' 列数/行数
        Me._mainGrid.Cols.Count = Me._cols.Count

        ' With no ventilator, one empty row is added and both OK and auto-address are disabled, so
        ' nothing can be committed. On this path _loading is left True, and the high-DPI setup,
        ' first-cell selection and width sizing are all skipped.
        If (ventilator Is Nothing) Then
            _loading = True
            Me.AddRow(Nothing, False)
            Me._okButton.Enabled = False
            Me._autoAddressButton.Enabled = False
            Me._mainGrid.EndUpdate()
            Return

        End If

        ' SystemName and IndoorUnitNumber are written only after the refresh. The row therefore
        ' shows these synthetic values and not the ones the refresh produced.
        ventilator.RefreshAddresses()
        ' _loading stays True across every AddRow call, for the unit and for all its children. It
        ' is cleared only after the last row is added.
        _loading = True

        ventilator.Address.SystemName = "Ventilators"
        ' 壁掛換気送風機追加時に自動付番する内部連番(Ventilators-1,Ventilators-2,...)
        ventilator.Address.IndoorUnitNumber = "Ventilators-" & ventilator.Key.ToString
        ' For example, a ventilator whose Key is 3 appears with system name "Ventilators" and unit
        ' number "Ventilators-3".
        Me.AddRow(ventilator.Address, False)

        Dim ventilatorList As IEnumerable(Of Ventilator)

        ' Only a 親機 pulls in other rows. A 子機 or an ungrouped unit opened on its own shows just
        ' its own row, without its parent or siblings.
        If ventilator.GroupControl = GroupControlStats.親機 Then
            ' 5-104の対応　親機データの場合、"グループID"がユニークなデータ全てが対象
            ' (当ロジックを通るのはGroupControl=[親機]と[子機]のデータの時である)
            ventilatorList = From item In ventilator.OwnerCollection Where (item.GroupControl = GroupControlStats.子機) AndAlso
                             (item.GroupName = ventilator.GroupName)

            For Each item In ventilatorList

                ' Each child is refreshed before its address fields are overwritten, in the same
                ' order used for the parent.
                item.RefreshAddresses()
                item.Address.SystemName = ventilator.Address.SystemName
                item.Address.IndoorUnitNumber = "Ventilators-" & item.Key.ToString
                ' 5-104の対応
                item.Address.ParentIndoorUnitNumber = ventilator.Address.IndoorUnitNumber

                Me.AddRow(item.Address, False)

            Next

        End If
        _loading = False

        ' High-DPI grid setup runs after all rows exist and before the first active cell is chosen
        ' and updates resume.
        HighDpiInitialize.InitFlexGrid(Me._mainGrid)     ' #4974対応



        Me.InitializeFirstActiveCell()
        Me._mainGrid.EndUpdate()

        'MIスケールに対応
        Dim gridWidth As Integer = getGridWidth()
        ' The form width follows the measured grid width but is capped. A 1500-pixel grid gives a
        ' 1280-pixel form, while a 900-pixel grid keeps 900.
        Me.Width = gridWidth
        If Me.Width > 1280 Then
            Me.Width = 1280
        End If

        Me.CenterToScreen()

    End Sub

    ''' <summary>
    ''' ERV-kit entry point, step for step the same as the ventilator overload. The differences are
    ''' that it stores _ervKit and uses "ERV" as both the system name and the unit-number prefix.
    ''' </summary>
    Public Sub Initialize(ervKit As ERVKit) Implements IAddressSettingDialog.Initialize

        _document.RefreshLinkSystemNumbers()

        _dialogMode = DialogModeKeys.全熱交換
        ' 表示する情報を格納
        _ervKit = ervKit

        Me._cols = New Dictionary(Of ColumnKeys, CellInformation)

        ' 表示列数とヘッダー名を定義
        Me._cols.Add(ColumnKeys.No, New CellInformation(ColumnKeys.No, getString("D0004F0004"), True, CellInformationAlignTypes.Center, False, 0, 0))
        Me._cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, getString("D0004F0005"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0006"), True, CellInformationAlignTypes.Right, True, 0, 0))
        Me._cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, getString("D0004F0007"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, getString("D0004F0008"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.室外機器名称, New CellInformation(ColumnKeys.室外機器名称, getString("D0004F0009"), False, CellInformationAlignTypes.Left, True, 0, 0))
        Me._cols.Add(ColumnKeys.親室内ユニット番号, New CellInformation(ColumnKeys.親室内ユニット番号, getString("D0004F0010"), True, CellInformationAlignTypes.Right, True, 0, 0))
        Me._cols.Add(ColumnKeys.グループアドレス, New CellInformation(ColumnKeys.グループアドレス, getString("D0004F0011"), True, CellInformationAlignTypes.Right, True, 0, 0))
        Me._cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0012"), True, CellInformationAlignTypes.Right, False, Model.ControllerAddressItem.TCC_LINK_Adapter_SystemAddress, 1))
        Me._cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0013"), True, CellInformationAlignTypes.Right, False, CentralMaxAddressOld, 1))

        ' settings for c1fleGrid.
        ' セルの色分けを初期化
        RegistCellStyles()

        Me._mainGrid.BeginUpdate()
        ' 列数/行数
        Me._mainGrid.Rows.Count = 1
        Me._mainGrid.Rows.Fixed = 1
        ' 最初の行だけ高さ２倍に
        Me._mainGrid.Rows(0).HeightDisplay *= 2
        ' 列数/行数
        Me._mainGrid.Cols.Count = Me._cols.Count

        ' The check reads the field rather than the parameter. These are the same value, because
        ' the field was just assigned from the parameter.
        If (_ervKit Is Nothing) Then
            _loading = True
            Me.AddRow(Nothing, False)
            Me._okButton.Enabled = False
            Me._autoAddressButton.Enabled = False
            Me._mainGrid.EndUpdate()
            Return

        End If

        _ervKit.RefreshAddresses()
        _loading = True

        _ervKit.Address.SystemName = "ERV"
        ' 壁掛換気送風機追加時に自動付番する内部連番(ERV-1,ERV-2,...)
        _ervKit.Address.IndoorUnitNumber = "ERV-" & _ervKit.Key.ToString
        ' For example, an ERV kit whose Key is 2 is shown with system name "ERV" and unit number
        ' "ERV-2".
        Me.AddRow(_ervKit.Address, False)

        Dim ERVKitList As IEnumerable(Of ERVKit)

        If _ervKit.GroupControl = GroupControlStats.親機 Then
            ' 5-104の対応　親機データの場合、"グループID"がユニークなデータ全てが対象
            ' (当ロジックを通るのはGroupControl=[親機]と[子機]のデータの時である)
            ERVKitList = From item In _ervKit.OwnerCollection Where (item.GroupControl = GroupControlStats.子機) AndAlso
                             (item.GroupName = _ervKit.GroupName)

            For Each item In ERVKitList

                item.RefreshAddresses()
                item.Address.SystemName = _ervKit.Address.SystemName
                item.Address.IndoorUnitNumber = "ERV-" & item.Key.ToString
                ' 5-104の対応
                item.Address.ParentIndoorUnitNumber = _ervKit.Address.IndoorUnitNumber

                Me.AddRow(item.Address, False)

            Next

        End If
        ' _loading is cleared only on the normal path. The Nothing path above returns with it
        ' still True, as in the ventilator overload.
        _loading = False

        HighDpiInitialize.InitFlexGrid(Me._mainGrid)     ' #4974対応



        Me.InitializeFirstActiveCell()
        Me._mainGrid.EndUpdate()

        'MIスケールに対応
        Dim gridWidth As Integer = getGridWidth()
        Me.Width = gridWidth
        If Me.Width > 1280 Then
            Me.Width = 1280
        End If

        Me.CenterToScreen()

    End Sub


    ''' <summary>
    ''' Controller entry point. Unlike the unit overloads, it does not refresh link system numbers,
    ''' reset the grid's rows or wrap the load in BeginUpdate and EndUpdate here.
    ''' </summary>
    Public Sub Initialize(ByVal controllerAddressItems As ControllerAddressItems, controllerTypeKey As ControllerTypeKeys, Optional ByVal controller As CentralControllerImage = Nothing) Implements IAddressSettingDialog.Initialize

        ' 集中ｺﾝﾄの入力可能な内部ユニット数を初期設定（64）とする
        Dim inUnitsByLineMax As Integer = CentralMaxAddressOld

        ' inUnitsByLineMax starts at CentralMaxAddressOld and is replaced by the master's
        ' InUnitsByLine only when both controller and Master are present. It becomes the numeric
        ' value of the 集中アドレス column.
        If controller IsNot Nothing AndAlso controller.Master IsNot Nothing Then
            ' masterLink の入力可能な内部ユニット数を取得する
            inUnitsByLineMax = controller.Master.InUnitsByLine
        End If

        _controllerAddressItems = controllerAddressItems
        _controllerType = controllerTypeKey
        _dialogMode = DialogModeKeys.コントローラ
        ' controller may be Nothing because the parameter is optional. Every later use checks both
        ' controller and Master before reading them.
        _controller = controller

        Me._cols = New Dictionary(Of ColumnKeys, CellInformation)

        ' Window initialization runs before the caption is set, so the caption assigned below is
        ' the one that is shown.
        initializeWindow(Me)

        Dim controllerName As String = String.Empty
        If controller IsNot Nothing AndAlso controller.Master IsNot Nothing Then
            controllerName = controller.Master.Name
        End If

        Me.Text = getString("D0004F0000")
        ' The master name is appended in brackets only when it is non-empty. With no controller or
        ' no Master, the caption is just the base string.
        If controllerName <> String.Empty Then
            Me.Text += " - [" & controllerName & "]"
        End If
        ' 表示列数とヘッダー名を定義、編集可能であるか、形式、（サイズ）を定義
        Me._cols.Add(ColumnKeys.No, New CellInformation(ColumnKeys.No, getString("D0004F0014"), True, CellInformationAlignTypes.Center, False, 0, 0))

        ' Each controller type gets its own ordered column set. A type not named in any Case gets
        ' only the No column.
        Select Case Me._controllerType
            Case ControllerTypeKeys.MasterCC, ControllerTypeKeys.ExControllerA

                _cols.Add(ColumnKeys.中継IFアドレス, New CellInformation(ColumnKeys.中継IFアドレス, getString("D0004F0031"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.LINE_No, New CellInformation(ColumnKeys.LINE_No, getString("D0004F0023"), True, CellInformationAlignTypes.Right, True, 0, 0))
                ' In controller mode the system-address column uses 31 and 0 for its last two
                ' values, unlike the adapter constant and 1 used in the unit overloads.
                _cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0015"), True, CellInformationAlignTypes.Right, True, 31, 0))
                _cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0016"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.親室内ユニット番号, New CellInformation(ColumnKeys.親室内ユニット番号, getString("D0004F0026"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.系統名称, New CellInformation(ColumnKeys.系統名称, getString("D0004F0024"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室外機器名称, New CellInformation(ColumnKeys.室外機器名称, getString("D0004F0027"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室外機形名, New CellInformation(ColumnKeys.室外機形名, getString("D0004F0028"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0018"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, getString("D0004F0019"), False, CellInformationAlignTypes.Left, True, 0, 0))
                ' Inside this shared case, the テナント column is added for MasterCC only, not for
                ' ExControllerA.
                If _controllerType = ControllerTypeKeys.MasterCC Then
                    _cols.Add(ColumnKeys.テナント, New CellInformation(ColumnKeys.テナント, getString("D0004F0029"), False, CellInformationAlignTypes.Left, False, 0, 0))
                End If
                _cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, getString("D0004F0020"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内機器名称, New CellInformation(ColumnKeys.室内機器名称, getString("D0004F0021"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, getString("D0004F0030"), False, CellInformationAlignTypes.Left, True, 0, 0))
                ' The central-address column is added last in this case and is the only one here
                ' that uses the per-line maximum worked out above.
                _cols.Add(ColumnKeys.集中アドレス, New CellInformation(ColumnKeys.集中アドレス, getString("D0004F0022"), True, CellInformationAlignTypes.Right, False, inUnitsByLineMax, 1))

            ' Multipurpose controllers get no relay IF, line number, outdoor or tenant columns,
            ' but they do get a group-address column.
            Case ControllerTypeKeys.MultiPurposeController, ControllerTypeKeys.MultiPurposeControllerLite

                _cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0015"), True, CellInformationAlignTypes.Right, True, 31, 0))
                _cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0016"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.グループアドレス, New CellInformation(ColumnKeys.グループアドレス, getString("D0004F0017"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0018"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, getString("D0004F0019"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, getString("D0004F0020"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内機器名称, New CellInformation(ColumnKeys.室内機器名称, getString("D0004F0021"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, getString("D0004F0030"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.集中アドレス, New CellInformation(ColumnKeys.集中アドレス, getString("D0004F0022"), True, CellInformationAlignTypes.Right, False, inUnitsByLineMax, 1))

            ' ExControllerB shows a reduced set: no floor, room or equipment-name columns, but it
            ' keeps the line number and group address.
            Case ControllerTypeKeys.ExControllerB

                ' 系統アドレス、室内ユニット番号
                _cols.Add(ColumnKeys.LINE_No, New CellInformation(ColumnKeys.LINE_No, getString("D0004F0023"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0015"), True, CellInformationAlignTypes.Right, True, 31, 0))
                _cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0016"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.グループアドレス, New CellInformation(ColumnKeys.グループアドレス, getString("D0004F0017"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.系統名称, New CellInformation(ColumnKeys.系統名称, getString("D0004F0024"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0018"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.集中アドレス, New CellInformation(ColumnKeys.集中アドレス, getString("D0004F0022"), True, CellInformationAlignTypes.Right, False, inUnitsByLineMax, 1))

            ' One case serves three types; the Router-specific checks inside it remove the tenant,
            ' room and central-address columns for Router.
            Case ControllerTypeKeys.CentralRemoteController, ControllerTypeKeys.TouchScreenController, ControllerTypeKeys.Router

                _cols.Add(ColumnKeys.LINE_No, New CellInformation(ColumnKeys.LINE_No, getString("D0004F0023"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, getString("D0004F0015"), True, CellInformationAlignTypes.Right, True, 31, 0))
                _cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, getString("D0004F0016"), True, CellInformationAlignTypes.Right, True, 0, 0))

                _cols.Add(ColumnKeys.親室内ユニット番号, New CellInformation(ColumnKeys.親室内ユニット番号, getString("D0004F0026"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.系統名称, New CellInformation(ColumnKeys.系統名称, getString("D0004F0024"), False, CellInformationAlignTypes.Left, True, 0, 0))
                '2023/03/31 Add Start For BV-004
                _cols.Add(ColumnKeys.室外機器名称, New CellInformation(ColumnKeys.室外機器名称, getString("D0004F0027"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室外機形名, New CellInformation(ColumnKeys.室外機形名, getString("D0004F0028"), False, CellInformationAlignTypes.Left, True, 0, 0))
                '2023/03/31 Add End
                _cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, getString("D0004F0018"), True, CellInformationAlignTypes.Right, True, 0, 0))
                _cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, getString("D0004F0019"), False, CellInformationAlignTypes.Left, True, 0, 0))
                ' For Router, both the tenant and room columns are left out, so its row layout has
                ' two fewer columns at this point.
                If _controllerType <> ControllerTypeKeys.Router Then
                    _cols.Add(ColumnKeys.テナント, New CellInformation(ColumnKeys.テナント, getString("D0004F0029"), False, CellInformationAlignTypes.Left, False, 0, 0))
                    _cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, getString("D0004F0020"), False, CellInformationAlignTypes.Left, True, 0, 0))
                End If
                _cols.Add(ColumnKeys.室内機器名称, New CellInformation(ColumnKeys.室内機器名称, getString("D0004F0021"), False, CellInformationAlignTypes.Left, True, 0, 0))
                _cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, getString("D0004F0030"), False, CellInformationAlignTypes.Left, True, 0, 0))
                ' ルータの場合、集中アドレスの設定は1/24～選択している行数のみ
                If Me._controllerType <> ControllerTypeKeys.Router Then
                    ' Without this column, Router rows have no central-address value to edit in
                    ' the grid.
                    _cols.Add(ColumnKeys.集中アドレス, New CellInformation(ColumnKeys.集中アドレス, getString("D0004F0022"), True, CellInformationAlignTypes.Right, False, inUnitsByLineMax, 1))
                End If

        End Select

        ' settings for c1fleGrid.
        ' セルの色分けを初期化
        RegistCellStyles()
        ' 詳細を読み込む
        ReadAddresses()

        Me.InitializeFirstActiveCell()

        HighDpiInitialize.InitFlexGrid(Me._mainGrid)

        ' Only this overload auto-sizes columns. It does so after high-DPI setup and before the
        ' width is measured, so the form size reflects the sized columns.
        Me._mainGrid.AutoSizeCols()

        'MIスケールに対応
        Dim gridWidth As Integer = getGridWidth()
        ' The same 1280-pixel cap as in the unit overloads applies here.
        Me.Width = gridWidth
        If Me.Width > 1280 Then
            Me.Width = 1280
        End If

        Me.CenterToScreen()

        ' The button state is assigned in both branches, so a state left over from an earlier
        ' Initialize call never persists.
        If _controllerType <> ControllerTypeKeys.Router Then
            ' T-LINK以外の場合、自動アドレス付番を有効にする
            Me._autoAddressButton.Enabled = True
        Else
            ' T-LINKの場合、自動アドレス付番を無効にする
            Me._autoAddressButton.Enabled = False
        End If

    End Sub

#End Region
End Class
