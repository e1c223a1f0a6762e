' Handles the events and saving of the DX kit piping dialog, and holds its drawing constants and a
' read-only helper for kit data. Tube-length buttons open a length dialog and keep the results in
' _lengths, keyed by DxInnerMark. Grid key handlers move cell editing left and right. A right
' click on the picture opens a menu whose items set or clear the AHU image fields (_ahu*), and
' each change refreshes the picture box. The OK button first calls SaveData, which writes
' _lengths, the Name row of the grid and the AHU settings into _dxKit; Cancel closes without
' writing. DxKitParamGetter reads per-unit values from an IndoorUnit and FixedDXKit_Detail pair by
' 0-based index.
Imports Belnedex.DrawingObjects.Draw2D
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports Belnedex.Win.FlexGrid

''' <summary>
''' 配管情報選択ダイアログクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class DxKitProperty3
    Inherits System.Windows.Forms.Form

#Region "定数定義"
    ''' <summary>
    ''' Grid row indexes. RowCount (5) covers Size through Name, and RowCountWithFS (6) adds the
    ''' FsName row.
    ''' </summary>
    Public Enum RowKey
        Size = 0         ' サイズ
        DxControl = 1    ' Dxコントロール
        DxValve = 2      ' DxValve
        Elevation = 3    ' 高さ
        Name = 4         ' 管と管(絵と絵)の間のテキスト
        FsName = 5       ' FlowSelector
    End Enum

    ''' <summary>
    ''' Grid column indexes: Header is column 0 and Unit1 to Unit6 are columns 1 to 6, so
    ''' ColmunCount is 7. SaveData reads the name of the nth DX from column Unit(n).
    ''' </summary>
    Public Enum ColKey
        Header
        Unit1
        Unit2
        Unit3
        Unit4
        Unit5
        Unit6
    End Enum

    ''' <summary>
    ''' Dxに書き込むテキストのオフセットを定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DrawConst
        Friend Const ColmunCount As Integer = 7 ' 列数
        Friend Const RowCount As Integer = 5 ' 行数
        ''' <summary>
        ''' One row more than RowCount, for the FsName row that only the flow-selector layout uses.
        ''' </summary>
        Friend Const RowCountWithFS As Integer = 6 ' 行数
        Friend Shared ReadOnly ColorGas As System.Drawing.Color = System.Drawing.Color.Black
        Friend Shared ReadOnly ColorLiq As System.Drawing.Color = System.Drawing.Color.DarkGray
        Friend Shared ReadOnly ColorDis As System.Drawing.Color = System.Drawing.Color.BlueViolet
        Friend Shared ReadOnly ColorZero As System.Drawing.Color = System.Drawing.Color.Peru

        ' Dx
        Friend Const ImageHeight As Integer = 110      ' Dx全体の高さ(タテ)
        Friend Const BranchSize As Integer = 30        ' 各Dxの間隔
        Friend Const TubeWidth As Integer = 6      ' 管の太さ(黒と白合わせて6ドット)
        Friend Const UnderSpace As Integer = 115       ' 管の高さ(タテ)
        ''' <summary>
        ''' Six units, matching the six Unit columns and the Capacity1 to Capacity6 fields read by
        ''' DxKitParamGetter.
        ''' </summary>
        Friend Const DxCoilMax As Integer = 6 ' Dxコイル最大台数
        Friend Const DxCoilLoopMax As Integer = 5 ' Dxコイルターン数
        Friend Const FlowSelectorStartX As Integer = 320
        Friend Const FlowSelectorStartY As Integer = 220
        Friend Const FlowSelectorWidth As Integer = 40
        ''' <summary>
        ''' Half of FlowSelectorWidth (40 / 2 = 20); change both together.
        ''' </summary>
        Friend Const FlowSelectorHalfWidth As Integer = 20
        Friend Const FlowSelectorHeight As Integer = 30

        ' Dx全体のスタート位置
        Friend Const StartX As Integer = 165 ' Dxの右端らへんのオフセット
        Friend Const StartY As Integer = 324 ' Y位置 ＝ 真ん中の位置

        ' Dx (Dx内部構造の描画時の目印 )
        Friend Const ImageLongerSize As Integer = 110           ' Dxとして描画する四角形の太い部分
        Friend Const ImageSpan As Integer = 117         ' Dx間の距離(ImageSizeに合わせてる)
        Friend Const TubeBlackSize As Integer = 4           ' 黒い管の大きさ(6の2/3)
        ''' <summary>
        ''' The half sizes are integer halves of their full sizes: 4 gives 2, and both 3 and 2 give
        ''' 1.
        ''' </summary>
        Friend Const TubeBlackHalfSize As Integer = 2      ' 黒管の半分
        Friend Const TubeStartX As Integer = 20 ' Dx内管の開始地点
        Friend Const TubeStartY As Integer = 70 ' 開始地点のY軸
        Friend Const TubeGraySize As Integer = 3
        Friend Const TubeGrayHalfSize As Integer = 1
        Friend Const TubeAquaSize As Integer = 2
        Friend Const TubeAquaHalfSize As Integer = 1
        Friend Const TubeBlackToGrayX As Integer = 25
        Friend Const TubeBlackToGrayY As Integer = 40
        Friend Const TubeBlackToAquaX As Integer = 12
        Friend Const TubeBlackToAquaY As Integer = 80
        Friend Const FirstTubeLength As Integer = 100

        ' DxBranch (Dx4Branchの描画時の目印)
        Friend Const BranchWidth As Integer = 24      ' Dxの小さな四角形の横幅
        ''' <summary>
        ''' Half values here are BranchWidth 24 / 2 = 12 and BranchHeight 22 / 2 = 11; keep each
        ''' pair in step.
        ''' </summary>
        Friend Const BranchHalfWidth As Integer = 12      ' 半分
        Friend Const BranchHeight As Integer = 22        ' Dxの小さな四角形の高さ
        Friend Const BranchHalfHeight As Integer = 11

        Friend Const BranchTubeOffsetY As Integer = 7 ' 管の描画位置の調整
        Friend Const BranchNameOffsetY As Integer = 20 ' 管の描画位置の調整

        ' AHU (AHUの描画時の目印)
        Friend Const AhuOffsetY As Integer = 10 ' 絵の描画位置の調整
        Friend Const AhuWidth As Integer = 240 ' 絵の描画幅
        Friend Const AhuHeight As Integer = 160 '絵の描画高さ
        Friend Const AhuTubeLength As Integer = 60
        Friend Const SmallAhuWidth As Integer = 120 ' 絵の描画幅
        Friend Const SmallAhuHeight As Integer = 80 '絵の描画高さ

        Friend Const RdWidth As Integer = 24
        Friend Const RdHeight As Integer = 13
        Friend Const RdoffsetX As Integer = 10
        Friend Const RdoffsetY As Integer = 6
    End Class
