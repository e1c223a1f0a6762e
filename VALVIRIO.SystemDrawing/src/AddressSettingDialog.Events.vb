' Handles the address setting dialog's buttons and grid events: auto-numbering fills the rightmost
' column, OK and Cancel set the dialog result and hide the form, and grid edits are checked and
' copied to related rows. Auto-numbering groups rows by the MaxValue in their CellInformation and
' writes 1, 2, 3 and so on into eligible cells, restarting per relay address for some controller
' types. BeforeEdit blocks disabled cells and sets the IME per column, and CellChanged validates
' each edit, reverting to the value kept in _preValueDic when it fails. Accepted edits to a system
' address or central address are copied from a leader row to its follower rows, found through the
' model object that each row's column 0 UserData links to. OK applies the grid through
' RefrectionData only after DuplicateAdrsCheck finds no conflict.
Imports VALVIRIO.SystemDrawing.Controller.ControllerAddressSetting
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.ModelObjectExtender
Imports VALVIRIO.SystemDrawing.Model.Option
Imports VALVIRIO.SystemDrawing.Model.Memento
Imports VALVIRIO.SystemDrawing.Controller.Common
Imports C1.Win.C1FlexGrid

Partial Public Class AddressSettingDialog
    Inherits DialogBase


#Region "自動採番ボタン押下"
    ''' <summary>
    ''' 自動採番ボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _autoAddressButton_Click(sender As Object, e As EventArgs) Handles _autoAddressButton.Click
        ' The rightmost grid column is always the numbering target; if it is read-only the click
        ' does nothing, otherwise the user confirms via a message built from the D0004M0000
        ' resource and the header cell in row 0, with line breaks stripped so a two-line header
        ' reads as one line.
        Dim selectColIndex As Integer = _mainGrid.Cols.Count - 1
        If _mainGrid.Cols(selectColIndex).AllowEditing Then

            If Windows.Forms.MessageBox.Show(String.Format(getString("D0004M0000"), _mainGrid.Item(0, selectColIndex).ToString.Replace(Environment.NewLine, String.Empty)),
                               Application.ProductName,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Information) = DialogResult.Yes Then
            Else
                ' Answering No leaves the grid unchanged.
                Return
            End If
        Else
            Return
        End If
        ' When true, numbering restarts at 1 for each distinct value of the ColumnKeys.中継IFアドレス
        ' column instead of running once over the whole column; only controller mode with the
        ' listed controller types turns it on, and every other type or mode keeps it False.
        Dim isAutoAddressExcludeEmptyCol As Boolean = False
        Select Case _dialogMode
            Case AddressSettingDialog.DialogModeKeys.コントローラ
                Select Case _controllerType
                    Case ControllerTypeKeys.ATC_000A, ControllerTypeKeys.ATC_001A
                        isAutoAddressExcludeEmptyCol = True
                    Case ControllerTypeKeys.DTC_002, ControllerTypeKeys.DTC_002A
                        isAutoAddressExcludeEmptyCol = True
                    Case ControllerTypeKeys.UTC_001
                        isAutoAddressExcludeEmptyCol = True
                    Case ControllerTypeKeys.UTC_002
                        isAutoAddressExcludeEmptyCol = True
                    Case Else
                End Select
        End Select
        ' Groups rows by the MaxValue of their CellInformation; because SortedList orders keys
        ' ascending, the group with the smallest upper bound is numbered first, and each list
        ' keeps its rows in grid order.
        Dim targetInfoDic As New SortedList(Of Integer, List(Of Integer))
        Select Case _dialogMode
            Case AddressSettingDialog.DialogModeKeys.室外機
                '単位室外機タブの自動採番するレイヤー数
                Dim targetColInfo As CellInformation = TryCast(_mainGrid.Cols(selectColIndex).UserData, CellInformation)
                If targetColInfo IsNot Nothing Then
                    targetInfoDic.Add(targetColInfo.MaxValue, New List(Of Integer))

                    For targetRowX As Integer = _mainGrid.Rows.Fixed To _mainGrid.Rows.Count - 1
                        targetInfoDic(targetColInfo.MaxValue).Add(targetRowX)
                    Next
                End If
            Case AddressSettingDialog.DialogModeKeys.コントローラ
                '行数が分かり難いため、
                'セカンダリキー（第二キー）のレイヤー数を設定する行数を所持している辞書を作成する
                '辞書（SortedList）のKey:セカンダリキーのアドレス範囲の最大値　Value:その最大値を入力しているセル位置の辞書
                'セカンダリキーの種類だけKey、セカンダリキーに該当するセルの行数の配列数だけValueの中身
                For targetRowX As Integer = _mainGrid.Rows.Fixed To _mainGrid.Rows.Count - 1
                    ' In controller mode each cell carries its own CellInformation, so rows are
                    ' grouped per cell, and rows without it are left out of numbering entirely.
                    Dim targetColInfo As CellInformation = TryCast(_mainGrid.GetUserData(targetRowX, selectColIndex), CellInformation)
                    If targetColInfo Is Nothing Then
                        Continue For
                    End If
                    If Not targetInfoDic.ContainsKey(targetColInfo.MaxValue) Then
                        targetInfoDic.Add(targetColInfo.MaxValue, New List(Of Integer))
                    End If
                    targetInfoDic(targetColInfo.MaxValue).Add(targetRowX)
                Next
        End Select

        If isAutoAddressExcludeEmptyCol Then
            ' Distinct relay addresses in first-seen row order; a Nothing cell is treated as an
            ' empty string, so all such rows form one group of their own.
            Dim telenetAddressList As New List(Of String)
            Dim targetColumn As ColumnKeys = ColumnKeys.中継IFアドレス
            For targetRowX As Integer = _mainGrid.Rows.Fixed To _mainGrid.Rows.Count - 1
                Dim telenetAddress As String = String.Empty
                If _mainGrid.Item(targetRowX, targetColumn) IsNot Nothing Then
                    telenetAddress = _mainGrid.Item(targetRowX, targetColumn).ToString
                End If
                If Not telenetAddressList.Contains(telenetAddress) Then
                    telenetAddressList.Add(telenetAddress)
                End If
            Next

            If telenetAddressList.Count > 0 Then
                For Each telenetAddress As String In telenetAddressList
                    ' Numbering restarts for each relay address, and only rows holding that
                    ' address are written; for example rows with addresses "1", "1", "2" receive
                    ' 1, 2 and 1.
                    Dim value As Integer = 1
                    For Each targetInfo In targetInfoDic
                        ' The bound is tested only when a group is entered: with keys 2 and 8 and
                        ' three eligible rows under key 2, those rows get 1, 2 and 3 and the key-8
                        ' rows continue from 4; a group whose key is already below the running
                        ' value is skipped whole.
                        If value > targetInfo.Key Then
                            Continue For
                        End If
                        For Each targetRowX As Integer In targetInfo.Value
                            Dim targetTelnetAddress As String = String.Empty
                            If _mainGrid.Item(targetRowX, targetColumn) IsNot Nothing Then
                                targetTelnetAddress = _mainGrid.Item(targetRowX, targetColumn).ToString
                            End If
                            If targetTelnetAddress = telenetAddress Then
                                Dim isMatchStyle As Boolean = True

                                ' Disabled and child cells are neither written nor counted, so the
                                ' next eligible row takes the same number; a cell with no style at
                                ' all is numbered.
                                If _mainGrid.GetCellStyle(targetRowX, selectColIndex) IsNot Nothing Then
                                    If _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.NotEnabled OrElse
                                   _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.NotEnabledAlignRight OrElse
                                   _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.ChildCellAlignLeft OrElse
                                   _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.ChildCellAlignRight Then
                                        isMatchStyle = False
                                    End If
                                End If
                                If isMatchStyle Then
                                    _mainGrid.Item(targetRowX, selectColIndex) = value.ToString
                                    value += 1
                                End If
                            End If
                        Next
                    Next
                Next
            End If
        Else
            '入力セル毎にアドレスを自動採番する
            Dim value As Integer = 1
            ' One running value spans every group here, ignoring the relay address, so a later
            ' group starts where the previous one stopped.
            For Each targetInfo In targetInfoDic
                If value > targetInfo.Key Then
                    Continue For
                End If
                For Each targetRowX As Integer In targetInfo.Value
                    Dim isMatchStyle As Boolean = True
                    If _mainGrid.GetCellStyle(targetRowX, selectColIndex) IsNot Nothing Then
                        If _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.NotEnabled OrElse
                                _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.NotEnabledAlignRight OrElse
                                _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.ChildCellAlignLeft OrElse
                                _mainGrid.GetCellStyle(targetRowX, selectColIndex).Name = CellStyleNames.ChildCellAlignRight Then
                            isMatchStyle = False
                        End If
                    End If
                    If isMatchStyle Then
                        _mainGrid.Item(targetRowX, selectColIndex) = value.ToString
                        value += 1
                    End If
                Next
            Next
        End If
    End Sub
