' Appends one row to _mainGrid for a ControllerAddressItem and fills each cell from the item's
' linked object. The cell content depends on the column key, the item's LinkedObjectType, the
' dialog mode and the controller type. Columns are walked in the enumeration order of _cols, and a
' running index col ties each dictionary entry to a grid column. Row 0 is the fixed header row:
' the first call made while the grid holds only that row also builds the header texts, column
' styles and editing locks. For the 集中アドレス column each data cell gets its own CellInformation,
' whose limit comes from whether the controller's lines use old or new communication.
Option Strict On

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class AddressSettingDialog
       Inherits DialogBase
       Implements IAddressSettingDialog

#Region "定数"
#End Region

       ''' <summary>
       ''' Row 0 is the header, so a grid holding only that row makes this call add data row 1 and
       ''' triggers the header setup below. Passing Nothing sets up the headers (when row is 1) and
       ''' then trims the grid back to the header row.
       ''' </summary>
       Private Sub AddRow(ByVal addressItem As ControllerAddressItem, Optional ByVal isTccChild As Boolean = False)
           ' Growing Rows.Count by one makes the new last index the row to fill; with just the
           ' header present, row becomes 1.
           Me._mainGrid.Rows.Count += 1
           Dim row As Integer = Me._mainGrid.Rows.Count - 1
           Dim col As Integer = 0

           'データを設定する
           Me._mainGrid.SetUserData(row, 0, addressItem)
           ' Headers are built only while adding row 1, so a grid that never returns to a single
           ' row keeps its first header setup; col counts from 0 in _cols order.
           If row = 1 Then
               For Each col_ As KeyValuePair(Of ColumnKeys, CellInformation) In Me._cols
                   ' Header titles are wrapped onto two lines, e.g. a title "Central Address"
                   ' becomes "Central", a newline, then "Address".
                   Dim headerTitleText As String = col_.Value.ToString().Replace(" Address", Environment.NewLine & "Address")

                   ' "Unit No" is broken before "Unit" so both words stay together; otherwise
                   ' every occurrence of "No" gets a newline in front of it.
                   If headerTitleText.Contains("Unit No") Then
                       headerTitleText = headerTitleText.Replace("Unit No", Environment.NewLine & "Unit No")
                   Else
                       headerTitleText = headerTitleText.Replace("No", Environment.NewLine & "No")
                   End If

                   Me._mainGrid(0, col) = headerTitleText

                   ' The 集中アドレス column gets no column-level UserData because its CellInformation
                   ' varies by row and is attached per cell further down.
                   If Not col_.Key = ColumnKeys.集中アドレス Then

                       Me._mainGrid.Cols(col).UserData = col_.Value

                   End If

                   ' Header cells are always wrapped and centred, whatever alignment the data
                   ' cells of the column use.
                   Me._mainGrid.Cols(col).StyleFixedNew.WordWrap = True
                   Me._mainGrid.Cols(col).StyleFixedNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                   ' Data alignment follows the CellInformation; a value outside the three listed
                   ' cases leaves the column's default alignment.
                   Select Case col_.Value.TextAlign
                       Case CellInformationAlignTypes.Left
                           Me._mainGrid.Cols(col).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                       Case CellInformationAlignTypes.Center
                           Me._mainGrid.Cols(col).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                       Case CellInformationAlignTypes.Right
                           Me._mainGrid.Cols(col).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                   End Select

                   ' Locked columns are made read-only and painted with _canNotInputCellColor so
                   ' the user can see they cannot be typed into.
                   If col_.Value.Locked Then
                       Me._mainGrid.Cols(col).AllowEditing = False
                       Me._mainGrid.Cols(col).StyleNew.BackColor = Me._canNotInputCellColor
                   End If

                   ' 集中アドレスのカラムインデックスを保持しておく
                   If col_.Key = ColumnKeys.集中アドレス Then
                       ' The grid index of the 集中アドレス column is kept in
                       ' _centralAddressColumnIndex, since its position depends on where the key
                       ' sits in _cols.
                       _centralAddressColumnIndex = col
                   End If

                   ' col advances once per _cols entry, so grid column indexes mirror the
                   ' dictionary order exactly.
                   col += 1
               Next
           End If

           ' Setting Rows.Count to 1 removes the row just added and also every earlier data row,
           ' leaving only the header.
           If addressItem Is Nothing Then
               Me._mainGrid.Rows.Count = 1
               Return
           End If

           ' Worked out once per row before the column loop. Each flag is True when any central
           ' controller image on that line of _controller has a Master with IsOldAgeNumber; only
           ' the 集中アドレス case reads them.
           Dim ccImageList1 As List(Of CentralControllerImage) = CentralControl.GetLines1BelongCCtrlr(Me._controller)
           Dim existUpperSet1 As Boolean = ccImageList1.Where(Function(rcd As CentralControllerImage) rcd.Master.IsOldAgeNumber).Count > 0
           Dim ccImageList2 As List(Of CentralControllerImage) = CentralControl.GetLines2BelongCCtrlr(Me._controller)
           Dim existUpperSet2 As Boolean = ccImageList2.Where(Function(rcd As CentralControllerImage) rcd.Master.IsOldAgeNumber).Count > 0

           ' Reset because the header loop above left col at the column count.
           col = 0
           For Each col_ As KeyValuePair(Of ColumnKeys, CellInformation) In Me._cols
               Dim item As KeyValuePair(Of ColumnKeys, CellInformation) = col_


               Select Case item.Key
                   Case ColumnKeys.No
                       ' The No column shows the grid row index, so the first data row reads "1".
                       Me._mainGrid(row, col) = row.ToString
                   Case ColumnKeys.中継IFアドレス
                       ' Zero or a value ConvertValue.ToInt cannot turn into a positive number
                       ' leaves the cell empty.
                       If ConvertValue.ToInt(addressItem.RelayInterfaceAddress) > 0 Then
                           Me._mainGrid(row, col) = CInt(addressItem.RelayInterfaceAddress)
                       End If
                   Case ColumnKeys.LINE_No
                       If ConvertValue.ToInt(addressItem.LINE_No) > 0 Then
                           Me._mainGrid(row, col) = CInt(addressItem.LINE_No)
                       End If
                   Case ColumnKeys.系統アドレス
                       ' The cell starts as "-" with the NotEnabledAlignRight style pending; only
                       ' 室外機 rows clear enableStyle and keep the default style.
                       Dim enableStyle As Boolean = True
                       Dim adrs As String = "-"
                       Select Case addressItem.LinkedObjectType
                           Case ObjectTypeKeys.室外機
                               adrs = addressItem.SystemAddress
                               enableStyle = False
                           Case ObjectTypeKeys.室内機
                               ' Indoor units show the system address of their tubing system's
                               ' Typical outdoor unit; without one the value stays "-".
                               Dim ou As OutdoorUnit = DirectCast(addressItem.LinkedObject, IndoorUnit).TubingSystem.OutdoorUnits.Typical
                               If Not ou Is Nothing Then
                                   adrs = ou.Address.SystemAddress
                               End If
                           Case ObjectTypeKeys.LeakDetectorIF
                               Dim paired As OutdoorUnit = DirectCast(addressItem.LinkedObject, LeakDetectorIF).TubingSystem.OutdoorUnits.Typical
                               If Not paired Is Nothing Then
                                   adrs = paired.Address.SystemAddress
                               End If
                           Case ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit
                               adrs = ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString
                       End Select
                       ' Anything non-numeric or not above zero shows as empty, e.g. the default
                       ' "-" becomes "", "0" becomes "" and "3" stays "3".
                       If IsNumeric(adrs) AndAlso CInt(adrs) > 0 Then
                           Me._mainGrid(row, col) = adrs
                       Else
                           Me._mainGrid(row, col) = ""
                       End If
                       If enableStyle Then
                           Me._mainGrid.SetCellStyle(row, col, Me._mainGrid.Styles(CellStyleNames.NotEnabledAlignRight))
                       End If
                   Case ColumnKeys.室内アドレス
                       Dim ic As IndoorUnit = Nothing
                       ' -1 marks "no address"; Integer.TryParse overwrites it, and only a parsed
                       ' value above zero is written to the cell.
                       Dim indoorAddress As Integer = -1
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 Then
                           ic = DirectCast(addressItem.LinkedObject, IndoorUnit)
                           ' For indoor units the address appears only when ic.Master is set;
                           ' otherwise the cell stays empty rather than showing "-".
                           If Not ic.Master Is Nothing Then
                               If Integer.TryParse(ic.Address.IndoorUnitAddress, indoorAddress) AndAlso 0 < indoorAddress Then
                                   Me._mainGrid(row, col) = ic.Address.IndoorUnitAddress
                               End If
                           End If
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.LeakDetectorIF Then
                           Dim lk As LeakDetectorIF = DirectCast(addressItem.LinkedObject, LeakDetectorIF)
                           If Integer.TryParse(lk.Address.IndoorUnitAddress, indoorAddress) AndAlso 0 < indoorAddress Then
                               Me._mainGrid(row, col) = lk.Address.IndoorUnitAddress
                           End If
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.全熱交換ユニット Then
                           Dim vq As Ventilator = DirectCast(addressItem.LinkedObject, Ventilator)
                           If Integer.TryParse(vq.Address.IndoorUnitAddress, indoorAddress) AndAlso 0 < indoorAddress Then
                               Me._mainGrid(row, col) = vq.Address.IndoorUnitAddress
                           End If
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.ERVKit Then
                           Dim erv As ERVKit = DirectCast(addressItem.LinkedObject, ERVKit)
                           If Integer.TryParse(erv.Address.IndoorUnitAddress, indoorAddress) AndAlso 0 < indoorAddress Then
                               Me._mainGrid(row, col) = erv.Address.IndoorUnitAddress
                           End If
                       Else
                           ' Only types without an indoor address get "-"; the four handled types
                           ' leave the cell empty when their address is missing or not positive.
                           Me._mainGrid(row, col) = "-"
                       End If
                   Case ColumnKeys.グループアドレス
                       ' Three linked types take part, and each uses the item's own GroupAddress;
                       ' every other type falls to "-" below.
                       Dim isCnvrtTargt As Boolean = False
                       Dim addressItemTarget As ControllerAddressItem = Nothing
                       Select Case addressItem.LinkedObjectType
                           Case ObjectTypeKeys.室内機
                               addressItemTarget = addressItem
                               isCnvrtTargt = True
                           Case ObjectTypeKeys.全熱交換ユニット
                               addressItemTarget = addressItem
                               isCnvrtTargt = True
                           Case ObjectTypeKeys.ERVKit
                               addressItemTarget = addressItem
                               isCnvrtTargt = True
                       End Select
                       If isCnvrtTargt Then
                           Dim groupAdrsVal As Integer = -1
                           ' Text that does not parse becomes -1 and shows "-". Only 0, 1 and 2
                           ' are shown as numbers, e.g. "2" gives 2 while "5" or "abc" give "-".
                           If Not Integer.TryParse(addressItemTarget.GroupAddress, groupAdrsVal) Then groupAdrsVal = -1
                           Select Case groupAdrsVal
                               Case 0 To 2
                                   Me._mainGrid(row, col) = groupAdrsVal
                               Case Else
                                   Me._mainGrid(row, col) = "-"
                           End Select
                       Else
                           Me._mainGrid(row, col) = "-"
                       End If
                   Case ColumnKeys.親室内ユニット番号
                       ' Only indoor units and the two ventilation types carry a parent indoor
                       ' unit number; all other rows show "-".
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 _
                           OrElse addressItem.LinkedObjectType = ObjectTypeKeys.全熱交換ユニット _
                           OrElse addressItem.LinkedObjectType = ObjectTypeKeys.ERVKit Then
                           Me._mainGrid(row, col) = addressItem.ParentIndoorUnitNumber
                       Else
                           Me._mainGrid(row, col) = "-"
                       End If
                   Case ColumnKeys.系統名称
                       Me._mainGrid(row, col) = addressItem.SystemName
                   Case ColumnKeys.室外機器名称
                       ' The content depends on the dialog mode. In 室外機 mode it is the linked
                       ' unit's DrawingNumber; in 全熱交換 mode it is the indoor system name. In
                       ' コントローラ mode it is filled only for the listed controller types and for
                       ' indoor or leak-detector rows, and otherwise stays empty.
                       If Me._dialogMode = DialogModeKeys.室外機 Then
                           Select Case addressItem.LinkedObjectType
                               Case ObjectTypeKeys.室外機
                                   Me._mainGrid(row, col) = DirectCast(addressItem.LinkedObject, OutdoorUnit).DrawingNumber
                               Case ObjectTypeKeys.室内機
                                   Me._mainGrid(row, col) = DirectCast(addressItem.LinkedObject, IndoorUnit).DrawingNumber
                               Case ObjectTypeKeys.全熱交換ユニット
                                   Me._mainGrid(row, col) = DirectCast(addressItem.LinkedObject, Ventilator).DrawingNumber
                               Case ObjectTypeKeys.ERVKit
                                   Me._mainGrid(row, col) = DirectCast(addressItem.LinkedObject, ERVKit).DrawingNumber
                               Case Else
                                   Me._mainGrid(row, col) = "-"
                           End Select
                       ElseIf Me._dialogMode = DialogModeKeys.全熱交換 Then
                           Me._mainGrid(row, col) = addressItem.IndoorUnitSystemName
                       ElseIf Me._dialogMode = DialogModeKeys.コントローラ Then

                           Select Case Me._controllerType

                               Case ControllerTypeKeys.DMS501B51, ControllerTypeKeys.CentralController, _
                                    ControllerTypeKeys.DMS502B51, ControllerTypeKeys.K_Manager, _
                                    ControllerTypeKeys.MELANS
                                   Select Case addressItem.LinkedObjectType

                                       Case ObjectTypeKeys.室内機
                                           Dim ic As IndoorUnit = DirectCast(addressItem.LinkedObject, IndoorUnit)
                                           Dim ou As OutdoorUnit = ic.TubingSystem.OutdoorUnits.Typical
                                           ' In a large PAC tubing system the outdoor unit is
                                           ' taken from the Primary LargePACUnits group instead of
                                           ' the system's own outdoor units.
                                           If ic.TubingSystem.isLargePAC Then
                                               ou = ic.TubingSystem.LargePACUnits(LargePACSysPos.Primary).Units.Typical
                                           End If
                                           If Not ou Is Nothing Then
                                               Me._mainGrid(row, col) = ou.DrawingNumber
                                           End If

                                       Case ObjectTypeKeys.LeakDetectorIF
                                           Dim ic As LeakDetectorIF = DirectCast(addressItem.LinkedObject, LeakDetectorIF)
                                           Dim ou As OutdoorUnit = ic.TubingSystem.OutdoorUnits.Typical
                                           If ic.TubingSystem.isLargePAC Then
                                               ou = ic.TubingSystem.LargePACUnits(LargePACSysPos.Primary).Units.Typical
                                           End If
                                           If Not ou Is Nothing Then
                                               Me._mainGrid(row, col) = ou.DrawingNumber
                                           End If
                                   End Select

                           End Select
                       End If
                   Case ColumnKeys.室外機形名
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室外機 Then
                           ' An outdoor unit's model name comes from the tubing system's
                           ' SetOutdoorUnit with its AntiCorrosion setting when one is set,
                           ' otherwise from the unit's own GetModelName.
                           Dim ts As TubingSystem = DirectCast(addressItem.LinkedObject, OutdoorUnit).TubingSystem
                           If Not ts.SetOutdoorUnit Is Nothing Then
                               Me._mainGrid(row, col) = ts.SetOutdoorUnit.ModelName(ts.AntiCorrosion)
                           Else
                               Me._mainGrid(row, col) = DirectCast(addressItem.LinkedObject, OutdoorUnit).GetModelName()
                           End If

                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.全熱交換ユニット Then
                           Me._mainGrid(row, col) = String.Empty
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.ERVKit Then
                           Me._mainGrid(row, col) = String.Empty
                       Else

                           ' Other linked types get a model name only for the listed controller
                           ' types; ts stays Nothing for anything but indoor units and leak
                           ' detectors, which leaves the cell empty.
                           Select Case Me._controllerType

                               Case ControllerTypeKeys.DMS501B51, ControllerTypeKeys.CentralController, _
                                       ControllerTypeKeys.DMS502B51, ControllerTypeKeys.K_Manager, _
                                       ControllerTypeKeys.MELANS

                                   Dim ts As TubingSystem = Nothing
                                   If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 Then
                                       ts = DirectCast(addressItem.LinkedObject, IndoorUnit).TubingSystem
                                   ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.LeakDetectorIF Then
                                       ts = DirectCast(addressItem.LinkedObject, LeakDetectorIF).TubingSystem
                                   End If
                                   If Not ts Is Nothing Then
                                       ' The same preference order as for outdoor rows:
                                       ' SetOutdoorUnit first, then the Typical outdoor unit; if
                                       ' both are missing the cell stays empty.
                                       If Not ts.SetOutdoorUnit Is Nothing Then
                                           Me._mainGrid(row, col) = ts.SetOutdoorUnit.ModelName(ts.AntiCorrosion)
                                       ElseIf Not ts.OutdoorUnits.Typical Is Nothing Then
                                           Me._mainGrid(row, col) = ts.OutdoorUnits.Typical.GetModelName()
                                       End If
                                   End If

                           End Select

                       End If
                   Case ColumnKeys.室内ユニット番号
                       Dim ic As IndoorUnit = Nothing
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 Then
                           ic = DirectCast(addressItem.LinkedObject, IndoorUnit)
                       End If

                       If Not ic Is Nothing Then
                           ' Indoor units are numbered as the tubing system text, a dash and their
                           ' Order, e.g. text "A" and order 3 give "A-3".
                           Me._mainGrid(row, col) = ic.TubingSystem.Text & "-" & ic.Order.ToString
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.全熱交換ユニット Then
                           Me._mainGrid(row, col) = addressItem.IndoorUnitNumber
                       ElseIf addressItem.LinkedObjectType = ObjectTypeKeys.ERVKit Then
                           Me._mainGrid(row, col) = addressItem.IndoorUnitNumber
                       Else
                           Me._mainGrid(row, col) = "-"
                       End If
                   Case ColumnKeys.階名称
                       Me._mainGrid(row, col) = addressItem.FloorName
                   Case ColumnKeys.テナント
                       Me._mainGrid(row, col) = addressItem.TenantName
                       ' An indoor row whose GroupAddress is exactly the string "2" gets the child
                       ' style here; the same test restyles the 集中アドレス cell below.
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 _
                           AndAlso addressItem.GroupAddress = "2" Then
                           Me._mainGrid.SetCellStyle(row, col, Me._mainGrid.Styles(CellStyleNames.ChildCellAlignLeft))
                       End If
                   Case ColumnKeys.部屋名
                       If addressItem.LinkedObjectType = ObjectTypeKeys.室外機 Then
                           Me._mainGrid(row, col) = "-"
                       Else
                           Me._mainGrid(row, col) = addressItem.RoomName
                       End If
                   Case ColumnKeys.室内機器名称
                       If addressItem.LinkedObjectType = ObjectTypeKeys.LeakDetectorIF Then
                           Me._mainGrid(row, col) = "-"
                       Else
                           Me._mainGrid(row, col) = addressItem.IndoorUnitSystemName
                       End If
                   Case ColumnKeys.室内ユニット形名
                       ' In 室外機 and 全熱交換 modes outdoor rows show the outdoor unit name in this
                       ' column and all other rows show the indoor unit name.
                       If Me._dialogMode = DialogModeKeys.室外機 OrElse Me._dialogMode = DialogModeKeys.全熱交換 Then
                           If addressItem.LinkedObjectType = ObjectTypeKeys.室外機 Then
                               Me._mainGrid(row, col) = addressItem.OutdoorUnitName
                           Else
                               Me._mainGrid(row, col) = addressItem.IndoorUnitName
                           End If
                       Else

                           Select Case Me._controllerType

                               ' These controller types show "-" instead of a unit name.
                               Case ControllerTypeKeys.TCC_LINKアダプター, ControllerTypeKeys.BM_ADMS502B51, _
                                   ControllerTypeKeys.デジタル入出力インターフェース

                                   Me._mainGrid(row, col) = "-"

                               Case Else
                                   Me._mainGrid(row, col) = addressItem.IndoorUnitName
                           End Select

                       End If
                   Case ColumnKeys.集中アドレス
                       Dim centralAddressValue As String = ""

                       ' The central address appears only when it is numeric and above zero;
                       ' otherwise the cell is set to an empty string.
                       If IsNumeric(addressItem.CentralizationAddress) AndAlso 0 < CInt(addressItem.CentralizationAddress) Then
                           centralAddressValue = addressItem.CentralizationAddress
                       End If

                       Me._mainGrid(row, col) = centralAddressValue

                       If addressItem.LinkedObjectType = ObjectTypeKeys.室内機 _
                           AndAlso addressItem.GroupAddress = "2" Then
                           Me._mainGrid.SetCellStyle(row, col, Me._mainGrid.Styles(CellStyleNames.ChildCellAlignRight))
                       End If

                       '########################
                       '###### 集中アドレス ######
                       '########################
                       Dim oldCommunication As Boolean = False

                       ' Without a controller no per-cell limit is attached. col must be advanced
                       ' here because Continue For skips the shared autosize and increment at the
                       ' end of the loop; leaving it out would shift every later column.
                       If Me._controller Is Nothing Then
                           Me._mainGrid.AutoSizeCol(col)
                           col = col + 1
                           Continue For
                       End If

                       Dim relationTSKeysUpper As New List(Of String) _
                           , relationTSKeysLower As New List(Of String)

                       Select Case addressItem.LinkedObjectType
                           Case ObjectTypeKeys.室外機
                               ' Outdoor rows also skip the per-cell limit and so repeat the
                               ' manual autosize and column increment.
                               Me._mainGrid.AutoSizeCol(col)
                               col = col + 1
                               Continue For

                           Case ObjectTypeKeys.室内機

                               ' If either line has an old-age master, every indoor row is treated
                               ' as old communication without looking at its tubing system.
                               If existUpperSet1 OrElse existUpperSet2 Then
                                   oldCommunication = True

                               Else
                                   Dim ic As IndoorUnit = DirectCast(addressItem.LinkedObject, IndoorUnit)
                                   Dim currentTS As String = String.Empty

                                   If Not ic.TubingSystem Is Nothing Then
                                       currentTS = ic.TubingSystem.Key.ToString

                                       ' The False and True calls return the controller's upper
                                       ' and lower tubing-system key lists; a Nothing result is
                                       ' ignored and leaves that list empty.
                                       Dim keysUpper As List(Of String) = CentralControl.GetTSKeysBelongCCtrlr(Me._controller, False)

                                       If Not keysUpper Is Nothing Then
                                           relationTSKeysUpper.AddRange(keysUpper)
                                       End If

                                       Dim keysLower As List(Of String) = CentralControl.GetTSKeysBelongCCtrlr(Me._controller, True)

                                       If Not keysLower Is Nothing Then
                                           relationTSKeysLower.AddRange(keysLower)
                                       End If


                                       ' The upper list is checked first, so a key found in both
                                       ' lists is judged by the upper set. A key found in neither
                                       ' leaves oldCommunication False, which gives the new limit.
                                       If relationTSKeysUpper.Contains(currentTS) Then
                                           oldCommunication = Me.IsExistOldComm(relationTSKeysUpper)

                                       ElseIf relationTSKeysLower.Contains(currentTS) Then
                                           oldCommunication = Me.IsExistOldComm(relationTSKeysLower)

                                       End If

                                   End If

                               End If

                           Case ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit
                               ' Ventilation units always use the old-communication limit; leak
                               ' detectors and other types fall through with False and get the new
                               ' limit.
                               oldCommunication = True
                       End Select

                       ' maxNum is always reassigned, so the row ends up with either
                       ' CentralMaxAddressOld or CentralMaxAddressNew.
                       Dim maxNum As Integer = CentralMaxAddressOld
                       If oldCommunication Then
                           maxNum = CentralMaxAddressOld
                       Else
                           maxNum = CentralMaxAddressNew
                       End If

                       ' The per-cell CellInformation carries maxNum, which is why the
                       ' column-level UserData for this column was skipped in the header setup.
                       Dim centralC = New CellInformation(ColumnKeys.集中アドレス, MyBase.getString("D0004F0022"), True, CellInformationAlignTypes.Right, False, maxNum, 1)

                       ' Reached only when a controller exists and the row is not 室外機; those cases
                       ' left the loop early above.
                       Me._mainGrid.SetUserData(row, col, centralC)

               End Select


               'Controllerが室外機なら色を変更
               If Me._dialogMode = DialogModeKeys.室外機 AndAlso Not Me._mainGrid(row, col) Is Nothing Then
                   ' In 室外機 mode any cell showing "-" is greyed with NotEnabled, replacing any
                   ' style set by the cases above. The Nothing check avoids calling ToString on an
                   ' empty cell.
                   If Me._mainGrid(row, col).ToString = "-" Then
                       Me._mainGrid.SetCellStyle(row, col, Me._mainGrid.Styles(CellStyleNames.NotEnabled))
                   End If
               End If

               ' Columns are resized after every row so widths follow the longest content so far.
               Me._mainGrid.AutoSizeCol(col)
               col = col + 1
           Next
       End Sub

   End Class
