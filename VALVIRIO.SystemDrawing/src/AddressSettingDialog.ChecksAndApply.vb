' Validates and saves the address grid of the address-setting dialog, partial class.
' DuplicateAdrsCheck reads each grid row into AddressCheck entries and passes them to
' DuplicateCheck1 or DuplicateCheck2, depending on the dialog mode. If a duplicate is found,
' SetFocudErrorRow moves the cursor to an editable cell of the offending row. RefrectionData
' writes the unlocked grid columns back to the linked units' Address objects. Both grid walkers
' depend on _mainGrid's column order matching the enumeration order of _cols, since cells are read
' by running position rather than by key.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.CentralControl
Imports VALVIRIO.WinApp.Ex.Controls
Imports VALVIRIO.SystemDrawing.Model.AddressSettingHelper

Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog

    'セルが入力不能の時の表示色

    ''' <summary>
    ''' ControlLine情報で使用しているか確認（過去分）
    ''' </summary>
    ''' <param name="tsKeys">対象物のTabList</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsExistOldComm(tsKeys As List(Of String)) As Boolean

        ' A missing or empty key list is treated as "in use", so callers get True without any
        ' lookup.
        If tsKeys Is Nothing Then
            Return True
        ElseIf tsKeys.Count = 0 Then
            Return True
        End If

        ' The loop stops at the first True, so the result is True if any key is unparseable or any
        ' listed tubing system has a nonzero control-line state.
        Dim result As Boolean = False
        For Each skeys As String In tsKeys
            Dim key As Integer = 0
            ' A key that is not an integer makes the whole check True at once, rather than being
            ' skipped.
            If Not Integer.TryParse(skeys, key) Then
                result = True
                Exit For
            End If

            ' Keys absent from _document.TubingSystems are ignored and leave the result unchanged.
            ' A list made only of such keys returns False.
            If _document.TubingSystems.Contains(key) Then
                ' Each state is cast to Integer. One nonzero entry is enough to count as used.
                Dim states As GlobalModule.AgeNumber() = _document.TubingSystems(key).GetControlLineState()
                '1つでも使用されている場合true
                result = states.Where(Function(agNmbr) CInt(agNmbr) <> 0).Count > 0
                If result = True Then
                    Exit For
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' 有効行のアドレスの重複をカウント
    ''' ●顕熱・全熱交換の場合
    ''' 系統アドレスと室内アドレスをみる
    ''' ●コントローラの場合
    ''' 一般の場合は、[系統アドレス][室内アドレス]の組み合わせ
    ''' 集中コントローラーの場合は[集中アドレス]をみる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DuplicateAdrsCheck() As String
        ' 当該タブ内での重複チェック
        Dim adrsList As New List(Of AddressCheck)
        ' Separate list for central-address checks. It is filled only for indoor-type rows whose
        ' GroupAddress is not "2", and is used only in controller mode.
        Dim adrsListCntr As New List(Of AddressCheck)

        ' Row 0 is skipped as the header. Every data row must carry a ControllerAddressItem as
        ' user data in column 0.
        For rw As Integer = 1 To _mainGrid.Rows.Count - 1
            Dim obj As ControllerAddressItem = CType(_mainGrid.GetUserData(rw, 0), ControllerAddressItem)

            Dim adrs As String = String.Empty
            Dim line As String = String.Empty
            Dim systemAdrs As String = String.Empty
            Dim cntrAdrs As String = String.Empty
            Dim RelayIFAdrs As String = String.Empty

            Dim cellPosition As Integer = 0
            ' cellPosition advances for every entry in _cols, including the "-" cells skipped
            ' below. This keeps the grid column index aligned with the _cols order.
            For Each cellinfo As KeyValuePair(Of ColumnKeys, CellInformation) In _cols
                Dim value As String = Trim(Convert.ToString(_mainGrid(rw, cellPosition)))
                cellPosition = cellPosition + 1

                ' A "-" cell means the field does not apply, so it leaves the matching variable as
                ' an empty string.
                If value = "-" Then Continue For

                Select Case cellinfo.Key
                    Case ColumnKeys.中継IFアドレス
                        RelayIFAdrs = value
                    Case ColumnKeys.LINE_No
                        line = value
                    Case ColumnKeys.系統アドレス
                        systemAdrs = value
                    Case ColumnKeys.室内アドレス
                        If String.IsNullOrEmpty(value) = False Then adrs = value
                    Case ColumnKeys.集中アドレス
                        If String.IsNullOrEmpty(value) = False Then cntrAdrs = value
                End Select
            Next

            Dim addcheck As New AddressCheck
            ' Every row starts with an empty Address and IsGroupMember set to True. Rows whose
            ' type is not matched below keep the empty address.
            addcheck.UnitObject = obj.LinkedObject
            addcheck.IsGroupMember = True
            addcheck.Address = String.Empty

            '系統アドレス
            Select Case obj.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    addcheck.Address = [String].Format("TCC-Line{0} / Relay Address{1} / System Address:{2}", line, RelayIFAdrs, systemAdrs)
                Case ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit, ObjectTypeKeys.LeakDetectorIF
                    ''集中コントローラー？
                    If obj.GroupAddress <> "2" Then
                        Dim addcheck2 As New AddressCheck
                        addcheck2.UnitObject = addcheck.UnitObject
                        addcheck2.IsGroupMember = True
                        addcheck2.Address = String.Empty
                        If String.IsNullOrEmpty(cntrAdrs) = False Then
                            addcheck2.Address = [String].Format("TCC-Line{0} / Relay Address{1} / Central Address:{2}", line, RelayIFAdrs, cntrAdrs)
                        End If
                        adrsListCntr.Add(addcheck2)

                    End If

                    ''あわせコントローラー集中のＣ？
                    If _dialogMode = DialogModeKeys.コントローラ AndAlso obj.GroupAddress = "2" Then
                        ' Continue For here continues the row loop. In controller mode a
                        ' GroupAddress "2" row therefore never reaches adrsList.
                        Continue For
                    End If

                    ' Both addresses are required. System 1 with indoor 5 yields "System Address:1
                    ' - IndoorUnit Address:5", while a missing part leaves the address empty.
                    If String.IsNullOrEmpty(adrs) = False AndAlso String.IsNullOrEmpty(systemAdrs) = False Then
                        addcheck.Address = [String].Format("System Address:{0} - IndoorUnit Address:{1}", systemAdrs, adrs)
                    End If
            End Select

            ' Entries are de-duplicated by unit reference, so the first row for a given unit
            ' object wins.
            If adrsList.Where(Function(add) add.UnitObject Is addcheck.UnitObject).Count = 0 Then
                adrsList.Add(addcheck)
            End If
        Next

        Dim tags As New List(Of String)
        '顕熱・全熱のタグ情報
        Dim outdoorTs As TubingSystem = Nothing
        ' outdoorTs stays Nothing when there is no outdoor unit or it has no tubing system, and is
        ' passed on as such.
        If _outdoorUnit IsNot Nothing AndAlso _outdoorUnit.TubingSystem IsNot Nothing Then
            outdoorTs = _outdoorUnit.TubingSystem
        End If

        Select Case _dialogMode
            Case DialogModeKeys.室外機, DialogModeKeys.全熱交換
                ' The result pairs an error message (Key) with the object that caused it (Value).
                ' An empty Key means no duplicate was found.
                Dim errMsgs = DuplicateCheck1(outdoorTs, adrsList, _systemTabTextList)
                If String.IsNullOrEmpty(errMsgs.Key) = False Then

                    If errMsgs.Value IsNot Nothing Then
                        SetFocudErrorRow(errMsgs.Value)
                    Else
                        ' When no specific object is reported, the grid cursor is reset to 0,0 and
                        ' focus goes to the OK button if it can take it.
                        _mainGrid.Row = 0
                        _mainGrid.Col = 0
                        If _okButton.CanFocus Then
                            _okButton.Focus()
                        End If
                    End If
                    Return errMsgs.Key
                End If

            Case DialogModeKeys.コントローラ
                ' Controller mode checks only the central-address entries collected in
                ' adrsListCntr.
                Dim errMsgs = DuplicateCheck2(outdoorTs, adrsListCntr, _systemTabTextList)
                If String.IsNullOrEmpty(errMsgs.Key) = False Then
                    SetFocudErrorRow(errMsgs.Value)
                    Return errMsgs.Key
                End If
        End Select

        ' An empty string tells the caller that validation passed.
        Return String.Empty
    End Function

    ''' <summary>
    ''' エラーフォーカス設定
    ''' </summary>
    ''' <param name="errObj">エラーになったオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub SetFocudErrorRow(errObj As Object)
        If errObj Is Nothing Then Exit Sub
        Dim grdRow As Integer = -1
        ' The first data row whose linked object Equals errObj is used. If none matches, nothing
        ' changes.
        For rw As Integer = _mainGrid.Rows.Fixed To _mainGrid.Rows.Count - 1
            If (CType(_mainGrid.GetUserData(rw, 0), ControllerAddressItem)).LinkedObject.Equals(errObj) = True Then
                grdRow = rw
                Exit For
            End If
        Next

        If grdRow = -1 Then Exit Sub

        Dim grdCol As Integer = -1
        ' Columns are scanned from right to left, so the rightmost editable cell of the row is
        ' chosen.
        For col As Integer = _mainGrid.Cols.Count - 1 To _mainGrid.Cols.Fixed Step -1
            Dim cellAllowEditing As Boolean = _mainGrid.Cols(col).AllowEditing
            If cellAllowEditing = True Then
                If _mainGrid.GetCellStyle(grdRow, col) IsNot Nothing Then
                    ' A column that allows editing is still treated as read-only for this row when
                    ' the cell carries either NotEnabled style.
                    If _mainGrid.GetCellStyle(grdRow, col).Name = CellStyleNames.NotEnabled OrElse _mainGrid.GetCellStyle(grdRow, col).Name = CellStyleNames.NotEnabledAlignRight Then
                        cellAllowEditing = False
                    End If
                End If

                ' A cell painted with _canNotInputCellColor is also treated as not editable.
                If _mainGrid.GetCellStyle(grdRow, col) IsNot Nothing AndAlso _mainGrid.GetCellStyle(grdRow, col).BackColor = _canNotInputCellColor Then
                    cellAllowEditing = False
                End If

                If cellAllowEditing = True Then
                    ' Row and Col are set before the CanFocus check, so the selection moves even
                    ' when focus cannot be taken.
                    _mainGrid.Row = grdRow
                    _mainGrid.Col = col
                    '他コントール(ヘッダエリア)にフォーカスがある場合セットしない
                    If _mainGrid.CanFocus = True Then
                        _mainGrid.Focus()
                        Exit For
                    Else
                        ' If another control holds focus and the grid cannot take it, the method
                        ' stops without trying further columns.
                        Exit Sub
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' アドレスの重複チェック
    ''' </summary>
    ''' <param name="adrsList">登録済みアドレスのリスト</param>
    ''' <param name="adrs">新アドレス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsDuplicateAddress(ByRef adrsList As List(Of String), adrs As String) As Boolean
        Dim result As Boolean = False
        ' An empty address is never a duplicate and is not recorded.
        If String.IsNullOrEmpty(adrs) Then Return result

        ' The list is mutated as a side effect. With {"1-5"}, passing "1-5" returns True, while
        ' "1-6" returns False and is appended.
        If adrsList.Contains(adrs) = False Then
            adrsList.Add(adrs)
            result = False
        Else
            result = True
        End If

        Return result
    End Function