#End Region ' 定数定義

#Region "フィールド"



#End Region ' フィールド

#Region "コントロール"

#End Region ' コントロール

#Region "配管長 入力"

    ''' <summary>
    ''' 管の長さのボタンがクリックされたときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TubeLengthButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Each tube button carries its DxInnerMark in Tag. The method also calls itself with e set
        ' to Nothing to step through the other buttons.
        Dim button As Button = TryCast(sender, Button)
        If button IsNot Nothing AndAlso button.Tag IsNot Nothing Then
            Dim mark As GlobalModule.DxInnerMark = CType(button.Tag, GlobalModule.DxInnerMark)
            ' A button whose mark has no entry in _lengths opens no dialog and leaves _otherCheck
            ' unchanged.
            If _lengths.ContainsKey(mark) Then

                ' Orange marks the button being edited while the modal dialog is open; the colour
                ' goes back to Control whatever the result.
                button.BackColor = Color.Orange
                Dim form As New DxKitProperty3_Length(_document, _lengths(mark))

                ' The button's Right and Bottom are turned into screen coordinates with the form's
                ' PointToScreen, so the dialog opens at the button's lower-right corner.
                Dim pos As Point = Me.PointToScreen(New Point(button.Right, button.Bottom))

                form.Location = pos
                If form.ShowDialog() = DialogResult.OK Then
                    ' On OK the new length is stored, the picture is redrawn to show it, and
                    ' _otherCheck is set so the sweep below runs.
                    _lengths(mark) = form.setLength
                    _pictBox.Refresh()
                    _otherCheck = True
                Else
                    ' On Cancel, clearing _otherCheck skips the sweep below and makes each outer
                    ' recursive level leave at its _otherCheck test.
                    _otherCheck = False
                End If

                button.BackColor = SystemColors.Control

            End If
        End If

        ' After a confirmed entry, each other button whose length is still zero gets its dialog in
        ' turn. Example: after A is confirmed, B and C are zero. A's loop opens B, and B's loop
        ' opens C. C finds nothing left, clears _otherCheck and takes focus. B and then A see the
        ' flag cleared and exit, so focus stays on C.
        If _otherCheck Then
            For Each tubeMark As GlobalModule.DxInnerMark In _tubeButtons.Keys
                ' The check needs a length entry, a length of exactly zero, and a button other
                ' than the one just handled, so the current button is not reopened at its own
                ' level.
                If _lengths.ContainsKey(tubeMark) AndAlso
                   _lengths(tubeMark) = Decimal.Zero AndAlso
                   _tubeButtons.ContainsKey(tubeMark) AndAlso
                   Not _tubeButtons(tubeMark) Is button Then
                    Call TubeLengthButtonClicked(_tubeButtons(tubeMark), Nothing)
                    If Not _otherCheck Then
                        Exit Sub
                    End If
                End If
            Next
            ' Clearing the flag ends the chain for every outer level, and focus goes to the button
            ' edited last.
            _otherCheck = False
            button.Focus()
        End If
    End Sub

