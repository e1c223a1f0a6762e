' Builds and fills the kit property dialog: hidden 20x20 tube-length buttons on the picture panel,
' a C1FlexGrid with one column per unit, and the outline drawing chosen by interface type and
' drawing pattern. On Shown, the form checks its inputs and closes with Abort if anything is
' missing or the counts disagree. Otherwise it sets captions, builds the six-entry name list, then
' calls InitGrid and DataLoad in that order, because DataLoad writes into the rows and columns
' InitGrid sizes. The Paint handler draws the outline, then shows only the buttons whose Tag is
' set.
Option Strict On

Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates one hidden button per pipe key, adds it to _pictPanel, stores it in _tubeButtons
    ''' under that key, and routes its clicks to the shared TubeLengthButtonClicked handler. TCEU
    ''' and the TCTC TCEU pattern use three fixed key ranges. TCC and the other TCTC patterns use
    ''' the keys present in _dxKit.DxDetailTubes. Any other type or pattern adds no buttons.
    ''' </summary>
    Private Sub MakeButtonList()
        If _dxType = DxIFType.TCEU Then
            ' A For loop over an enum steps through every integer value from the first bound to
            ' the last, inclusive, so every value in that span gets a button.
            For key As DxInnerMark = DxInnerMark.BranchToBranch1 To DxInnerMark.SubcoolHE
                Dim TubeButton As New Button
                _pictPanel.Controls.Add(TubeButton)
                TubeButton.Size = New Size(20, 20)
                TubeButton.Image = My.Resources.toolbox_drawline
                TubeButton.Text = ""
                ' Buttons start hidden; the Paint handler shows only those whose Tag the outline
                ' drawing has set.
                TubeButton.Visible = False
                _tubeButtons.Add(key, TubeButton)
                AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
            Next
            For key As DxInnerMark = DxInnerMark.BranchToFS1 To DxInnerMark.SlideAdjust
                Dim TubeButton As New Button
                _pictPanel.Controls.Add(TubeButton)
                TubeButton.Size = New Size(20, 20)
                TubeButton.Image = My.Resources.toolbox_drawline
                TubeButton.Text = ""
                TubeButton.Visible = False
                _tubeButtons.Add(key, TubeButton)
                AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
            Next
            For key As DxInnerMark = DxInnerMark.Connect_Kit1 To DxInnerMark.ConnectExtB4
                Dim TubeButton As New Button
                _pictPanel.Controls.Add(TubeButton)
                TubeButton.Size = New Size(20, 20)
                TubeButton.Image = My.Resources.toolbox_drawline
                TubeButton.Text = ""
                TubeButton.Visible = False
                _tubeButtons.Add(key, TubeButton)
                AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
            Next

        ElseIf _dxType = DxIFType.TCC Then
            ' Only tubes present in the kit's detail data get a button, so the button set follows
            ' the data, not a fixed range.
            For Each key As DxInnerMark In _dxKit.DxDetailTubes.Keys
                Dim TubeButton As New Button
                _pictPanel.Controls.Add(TubeButton)
                TubeButton.Size = New Size(20, 20)
                TubeButton.Image = My.Resources.toolbox_drawline
                TubeButton.Text = ""
                TubeButton.Visible = False
                _tubeButtons.Add(key, TubeButton)
                AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
            Next
        ElseIf _dxType = DxIFType.TCTC Then
            Select Case _tccPattern
                Case DxDrawPatterns.Pt1_Normal08to20, DxDrawPatterns.Pt2_Normal32to40,
                     DxDrawPatterns.Pt3_Split16to40, DxDrawPatterns.Pt4_Split48to60
                    For Each key As DxInnerMark In _dxKit.DxDetailTubes.Keys
                        Dim TubeButton As New Button
                        _pictPanel.Controls.Add(TubeButton)
                        TubeButton.Size = New Size(20, 20)
                        TubeButton.Image = My.Resources.toolbox_drawline
                        TubeButton.Text = ""
                        TubeButton.Visible = False
                        _tubeButtons.Add(key, TubeButton)
                        AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
                    Next
                Case DxDrawPatterns.Utype_4Valve, DxDrawPatterns.Utype_5Valve, DxDrawPatterns.Utype_6Valve
                    For Each key As DxInnerMark In _dxKit.DxDetailTubes.Keys
                        Dim TubeButton As New Button
                        _pictPanel.Controls.Add(TubeButton)
                        TubeButton.Size = New Size(20, 20)
                        TubeButton.Image = My.Resources.toolbox_drawline
                        TubeButton.Text = ""
                        TubeButton.Visible = False
                        _tubeButtons.Add(key, TubeButton)
                        AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
                    Next
                ' This pattern reuses the TCEU key ranges, matching the Paint handler, which draws
                ' picLoadTCEU for the same case.
                Case DxDrawPatterns.TCEU
                    For key As DxInnerMark = DxInnerMark.BranchToBranch1 To DxInnerMark.SubcoolHE
                        Dim TubeButton As New Button
                        _pictPanel.Controls.Add(TubeButton)
                        TubeButton.Size = New Size(20, 20)
                        TubeButton.Image = My.Resources.toolbox_drawline
                        TubeButton.Text = ""
                        TubeButton.Visible = False
                        _tubeButtons.Add(key, TubeButton)
                        AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
                    Next
                    For key As DxInnerMark = DxInnerMark.BranchToFS1 To DxInnerMark.SlideAdjust
                        Dim TubeButton As New Button
                        _pictPanel.Controls.Add(TubeButton)
                        TubeButton.Size = New Size(20, 20)
                        TubeButton.Image = My.Resources.toolbox_drawline
                        TubeButton.Text = ""
                        TubeButton.Visible = False
                        _tubeButtons.Add(key, TubeButton)
                        AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
                    Next
                    For key As DxInnerMark = DxInnerMark.Connect_Kit1 To DxInnerMark.ConnectExtB4
                        Dim TubeButton As New Button
                        _pictPanel.Controls.Add(TubeButton)
                        TubeButton.Size = New Size(20, 20)
                        TubeButton.Image = My.Resources.toolbox_drawline
                        TubeButton.Text = ""
                        TubeButton.Visible = False
                        _tubeButtons.Add(key, TubeButton)
                        AddHandler TubeButton.Click, AddressOf TubeLengthButtonClicked
                    Next
            End Select
        End If

    End Sub

    ''' <summary>
    ''' ユニットの個数をもとにグリッドビューを初期化する。
    ''' </summary>
    Private Sub InitGrid()
        ' Five rows hold capacity, controller, valve, level and pipe number; a sixth flow selector
        ' row is added only when _drawFSmodel is set.
        Dim gridRowCount As Integer = 5
        If _drawFSmodel Then gridRowCount = 6

        _dataGrid.Rows.Count = gridRowCount
        _dataGrid.Cols.Count = 7
        ' Seven columns: the label column 0 plus up to six units. Two pixels are removed for the
        ' border before dividing, e.g. width 702 gives Floor(700 / 7) = 100 per column, and height
        ' 152 with five rows gives Floor(150 / 5) = 30 per row.
        _colmunWidth = CInt(Math.Floor((_dataGrid.Width - 2) / 7))
        _rowHeight = CInt(Math.Floor((_dataGrid.Height - 2) / gridRowCount))
        For c As Integer = 1 To 6
            _dataGrid.Cols(c).Width = _colmunWidth
            ' The pipe number row, and the flow selector row when shown, get a ControlDark border
            ' on each unit column.
            Dim _cellRange As C1.Win.C1FlexGrid.CellRange = _dataGrid.GetCellRange(4, c)
            _cellRange.StyleNew.Border.Color = SystemColors.ControlDark
            If _drawFSmodel Then
                _cellRange = _dataGrid.GetCellRange(5, c)
                _cellRange.StyleNew.Border.Color = SystemColors.ControlDark
            End If
            ' Unit columns past _maxCol are hidden, e.g. _maxCol 3 leaves columns 1 to 3 visible
            ' and hides 4 to 6.
            _dataGrid.Cols(c).Visible = c <= CInt(_maxCol)
        Next
        _dataGrid.Cols(0).Width = _colmunWidth
        For r As Integer = 0 To gridRowCount - 1
            _dataGrid.Rows(r).Height = _rowHeight
            If _drawFSmodel AndAlso r > 3 Then _dataGrid.Rows(r).Height += 1 'グリッドを調整して接続図の蓋を載せるスペースを確保する
        Next

        ' Centers the level row, whose cells all show the same elevation text.
        _dataGrid.Rows(3).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        _dataGrid(0, 0) = _languageUty.GetString("D0087F0000") '"容量[HP]"
        _dataGrid(1, 0) = _languageUty.GetString("D0087F0001") '"コントローラー"
        _dataGrid(2, 0) = _languageUty.GetString("D0087F0002") '"膨張弁"
        _dataGrid(3, 0) = _languageUty.GetString("D0081F0022") '"レベル"
        _dataGrid(4, 0) = _languageUty.GetString("D0019F0021") '"管番号"
        ' Rows 0 to 3 are read-only, which leaves the pipe number row as the one the user edits.
        _dataGrid.Rows(0).AllowEditing = False
        _dataGrid.Rows(1).AllowEditing = False
        _dataGrid.Rows(2).AllowEditing = False
        _dataGrid.Rows(3).AllowEditing = False

        If _drawFSmodel Then
            _dataGrid(5, 0) = _languageUty.GetString("D0087F0010") '"Flow Selector" 
            ' The flow selector row is display-only, and its Control back color marks it as not
            ' editable.
            _dataGrid.Rows(5).AllowEditing = False
            _dataGrid.Rows(5).StyleNew.BackColor = SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Fills each unit column from ColKey.Unit1 to _maxCol. Column key reads list entry key - 1, so
    ''' Capacities, Valves, _nameList and, when drawn, _fsList must each hold at least as many
    ''' entries as there are columns.
    ''' </summary>
    Private Sub DataLoad()

        'グリッド上にデータを貼り付ける。
        For key As ColKey = ColKey.Unit1 To _maxCol
            Dim i As Integer = CInt(key - 1)
            _dataGrid(0, CInt(key)) = _dxDetail.Capacities(i).ToString & _hpStr
            ' Controllers may be shorter than the unit count; columns past its end keep an empty
            ' controller cell instead of failing.
            If i < _dxDetail.Controllers.Count Then _dataGrid(1, CInt(key)) = _dxDetail.Controllers(i).ModelName
            _dataGrid(2, CInt(key)) = _dxDetail.Valves(i).ModelName
            ' Every column shows the same _elevation, converted from the base unit into the
            ' display length unit.
            _dataGrid(3, CInt(key)) = _unitset.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, _elevation, False, False)
            _dataGrid(4, CInt(key)) = _nameList(i)
            If _drawFSmodel Then _dataGrid(5, CInt(key)) = _fsList(i).ModelName
        Next
        ' Opens the editor on the first unit's pipe number cell. Focus moves to it only if an
        ' editor was actually created.
        _dataGrid.StartEditing(4, 1) '初期化後、入力を開始する。
        If Not (_dataGrid.Editor Is Nothing) Then ActiveControl = _dataGrid.Editor

    End Sub

    ''' <summary>
    ''' Each check sets DialogResult to Abort without stopping, so all checks run before the single
    ''' close below. Closing before InitGrid keeps DataLoad from indexing lists that are missing or
    ''' too short.
    ''' </summary>
    Private Sub DxKitProperty3_Show(sender As Object, e As EventArgs) Handles Me.Shown

        If _document Is Nothing Then
            DialogResult = DialogResult.Abort
        End If
        If _dxType = DxIFType.none Then
            DialogResult = DialogResult.Abort
        End If
        If _dxDetail Is Nothing Then
            DialogResult = DialogResult.Abort
        Else
            ' DataLoad indexes Valves and Capacities for each visible column, so both counts must
            ' equal _maxCol exactly.
            If _maxCol <> _dxDetail.Valves.Count OrElse _maxCol <> _dxDetail.Capacities.Count Then
                DialogResult = DialogResult.Abort
            End If
        End If
        If DialogResult = DialogResult.Abort Then
            Me.Close()
            Exit Sub
        End If

        'この先ダイアログに関係しないコントロールの設定
        Me.Text = _languageUty.GetString(Me.Tag.ToString()) & " - " & _dxKit.Master(False).ModelName
        ' Button captions are looked up by each button's Tag, which must be non-null at this
        ' point.
        _okBtn.Text = _languageUty.GetString(_okBtn.Tag.ToString())
        _cancelBtn.Text = _languageUty.GetString(_cancelBtn.Tag.ToString())

        '管名の設定
        _nameList = New List(Of String)
        ' Always six names, one per possible unit column; DataLoad reads only the first _maxCol of
        ' them.
        With _dxKit
            _nameList.AddRange(New String() {.DxControlName_1, .DxControlName_2, .DxControlName_3,
                                             .DxControlName_4, .DxControlName_5, .DxControlName_6})
        End With

        'C1FlexGrid（データグリッド）の初期化
        InitGrid()

        'データ入力
        DataLoad()

    End Sub

    ''' <summary>
    ''' 室内機型式（機器外形の描画パターン）に応じて機器外形を描画する
    ''' </summary>
    Private Sub pictureBox_Paint(sender As Object, e As PaintEventArgs) Handles _pictBox.Paint
        ' TCC handles only the four normal and split patterns, so any other pattern draws no
        ' outline. TCTC also adds the U-type valve patterns and the TCEU pattern.
        If _dxType = DxIFType.TCEU Then
            picLoadTCEU(e.Graphics)
        ElseIf _dxType = DxIFType.TCC Then
            Select Case _tccPattern
                Case DxDrawPatterns.Pt1_Normal08to20 : picLoadTCC_p1(e.Graphics)
                Case DxDrawPatterns.Pt2_Normal32to40 : picLoadTCC_p2(e.Graphics)
                Case DxDrawPatterns.Pt3_Split16to40 : picLoadTCC_p3(e.Graphics)
                Case DxDrawPatterns.Pt4_Split48to60 : picLoadTCC_p4(e.Graphics)
            End Select
        ElseIf _dxType = DxIFType.TCTC Then
            Select Case _tccPattern
                Case DxDrawPatterns.Pt1_Normal08to20 : picLoadTCC_p1(e.Graphics)
                Case DxDrawPatterns.Pt2_Normal32to40 : picLoadTCC_p2(e.Graphics)
                Case DxDrawPatterns.Pt3_Split16to40 : picLoadTCC_p3(e.Graphics)
                Case DxDrawPatterns.Pt4_Split48to60 : picLoadTCC_p4(e.Graphics)
                Case DxDrawPatterns.Utype_4Valve : picLoadV4TCTC(e.Graphics)
                Case DxDrawPatterns.Utype_5Valve : picLoadV5TCTC(e.Graphics)
                Case DxDrawPatterns.Utype_6Valve : picLoadV6TCTC(e.Graphics)
                Case DxDrawPatterns.TCEU : picLoadTCEU(e.Graphics)
            End Select
        End If
        ' A button becomes visible only once its Tag is set, so buttons created for pipes the
        ' outline does not use stay hidden. The outline drawing only clears the tags: hiding a
        ' button that lies over the picture while it paints would paint the picture again, without end.
        For Each btn As Button In _tubeButtons.Values
            If Not btn.Tag Is Nothing Then
                btn.Visible = True
                ' BringToFront keeps the button above the freshly drawn outline, and Refresh
                ' redraws it right away so it is not left hidden under the picture.
                btn.BringToFront()
                btn.Refresh()
            Else
                btn.Visible = False
            End If
        Next
    End Sub

End Class