#Region "操作System"


    ''' <summary>
    ''' Copies edited grid values into each row's ControllerAddressItem and into the Address object
    ''' of the linked unit.
    ''' </summary>
    Private Sub RefrectionData()

        For rw As Integer = 1 To _mainGrid.Rows.Count - 1
            Dim obj As ControllerAddressItem = Nothing
            obj = CType(_mainGrid.GetUserData(rw, 0), ControllerAddressItem)

            Dim o As ControllerAddressItem = Nothing

            ' o is the unit's own Address item. For a type not listed here it stays Nothing.
            Select Case obj.LinkedObjectType
                Case ObjectTypeKeys.室外機
                    o = CType(obj.LinkedObject, OutdoorUnit).Address
                Case ObjectTypeKeys.室内機
                    o = CType(obj.LinkedObject, IndoorUnit).Address
                Case ObjectTypeKeys.LeakDetectorIF
                    o = CType(obj.LinkedObject, LeakDetectorIF).Address
                Case ObjectTypeKeys.全熱交換ユニット
                    o = CType(obj.LinkedObject, Ventilator).Address
                Case ObjectTypeKeys.ERVKit
                    o = CType(obj.LinkedObject, ERVKit).Address
            End Select

            Dim cellCount As Integer = 0
            ' cellCount tracks the grid column and is incremented for locked columns too, so
            ' positions stay aligned with _cols.
            For Each cellinfo As KeyValuePair(Of ColumnKeys, CellInformation) In _cols
                ' Only unlocked columns are written back. Locked ones are read-only here.
                If cellinfo.Value.Locked = False Then

                    Select Case cellinfo.Key
                        ' No, relay IF address and line number are never written back.
                        Case ColumnKeys.No
                        Case ColumnKeys.中継IFアドレス
                        Case ColumnKeys.LINE_No
                        Case ColumnKeys.系統アドレス
                            ' The system address is saved only in outdoor-unit mode and only on
                            ' the outdoor unit's own row.
                            If _dialogMode = DialogModeKeys.室外機 Then
                                If obj.LinkedObjectType = ObjectTypeKeys.室外機 Then
                                    CType(obj.LinkedObject, OutdoorUnit).Address.SystemAddress = Convert.ToString(_mainGrid(rw, cellCount))
                                End If
                            End If
                        Case ColumnKeys.室内アドレス
                            ' Convert.ToString turns an empty cell (Nothing) into an empty string,
                            ' so a cleared cell overwrites the stored address.
                            obj.IndoorUnitAddress = Convert.ToString(_mainGrid(rw, cellCount))
                            If _dialogMode = DialogModeKeys.室外機 Then
                                o.IndoorUnitAddress = Convert.ToString(_mainGrid(rw, cellCount))
                            End If
                            If _dialogMode = DialogModeKeys.全熱交換 Then
                                o.IndoorUnitAddress = Convert.ToString(_mainGrid(rw, cellCount))
                            End If
                        Case ColumnKeys.テナント
                            ' i stays 0 for non-indoor rows and for unparseable group addresses,
                            ' so those rows are always written.
                            Dim i As Integer = Nothing
                            If obj.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                Int32.TryParse(obj.GroupAddress, i)
                            End If

                            ' Only group address 0 or 1 gets the tenant name. For example, "2"
                            ' leaves the tenant untouched. An empty cell also changes nothing.
                            If i = 0 OrElse i = 1 Then
                                If _mainGrid(rw, cellCount) IsNot Nothing Then
                                    obj.TenantName = _mainGrid(rw, cellCount).ToString()
                                    If o IsNot Nothing Then
                                        o.TenantName = _mainGrid(rw, cellCount).ToString()
                                    End If

                                    ' For group address 1, a control-wiring parent indoor unit
                                    ' pushes the same tenant name to its child units.
                                    If i = 1 Then
                                        Dim indoor As IndoorUnit = Nothing
                                        If obj.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                            indoor = CType(obj.LinkedObject, IndoorUnit)
                                        End If
                                        If indoor IsNot Nothing AndAlso indoor.IsControlWiringParent AndAlso indoor.ControlWiringGroupKey > 0 Then
                                            ' Children are searched in every tubing system of the
                                            ' owner collection, matched by the same
                                            ' ControlWiringGroupKey with IsControlWiringParent
                                            ' False.
                                            For Each ts As TubingSystem In indoor.TubingSystem.OwnerCollection
                                                For Each indItm As IndoorUnit In ts.IndoorUnits
                                                    If indItm.ControlWiringGroupKey > 0 Then
                                                        If indItm.ControlWiringGroupKey = indoor.ControlWiringGroupKey AndAlso indItm.IsControlWiringParent = False Then
                                                            indItm.Address.TenantName = _mainGrid(rw, cellCount).ToString()
                                                        End If
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If

                                End If
                            End If
                        Case ColumnKeys.集中アドレス

                            ' An empty central-address cell leaves all values unchanged, unlike
                            ' the indoor address above.
                            If _mainGrid(rw, cellCount) IsNot Nothing Then
                                Dim i As Integer = Nothing
                                If obj.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                    Int32.TryParse(obj.GroupAddress, i)
                                End If
                                If i = 0 OrElse i = 1 Then
                                    obj.CentralizationAddress = _mainGrid(rw, cellCount).ToString()
                                    If o IsNot Nothing Then
                                        o.CentralizationAddress = _mainGrid(rw, cellCount).ToString()
                                    End If

                                    ' As with the tenant column, group address 1 on a parent unit
                                    ' copies the central address to every non-parent indoor unit
                                    ' sharing its wiring group key.
                                    If i = 1 Then
                                        Dim indoor As IndoorUnit = Nothing
                                        If obj.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                            indoor = CType(obj.LinkedObject, IndoorUnit)
                                        End If
                                        If indoor IsNot Nothing AndAlso indoor.IsControlWiringParent AndAlso indoor.ControlWiringGroupKey > 0 Then
                                            For Each ts As TubingSystem In indoor.TubingSystem.OwnerCollection
                                                For Each indItm As IndoorUnit In ts.IndoorUnits
                                                    If indItm.ControlWiringGroupKey > 0 Then
                                                        If indItm.ControlWiringGroupKey = indoor.ControlWiringGroupKey AndAlso indItm.IsControlWiringParent = False Then
                                                            indItm.Address.CentralizationAddress = _mainGrid(rw, cellCount).ToString()
                                                        End If
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End If
                ' Incremented outside the Locked test, so skipped columns still advance the
                ' position.
                cellCount = cellCount + 1
            Next

        Next

    End Sub


#End Region


End Class