#End Region

    Private Sub cancel_Button_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        ' Cancel sets the result without calling RefrectionData, so the grid's edits are not
        ' applied.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
#Region "OKボタン押下"
    ''' <summary>
    '''OKボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        ' DuplicateAdrsCheck returns a message resource key, or an empty string when there is no
        ' conflict; any key blocks OK and keeps the dialog open for correction.
        Dim outputMessage As String = DuplicateAdrsCheck()
        If outputMessage <> String.Empty Then
            Windows.Forms.MessageBox.Show(getString(outputMessage),
                               Application.ProductName,
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Warning)
            Return
        End If
        ' Data is applied only after the duplicate check passes, and before the result is set.
        RefrectionData()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
#End Region

#Region "自己よりレイヤー毎のフォロワーへ入力を反映する"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on BeforeEdit and CellChanged below bind to this
    ''' grid.
    ''' </summary>
    Friend WithEvents _mainGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' 開始編集時のイベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _mainGrid_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _mainGrid.BeforeEdit
        '無効セルは選択不可
        If _mainGrid.GetCellStyle(e.Row, e.Col) IsNot Nothing Then
            ' Only the two NotEnabled styles block editing; the child-cell styles that
            ' auto-numbering skips stay editable here.
            If _mainGrid.GetCellStyle(e.Row, e.Col).Name = CellStyleNames.NotEnabled OrElse
                    _mainGrid.GetCellStyle(e.Row, e.Col).Name = CellStyleNames.NotEnabledAlignRight Then
                e.Cancel = True
            End If
        End If

        '入力モードの切替
        Dim cellInfo As CellInformation = _mainGrid.Cols(e.Col).UserData
        If cellInfo IsNot Nothing AndAlso cellInfo.IsNumeric Then
            _mainGrid.ImeMode = ImeMode.Off
        Else
            _mainGrid.ImeMode = ImeMode.Inherit
        End If

    End Sub

    ''' <summary>
    ''' User入力時のイベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _mainGrid_CellChanged(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _mainGrid.CellChanged
        Dim isError As Boolean = False
        ' Detached while running because the SetData and Item writes below change cells and can
        ' raise this event again; the Finally block re-attaches it on every exit, including the
        ' early Return and exceptions.
        RemoveHandler _mainGrid.CellChanged, AddressOf _mainGrid_CellChanged
        Try
            'Validating
            OnCellEditValidating(_mainGrid, e.Row, e.Col, isError)
            ' Previous values are stored under a "row-col" key such as "5-3"; a rejected entry
            ' restores the last accepted value, or an empty string when this cell has never passed
            ' validation in this handler.
            If isError Then
                '入力前の値に戻す
                If _preValueDic.ContainsKey(e.Row.ToString & "-" & e.Col.ToString) Then
                    ' Passing False writes the stored value back without coercing it to the
                    ' column's data type.
                    _mainGrid.SetData(e.Row, e.Col, _preValueDic(e.Row.ToString & "-" & e.Col.ToString), False)
                Else
                    _mainGrid.SetData(e.Row, e.Col, "", False)
                End If
            Else
                '入力前の値を保存
                If _preValueDic.ContainsKey(e.Row.ToString & "-" & e.Col.ToString) Then
                    ' Records the accepted value so the next rejected edit of the same cell can
                    ' revert to it.
                    _preValueDic(e.Row.ToString & "-" & e.Col.ToString) = _mainGrid.GetData(e.Row, e.Col)
                Else
                    _preValueDic.Add(e.Row.ToString & "-" & e.Col.ToString, _mainGrid.GetData(e.Row, e.Col))
                End If

            End If

            ' Columns without CellInformation skip propagation; validation above has already run
            ' for them.
            If _mainGrid.Cols(e.Col).UserData Is Nothing Then
                Return
            End If
            Select Case _dialogMode
                Case AddressSettingDialog.DialogModeKeys.室外機
                    Select Case DirectCast(_mainGrid.Cols(e.Col).UserData, CellInformation).Key
                        Case ColumnKeys.系統アドレス
                            '単位室外機タブの室外機のアドレスを設定した場合、フォロワー室外機に反映する
                            Dim controllerCellUserData As ControllerAddressItem = Nothing
                            ' Column 0 UserData holds the ControllerAddressItem that links each
                            ' row to a model object; only edits on an outdoor unit row propagate.
                            controllerCellUserData = _mainGrid.GetUserData(e.Row, 0)
                            Select Case controllerCellUserData.LinkedObjectType
                                Case ObjectTypeKeys.室外機
                                    Dim targetOutdoorUnit = DirectCast(controllerCellUserData.LinkedObject, OutdoorUnit)
                                    ' For an IsLC system, every later row whose indoor unit's
                                    ' tubing system lists this outdoor unit first receives the
                                    ' address; the scan runs to the last row rather than stopping
                                    ' at the next outdoor unit.
                                    If targetOutdoorUnit.TubingSystem.IsLC Then
                                        For targetRowIndex As Integer = e.Row + 1 To _mainGrid.Rows.Count - 1
                                            controllerCellUserData = _mainGrid.GetUserData(targetRowIndex, 0)
                                            Select Case controllerCellUserData.LinkedObjectType
                                                Case ObjectTypeKeys.室内機
                                                    Dim targetIndoorUnit = DirectCast(controllerCellUserData.LinkedObject, IndoorUnit)
                                                    If targetOutdoorUnit.Equals(targetIndoorUnit.TubingSystem.OutdoorUnits.First) Then
                                                        ' Target cells that are Nothing, start with "(" or
                                                        ' show the TCC_LINK adapter system address are left
                                                        ' untouched, so blank follower cells are not filled
                                                        ' by this copy.
                                                        If _mainGrid.Item(targetRowIndex, e.Col) IsNot Nothing _
                                                            AndAlso Not _mainGrid.Item(targetRowIndex, e.Col).ToString.StartsWith("(") _
                                                            AndAlso _mainGrid.Item(targetRowIndex, e.Col).ToString <> ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString Then
                                                            _mainGrid.Item(targetRowIndex, e.Col) = _mainGrid.Item(e.Row, e.Col)
                                                        End If
                                                    End If
                                            End Select
                                        Next
                                    Else
                                        For targetRowIndex As Integer = e.Row + 1 To _mainGrid.Rows.Count - 1
                                            controllerCellUserData = _mainGrid.GetUserData(targetRowIndex, 0)
                                            Select Case controllerCellUserData.LinkedObjectType
                                                Case ObjectTypeKeys.室内機
                                                    Dim targetIndoorUnit = DirectCast(controllerCellUserData.LinkedObject, IndoorUnit)
                                                    ' Outside IsLC, indoor units and LeakDetectorIF rows
                                                    ' both follow; for large PAC systems the leader is
                                                    ' the first unit at the TOP position instead of the
                                                    ' first outdoor unit.
                                                    If targetIndoorUnit.TubingSystem.isLargePAC Then
                                                        If Not targetOutdoorUnit.Equals(targetIndoorUnit.TubingSystem.LargePACUnits(GlobalModule.LargePACSysPos.TOP).Units.First) Then
                                                            Continue For
                                                        End If
                                                    Else
                                                        If Not targetOutdoorUnit.Equals(targetIndoorUnit.TubingSystem.OutdoorUnits.First) Then
                                                            Continue For
                                                        End If
                                                    End If
                                                    If _mainGrid.Item(targetRowIndex, e.Col) IsNot Nothing AndAlso _
                                                        Not _mainGrid.Item(targetRowIndex, e.Col).ToString.StartsWith("(") AndAlso _
                                                         _mainGrid.Item(targetRowIndex, e.Col).ToString <> ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString Then
                                                        _mainGrid.Item(targetRowIndex, e.Col) = _mainGrid.Item(e.Row, e.Col)
                                                    End If
                                                Case ObjectTypeKeys.LeakDetectorIF
                                                    Dim leakDetectorIFAdapter = DirectCast(controllerCellUserData.LinkedObject, LeakDetectorIF)
                                                    If leakDetectorIFAdapter.TubingSystem.isLargePAC Then
                                                        If Not targetOutdoorUnit.Equals(leakDetectorIFAdapter.TubingSystem.LargePACUnits(GlobalModule.LargePACSysPos.TOP).Units.First) Then
                                                            Continue For
                                                        End If
                                                    Else
                                                        If Not targetOutdoorUnit.Equals(leakDetectorIFAdapter.TubingSystem.OutdoorUnits.First) Then
                                                            Continue For
                                                        End If
                                                    End If
                                                    If _mainGrid.Item(targetRowIndex, e.Col) IsNot Nothing AndAlso _
                                                         Not _mainGrid.Item(targetRowIndex, e.Col).ToString.StartsWith("(") AndAlso _
                                                         _mainGrid.Item(targetRowIndex, e.Col).ToString <> ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString Then
                                                        _mainGrid.Item(targetRowIndex, e.Col) = _mainGrid.Item(e.Row, e.Col)
                                                    End If
                                            End Select
                                        Next
                                    End If
                            End Select
                    End Select
                Case AddressSettingDialog.DialogModeKeys.コントローラ
                    '集中アドレスの場合
                    Select Case DirectCast(_mainGrid.Cols(e.Col).UserData, CellInformation).Key
                        Case ColumnKeys.テナント, ColumnKeys.集中アドレス
                            '集中制御（スケジュールタイマー）アドレス1を特定
                            Dim rowData As Object = _mainGrid.GetUserData(e.Row, 0)
                            Dim controlWiringGroupKey As Integer = 0
                            If rowData IsNot Nothing AndAlso TypeOf rowData Is ControllerAddressItem Then
                                Dim addressDivision As ControllerAddressItem = DirectCast(rowData, ControllerAddressItem)
                                If addressDivision.GroupAddress = "1" AndAlso addressDivision.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                    controlWiringGroupKey = DirectCast(addressDivision.LinkedObject, IndoorUnit).ControlWiringGroupKey
                                End If
                            End If

                            ' setFollowerInputCell runs after this block whether or not a group
                            ' key was found.
                            If controlWiringGroupKey <> 0 Then
                                '同じ集中制御グループの集中制御（スケジュールタイマー）アドレス２に反映する
                                Dim targetCellStyleName As String = CellStyleNames.ChildCellAlignLeft
                                If DirectCast(_mainGrid.Cols(e.Col).UserData, CellInformation).Key = ColumnKeys.集中アドレス Then
                                    targetCellStyleName = CellStyleNames.ChildCellAlignRight
                                End If
                                ' Scans from row 0, fixed rows included, skipping the edited row;
                                ' a row is updated only when its GroupAddress is "2" and its
                                ' indoor unit shares the ControlWiringGroupKey, so editing the
                                ' address-1 row of group 7 copies its value to every address-2 row
                                ' of group 7.
                                For targetRowIndex As Integer = 0 To _mainGrid.Rows.Count - 1
                                    If targetRowIndex <> e.Row AndAlso _mainGrid.GetCellStyle(targetRowIndex, e.Col) IsNot Nothing Then
                                        If _mainGrid.GetCellStyle(targetRowIndex, e.Col).Name = targetCellStyleName Then
                                            Dim rowDataCS2 As Object = _mainGrid.GetUserData(targetRowIndex, 0)
                                            If rowDataCS2 IsNot Nothing AndAlso TypeOf rowDataCS2 Is ControllerAddressItem Then
                                                Dim addressDivision As ControllerAddressItem = DirectCast(rowDataCS2, ControllerAddressItem)
                                                If addressDivision.GroupAddress = "2" Then
                                                    Dim isMatch As Boolean = False
                                                    If addressDivision.LinkedObjectType = ObjectTypeKeys.室内機 AndAlso
                                                   DirectCast(addressDivision.LinkedObject, IndoorUnit).ControlWiringGroupKey = controlWiringGroupKey Then
                                                        isMatch = True
                                                    End If
                                                    If isMatch Then
                                                        _mainGrid.Item(targetRowIndex, e.Col) = _mainGrid.Item(e.Row, e.Col)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            'フォロワーアドレスに反映する
                            setFollowerInputCell()
                    End Select
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            ' Re-attached in Finally so the handler stays active after an error, which still
            ' propagates to the caller.
            AddHandler _mainGrid.CellChanged, AddressOf _mainGrid_CellChanged
        End Try
    End Sub


#End Region

End Class
