' Fills the address-setting grid for one outdoor unit. Initialize first defines the columns and
' works out the upper limits for the system-address and indoor-address columns. It then resets the
' grid and gathers units from the unit's tubing system: either a system group, or the group
' members, individuals and leak detector interfaces. It turns them into ControllerAddressItem
' rows, sorted by system tab, system name, group name and order. With no outdoor unit it shows one
' empty row and disables OK and auto-address. It ends by sizing the dialog and centering it.
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog

    ''' <summary>
    ''' The indoor-address column limit is 64 by default and becomes 128 when the tubing system's
    ''' GetAddressState is true.
    ''' </summary>
    Private Const CentralMaxAddressOld As Integer = 64
    Private Const CentralMaxAddressNew As Integer = 128

    ''' <summary>
    ''' The steps must run in order: columns are built before RegistCellStyles and before the grid
    ''' column count is taken from _cols.
    ''' </summary>
    Public Sub Initialize(outdoorUnit As OutdoorUnit) Implements IAddressSettingDialog.Initialize

        ' Link system numbers are refreshed before any address is read or any row is built.
        MyBase._document.RefreshLinkSystemNumbers()

        Me._dialogMode = DialogModeKeys.室外機
        ' May be Nothing; that case returns early, after the grid has been reset.
        Me._outdoorUnit = outdoorUnit


        ' 行列数設定 ----------------------
        ' 各列の設定を行う
        Me._cols = New Dictionary(Of ColumnKeys, CellInformation)

        ' ▼▼▼ 2016/11/01 #161 エラー隠蔽 修正
        Me._cols.Add(ColumnKeys.No, New CellInformation(ColumnKeys.No, MyBase.getString("D0004F0004"), True, CellInformationAlignTypes.Center))

        '[E535]機能要求No.0519 設定画面のヘッダーを「型番」から「品名」に修正 一覧の一番左
        Me._cols.Add(ColumnKeys.室内ユニット形名, New CellInformation(ColumnKeys.室内ユニット形名, MyBase.getString("D0004F0005"), False, CellInformationAlignTypes.Left, True))
        Me._cols.Add(ColumnKeys.室内ユニット番号, New CellInformation(ColumnKeys.室内ユニット番号, MyBase.getString("D0004F0006"), True, CellInformationAlignTypes.Right, True))
        Me._cols.Add(ColumnKeys.階名称, New CellInformation(ColumnKeys.階名称, MyBase.getString("D0004F0007"), False, CellInformationAlignTypes.Left, True))
        Me._cols.Add(ColumnKeys.部屋名, New CellInformation(ColumnKeys.部屋名, MyBase.getString("D0004F0008"), False, CellInformationAlignTypes.Left, True))
        Me._cols.Add(ColumnKeys.室外機器名称, New CellInformation(ColumnKeys.室外機器名称, MyBase.getString("D0004F0009"), False, CellInformationAlignTypes.Left, True))

        ' ▼▼▼ 2018/01/29 複数室内ユニット 追加
        Me._cols.Add(ColumnKeys.親室内ユニット番号, New CellInformation(ColumnKeys.親室内ユニット番号, MyBase.getString("D0004F0010"), True, CellInformationAlignTypes.Right, True))
        ' ▲▲▲ 2018/01/29 複数室内ユニット 追加


        ' ▲▲▲ 2016/11/01 #161 エラー隠蔽 修正
        Me._cols.Add(ColumnKeys.グループアドレス, New CellInformation(ColumnKeys.グループアドレス, MyBase.getString("D0004F0011"), True, CellInformationAlignTypes.Right, True))



        ' 系統に制御アドレスの設定があればそれをデフォルトにする
        Dim maxLen As Integer = 0
        ' The key defaults to 132; only PAC and HomePAC switch it to 131, and every other product
        ' keeps 132. It also stays 132 when outdoorUnit is Nothing.
        Dim maxLenKey As Integer = 132
        If outdoorUnit IsNot Nothing Then
            Select Case outdoorUnit.TubingSystem.Product
                Case GlobalModule.ProductEnum.PAC, GlobalModule.ProductEnum.HomePAC
                    maxLenKey = 131
                Case GlobalModule.ProductEnum.スーパーエコキュート
                    maxLenKey = 132
                Case GlobalModule.ProductEnum.マルチタイプ
                    maxLenKey = 132
                Case Else
                    ' その他の場合は未定義だが以降の処理を行う
            End Select
        End If

        ' A missing key or a stored value of zero both fall back to 28. For example, a PAC unit
        ' whose DefaultValues(131).Value is 0 gets maxLen 28, while a stored 50 would give 50.
        If FixedDatas.DefaultValues.ContainsKey(maxLenKey) AndAlso FixedDatas.DefaultValues(maxLenKey).Value <> 0 Then
            maxLen = FixedDatas.DefaultValues(maxLenKey).Value
        Else
            ' 無ければデフォルト値を使う
            maxLen = 28
        End If

        ' ▼▼▼ 2016/11/01 #161 エラー隠蔽 修正
        Me._cols.Add(ColumnKeys.系統アドレス, New CellInformation(ColumnKeys.系統アドレス, MyBase.getString("D0004F0012"), True, CellInformationAlignTypes.Right, False, maxLen, 1))
        ' ▲▲▲ 2016/11/01 #161 エラー隠蔽 修正

        Dim indoorMaxLen As Integer = CentralMaxAddressOld
        ' For example, a unit whose tubing system returns True from GetAddressState gets an indoor
        ' column limit of 128; a Nothing unit or Nothing system keeps 64.
        If outdoorUnit IsNot Nothing AndAlso Not (outdoorUnit.TubingSystem Is Nothing) AndAlso outdoorUnit.TubingSystem.GetAddressState Then
            indoorMaxLen = CentralMaxAddressNew
        End If

        ' ▼▼▼ 2016/11/01 #161 エラー隠蔽 修正
        Me._cols.Add(ColumnKeys.室内アドレス, New CellInformation(ColumnKeys.室内アドレス, MyBase.getString("D0004F0013"), True, CellInformationAlignTypes.Right, False, indoorMaxLen, 1))
        ' ▲▲▲ 2016/11/01 #161 エラー隠蔽 修正

        ' 各セルのスタイルの設定を行う
        Me.RegistCellStyles()

        ' データのバインドを行う
        Me._mainGrid.BeginUpdate()
        ' クリア
        Me._mainGrid.Rows.Count = 1
        ' Resets the grid to one fixed header row, discarding old data rows. The header's current
        ' display height is then doubled, and the column count is matched to _cols.
        Me._mainGrid.Rows.Fixed = 1
        Me._mainGrid.Rows(0).HeightDisplay *= 2
        Me._mainGrid.Cols.Count = Me._cols.Count

        '------------ 追加処理 2014/05/13 ↓ ----------------------------

        ' 室外ユニットがない場合はここで抜ける (系統単位の操作)
        If Me._outdoorUnit Is Nothing Then

            ' Set before AddRow, so row-building code can tell rows are being loaded rather than
            ' edited.
            Me._loading = True ' ▼▼▼0630 追加

            ' Adds one row built from Nothing as a placeholder. Disabling OK and auto-address
            ' keeps this placeholder from being confirmed or auto-filled.
            Me.AddRow(Nothing)

            Me._okButton.Enabled = False
            Me._autoAddressButton.Enabled = False ' ▼▼▼2019/03/26 Add
            Me._mainGrid.EndUpdate()
            Return
        End If

        ' Refreshed before its Address is read into the list below.
        Me._outdoorUnit.RefreshAddresses()

        Me._loading = True
        Dim indoors As New SortedList(Of Integer, IndoorUnit)

        Dim _List As List(Of Object) = Nothing

        ' A positive SystemGroupKey selects every indoor unit in that system group, ordered by
        ' tubing system key, then by Order. Otherwise, group members, individual units and leak
        ' detector interfaces of this tubing system are combined.
        If outdoorUnit.SystemGroupKey > 0 Then
            _List = New List(Of Object)

            ' システム数・室内ユニット取得
            For Each groupUnit In Me._outdoorUnit.TubingSystem.IndoorUnits.GetSystemGroupIndoorUnits(outdoorUnit.SystemGroupKey) _
                                                                           .OrderBy(Function(iu) iu.TubingSystem.Key) _
                                                                           .ThenBy(Function(iu) iu.Order) _
                                                                           .ToList
                _List.Add(groupUnit)
            Next

        Else
            _List = Me.GetGrpMember(Me._outdoorUnit.TubingSystem)
            _List.AddRange(Me.GetIndividuals(Me._outdoorUnit.TubingSystem))

            ' ▼▼▼2019/08/22 漏洩検知器 - 建築図作成の必要はないけど、連動制御器としてグループに割当業務追加
            _List.AddRange(Me.GetLeakDetectorIF(Me._outdoorUnit.TubingSystem))
            ' ▲▲▲2019/08/22 漏洩検知器 - 同上
        End If

        ' In the IsLC branch, outdoor unit addresses come only from the indoor units' own systems.
        ' Ventilators and ERVKits are added without refreshing, and LeakDetectorIF objects match
        ' no case, so they are skipped.
        If Me._outdoorUnit.TubingSystem.IsLC Then
            Dim oldOU As OutdoorUnit = Nothing
            Dim addresses As New List(Of ControllerAddressItem)

            For Each obj In _List
                Select Case True
                    Case TypeOf obj Is IndoorUnit
                        Dim child As IndoorUnit = DirectCast(obj, IndoorUnit)
                        If child.TubingSystem IsNot Nothing Then
                            ' Only the previous unit is compared, so a sequence such as A, A, B, A
                            ' refreshes A's outdoor unit twice. The Contains check still adds each
                            ' outdoor address once.
                            If oldOU Is Nothing OrElse Not oldOU.Equals(child.TubingSystem.OutdoorUnits.First()) Then
                                oldOU = child.TubingSystem.OutdoorUnits.First()
                                oldOU.RefreshAddresses()
                                If Not addresses.Contains(oldOU.Address) Then
                                    addresses.Add(oldOU.Address)
                                End If
                            End If
                            addresses.Add(child.Address)
                        End If
                    Case TypeOf obj Is Ventilator
                        Dim child As Ventilator = DirectCast(obj, Ventilator)
                        addresses.Add(child.Address)
                    Case TypeOf obj Is ERVKit
                        Dim child As ERVKit = DirectCast(obj, ERVKit)
                        addresses.Add(child.Address)
                End Select
            Next

            ' The sort is by system tab index, then system name, then group name, then Order, so
            ' rows from the same system and group stay together.
            For Each item In addresses.OrderBy(Function(address) Me.GetSystemTabIndex(address.TubingSystemName)) _
                                      .ThenBy(Function(address) address.TubingSystemName) _
                                      .ThenBy(Function(address) address.GetGroupName) _
                                      .ThenBy(Function(address) address.Order)
                AddRow(item)
            Next

        Else
            ' The starting outdoor unit's address is always the first entry, even before any
            ' indoor unit is seen.
            Dim currentOU As OutdoorUnit = Me._outdoorUnit

            Dim addresses As New List(Of ControllerAddressItem)

            addresses.Add(currentOU.Address)

            For Each obj In _List
                Select Case True
                    Case TypeOf obj Is IndoorUnit
                        Dim child As IndoorUnit = DirectCast(obj, IndoorUnit)
                        If child.TubingSystem IsNot Nothing Then
                            ' When the current outdoor unit belongs to a large PAC system,
                            ' switching is skipped. Only the starting unit's outdoor address
                            ' appears, plus any added before that system was reached.
                            If currentOU Is Nothing OrElse Not currentOU.TubingSystem.isLargePAC Then
                                If currentOU Is Nothing OrElse Not currentOU.Equals(child.TubingSystem.OutdoorUnits.First()) Then
                                    currentOU = child.TubingSystem.OutdoorUnits.First()

                                    currentOU.RefreshAddresses()
                                    If Not addresses.Contains(currentOU.Address) Then
                                        addresses.Add(currentOU.Address)
                                    End If
                                End If
                            End If

                            ' Each indoor unit's address is refreshed, and its group info is set,
                            ' before the address is captured.
                            child.RefreshAddresses()

                            setGroupInfo(child) ' ▼▼▼20221102

                            addresses.Add(child.Address)
                        End If
                    ' Unlike the IsLC branch, leak detectors, ventilators and ERVKits all refresh
                    ' their addresses before being added.
                    Case TypeOf obj Is LeakDetectorIF
                        Dim x As LeakDetectorIF = DirectCast(obj, LeakDetectorIF)
                        x.RefreshAddresses()
                        addresses.Add(x.Address)
                    Case TypeOf obj Is Ventilator
                        Dim x As Ventilator = DirectCast(obj, Ventilator)
                        x.RefreshAddresses()
                        addresses.Add(x.Address)
                    Case TypeOf obj Is ERVKit
                        Dim x As ERVKit = DirectCast(obj, ERVKit)
                        x.RefreshAddresses()
                        addresses.Add(x.Address)
                End Select
            Next

            ' This uses the same ordering as the IsLC branch, so both modes list rows identically.
            For Each item In addresses.OrderBy(Function(address) Me.GetSystemTabIndex(address.TubingSystemName)) _
                                      .ThenBy(Function(address) address.TubingSystemName) _
                                      .ThenBy(Function(address) address.GetGroupName) _
                                      .ThenBy(Function(address) address.Order)
                AddRow(item)
            Next

        End If
        '------------ 追加処理 2014/05/13 ↑ ----------------------------
        Me._loading = False

        ' Runs after all rows exist, so DPI scaling covers the final row and column set.
        HighDpiInitialize.InitFlexGrid(Me._mainGrid)

        ' Runs before EndUpdate, while the grid is still holding back its redraw.
        InitializeFirstActiveCell()

        Me._mainGrid.EndUpdate()

        ' The dialog width follows the grid's total width, capped at 1280. For example, a
        ' 1500-wide grid gives a 1280-wide dialog.
        Dim bodyWidth = getGridWidth()
        Me.Width = bodyWidth
        If Me.Width > 1280 Then
            Me.Width = 1280
        End If

        ' Centering happens after the width is final, so the resized dialog is the one that is
        ' centered.
        Me.CenterToScreen()

        ' ▲▲▲ 2014/05/13 2戸建複数人数・個別ID対応 added
        ' ▲▲▲ 2013/02/13 システム数対応 added

        Me.isSystemAddressInput = True

    End Sub

End Class
