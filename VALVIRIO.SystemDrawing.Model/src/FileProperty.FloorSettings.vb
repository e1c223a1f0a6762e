' Drives the floor and room grids of the property dialog, loads project settings into the general
' tab and keeps the region list in step with the chosen power cycle. Enter and Shift+Enter move
' through editable cells through NextGrid, which the key handlers call; the edit handlers trim
' names to one line, clamp elevations and block bad elevation text as it is typed. Adding,
' removing and copying a floor keep grid rows and _activefloors linked by storing each Floor as
' the user data of its row's column 1. The new-floor handler resets befElevationText, which the
' elevation ChangeEdit handler uses as its revert value. LoadData_Project fills the cycle radio
' buttons before it rebuilds the region list and selects the stored region, because a region can
' only be selected once it is in the list.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.FileSystem
Imports VALVIRIO.Language
Imports VALVIRIO.Windows.DrawControl.Document
Imports OBDALIA.RES
Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Floor Settings"

    ''' <summary>
    ''' Acts only on Enter and returns True so the caller marks the key handled; any other key or a
    ''' null grid returns False and keeps the grid's default behaviour. startCol is the column that
    ''' row wrapping returns to.
    ''' </summary>
    Private Function NextGrid(ByVal grid As C1FlexGrid, ByVal keyCode As Keys, ByVal shift As Boolean, ByVal startCol As Integer) As Boolean
        Dim ret As Boolean = False
        If grid IsNot Nothing AndAlso keyCode = Windows.Forms.Keys.Enter Then
            If Not shift Then
                ' The step repeats until it lands on a column that allows editing, so read-only
                ' columns are skipped; the check runs after each move.
                Do
                    ' Forward step example: floors grid with startCol 1 and 3 columns, at column 2
                    ' of some row, Col+1 = 3 is not below 3, so the cursor goes to column 1 of the
                    ' next row.
                    If grid.Col + 1 < grid.Cols.Count Then
                        grid.Col += 1
                    ElseIf grid.Row + 1 < grid.Rows.Count Then
                        grid.Col = startCol
                        grid.Row += 1
                    Else
                        ' Past the last cell, focus passes to the next control in tab order and
                        ' the loop ends, whatever column the cursor is on.
                        grid.Parent.SelectNextControl(grid, True, True, True, True)
                        Exit Do
                    End If
                Loop While Not grid.Cols(grid.Col).AllowEditing

                ' Boolean (check box) columns are not put into edit mode; any other column gets
                ' its editor started and its whole text selected, so typing replaces the old
                ' value.
                If grid.Cols(grid.Col).DataType Is Nothing OrElse grid.Cols(grid.Col).DataType.FullName <> GetType(Boolean).FullName Then
                    If grid.Editor Is Nothing Then
                        grid.StartEditing()
                    End If
                    If grid.Editor IsNot Nothing Then
                        Dim txtBox As TextBox = TryCast(grid.Editor, TextBox)
                        If txtBox IsNot Nothing Then
                            txtBox.SelectAll()
                        End If
                        ' Select(0, Integer.MaxValue) selects the numeric editor's full text
                        ' whatever its length.
                        Dim numBox As TextTools.NumericUpDownNoBeep = TryCast(grid.Editor, TextTools.NumericUpDownNoBeep)
                        If numBox IsNot Nothing Then
                            numBox.Select(0, Integer.MaxValue)
                        End If
                    End If
                End If
            Else
                Do
                    ' Backward step moves left but never past startCol, then wraps to the last
                    ' column of the row above; at startCol of the first data row (Rows.Fixed),
                    ' focus goes to the previous control instead. Example: at startCol of row
                    ' Fixed+1 the cursor moves to column Cols.Count-1 of row Fixed.
                    If grid.Col - 1 >= 0 AndAlso grid.Col <> startCol Then
                        grid.Col -= 1
                    ElseIf grid.Row > grid.Rows.Fixed AndAlso grid.Col = startCol Then
                        grid.Col = grid.Cols.Count - 1
                        grid.Row -= 1
                    Else
                        grid.Parent.SelectNextControl(grid, False, True, True, True)
                        Exit Do
                    End If
                Loop While Not grid.Cols(grid.Col).AllowEditing
                If grid.Cols(grid.Col).DataType Is Nothing OrElse grid.Cols(grid.Col).DataType.FullName <> GetType(Boolean).FullName Then
                    If grid.Editor Is Nothing Then
                        grid.StartEditing()
                    End If
                    If grid.Editor IsNot Nothing Then
                        Dim txtBox As TextBox = TryCast(grid.Editor, TextBox)
                        If txtBox IsNot Nothing Then
                            txtBox.SelectAll()
                        End If
                        Dim numBox As TextTools.NumericUpDownNoBeep = TryCast(grid.Editor, TextTools.NumericUpDownNoBeep)
                        If numBox IsNot Nothing Then
                            numBox.Select(0, Integer.MaxValue)
                        End If
                    End If

                End If
            End If
            ' True for every Enter, including the cases where focus left the grid.
            ret = True
        End If

        Return ret
    End Function


    ''' <summary>
    ''' Hides the cursor whenever the grid has only fixed rows, so an empty grid shows no
    ''' highlighted cell; it is rechecked before each row or column change.
    ''' </summary>
    Private Sub grid_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _floorsGrid.BeforeRowColChange, _roomsGrid.BeforeRowColChange
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        If grid IsNot Nothing Then
            If grid.Rows.Count - grid.Rows.Fixed <= 0 Then
                grid.ShowCursor = False
            Else
                grid.ShowCursor = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the edited column's meaning from the grid: column 2 of the rooms grid and column 1 of
    ''' the floors grid hold names, and column 2 of the floors grid holds the elevation. Other
    ''' columns are left untouched.
    ''' </summary>
    Private Sub grid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _floorsGrid.AfterEdit, _roomsGrid.AfterEdit
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        If grid IsNot Nothing AndAlso grid.Row >= grid.Rows.Fixed AndAlso grid.Row < grid.Rows.Count Then
            Dim data As Object = grid.GetData(grid.Row, grid.Col)
            ' A cleared cell (Nothing) needs neither trimming nor clamping.
            If data Is Nothing Then
                Return
            End If
            Dim isName As Boolean = False
            Dim isElevation As Boolean = False
            If grid.Name = _roomsGrid.Name Then
                If grid.Col = 2 Then
                    isName = True
                End If
            ElseIf grid.Name = _floorsGrid.Name Then
                If grid.Col = 1 Then
                    isName = True
                ElseIf grid.Col = 2 Then
                    isElevation = True
                End If
            End If

            If isName Then
                Dim dataValue As String = data.ToString()
                ' Keeps only the text before the first carriage return, e.g. "1F" CR "Hall" is
                ' stored as "1F"; single-line names are not written back.
                Dim strArray() As String = dataValue.Split(ControlChars.Cr)   'Bug#7093 UI上で改行の仕様しないため 
                If strArray.Length > 1 Then
                    dataValue = strArray(0)
                    grid.SetData(grid.Row, grid.Col, dataValue)
                End If
            ElseIf isElevation Then
                Dim dataValue As Decimal
                ' The edited cell is read again through e.Row/e.Col; text that does not parse is
                ' left as typed. Example: 1234.5 is stored as 999.99 and -1500 as -999.99.
                If Decimal.TryParse(CStr(grid.GetData(e.Row, e.Col)), dataValue) Then

                    dataValue = Math.Max(dataValue, -999.99D)
                    dataValue = Math.Min(dataValue, 999.99D)

                    grid.SetData(e.Row, e.Col, dataValue)
                End If
            End If
        End If

    End Sub

    Private Sub NumericGrid_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _floorsGrid.BeforeScroll
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)

        ' Acts only while a numeric editor is open.
        If grid IsNot Nothing AndAlso grid.Editor IsNot Nothing AndAlso TypeOf (grid.Editor) Is TextTools.NumericUpDownNoBeep Then
            'bug#5337 Mar02 last rows selected start edit, and then press up/down key right cursor move to up/down row and new row create
            Dim bottomRow As Integer = grid.Rows.Count - 1
            ' AndAlso binds tighter than OrElse, so the scroll is cancelled when the new top row
            ' is negative, or when the new range ends on the last row while the cursor is already
            ' on it.
            If e.NewRange.TopRow < 0 OrElse e.NewRange.BottomRow = bottomRow AndAlso grid.Row = bottomRow Then
                e.Cancel = True
            Else
                ' Edit options are switched before the edit is finished; the RowColChange and
                ' Leave handlers set them back to the other value.
                grid.EditOptions = CType(127, EditFlags)
                grid.FinishEditing()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restoring the edit options after every cursor move limits the value set in BeforeScroll to
    ''' the scroll that caused it.
    ''' </summary>
    Private Sub NumericGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _floorsGrid.RowColChange, _roomsGrid.RowColChange
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        If grid IsNot Nothing Then
            grid.EditOptions = CType(55, EditFlags)
        End If
    End Sub
    ''' <summary>
    ''' Same restore when focus leaves either grid, so the next entry starts with the usual options.
    ''' </summary>
    Private Sub NumericGrid_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _floorsGrid.Leave, _roomsGrid.Leave
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        If grid IsNot Nothing Then
            grid.EditOptions = CType(55, EditFlags)
        End If
    End Sub

    Private Sub NumericGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _floorsGrid.KeyDown
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        Dim startCol As Integer = 0
        ' In the floors grid, row wrapping returns to column 1, so column 0 is never reached by
        ' Enter.
        If grid.Name = _floorsGrid.Name Then
            startCol = 1
        End If
        e.Handled = Me.NextGrid(grid, e.KeyCode, e.Shift, startCol)
    End Sub

    ''' <summary>
    ''' Runs while an editor is open. The column before navigation is kept so the handler can tell
    ''' whether Enter left the cursor in place.
    ''' </summary>
    Private Sub NumericGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles _floorsGrid.KeyDownEdit
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        Dim startCol As Integer = 0
        Dim col As Integer = 0
        If grid.Name = _floorsGrid.Name Then
            startCol = 1
        End If
        col = grid.Col

        e.Handled = Me.NextGrid(grid, e.KeyCode, e.Shift, startCol)

        ' The cursor stays on the elevation column (2) only when NextGrid passed focus away from
        ' the last cell. Enter on the last row's elevation therefore moves focus to the add-floor
        ' button.
        If grid.Name = _floorsGrid.Name And grid.Col = 2 And col = 2 Then
            If e.KeyCode = Keys.Enter And grid.Row + 1 = grid.Rows.Count Then
                _newFloorButton.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For numeric editors, empty text becomes "0" and text that does not parse is replaced by the
    ''' control's current Value. The cell therefore never commits blank or unparsable text.
    ''' </summary>
    Private Sub grid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles _floorsGrid.ValidateEdit, _roomsGrid.ValidateEdit
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        If grid IsNot Nothing Then
            If grid.Editor IsNot Nothing Then
                Dim numBox As TextTools.NumericUpDownNoBeep = TryCast(grid.Editor, TextTools.NumericUpDownNoBeep)
                If numBox IsNot Nothing Then
                    Dim text As String = numBox.Text
                    If text Is Nothing OrElse String.IsNullOrEmpty(text) Then
                        numBox.Text = "0"
                    Else
                        Dim value As Decimal
                        If Not Decimal.TryParse(text, value) Then
                            numBox.Text = numBox.Value.ToString()
                        End If
                    End If
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Appends a row, creates its Floor in _activefloors and stores it as user data on column 1;
    ''' the remove handler later reads this link. The elevation starts at 0, and befElevationText is
    ''' reset so ChangeEdit reverts to "0.00" for this row.
    ''' </summary>
    Private Sub _newFloorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _newFloorButton.Click
        Dim grid As C1FlexGrid = _floorsGrid
        Dim index As Integer
        Dim floor As Floor
        grid.Rows.Count += 1
        index = grid.Rows.Count - 1
        floor = Me._activefloors.Add()
        grid.SetUserData(index, 1, floor)
        grid(index, 2) = CType(0, Decimal)
        If _floorsGrid.CanFocus Then
            grid.Col = 1
            _floorsGrid.Focus()
        End If

        befElevationText = "0.00"
        ' The new last row becomes the current row before any elevation is suggested.
        _floorsGrid.Row = _floorsGrid.Rows.Count - 1

        ' When the grid holds exactly three rows after the add, the new row keeps elevation 0 and
        ' no suggestion is made.
        If _floorsGrid.Rows.Count = 3 Then Exit Sub

        'bug#5640 ver1.0.2 Add Floor
        Dim firstElevation As Decimal = 0
        Dim floorInterval As Decimal = 0
        Dim oldElevation As Decimal = 0
        Dim newElevation As Decimal = 0
        Dim newFloorElevation As Decimal = 0

        If _propertyTab.TabPages.Contains(_floorTabPage) Then
            With Me._floorsGrid
                ' Zero cells, including the new row and any cell that fails to parse (TryParse
                ' leaves 0), are skipped. The first non-zero elevation fills firstElevation and
                ' oldElevation, and the last later non-zero one fills newElevation.
                For i As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                    Decimal.TryParse(CStr(grid.Item(i, 2)), newFloorElevation)
                    If newFloorElevation = 0 Then

                    ElseIf firstElevation = 0 Then
                        firstElevation = newFloorElevation
                        oldElevation = newFloorElevation
                    Else
                        newElevation = newFloorElevation
                    End If
                Next
                Dim rowCount As Integer = .Rows.Count - 1
                ' Suggestion = newElevation + oldElevation, clamped to ±999. Example: elevations 3
                ' and 6 give 3+6 = 9; a lone non-zero 3 gives 3+3 = 6.
                If newElevation = 0 Then newElevation = firstElevation
                floorInterval = newElevation + oldElevation
                'bug#5977
                floorInterval = Math.Max(floorInterval, CDec(-999))
                floorInterval = Math.Min(floorInterval, CDec(999))
                .Item(rowCount, 2) = floorInterval
                .Row = .Rows.Count - 1
            End With
        End If
    End Sub

    ''' <summary>
    ''' No Handles clause ties this to an event here. It runs the add-floor handler, then repeats
    ''' the same elevation scan on the sender grid.
    ''' </summary>
    Private Sub _newFloor_Insert(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1FlexGrid)
        _newFloorButton_Click(sender, e)
        If grid.Rows.Count = 3 Then Exit Sub

        'bug#5640 ver1.0.2 Add Floor
        Dim firstElevation As Decimal = 0
        Dim floorInterval As Decimal = 0
        Dim oldElevation As Decimal = 0
        Dim newElevation As Decimal = 0
        Dim newFloorElevation As Decimal = 0

        If _propertyTab.TabPages.Contains(_floorTabPage) Then
            With grid
                ' The rescan includes the value the click handler just wrote. Example: with 3 and
                ' 6 the click writes 9, and this scan then sees 3, 6 and 9, so the last row
                ' becomes 3+9 = 12.
                For i As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                    Decimal.TryParse(CStr(grid.Item(i, 2)), newFloorElevation)
                    If newFloorElevation = 0 Then
                    ElseIf firstElevation = 0 Then
                        firstElevation = newFloorElevation
                        oldElevation = newFloorElevation
                    Else
                        newElevation = newFloorElevation
                    End If
                Next
                Dim RowCount As Integer = .Rows.Count - 1

                If newElevation = 0 Then newElevation = firstElevation
                floorInterval = newElevation + oldElevation
                floorInterval = Math.Max(floorInterval, CDec(-999))
                floorInterval = Math.Min(floorInterval, CDec(999))
                .Item(RowCount, 2) = floorInterval

                .Row = .Rows.Count - 1

                ' Leaves the cursor on the name column of the new row.
                .Col = 1    'bug#5263
            End With
        End If
    End Sub

    'bug#8433 09/07/2016
    Private Sub _removeFloorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _removeFloorButton.Click
        ' A Floor is detached only when the current row is a data row whose column 1 user data is
        ' a Floor.
        With Me._floorsGrid
            Dim rowNumber As Integer = .Row
            If Me._floorsGrid.Row >= Me._floorsGrid.Rows.Fixed Then

                Dim floor As Floor = TryCast(Me._floorsGrid.GetUserData(Me._floorsGrid.Row, 1), Floor)
                'bug#6631
                If Not floor Is Nothing Then
                    ' Asks for confirmation only when the system has floors, a floor structure
                    ' other than None, and its first outdoor unit sits on this floor; answering No
                    ' stops the whole removal, grid row included.
                    If Me._activeSystem.Floors.Any AndAlso Me._activeSystem.FloorStructure <> GlobalModule.FloorStructureKey.None AndAlso Me._activeSystem.OutdoorUnits.Any AndAlso Me._activeSystem.OutdoorUnits.First().FloorKey = floor.Key Then
                        If (MessageBox.Show(String.Format(getString("D0005M0003"), Me._floorsGrid.GetData(Me._floorsGrid.Row, 1)), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                            Exit Sub
                        End If
                    End If
                    ' Rooms are matched by Key, so every room on this floor loses its floor before
                    ' the Floor leaves _activefloors.
                    For Each room As Room In Me._activeRooms
                        If room.Floor IsNot Nothing Then
                            If room.Floor.Key = floor.Key Then
                                room.Floor = Nothing
                            End If
                        End If
                    Next
                    Me._activefloors.Remove(floor)
                End If
            End If

            ' The grid row is removed whenever the grid has more than one row, even if no Floor
            ' was attached to it.
            If Me._floorsGrid.Rows.Count > 1 Then
                Me._floorsGrid.Rows.Remove(Me._floorsGrid.Row)
                ' The cursor then moves up one row but not above the first data row, e.g. removing
                ' row 4 selects row 3.
                If rowNumber > Me._floorsGrid.Rows.Fixed Then
                    Me._floorsGrid.Row = Math.Max(rowNumber - 1, Me._floorsGrid.Rows.Fixed)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds a temporary Floors collection that mirrors the grid's names (column 1) and elevations
    ''' (column 2) and marks the current row's copy as active for the CopyFloor dialog. The
    ''' collection is disposed whether or not the dialog was confirmed.
    ''' </summary>
    Private Sub _copyFloorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _copyFloorButton.Click
        Dim floors As New Floors(Me.CurrentDocument, Nothing)
        Dim activeFloor As Floor = Nothing
        With Me._floorsGrid
            Dim row As Integer = .Row

            If Me._floorsGrid.Row >= Me._floorsGrid.Rows.Fixed Then
                Dim Elevation As Decimal

                For i As Integer = Me._floorsGrid.Rows.Fixed To Me._floorsGrid.Rows.Count - 1
                    Dim input As Floor = floors.Add()
                    input.FloorName = CStr(Me._floorsGrid.GetData(i, 1))
                    Elevation = 0
                    ' TryParse already leaves 0 on failure, and assigning Nothing to a Decimal
                    ' also gives 0, so an unparsable cell copies as elevation 0.
                    If Not Decimal.TryParse(CStr(Me._floorsGrid.GetData(i, 2)), Elevation) Then
                        Elevation = Nothing
                    End If
                    input.Elevation = Elevation

                    If row = i Then
                        activeFloor = input
                    End If
                Next

                Dim frm As New CopyFloor(floors, activeFloor)
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' On OK, a new row is added. A fresh Floor from _activefloors becomes its user
                    ' data, and only the dialog result's name and elevation are written into the
                    ' cells.
                    Me._floorsGrid.Rows.Count += 1
                    Dim index As Integer = Me._floorsGrid.Rows.Count - 1
                    Dim newFloor As Floor = frm.ReflectionInputData()
                    Dim floor As Floor = Me._activefloors.Add()

                    Me._floorsGrid.SetUserData(index, 1, floor)
                    Me._floorsGrid(index, 1) = newFloor.FloorName
                    Me._floorsGrid(index, 2) = newFloor.Elevation
                End If
                frm.Dispose()
            End If

            'bug#8433 09/07/2016
            If floors IsNot Nothing Then
                floors.Dispose()
                floors = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs on each change while the floors grid's elevation column (2) is edited. The text is
    ''' measured without negative signs and rejected if a sign appears after the first character,
    ''' more than 6 characters remain, a group separator appears, there is more than one decimal
    ''' separator, more than 3 integer digits or more than 2 decimals.
    ''' </summary>
    Private Sub _floorsGrid_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles _floorsGrid.ChangeEdit
        Dim col As Integer
        Dim tmpStr As String
        Dim negativeSign As Integer = 0
        Dim dataLength As Integer = 0
        Dim separatorIndex As Integer = -1
        Dim dotCount As Integer = 0
        Dim decimalSeparatorIndex As Integer = 0
        Dim integerLength As Integer = 0
        Dim decimalLength As Integer = 0

        ' Separators come from the current culture, so the examples below assume "." as the
        ' decimal separator.
        If Me._propertyTab.TabPages.Contains(Me._floorTabPage) Then
            col = Me._floorsGrid.Col

            If col = 2 Then
                Dim engineeringConditionElevation As String = Me._floorsGrid.Editor.Text
                tmpStr = Me._floorsGrid.Editor.Text
                Dim formatInfoCur As System.Globalization.NumberFormatInfo = _
                    System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
                ' tmpStr drops every negative sign, so "-999.99" is measured as "999.99": length
                ' 6, which is allowed.
                tmpStr = engineeringConditionElevation.Replace(formatInfoCur.NegativeSign, "")

                'Counting Total Digits
                dataLength = tmpStr.Length

                'Find NumberGroupSeparator
                separatorIndex = tmpStr.IndexOf(formatInfoCur.NumberGroupSeparator)

                'Find the count of NumberDecimalSeparator
                dotCount = tmpStr.Length - tmpStr.Replace(formatInfoCur.NumberDecimalSeparator, "").Length

                'Find the Index of NumberDecimalSeparator
                decimalSeparatorIndex = tmpStr.IndexOf(formatInfoCur.NumberDecimalSeparator)

                'Get Integer Length
                integerLength = 0


                ' The search starts at index 1, so a leading sign as in "-5" is not found (-1),
                ' while "1-2" gives 1 and is rejected. For text of one character or less the value
                ' stays 0, which also passes.
                If engineeringConditionElevation.Length > 1 Then
                    'Find the Index of Negative Sign in textbox
                    negativeSign = engineeringConditionElevation.IndexOf(formatInfoCur.NegativeSign, 1)
                End If

                'Get Integer Length
                If decimalSeparatorIndex > 1 Then
                    integerLength = decimalSeparatorIndex
                ElseIf (decimalSeparatorIndex = -1) Then
                    integerLength = tmpStr.Length
                End If

                'Get Decimal Length
                If decimalSeparatorIndex <= 2 Then
                    If decimalSeparatorIndex = -1 Then
                        decimalLength = 2
                    Else
                        decimalLength = tmpStr.Length - (decimalSeparatorIndex + 1)
                    End If

                End If

                If col = 2 Then
                    '-999.99 ~ 999.99
                    If negativeSign > 0 Or dataLength > 6 Or separatorIndex <> -1 Or dotCount > 1 Or integerLength > 3 Or decimalLength > 2 Then

                        'Condition when condition is less than 6 digit and change that type
                        If Me._floorsGrid.Editor.Text <> befElevationText Then
                            Me._floorsGrid.Editor.Text = befElevationText
                            Dim numericUpDownNoBeep As TextTools.NumericUpDownNoBeep = TryCast(Me._floorsGrid.Editor, TextTools.NumericUpDownNoBeep)
                            If numericUpDownNoBeep IsNot Nothing Then
                                numericUpDownNoBeep.Select(0, Integer.MaxValue)
                            End If
                        End If
                    Else
                        befElevationText = Me._floorsGrid.Editor.Text
                    End If

                End If
            End If
        End If
    End Sub


#End Region

#Region "Navigation"

    ''' <summary>
    ''' Runs only when the general tab is shown and the document has properties. The cycle radio
    ''' button is set first, then the region list is rebuilt through the 50Hz handler (which does
    ''' nothing while _dataLoading is set), then LoadRegion selects the stored region.
    ''' </summary>
    Private Sub LoadData_Project()

        If Me._propertyTab.TabPages.Contains(Me._generalTabPage) AndAlso Me.CurrentDocument.Properties IsNot Nothing Then
            With Me.CurrentDocument.Properties
                Me._projectTitleTextBox.Text = .SubjectName
                LoadCycle()
                Me._50HzRadioBtn_CheckedChanged(Nothing, Nothing)
                LoadRegion()
                Me._refierenceNoTextBox.Text = .ReferenceNo
                Me._refierenceTextBox.Text = .ReferenceText
                Me._preparedTextBox.Text = .PreparedByText

                'bug#4924 Jan27 Print 2Line
                Me._revisonTextBox.Text = .RevisionText

                ' An empty file path shows the configured default save path instead.
                If Me.CurrentDocument.FilePath = "" Then
                    Me._saveLocLabel.Text = Me.CurrentDocument.AppConfig.DefaultSavePath 'bug#8614 12.03.2017
                Else
                    Me._saveLocLabel.Text = Me.CurrentDocument.FilePath
                End If

            End With
            ' Option check boxes take the active system's defaults only when a system exists.
            If Not (_activeSystem Is Nothing) Then
                SetCoolingOnlyEnabled(False)
                SetAntiCorrosionEnabled(False)
                _leakDetectorCheck.Checked = _activeSystem.DefaultSet_LeakDetector
                _batteryKitCheck.Checked = _activeSystem.DefaultSet_BattryKit
                _legEN378Check.Checked = _activeSystem.LegislCompEN378
                _legEN378ToxCheck.Checked = _activeSystem.LegislCompEN378_Tox
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the stored second region to its full model text and selects it only if the current list
    ''' contains it; otherwise the selection is left as it is.
    ''' </summary>
    Private Sub LoadRegion()
        With Me.CurrentDocument.Properties
            Dim model As String = FixedDatas.Region_ModelEnums(.SecondRegion).SystemModelFull
            If (Me._regionComboBox.Items.Contains(model)) Then
                Me._regionComboBox.SelectedItem = model
            End If
        End With
    End Sub

    ''' <summary>
    ''' A cycle other than Hz50 or Hz60 leaves both radio buttons unchanged.
    ''' </summary>
    Private Sub LoadCycle()

        With Me.CurrentDocument.Properties
            If .Cycle = CycleKeys.Hz50 Then
                Me._50HzRadioBtn.Checked = True
            ElseIf .Cycle = CycleKeys.Hz60 Then
                Me._60HzRadioBtn.Checked = True
            End If
        End With
    End Sub

#End Region

#Region "Region"
    ''' <summary>
    ''' Only Quotation and DragDrop modes react. Products are refreshed and options reset, then the
    ''' system-type combo is filled for the selected product family; any other product fills
    ''' nothing.
    ''' </summary>
    Private Sub _regionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _regionComboBox.SelectedIndexChanged
        Select Case Me._mode
            Case PropertyMode.Quotation, PropertyMode.DragDrop
                Me.RefreshProductCombo()
                SetCoolingOnlyEnabled(False)
                SetAntiCorrosionEnabled(False)
                Select Case Me.GetSelectProdct()
                    Case GlobalModule.ProductEnum.VRF
                        SetSystemTypeCombo()
                        Return
                    Case GlobalModule.ProductEnum.LC, GlobalModule.ProductEnum.SingleSplit
                        SetSystemTypeComboLC()
                        Return
                    Case GlobalModule.ProductEnum.MultiSplit
                        SetSystemTypeComboIMS()
                        Return
                    Case Else
                        Return
                End Select

        End Select
    End Sub


    ''' <summary>
    ''' Fires on both checking and unchecking, so it also covers a switch to 60Hz, and is skipped
    ''' while _dataLoading is set. The list is refilled with regions whose Cycle contains entry 1
    ''' when 50Hz is checked and entry 2 otherwise. The previous selection is kept if still listed,
    ''' else the first item is chosen.
    ''' </summary>
    Private Sub _50HzRadioBtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _50HzRadioBtn.CheckedChanged

        If Not Me._dataLoading Then
            Dim model As String = ""   ' bug#7383 and #7426
            If Not Me._regionComboBox.SelectedItem Is Nothing Then
                model = CStr(Me._regionComboBox.SelectedItem)
            End If
            Me._regionComboBox.Items.Clear()
            For Each region As KeyValuePair(Of String, GlobalModule.SecondRegionKeys) In Me._secondRegions
                Dim reg As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(region.Value)
                If Me._50HzRadioBtn.Checked Then
                    If reg.Cycle.Contains(1) Then
                        Me._regionComboBox.Items.Add(region.Key)
                    End If
                Else
                    If reg.Cycle.Contains(2) Then
                        Me._regionComboBox.Items.Add(region.Key)
                    End If
                End If
            Next
            'bug#7383 and #7426 START
            If Me._regionComboBox.Items.Contains(model) Then
                Me._regionComboBox.SelectedItem = model
            Else
                Me._regionComboBox.SelectedIndex = 0
            End If
            'END
        End If
    End Sub

    ''' <summary>
    ''' In Quotation, Design and DragDrop modes with a filled list, the selected text is mapped back
    ''' through _secondRegions; in other modes, or with an empty list, the document's stored region
    ''' is returned.
    ''' </summary>
    Private Function GetSelectSecondRegion() As GlobalModule.SecondRegionKeys
        Dim selectedRegion As GlobalModule.SecondRegionKeys
        If Me._mode = PropertyMode.Quotation _
            OrElse Me._mode = PropertyMode.Design _
            OrElse Me._mode = PropertyMode.DragDrop Then
            If 0 < Me._regionComboBox.Items.Count Then
                selectedRegion = _secondRegions(CStr(Me._regionComboBox.SelectedItem))
            Else
                selectedRegion = Me.CurrentDocument.Properties.SecondRegion
            End If
        Else
            selectedRegion = Me.CurrentDocument.Properties.SecondRegion
        End If

        Return selectedRegion
    End Function
#End Region

End Class