#End Region ' 配管長 入力

#Region "イベント処理"

    ''' <summary>
    ''' KeyDownEdit gives e while the keydata argument stays Keys.None, so the keydata branches only
    ''' act when a caller passes a key in. Enter or Tab moves editing one column right, or left with
    ''' Shift. Forward from the last column of the Name row moves focus to OK. Backward from Unit1
    ''' of the Name row jumps to _maxCol of that row. At the edges of other rows editing does not
    ''' move, but the key is still consumed.
    ''' </summary>
    Private Sub grid_KeyDownE(sender As Object, e As C1.Win.C1FlexGrid.KeyEditEventArgs, _
                                     Optional ByVal keydata As Keys = Keys.None) Handles _dataGrid.KeyDownEdit
        Dim wrap As Boolean = False
        Dim reverse As Boolean = False
        If keydata = Keys.Tab Then
            wrap = True
        ElseIf keydata = (Keys.Shift Or Keys.ShiftKey) Then
            wrap = True
            reverse = False
        End If
        If Not e Is Nothing Then
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                wrap = True
                reverse = e.Shift
                ' Enter with Shift, Ctrl or Alt sets _notWrap, so grid_KeyPressE drops the
                ' character that the same keystroke produces.
                If e.Shift OrElse e.Control OrElse e.Alt Then
                    If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.J Then
                        _notWrap = True
                    End If
                End If
            End If
        End If
        If wrap Then
            If reverse Then
                If _dataGrid.Col = ColKey.Unit1 Then
                    If _dataGrid.Row = RowKey.Name Then
                        _dataGrid.StartEditing(RowKey.Name, _maxCol)
                    End If
                Else
                    _dataGrid.StartEditing(_dataGrid.Row, _dataGrid.Col - 1)
                End If
            Else
                If _dataGrid.Col = _maxCol Then
                    If _dataGrid.Row = RowKey.Name Then
                        _okBtn.Focus()
                    End If
                Else
                    _dataGrid.StartEditing(_dataGrid.Row, _dataGrid.Col + 1)
                End If
            End If
            ' Marking the key handled stops the grid's own Enter/Tab navigation, so only the move
            ' above takes effect.
            If Not e Is Nothing Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops exactly one key press after _notWrap is set, then clears the flag.
    ''' </summary>
    Private Sub grid_KeyPressE(sender As Object, e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles _dataGrid.KeyPressEdit
        If _notWrap Then
            e.Handled = True
            _notWrap = False
        End If
    End Sub

    ''' <summary>
    ''' Cancelling BeforeMouseDown on fixed cells stops header cells from being selected or edited
    ''' by mouse.
    ''' </summary>
    Private Sub grid_MouseDown(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles _dataGrid.BeforeMouseDown
        If _dataGrid.IsCellFixed(_dataGrid.MouseRow, _dataGrid.MouseCol) Then
            e.Cancel = True
        End If
    End Sub

#End Region ' イベント処理

#Region "保存処理 Dxデータの上書き"

    ''' <summary>
    ''' Runs only from OK. Lengths are written first, then names are reset and set again from the
    ''' grid, then the AHU settings are copied and the image file is copied.
    ''' </summary>
    Private Sub SaveData()

        ' Only marks already in DxDetailTubes are updated; other entries in _lengths are not
        ' saved. Writing the tube back into the dictionary keeps the new length even if
        ' GetDxInnerTube returns a copy.
        For Each data As KeyValuePair(Of GlobalModule.DxInnerMark, Decimal) In _lengths
            If _dxKit.DxDetailTubes.ContainsKey(data.Key) Then
                '管長さの上書き保存
                Dim tube As IndoorUnit.DxInnerTube = _dxKit.GetDxInnerTube(data.Key)
                tube.Length = data.Value
                _dxKit.DxDetailTubes.Item(data.Key) = tube
            End If
        Next

        ' The reset comes before the names are assigned, so the units written below take their
        ' grid text. Units at or above GetDxValveCount keep whatever the reset leaves.
        _dxKit.ResetDxControlElevationAndNames()

        ' With a valve count of 3, names 1 to 3 come from Unit1 to Unit3. Name 6 is written only
        ' when the count is exactly 6.
        _dxKit.DxControlName_1 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit1))
        If (_dxKit.GetDxValveCount >= 2) Then
            _dxKit.DxControlName_2 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit2))
        End If
        If (_dxKit.GetDxValveCount >= 3) Then
            _dxKit.DxControlName_3 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit3))
        End If
        If (_dxKit.GetDxValveCount >= 4) Then
            _dxKit.DxControlName_4 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit4))
        End If
        If (_dxKit.GetDxValveCount >= 5) Then
            _dxKit.DxControlName_5 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit5))
        End If
        If (_dxKit.GetDxValveCount = 6) Then
            _dxKit.DxControlName_6 = CStr(_dataGrid.Item(RowKey.Name, ColKey.Unit6))
        End If
        'AHU イメージをコピー
        _dxKit.AhuImageName = _ahuImageName
        ' Width and height are copied even when they are 0 after a reset, so clearing the image in
        ' this dialog also clears it on the kit.
        _dxKit.AhuWidth = _ahuWidth
        _dxKit.AhuHeight = _ahuHeight

        ' The file is copied only when an image was chosen in this session with a source path and
        ' the document has a temp folder.
        If (Not _ahuImage Is Nothing AndAlso _ahuFullPath <> "" AndAlso
            Not _document.AHUImages.TempFolder Is Nothing) Then
            ' Joins the temp folder path and the image name. Copy is called with overwrite set to
            ' True, so an existing file of that name is replaced.
            Dim destPath As String = System.IO.Path.Combine(_document.AHUImages.TempFolder.FullPath, _ahuImageName)
            Try
                If destPath IsNot Nothing AndAlso destPath.Length > 0 Then
                    ' An exception from the copy is caught and ignored, so saving still finishes
                    ' and the dialog closes with OK.
                    System.IO.File.Copy(_ahuFullPath, destPath, True)
                End If
            Catch ex As Exception

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Saves before closing so that the caller reading DialogResult.OK sees the updated _dxKit.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okBtn.Click
        SaveData()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

