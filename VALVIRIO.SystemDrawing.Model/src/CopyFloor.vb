' Dialog for copying a floor: the user picks an existing floor, which fills in a name with "
' (copy)" appended and that floor's elevation. The entry is rechecked after each edit, so OK is
' enabled only when the elevation parses and no existing floor already has it. The constructor
' stores the floor list and current floor before layout, because the combo box setup reads both.
' The elevation range is set before the combo box is bound, since each selection assigns the
' floor's elevation to the numeric control's Value. After OK, the caller reads the result through
' ReflectionInputData.
Option Explicit On
Option Infer Off
Imports System.Windows.Forms
Imports System.Data
Imports Belnedex.CadDrawing.DrawingObjects

Public Class CopyFloor
    Inherits DialogBaseBase

    Private _Floors As Floors
    Private _CurrentFloor As Floor

    Private Const CopyString = " (copy)"

    Public Sub New(ByVal floorsInformation As Floors, ByVal currentFloor As Floor)
        _Floors = floorsInformation
        _CurrentFloor = currentFloor

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        initializeWindow(Me)

        initializeFormLayout()
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, e As EventArgs) Handles _cancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, e As EventArgs) Handles _okButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub _floorComboBox_SelectedIndexChanged(ByVal sender As Object, e As EventArgs) Handles _floorComboBox.SelectedIndexChanged
        ' Example: choosing "2F" at elevation 3 gives the name "2F (copy)" and elevation 3.
        ' Because 3 already belongs to a floor, validation then disables OK until the elevation is
        ' changed.
        _nameTextBox.Text = _floorComboBox.Text + CopyString
        _elevationNumUpDown.Value = CDec(_floorComboBox.SelectedValue)
    End Sub

    Private Sub _elevationNumUpDown_ValueChanged(ByVal sender As Object, e As EventArgs) Handles _elevationNumUpDown.ValueChanged
        checkInputData()
    End Sub

    Private Sub _elevationNumUpDown_TextChanged(ByVal sender As Object, e As EventArgs) Handles _elevationNumUpDown.TextChanged
        ' Text changes are checked as well, so the button state follows typing before the control
        ' commits its Value.
        checkInputData()
    End Sub

    ''' <summary>
    ''' Clamps the typed text into the control's range, so "1500" becomes 999. Parsing succeeds
    ''' whenever OK was enabled, because validation requires the same parse.
    ''' </summary>
    Public Function ReflectionInputData() As Floor
        Return New Floor With {
            .FloorName = _nameTextBox.Text,
            .Elevation = Math.Min(_elevationNumUpDown.Maximum, Math.Max(_elevationNumUpDown.Minimum, Decimal.Parse(_elevationNumUpDown.Text)))
        }
    End Function

    Private Structure DataTableColumns
        Public Const Key As String = "Key"
        Public Const FloorName As String = "FloorName"
        Public Const Elevation As String = "Elevation"
    End Structure

    Private Sub initializeFormLayout()
        setElevationNumUpDown()
        setFloorComboBox()
    End Sub

    Private Sub setFloorComboBox()
        Dim floorDataTable As DataTable = New DataTable
        Dim floorDataRow As DataRow = Nothing

        _floorComboBox.Items.Clear()

        floorDataTable.Clear()
        ' Columns added by name alone are String typed, so keys, names and elevations are stored
        ' as text.
        floorDataTable.Columns.Add(DataTableColumns.Key)
        floorDataTable.Columns.Add(DataTableColumns.FloorName)
        floorDataTable.Columns.Add(DataTableColumns.Elevation)
        For Each floorInformation As Floor In _Floors
            floorDataRow = floorDataTable.NewRow
            floorDataRow(DataTableColumns.Key) = floorInformation.Key
            floorDataRow(DataTableColumns.FloorName) = floorInformation.FloorName
            floorDataRow(DataTableColumns.Elevation) = floorInformation.Elevation
            floorDataTable.Rows.Add(floorDataRow)
        Next
        floorDataTable.AcceptChanges()

        With _floorComboBox
            .DisplayMember = DataTableColumns.FloorName
            .ValueMember = DataTableColumns.Elevation
            .DataSource = floorDataTable
        End With
        For i As Integer = 0 To _floorComboBox.Items.Count - 1 Step 1
            ' Matches the current floor by elevation, not by key. If several floors share that
            ' elevation, the last one stays selected.
            If _floorComboBox.Items(i).item("Elevation") = _CurrentFloor.Elevation Then
                _floorComboBox.SelectedIndex = i
            End If
        Next
    End Sub

    Private Sub setElevationNumUpDown()
        With _elevationNumUpDown
            ' This range must be in place before any selection assigns Value, so floor elevations
            ' within ±999 are accepted.
            .Maximum = 999
            .Minimum = -999
            .Increment = 1
            AddHandler .Leave, AddressOf NumericUD_Leave
        End With
    End Sub

    Private Function checkInputData() As Boolean
        Dim flagResult As Boolean = True
        Dim elevationValueDecimal As Decimal

        If flagResult Then
            If Decimal.TryParse(_elevationNumUpDown.Text, elevationValueDecimal) Then
                ' Out-of-range entries are clamped before comparing, which matches the value
                ' ReflectionInputData would return.
                elevationValueDecimal = Math.Min(_elevationNumUpDown.Maximum, Math.Max(_elevationNumUpDown.Minimum, elevationValueDecimal))
                For Each floorInformation As Floor In _Floors
                    If floorInformation.Elevation = elevationValueDecimal Then
                        flagResult = False
                    End If
                Next
            Else
                flagResult = False
            End If
        End If

        _okButton.Enabled = flagResult
        _errorLabel.Visible = Not flagResult

        Return flagResult
    End Function

End Class
