' A dialog lists the configured clients in a grid, skipping the "<default price list>" entry, and
' returns the chosen one through SelectCient. The constructor localizes the captions, fills the
' grid through LoadData, and disables the OK button when no client rows were added. Clicking a row
' moves the "*" marker in column 0. OK reads the ClientData stored on the selection's top row and
' closes with DialogResult.OK.
Imports MultiLanguageUtility
Imports C1.Win.C1FlexGrid

Public Class SelectClientDialog
    Private _apCfg As AppConfig

    Private _client As ClientData = Nothing
    Public ReadOnly Property SelectCient() As ClientData
        Get
            Return Me._client
        End Get
    End Property

    Public Sub New(apCfg As AppConfig)
        InitializeComponent()
        Me.Text = ResourceUtility.GetInstance().GetString(Me.Tag)
        Button1.Text = ResourceUtility.GetInstance().GetString(Button1.Tag)
        Button2.Text = ResourceUtility.GetInstance().GetString(Button2.Tag)

        _grid.Cols(1).Caption = ResourceUtility.GetInstance().GetString("D0043F0003")
        Me._apCfg = apCfg

        _grid.Cols(0).StyleNew.TextAlign = TextAlignEnum.CenterBottom
        _grid.Cols(0).StyleNew.Font = New Font("Arial", 12, FontStyle.Bold)
        Call LoadData()

        ' Equal counts mean only the fixed header row exists, so there is nothing to pick.
        If _grid.Rows.Count = _grid.Rows.Fixed Then
            Button1.Enabled = False
        End If
    End Sub

    Private Sub LoadData()
        _grid.BeginUpdate()
        ' Cutting the grid back to one row keeps only the header, so each load starts empty.
        _grid.Rows.Count = 1
        For Each m As ClientData In _apCfg.UserClientData.UserClientDict.Keys
            If m.CompanyName <> "<default price list>" Then
                _grid.Rows.Count += 1
                Dim gridRow As Integer = _grid.Rows.Count - 1
                _grid.Item(gridRow, 1) = m.CompanyName
                ' The ClientData object is stored on the row so that Button1_Click can read it
                ' back directly.
                _grid.SetUserData(gridRow, 0, m)
                _grid.AutoSizeRows()

                Dim style = _grid.Styles.Add("Ellipsis")
                style.Trimming = StringTrimming.EllipsisCharacter
                _grid.Cols(1).Style = style
            End If
        Next
        ' The first data row gets the marker whenever at least one client is listed, since row
        ' 0 is the header.
        If _grid.Rows.Count > 1 Then
            _grid.Item(1, 0) = "*"
        End If
        _grid.EndUpdate()
    End Sub

    Private Sub grid_MouseDown(sender As Object, e As MouseEventArgs) Handles _grid.MouseDown
        _grid.BeginUpdate()

        For i As Integer = 0 To _grid.Rows.Count - 1
            ' Row 0 is the header and is never marked. A click that misses every data row clears
            ' all the markers.
            If i > 0 Then
                If i = _grid.MouseRow Then
                    _grid.Item(i, 0) = "*"
                Else
                    _grid.Item(i, 0) = ""
                End If
            End If
        Next
        _grid.EndUpdate()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Because _client is reset first, a row without ClientData still closes with OK, but
        ' SelectCient returns Nothing.
        Me._client = Nothing
        Dim ud As Object = _grid.GetUserData(_grid.Selection.TopRow, 0)
        If TypeOf (ud) Is ClientData Then
            Me._client = DirectCast(ud, ClientData)
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