#End Region  ' 保存処理 Dxデータの上書き

#Region " キャンセル処理 "
    ''' <summary>
    ''' Closes without SaveData, so edits held in _lengths and the _ahu* fields are discarded.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
#End Region  ' キャンセル処理

#Region "コンテキストメニュークリック"
    ''' <summary>
    ''' The menu opens only on a right click. It opens for every TCC kit, and for a TCTC kit only
    ''' when drawn with one of the listed N-type or U-type patterns; other patterns do nothing.
    ''' </summary>
    Private Sub pic_click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _pictBox.Click

        If (_dxType = GlobalModule.DxIFType.TCC) Then
            If e.Button = MouseButtons.Right Then
                ' Cursor.Position is already in screen coordinates, so the menu appears at the
                ' pointer.
                _contextMenu.Show(System.Windows.Forms.Cursor.Position)
            End If

        ElseIf (_dxType = GlobalModule.DxIFType.TCTC) Then
            ' Select Case True runs the first Case whose expression is True. The Or chain here
            ' folds the pattern tests into one Boolean.
            Select Case True
                Case _tccPattern = GlobalModule.DxDrawPatterns.Ntype_2Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Ntype_3Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Utype_2Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Utype_3Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Utype_4Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Utype_5Valve Or _
                _tccPattern = GlobalModule.DxDrawPatterns.Utype_6Valve

                    If e.Button = MouseButtons.Right Then
                        _contextMenu.Show(System.Windows.Forms.Cursor.Position)
                    End If
                Case Else


            End Select
        End If

    End Sub
