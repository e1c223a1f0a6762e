' Shows a drop-down grid of isometric data items in which each row's check box sets whether that
' item is included in output. The caller assigns _items and calls LoadData, which rebuilds the
' rows and keeps each item as user data in its check-box cell. SaveData later writes those check
' boxes back to each item's IncludeInOutput. A select-all check box overwrites every row's check
' box at once.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility

Public Class IsometricSelectItemDialog
    Inherits C1.Win.C1Input.DropDownForm

    Private Enum ColumnKeys
        IncludeInPrintOut
        System
        Description
    End Enum

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Location
        ' ResourceUtility初期化
        Dim util As ResourceUtility = ResourceUtility.GetInstance()
        '項目名称
        With Me._isometricDatasGrid
            .Item(0, 0) = util.GetString("D0075F0000")
            .Item(0, 1) = util.GetString("D0044F0013")
            .Item(0, 2) = util.GetString("D0050F0009")
        End With
        _selectAllCheckBox.Text = util.GetString("D0001F0038")
        _wholeSystemString = util.GetString("D0075F0001")

        HighDpiInitialize.InitFlexGrid(Me._isometricDatasGrid)

    End Sub

    Public _items As IsometricDataCollection = Nothing
    Private _wholeSystemString As String = ""

    Private Sub _selectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _selectAllCheckBox.CheckedChanged
        Dim b As Boolean = False
        If Me._selectAllCheckBox.Checked Then
            b = True
        End If

        Me._isometricDatasGrid.Redraw = False
        ' Starting at Rows.Fixed skips the header row that the constructor fills in.
        For i As Integer = Me._isometricDatasGrid.Rows.Fixed To Me._isometricDatasGrid.Rows.Count - 1
            Me._isometricDatasGrid.Rows(i)(0) = b
        Next
        Me._isometricDatasGrid.Redraw = True
    End Sub

    Public Sub LoadData()
        Me._isometricDatasGrid.Redraw = False
        ' Cutting the count to the fixed rows drops earlier data rows but keeps the headers.
        Me._isometricDatasGrid.Rows.Count = Me._isometricDatasGrid.Rows.Fixed
        ' The CheckedChanged handler this triggers runs while no data rows exist, so no cell
        ' changes.
        Me._selectAllCheckBox.Checked = False
        Dim allSelected As Boolean = True

        For Each d As IsometricData In Me._items
            Dim row As Row = Me._isometricDatasGrid.Rows.Add()
            row.Item(0) = d.IncludeInOutput
            row.Item(1) = d.TubingSystem.Text
            row.Item(2) = If(d.Floor Is Nothing, _wholeSystemString, d.Floor.FloorName)
            ' SaveData finds the item through this cell's user data rather than by its position in
            ' _items.
            Me._isometricDatasGrid.SetUserData(row.Index, 0, d)
            If Not d.IncludeInOutput Then
                allSelected = False
            End If
        Next
        ' Checking the box runs the select-all handler, which sets every row to True and so
        ' matches the loaded values; an empty collection also leaves the box checked.
        If allSelected Then Me._selectAllCheckBox.Checked = True
        Me._isometricDatasGrid.Redraw = True
    End Sub

    Public Sub SaveData()
        For i As Integer = Me._isometricDatasGrid.Rows.Fixed To Me._isometricDatasGrid.Rows.Count - 1
            Dim d As IsometricData = TryCast(Me._isometricDatasGrid.GetUserData(i, 0), IsometricData)
            d.IncludeInOutput = CBool(Me._isometricDatasGrid.Item(i, 0))
        Next
    End Sub

End Class
