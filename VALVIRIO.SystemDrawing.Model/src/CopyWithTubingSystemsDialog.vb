' Lets the user pick tubing systems from an imported document and copies them into the active
' document. LoadGrid fills a checkbox grid with the imported systems and keeps each TubingSystem
' object as row user data. AfterEdit enables OK only while some row is checked. OK checks names,
' registers indoor unit group names, asks for confirmation, then adds and imports each chosen
' system before the "Central Controls" position. The imported document is disposed on confirmed OK
' or on Cancel.
Imports System.Text
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.Context

Public Class CopyWithTubingSystemsDialog
    Inherits DialogBaseBase

    #Region "Enumerations"
    ''' <summary>
    ''' Grid column indices; the system's object is stored as user data on the SystemName cell.
    ''' </summary>
    Private Enum Cols
        CheckBox = 0
        SystemName = 1
    End Enum
    #End Region

    ''初期ドキュメント
    Private _importDocument As Document = Nothing
    ''現在のドキュメント
    Private _activeDocument As Document = Nothing

    Public Sub New(ByVal document As Document, ByVal importDocument As Document)
        InitializeComponent()
        'Localizeに使用するコードの追加
        initializeWindow(Me)

        Me.getString("D0062F0000")
        ' FlexGridのキャプションの言語を多言語化ファイルより取得
        For i As Integer = 0 To Me._systemNameGrid.Cols.Count - 1 Step 1
            If Me._systemNameGrid.Cols(i).Name.Length > 0 Then
                Me._systemNameGrid.Cols(i).Caption = Me.getString(Me._systemNameGrid.Cols(i).Name)
            End If
        Next

        'HighDpi対応：FlexGridの初期設定
        HighDpiInitialize.InitFlexGrid(_systemNameGrid)

        ' Both documents must be set before LoadGrid, which reads the imported one.
        Me._activeDocument = document
        Me._importDocument = importDocument

        Me.LoadGrid()
        ' Every row starts unchecked, so OK stays disabled until AfterEdit finds a ticked box.
        Me._okButton.Enabled = False
    End Sub

    Private Sub SystemNameGrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _systemNameGrid.AfterEdit
        Dim blnFlg As Boolean = False
        ' Scans the data rows after the fixed header and stops at the first checked box; if none
        ' is checked, OK is disabled again.
        For i As Integer = Me._systemNameGrid.Rows.Fixed To Me._systemNameGrid.Rows.Count - 1 Step 1
            If (CType(Me._systemNameGrid.Rows(i)(0), Boolean)) Then
                Me._okButton.Enabled = True
                blnFlg = True
                Exit For
            End If
        Next

        If (Not blnFlg) Then
            Me._okButton.Enabled = False
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        ' Names compared in lowercase, so an existing system with one of these names never counts
        ' as a clash.
        Dim keys As New List(Of String)({
                                        "Central Controls".ToLower(),
                                        "Ventilators".ToLower(),
                                        "ERV".ToLower(),
                                        "3D View".ToLower()
                                        })

        Dim targetList As New List(Of TubingSystem)()
        Dim activeSystemNames As New List(Of String)()
        Dim inserProsition As Integer
        '現在アクティブドキュメントのシステム名一覧
        For Each item As TubingSystem In Me._activeDocument.TubingSystems
            If Not keys.Contains(item.SystemName.ToLower()) Then
                activeSystemNames.Add(item.SystemName.ToLower())
            End If
            ' The last system whose Text is "Central Controls" sets the insert key; if none
            ' matches, it stays 0.
            If item.Text.Equals("Central Controls") Then
                inserProsition = item.Key
            End If
        Next

        '選択済みのシステム一覧を作成
        For i As Integer = Me._systemNameGrid.Rows.Fixed To Me._systemNameGrid.Rows.Count - 1 Step 1
            If CType(Me._systemNameGrid.Rows(i)(0), Boolean) Then
                ' Reads back the TubingSystem object that LoadGrid stored for this row.
                targetList.Add(CType(Me._systemNameGrid.GetUserData(i, Cols.SystemName), TubingSystem))
            End If
        Next i

        For Each targetSystem As TubingSystem In targetList
            ' Names are compared case-insensitively, so "Zone A" clashes with "zone a". The first
            ' clash shows a warning and leaves the dialog open; group names already added for
            ' earlier targets remain.
            If activeSystemNames.Contains(targetSystem.SystemName.ToLower()) Then
                MessageBox.Show(String.Format(getString("D0062M0001"), targetSystem.SystemName), Text,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            For Each indoorUnit As IndoorUnit In targetSystem.IndoorUnits
                ' Adds each missing non-empty group name once. This happens before the
                ' confirmation prompt, so the names stay even if the prompt is cancelled.
                If indoorUnit.GroupName.Length > 0 AndAlso Not _activeDocument.IndoorUnitGroups.ContaintsName(indoorUnit.GroupName) Then
                    _activeDocument.IndoorUnitGroups.AddNewName(indoorUnit.GroupName)
                End If
            Next
        Next

        '確認ダイアログ表示
        If MessageBox.Show(getString("D0062M0000"), Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.OK Then
            Dim tubingSystem As TubingSystem
            'CAD上にシステムを追加
            For Each targetSystem As TubingSystem In targetList
                tubingSystem = Me._activeDocument.TubingSystems.Add(targetSystem.SystemName)

                ' The canvas block counts are copied before the draw area is refreshed and the
                ' content is imported.
                tubingSystem.CanvasBlockCount = targetSystem.CanvasBlockCount
                tubingSystem.CanvasBlockCount_X = targetSystem.CanvasBlockCount_X
                tubingSystem.CanvasBlockCount_Y = targetSystem.CanvasBlockCount_Y
                tubingSystem.RefreshDrawArea(Nothing)
                tubingSystem.Import(targetSystem, False, True, True)
                tubingSystem.SdoPage.SetZoom(100, New System.Drawing.Point(0, 0))
                '追加されたシステムをCentralControlsの上の位置に移動
                Me._activeDocument.TubingSystems.MovePositionBefore(tubingSystem, inserProsition)
            Next
            ' Disposed only after a confirmed copy. If the prompt is cancelled, the dialog stays
            ' open with the imported document still usable.
            Me._importDocument.Dispose()
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        Me._importDocument.Dispose()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub LoadGrid()
        Dim iRow As Integer = Me._systemNameGrid.Rows.Fixed
        ' Setting the count to the fixed row count removes any old data rows.
        Me._systemNameGrid.Rows.Count = Me._systemNameGrid.Rows.Fixed

        For Each tbSystem As TubingSystem In _importDocument.TubingSystems
            ' Filters on Text, not SystemName, and does not exclude "3D View", unlike the key list
            ' in OkButton_Click.
            If Not tbSystem.Text.Equals("Central Controls") AndAlso
                    Not tbSystem.Text.Equals("Ventilators") AndAlso
                    Not tbSystem.Text.Equals("ERV") Then

                ' The new row is appended at index iRow, because iRow always equals the row count
                ' before each add.
                Me._systemNameGrid.Rows.Add()
                With Me._systemNameGrid.Rows(iRow)
                    .Item(CType(Cols.CheckBox, Integer)) = False
                    .Item(CType(Cols.SystemName, Integer)) = tbSystem.SystemName
                End With
                Me._systemNameGrid.SetUserData(iRow, CType(Cols.SystemName, Integer), tbSystem)
                iRow += 1
            End If
        Next
    End Sub

End Class