#End Region

#Region "AHU選択"
    ''' <summary>
    ''' The AHU dialog starts with the current values. On OK with an image loaded, all five AHU
    ''' fields are replaced together and the picture is redrawn. On OK without TempImage nothing
    ''' changes.
    ''' </summary>
    Private Sub _ahuImageSelectMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ahuImageSelectMenu.Click
        Dim form As New DxKitProperty3_AHU(_document, _ahuImageName, _ahuFullPath, _ahuWidth, _ahuHeight)
        form.StartPosition = FormStartPosition.CenterScreen
        If form.ShowDialog(Me) = DialogResult.OK Then
            If form.TempImage IsNot Nothing Then
                _ahuFullPath = form.ImageFullPath
                _ahuImageName = form.ImageName
                _ahuImage = form.TempImage
                _ahuWidth = form.SizeX
                _ahuHeight = form.SizeY
                _pictBox.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears all five AHU fields only when a name is set. SaveData then writes the empty name and
    ''' zero size to the kit, and skips the file copy because _ahuImage is Nothing.
    ''' </summary>
    Private Sub _ahuImageResetMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ahuImageResetMenu.Click
        If _ahuImageName.Length > 0 Then
            _ahuFullPath = ""
            _ahuImageName = ""
            _ahuImage = Nothing
            _ahuWidth = 0
            _ahuHeight = 0
            _pictBox.Refresh()
        End If
    End Sub
#End Region '' AHU選択

#Region "内部データクラス定義"

    ''' <summary>
    ''' DXの管長管径を調べるクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DxKitParamGetter

#Region "フィールド"
        ''' <summary>
        ''' Holds the two objects that the read-only properties below query; the class has no
        ''' setters.
        ''' </summary>
        Private _dxKit As IndoorUnit = Nothing
        Private _dxDetail As FixedDXKit_Detail = Nothing
#End Region ' フィールド

#Region "DXの能力"
        ''' <summary>
        ''' DXの能力 取得
        ''' </summary>
        ''' <value>DXの能力 1 - 6</value>
        ''' <remarks></remarks>
        Default Public ReadOnly Property Capacity(ByVal dxIndex As Integer) As Decimal
            Get
                ' Default property, so getter(2) returns Capacity3. Indexes 0 to 5 map to
                ' Capacity1 to Capacity6, and any other index gives 0.
                Select Case dxIndex
                    Case 0
                        Return _dxDetail.Capacity1
                    Case 1
                        Return _dxDetail.Capacity2
                    Case 2
                        Return _dxDetail.Capacity3
                    Case 3
                        Return _dxDetail.Capacity4
                    Case 4
                        Return _dxDetail.Capacity5
                    Case 5
                        Return _dxDetail.Capacity6
                End Select
                Return 0
            End Get
        End Property
