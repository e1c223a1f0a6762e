' Defines the enums that index the indoor-unit, outdoor-unit and total grids, and handles grid
' events for the dialog. When the indoor-unit grid is resized, the extra width is shared out and
' added to every column from index 5 onward. The edit validator stops a numeric editor from
' keeping blank or unparsable text. Wheel events move a numeric editor one step at a time, and
' hovering over a cell shows its text as a tooltip.
Option Strict On
Option Explicit On 
Option Infer On

Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports Belnedex.Drawing
Imports Belnedex.Drawing.Win
Imports VALVIRIO.SystemDrawing.Common
Imports VALVIRIO.SystemDrawing.Common.Win
Imports VALVIRIO.SystemDrawing.Controller
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.UserSettings

Partial Class SelectIndoorUnitDialog
    Inherits DialogBase

#Region " E x t e r n a l l y    r e f e r e n c e d    C o n s t a n t s "
#End Region

#Region " I n t e r n a l l y    r e f e r e n c e d    V a r i a b l e s "
#End Region

    Public Enum ColKeys As Integer
        ColHeader = 0
        RowTitle = 1
        TypeName = 2
        Image = 3
        PMV = 4
        Capacity = 5
    End Enum

    Public Enum OutdoorunitGridColumns As Integer
        brank = -1
        Title = 0
        Value = 1
        Units = 2
    End Enum

    Public Enum OutdoorunitGridRows As Integer
        ModelName = 0
        Cool = 1
        Heat = 2
    End Enum

    ''' <summary>
    ''' UnitOffset equals the number of members of UnitRowOffset.
    ''' </summary>
    Public Enum RowKeys As Integer
        header1 = 0
        header2 = 1
        UnitStart = 2
        UnitOffset = 4
    End Enum

    Public Enum TotalGridColumns As Integer
        brank = -1
        Title = 0
        Value = 1
        Units = 2
    End Enum

    Public Enum TotalGridRows As Integer
        TotalCode = 0
        TotalCool = 1
        TotalSensible = 2
        TotalHeat = 3
    End Enum

    Public Enum UnitRowOffset As Integer
        Cooling = 0
        Sensible = 1
        Heating = 2
        Quantity = 3
    End Enum

    Private Sub _indoorunitsC1FlexGrid_Resize(s As Object, e As EventArgs)

        Dim grid As C1FlexGrid = TryCast(s, C1FlexGrid)

        If grid IsNot Nothing Then

            Dim totalDiffWidth As Integer = grid.Width - _widthIndoorUnitsWidth
            ' CInt rounds to the nearest whole number, and halves go to the even number. So a
            ' total of 7 over 2 columns gives 3.5, which becomes 4.
            Dim diff As Integer = CInt(totalDiffWidth / _CapacityColumns)
            ' This undoes an upward rounding so the widened columns never exceed the spare width.
            ' In the example, 4 × 2 = 8 is more than 7, so diff becomes 3.
            If (diff * _CapacityColumns) > totalDiffWidth Then
                diff -= 1
            End If

            SetIndoorUnitsGridWidth(grid, diff)

        End If

    End Sub

    Private Sub SetIndoorUnitsGridWidth(grid As C1FlexGrid, diff As Integer)

        ' Suspending repaint lets all the column widths change in a single redraw.
        grid.BeginUpdate()
        ' If the adjusted width would fall below 2 pixels, the columns keep their base width and a
        ' horizontal scrollbar appears instead of shrinking them further.
        If (_widthCapacity + diff) < 2 Then

            For i As Integer = 5 To grid.Cols.Count - 1

                grid.Cols(i).Width = _widthCapacity

            Next i
            grid.ScrollBars = ScrollBars.Both

        Else

            For i As Integer = 5 To grid.Cols.Count - 1

                grid.Cols(i).Width = _widthCapacity + diff

            Next i
            grid.ScrollBars = ScrollBars.Vertical

        End If

        grid.EndUpdate()

    End Sub

    Private Sub _grid_ValidateEdit(sender As Object, e As ValidateEditEventArgs)

        Dim flex As C1FlexGrid = TryCast(sender, C1FlexGrid)
        If flex IsNot Nothing Then

            If flex.Editor IsNot Nothing Then
                Dim numericUpDown As NumericUpDown = TryCast(flex.Editor, NumericUpDown)
                If numericUpDown IsNot Nothing Then
                    Dim strVal As String = numericUpDown.Text
                    ' Blank text is replaced with "0" so the edit commits a zero rather than an
                    ' empty value.
                    If (strVal Is Nothing) OrElse String.IsNullOrEmpty(strVal) Then
                        numericUpDown.Text = "0"
                    Else
                        Dim num As Decimal = Nothing
                        ' Text that parses is left exactly as typed.
                        If Decimal.TryParse(strVal, num) Then

                        Else
                            ' Unparsable text is reverted to the editor's current Value.
                            numericUpDown.Text = numericUpDown.Value.ToString()
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each wheel event moves the value one step, whatever the size of the delta. Marking the event
    ''' handled stops the control's own wheel handling.
    ''' </summary>
    Private Sub Numeric_Mousewheel(sender As Object, e As MouseEventArgs)
        Dim eMouseWheel As HandledMouseEventArgs = TryCast(e, HandledMouseEventArgs)
        If eMouseWheel IsNot Nothing Then
            Dim numeric As NumericUpDown = DirectCast(sender, NumericUpDown)
            If eMouseWheel.Delta > 0 Then
                numeric.UpButton()
            ElseIf eMouseWheel.Delta < 0 Then
                numeric.DownButton()
            End If
            eMouseWheel.Handled = True
        End If
    End Sub

    Private Sub _grid_MouseEnterCell(sender As Object, e As RowColEventArgs)
        Dim _grid As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim isToolTip As Boolean = False
        Dim icontext As String = ""
        ' Only the TypeName column, or rows whose index is at most Rows.Fixed, can show a tooltip.
        If e.Col = CInt(ColKeys.TypeName) OrElse e.Row <= _grid.Rows.Fixed Then
            If _grid(e.Row, e.Col) IsNot Nothing Then
                icontext = _grid(e.Row, e.Col).ToString
                If icontext <> "" Then
                    isToolTip = True
                End If
            End If
        End If

        If isToolTip Then
            _toolTip.SetToolTip(_grid, icontext)
        Else
            ' Empty cells and cells outside those areas clear every tooltip on the tooltip
            ' component.
            _toolTip.RemoveAll()
        End If

    End Sub

End Class
