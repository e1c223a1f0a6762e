' Lets the user pick floors of a TubingSystem through a grid with one row per floor: a check box,
' the floor name and the elevation in the document's length unit. The constructor copies the
' incoming key list, and LoadData fills the rows, ticking each floor whose key is in that copy.
' The OK button stays enabled only while at least one row is ticked. On OK, SaveData rebuilds
' SaveFloorKeys from the ticked rows, using the key stored as user data in each row's check cell.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

''' <summary>
''' 背景画像 複数階の設定ダイアログ
''' </summary>
Public Class BackGroundMultiFloorDialog

    Private Enum FloorsCols
        ''' <summary>チェック用カラム</summary>
        Check = 0
        ''' <summary>名前用カラム</summary>
        Name
        ''' <summary>標高用カラム</summary>
        Elevation
    End Enum

    ''' <summary>
    ''' The working list of selected floor keys, which is rebuilt on OK; the caller's list is never
    ''' changed.
    ''' </summary>
    Private _SaveFloorKeys As List(Of Integer)

    Public ReadOnly Property SaveFloorKeys As List(Of Integer)
        Get
            Return _SaveFloorKeys
        End Get
    End Property

    Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal ts As TubingSystem, ByVal saveFloorKeys As List(Of Integer))
        Me.InitializeComponent()
        Me.initializeWindow(Me)
        Me.StartPosition = FormStartPosition.CenterParent
        HighDpiInitialize.InitFlexGrid(Me._floorsGrid)
        _ts = ts
        ' The incoming list is copied, so SaveData clearing and refilling this list leaves the
        ' caller's list unchanged.
        _SaveFloorKeys = New List(Of Integer)(saveFloorKeys)
        Me.Text = getString("D0090F0000")
        Me._floorsGrid.Cols(FloorsCols.Name).Caption = getString("D0004F0007")
        Me._floorsGrid.Cols(FloorsCols.Elevation).Caption = getString("D0081F0022") & "(" & UnitSetting.PhysicalUnitLongText(ts.Document.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Length)) & ")"
        Me._floorsGrid.Cols(FloorsCols.Elevation).Format = "0.00"

        LoadData()
    End Sub

    ''' <summary>すべてチェックボックスチェック変更イベント</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _selectAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _selectAllCheckBox.CheckedChanged
        ' Starting at Rows.Fixed skips the header row.
        For rowIndex As Integer = Me._floorsGrid.Rows.Fixed To Me._floorsGrid.Rows.Count - 1
            Me._floorsGrid.Rows(rowIndex)(FloorsCols.Check) = Me._selectAllCheckBox.Checked
        Next
        SetOkButtonEnabled()
    End Sub

    ''' <summary>セル内のチェックボックスの変更イベント</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _floorsGrid_CellChecked(ByVal sender As Object, ByVal e As RowColEventArgs) Handles _floorsGrid.CellChecked
        SetOkButtonEnabled()
    End Sub


    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        ' The keys are saved before DialogResult is set, so SaveFloorKeys is current once the
        ' dialog closes.
        SaveData()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LoadData()
        ' Setting the count to 1 keeps only the header row and drops any floor rows loaded
        ' earlier.
        Me._floorsGrid.Rows.Count = 1
        Dim allCheckFlg As Boolean = False
        For Each floorItem As Floor In _ts.Floors
            Dim gridRow As Row = Me._floorsGrid.Rows.Add()

            '  チェックボックス
            If _SaveFloorKeys.Contains(floorItem.Key) Then
                gridRow(FloorsCols.Check) = True
            Else
                gridRow(FloorsCols.Check) = False
                ' The flag records that some floor is unticked. For example, with saved keys {1,3}
                ' and floors 1, 2 and 3, floor 2 sets it, so the select-all box stays unticked.
                allCheckFlg = True
            End If

            '名称
            gridRow(FloorsCols.Name) = floorItem.FloorName

            '標高
            gridRow(FloorsCols.Elevation) = Me._ts.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, floorItem.Elevation, False, False)

            'キー
            Me._floorsGrid.SetUserData(gridRow.Index, FloorsCols.Check, floorItem.Key)

        Next

        ' With every floor preselected, or with no floors at all, the select-all box is ticked.
        ' This raises CheckedChanged, which ticks all rows again.
        If allCheckFlg = False Then
            Me._selectAllCheckBox.Checked = True
        End If
        SetOkButtonEnabled()
    End Sub

    Private Sub SaveData()
        '　結果を保存する

        _SaveFloorKeys.Clear()
        For rowIndex As Integer = Me._floorsGrid.Rows.Fixed To Me._floorsGrid.Rows.Count - 1
            Dim gridRow As Row = Me._floorsGrid.Rows(rowIndex)
            If CBool(gridRow(FloorsCols.Check)) Then
                ' The key is read back from the row's user data through a string conversion.
                Dim key As Integer = ConvertValue.ToInt(CStr(Me._floorsGrid.GetUserData(gridRow.Index, FloorsCols.Check)))
                _SaveFloorKeys.Add(key)
            End If
        Next
    End Sub


    ''' <summary>OKボタンの使用可否設定</summary>
    Private Sub SetOkButtonEnabled()
        Dim isEnabled As Boolean = False
        ' Any ticked row enables OK, and the loop checks every row without stopping early.
        For rowIndex As Integer = Me._floorsGrid.Rows.Fixed To Me._floorsGrid.Rows.Count - 1
            If CBool(Me._floorsGrid.Rows(rowIndex)(FloorsCols.Check)) Then
                isEnabled = True

            End If
        Next
        Me._okButton.Enabled = isEnabled
    End Sub

End Class