#End Region ' DXの能力

#Region "DXコントローラーの名前"
        ''' <summary>
        ''' DXコントローラー名称 取得
        ''' </summary>
        ''' <value>DXコントローラー名称</value>
        ''' <remarks></remarks>
        Public ReadOnly Property ControllerName(ByVal dxIndex As Integer) As String
            Get
                ' Checks the index against the Controllers count; with two controllers, index 2
                ' gives "".
                If _dxDetail.Controllers.Count > dxIndex Then
                    Return _dxDetail.Controllers(dxIndex).ModelName
                End If
                Return ""
            End Get
        End Property
#End Region

#Region "バルブキットの名前"
        ''' <summary>
        ''' バルブキット名称 取得
        ''' </summary>
        ''' <value>バルブキット名称</value>
        ''' <remarks></remarks>
        Public ReadOnly Property ValveKitName(ByVal dxIndex As Integer) As String
            Get
                If _dxDetail.Controllers.Count > dxIndex Then
                    Return _dxDetail.Valves(dxIndex).ModelName
                End If
                Return ""
            End Get
        End Property
#End Region

#Region "DXコントローラーの高さデータ"
        ''' <summary>
        ''' DXコントローラーの高さ 取得
        ''' </summary>
        ''' <value>DXコントローラーの高さ</value>
        ''' <remarks></remarks>
        Public ReadOnly Property Elevation(ByVal dxIndex As Integer) As Decimal
            Get
                ' Reads elevations from the kit rather than the detail. Indexes 0 to 5 map to
                ' DxControlElevation_1 to _6, and any other index gives 0.
                Select Case dxIndex
                    Case 0
                        Return _dxKit.DxControlElevation_1
                    Case 1
                        Return _dxKit.DxControlElevation_2
                    Case 2
                        Return _dxKit.DxControlElevation_3
                    Case 3
                        Return _dxKit.DxControlElevation_4
                    Case 4
                        Return _dxKit.DxControlElevation_5
                    Case 5
                        Return _dxKit.DxControlElevation_6
                End Select
                Return 0
            End Get
        End Property
#End Region

#Region "DX名の文字列"
        ''' <summary>
        ''' コントロール名称 取得
        ''' </summary>
        ''' <value>絵の名称</value>
        ''' <remarks></remarks>
        Public ReadOnly Property UnitName(ByVal dxIndex As Integer) As String
            Get
                ' Indexes 0 to 5 map to DxControlName_1 to _6, the same fields SaveData fills from
                ' the grid's Name row.
                Select Case dxIndex
                    Case 0
                        Return _dxKit.DxControlName_1
                    Case 1
                        Return _dxKit.DxControlName_2
                    Case 2
                        Return _dxKit.DxControlName_3
                    Case 3
                        Return _dxKit.DxControlName_4
                    Case 4
                        Return _dxKit.DxControlName_5
                    Case 5
                        Return _dxKit.DxControlName_6
                End Select
                Return 0
            End Get
        End Property
#End Region

