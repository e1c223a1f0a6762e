' Sets up the grid of controller addresses and checks edits made in it. The nested types describe
' the grid: ColumnKeys names the columns, and CellInformation carries each column's or cell's
' kind, alignment, lock state and numeric bounds. CellInformation is attached as UserData, either
' to a whole column or to a single cell. setFollowerInputCell copies tenant and central-address
' values from each group-"1" row into the group-"2" rows that name it as parent.
' OnCellEditValidating uses the attached CellInformation to accept or reject an edit, and the
' Enter handler moves editing straight down the current column.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.ObjectTypeKeys
Imports VALVIRIO.SystemDrawing.Model.CentralControl
Imports C1.Util.Compatible
Imports C1.Win.C1FlexGrid

Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog

    ''' <summary>
    ''' None is -1, so it stays apart from the real modes, which run from 1 to 4.
    ''' </summary>
    Private Enum DialogModeKeys
        None = -1
        室外機 = 1
        室内機 = 2
        全熱交換 = 3
        コントローラ = 4
    End Enum

    ''' <summary>
    ''' Members count up from 0 in the order they are declared. No, which is 0, is also passed as a
    ''' column index to read a row's ControllerAddressItem. max is the same value as the last
    ''' member.
    ''' </summary>
    Protected Enum ColumnKeys
        No
        中継IFアドレス
        LINE_No
        系統アドレス
        室内アドレス
        グループアドレス
        親室内ユニット番号
        系統名称
        室外機器名称
        室外機形名
        室内ユニット番号
        階名称
        テナント
        部屋名
        室内機器名称
        室内ユニット形名
        集中アドレス
        max = 集中アドレス
    End Enum
    Public Structure addresData
        Public 系統タブインデックス As Integer
        Public IsUnit As Boolean
        Public IsHeatEx As Boolean
        Public IsTCCLink As Boolean
        Public IsGenIF As Boolean
        Public 室内ユニット番号 As Integer
        Public 機器名称 As String
        Public アドレスアイテム As ControllerAddressItem

    End Structure

    Protected Enum CellInformationAlignTypes
        [Left] = 1
        Center = 2
        Right = 3
    End Enum

    ''' <summary>
    ''' Describes one column or one cell. A default of 0 for MaxValue means there is no upper limit
    ''' when the value is checked.
    ''' </summary>
    Protected Class CellInformation
        Public Key As ColumnKeys = ColumnKeys.LINE_No
        Public IsNumeric As Boolean = False
        Public Text As String = ""
        Public TextAlign As CellInformationAlignTypes = CellInformationAlignTypes.Left
        Public MaxValue As Integer = 0
        Public MinValue As Integer = 0
        Public Locked As Boolean = False
        Public Sub New(key As ColumnKeys, _
                       Optional text As String = "", _
                       Optional isNumeric As Boolean = False, _
                       Optional align As CellInformationAlignTypes = CellInformationAlignTypes.Left, _
                       Optional locked As Boolean = False, _
                       Optional maxValue As Integer = 0, _
                       Optional minValue As Integer = 0)


            Me.Key = key
            Me.Text = text
            Me.IsNumeric = isNumeric
            Me.TextAlign = align
            Me.MaxValue = maxValue
            Me.MinValue = minValue
            Me.Locked = locked
        End Sub
        ''' <summary>
        ''' テキストを返す。
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Text

        End Function
    End Class

    ''' <summary>
    ''' Each value is the same as its field name, so the grid's style names line up with these keys.
    ''' </summary>
    Protected Class CellStyleNames
        Public Shared NotEnabled As String = "NotEnabled"
        Public Shared NotEnabledAlignRight As String = "NotEnabledAlignRight"
        Public Shared EnabledNumeric As String = "EnabledNumeric"
        Public Shared EnabledString As String = "EnabledString"
        Public Shared ChildCellAlignLeft As String = "ChildCellAlignLeft"
        Public Shared ChildCellAlignRight As String = "ChildCellAlignRight"

    End Class

#Region "Field"
#End Region

#Region "Method"
    ''' <summary>
    ''' Runs in two passes over the grid. The first pass indexes every group-"1" row by its
    ''' IndoorUnitNumber. The second pass finds each group-"2" row whose ParentIndoorUnitNumber
    ''' matches an indexed row and copies values from that row. It has to run after the rows and
    ''' their UserData are filled in.
    ''' </summary>
    Private Sub setFollowerInputCell()
        Dim controllerAddressItem = From item In _controllerAddressItems Where item.GroupAddress = "1"
        Dim sourceAddressRows As New Dictionary(Of String, Row)
        For Each gridRow As Row In _mainGrid.Rows
            Dim userData As Object = _mainGrid.GetUserData(gridRow.Index, ColumnKeys.No)
            If TypeOf userData Is ControllerAddressItem Then
                Dim controlAddressItem As ControllerAddressItem = userData
                If controlAddressItem.GroupAddress = "1" Then
                    ' Dictionary.Add throws if two group-"1" rows share an IndoorUnitNumber.
                    sourceAddressRows.Add(controlAddressItem.IndoorUnitNumber, gridRow)
                End If
            End If
        Next
        For Each gridRow As Row In _mainGrid.Rows
            Dim userData As Object = _mainGrid.GetUserData(gridRow.Index, ColumnKeys.No)
            If TypeOf userData Is ControllerAddressItem Then
                Dim controlAddressItem As ControllerAddressItem = userData
                If controlAddressItem.GroupAddress = "2" Then
                    ' Finds the parent row by comparing keys. When no key matches, the row is left
                    ' unchanged.
                    Dim pueshRow = From item In sourceAddressRows Where item.Key = controlAddressItem.ParentIndoorUnitNumber
                    If pueshRow.Any Then
                        For Each c As C1.Win.C1FlexGrid.Column In _mainGrid.Cols
                            ' Columns with no column-level metadata are checked per cell, and only
                            ' the 集中アドレス cell is copied. Columns that do have metadata copy only
                            ' the テナント column.
                            If c.UserData Is Nothing Then
                                Dim che3v1 As CellInformation = TryCast(_mainGrid.GetUserData(gridRow.Index, c.Index), CellInformation)
                                If che3v1 Is Nothing = False AndAlso che3v1.Key = ColumnKeys.集中アドレス Then
                                    _mainGrid(gridRow.Index, c.Index) = pueshRow.First.Value(c.Index)
                                End If
                            Else
                                ' A non-Nothing column UserData is assumed to be a
                                ' CellInformation, and DirectCast throws if it is anything else.
                                Dim che3v1 As CellInformation = DirectCast(c.UserData, CellInformation)
                                If che3v1.Key = ColumnKeys.テナント Then
                                    _mainGrid(gridRow.Index, c.Index) = pueshRow.First.Value(c.Index)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub


    Private Sub OnCellEditValidating(sender As System.Object, row As Integer, col As Integer, ByRef cancel As Boolean)
        ' Edits are not checked while _loading is set, so the grid can be filled without raising
        ' messages.
        If Me._loading = True Then Return

        Dim NumMax As Decimal = 0
        Dim NumMin As Decimal = 0
        Dim DataByDecimal As Decimal = 0

        Dim grid As C1FlexGrid = CType(sender, C1FlexGrid)
        cancel = False
        ' Column-level metadata wins over cell-level metadata. If neither exists, any value is
        ' accepted.
        Dim che3v1 As CellInformation = TryCast(grid.Cols(col).UserData, CellInformation)

        If che3v1 Is Nothing Then
            che3v1 = TryCast(grid.GetCellRange(row, col).UserData, CellInformation)
        End If

        If che3v1 Is Nothing Then Return
        ' A Nothing value is rejected, and no message is shown.
        If Nothing Is grid.GetData(row, col) Then
            cancel = True
            Return
        End If

        If che3v1.IsNumeric Then
            Dim DataByStr As String = grid.GetData(row, col).ToString

            Dim MathFlg As Boolean = Decimal.TryParse(DataByStr, DataByDecimal)

            ' An empty string skips every numeric check and is accepted.
            If 0 < DataByStr.Length AndAlso Nothing IsNot che3v1 Then

                ' Text that does not parse as a number is rejected with no message.
                If Not MathFlg Then
                    cancel = True
                    Return
                End If
                ' Rejects values with a fraction part. For example, 2.5 minus Floor(2.5) leaves
                ' 0.5, so it is refused.
                If DataByDecimal - Math.Floor(DataByDecimal) <> 0 Then
                    MessageBox.Show(Me.getString("D0004M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cancel = True
                    Return
                End If
                NumMax = che3v1.MaxValue
                NumMin = che3v1.MinValue
                ' A MaxValue of 0 turns off this check. With MaxValue 64, entering 70 shows the
                ' maximum message with "64" and cancels the edit.
                If NumMax <> 0 AndAlso DataByDecimal > NumMax Then
                    MessageBox.Show(String.Format(Me.getString("D0004M0002"), NumMax.ToString()), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cancel = True
                    Return

                End If

                ' This is reached only when the check above let the value through. On the central
                ' address column with MaxValue 0, any positive value is refused with a message
                ' that shows both bounds.
                If _centralAddressColumnIndex = col AndAlso
                DataByDecimal > NumMax Then
                    MessageBox.Show(String.Format(Me.getString("D0004M0004"), NumMin.ToString() _
                                                  , NumMax.ToString()), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cancel = True
                    Return
                End If
                ' The minimum is always checked. With the default MinValue of 0, entering -1 is
                ' refused.
                If DataByDecimal < NumMin Then
                    MessageBox.Show(String.Format(Me.getString("D0004M0003"), NumMin.ToString()), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When Enter is pressed during editing, the handler moves down one row in the same column.
    ''' </summary>
    Private Sub grid_KeyEnter(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles _mainGrid.KeyDownEdit
        If e.KeyCode = Keys.Enter Then

            Dim Column As Integer = _mainGrid.Col
            Dim Row As Integer = _mainGrid.Row
            ' From the last row it wraps back to row 1, not row 0. With 10 rows, moving from row 9
            ' goes to row 1, and moving from row 5 goes to row 6.
            If Row < _mainGrid.Rows.Count - 1 Then
                Row = Row + 1
            Else
                Row = 1
            End If

            _mainGrid.Select(Row, Column, True)
            ' Marks the key as handled so the grid does not also run its own Enter movement.
            e.Handled = True
        End If
    End Sub

#End Region


End Class