#Region "DXの管情報取得(ColKey.Unit1のような，タグを返します)"

        ''' <summary>
        ''' DXコントローラーとの接続管タグを返すプロパティ(Dx_J1toX Dx_JXtoF2)
        ''' </summary>
        ''' <value></value>
        ''' <remarks>0base</remarks>
        Public ReadOnly Property InnerMarkConnectKit(ByVal tubeIndex As Integer, ByVal isFsConnect As Boolean) As GlobalModule.DxInnerMark
            Get
                ' Index 0 gives Connect_Kit1, or BranchToFS1 when isFsConnect is True, and so on
                ' up to index 5. List.Item throws ArgumentOutOfRangeException for an index outside
                ' 0 to 5.
                Dim markList As New List(Of GlobalModule.DxInnerMark)
                markList.AddRange(New GlobalModule.DxInnerMark() _
                                       {GlobalModule.DxInnerMark.Connect_Kit1, _
                                        GlobalModule.DxInnerMark.Connect_Kit2, _
                                        GlobalModule.DxInnerMark.Connect_Kit3, _
                                        GlobalModule.DxInnerMark.Connect_Kit4, _
                                        GlobalModule.DxInnerMark.Connect_Kit5, _
                                        GlobalModule.DxInnerMark.Connect_Kit6})
                '↓↓Flow Selector とcompactの場合，対象となるキーが異なる
                Dim markListFs As New List(Of GlobalModule.DxInnerMark)
                markListFs.AddRange(New GlobalModule.DxInnerMark() _
                                       {GlobalModule.DxInnerMark.BranchToFS1, _
                                        GlobalModule.DxInnerMark.BranchToFS2, _
                                        GlobalModule.DxInnerMark.BranchToFS3, _
                                        GlobalModule.DxInnerMark.BranchToFS4, _
                                        GlobalModule.DxInnerMark.BranchToFS5, _
                                        GlobalModule.DxInnerMark.BranchToFS6})
                Dim nowMark As GlobalModule.DxInnerMark
                If isFsConnect Then
                    nowMark = markListFs.Item(tubeIndex)
                Else
                    nowMark = markList.Item(tubeIndex)
                End If
                Return nowMark
            End Get
        End Property

        ''' <summary>
        ''' DXコントローラーとの管タグと径の情報を返すプロパティ
        ''' </summary>
        ''' <param name="tubeIndex">管情報を知りたい管の番号 0base</param>
        ''' <value>DXコントローラーとの管タグと径の情報</value>
        ''' <remarks></remarks>
        Public ReadOnly Property InnerTubeData(ByVal tubeIndex As Integer, ByVal isFsConnect As Boolean) As IndoorUnit.DxInnerTube
            Get
                ' Valid indexes run from 0 to GetDxValveCount - 1. With 3 valves, index 3 returns
                ' Nothing; with 0 valves the range is empty and every index returns Nothing.
                Select Case tubeIndex
                    Case 0 To _dxKit.GetDxValveCount - 1
                        Return _dxKit.GetDxInnerTube(Me.InnerMarkConnectKit(tubeIndex, isFsConnect))
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' DXコントローラーとの管径の文字列を返すプロパティ
        ''' </summary>
        ''' <param name="tubeIndex">管情報を知りたい管の番号 0base</param>
        ''' <param name="doc">ドキュメントクラス</param>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property InnerTubeDiameterText(ByVal tubeIndex As Integer, ByVal isFsConnect As Boolean, ByVal doc As Document) As String
            Get
                ' Uses the same valve-count range as InnerTubeData, and the text comes from
                ' GetDxInnerTubeText with the given document.
                Select Case tubeIndex
                    Case 0 To _dxKit.GetDxValveCount - 1
                        Return _dxKit.GetDxInnerTubeText(Me.InnerMarkConnectKit(tubeIndex, isFsConnect), doc)
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' DXブランチ同士の距離のタグを返すプロパティ　BranchToBranch1-4
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property InnerMarkBranch(ByVal tubeIndex As Integer) As GlobalModule.DxInnerMark
            Get
                ' Indexes 0 to 3 map to BranchToBranch1 to 4. Any other index throws
                ' IndexOutOfRangeException from the array.
                Return (New GlobalModule.DxInnerMark() _
                                        {GlobalModule.DxInnerMark.BranchToBranch1, _
                                        GlobalModule.DxInnerMark.BranchToBranch2, _
                                        GlobalModule.DxInnerMark.BranchToBranch3, _
                                        GlobalModule.DxInnerMark.BranchToBranch4})(tubeIndex)
            End Get
        End Property

        ''' <summary>
        ''' DXブランチ同士の距離のタグと径を返すプロパティ
        ''' </summary>
        ''' <param name="tubeIndex">管情報を知りたい管の番号 0base</param>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property BranchTubeData(ByVal tubeIndex As Integer) As IndoorUnit.DxInnerTube
            Get
                ' The 0 to 3 guard matches the four marks in InnerMarkBranch, so other indexes
                ' return Nothing instead of throwing.
                Select Case tubeIndex
                    Case 0 To 3
                        Return _dxKit.GetDxInnerTube(Me.InnerMarkBranch(tubeIndex))
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' DXブランチ同士の距離の径を返すプロパティ
        ''' </summary>
        ''' <param name="tubeIndex">管情報を知りたい管の番号 0base</param>
        ''' <param name="doc">ドキュメントクラス</param>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property BranchTubeDiameterText(ByVal tubeIndex As Integer, ByVal doc As Document) As String
            Get
                Select Case tubeIndex
                    Case 0 To 3
                        Return _dxKit.GetDxInnerTubeText(Me.InnerMarkBranch(tubeIndex), doc)
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' branchIndex 0 to 2 selects branch 1 to 3; is3Pipe picks the Flex fields. Any other index
        ''' gives 0.
        ''' </summary>
        Public ReadOnly Property BranchCount(ByVal branchIndex As Integer, ByVal is3Pipe As Boolean) As Integer
            Get
                Select Case branchIndex
                    Case 0
                        Return If(is3Pipe, _dxDetail.FlexBranch1Count, _dxDetail.Branch1Count)
                    Case 1
                        Return If(is3Pipe, _dxDetail.FlexBranch2Count, _dxDetail.Branch2Count)
                    Case 2
                        Return If(is3Pipe, _dxDetail.FlexBranch3Count, _dxDetail.Branch3Count)
                End Select
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Same mapping as BranchCount, but returns the branch key fields.
        ''' </summary>
        Public ReadOnly Property BranchKey(ByVal branchIndex As Integer, ByVal is3Pipe As Boolean) As Integer
            Get
                Select Case branchIndex
                    Case 0
                        Return If(is3Pipe, _dxDetail.FlexBranch1Key, _dxDetail.Branch1Key)
                    Case 1
                        Return If(is3Pipe, _dxDetail.FlexBranch2Key, _dxDetail.Branch2Key)
                    Case 2
                        Return If(is3Pipe, _dxDetail.FlexBranch3Key, _dxDetail.Branch3Key)
                End Select
                Return 0
            End Get
        End Property

#End Region ' DXの管情報取得

#Region "コンストラクタ"
        ''' <summary>
        ''' DXKitParamGetter コンストラクタ
        ''' </summary>
        ''' <param name="dxKit"></param>
        ''' <param name="dxDetail">Dx情報取得の為 Dx情報クラス</param>
        ''' <remarks></remarks>
        Public Sub New(ByRef dxKit As IndoorUnit, ByRef dxDetail As FixedDXKit_Detail)
            ' Stores references to the caller's objects, so later changes to those objects show in
            ' every property. The ByRef parameters are never reassigned here.
            _dxKit = dxKit
            _dxDetail = dxDetail
        End Sub
#End Region ' コンストラクタ
    End Class

#End Region ' 内部データクラス定義

End Class
