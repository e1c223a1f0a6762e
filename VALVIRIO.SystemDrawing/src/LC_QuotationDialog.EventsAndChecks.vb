' Fills and reacts to the quotation dialog's selection grid. Grid events allow selection or
' editing of a cell according to the availability of the attribute stored in its UserData, and
' checkbox clicks pass that attribute to SetCheckBoxState before focus moves to the pipe-length
' inputs. SetSelectedInfo turns a checked attribute into text lines and a scaled indoor-unit image
' for the info panel. The change checks compare the data manager's currently used outdoor unit,
' split type and indoor unit with the tubing system the dialog was opened with, and the OK button
' uses them to decide whether to save and which DialogResult to return. The _wireless flag is
' shared by the text builders and the set-number property to choose wireless or wired wording.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

#Region "Private"

    ''' <summary>
    ''' Builds the lines for the selected-info text box. A missing link anywhere in the chain
    ''' (attribute, custom unit, detail, outdoor unit, indoor unit) returns an empty list, so the
    ''' caller shows no partial text. When every link is present the list holds five entries in
    ''' fixed order: series, remote controller, a blank spacer, outdoor model and indoor model.
    ''' </summary>
    Private Function GetAttrTextInfo(attr As LC_QuotationDialog.DataManeger.UCAttribute) As List(Of String)
        Dim textList As New List(Of String)
        textList.Clear()

        If attr Is Nothing Then
            Return textList
        End If

        Dim customIdu As CustomIdu = attr.CustomIdu

        If customIdu Is Nothing Then
            Return textList
        End If

        '入札シリーズ名

        Dim detailJp As FixedLCDetail_JP = customIdu.Detail

        If detailJp Is Nothing Then
            Return textList
        End If

        Dim t1 = getString("D0050F0034")

        '室外機
        Dim outdoorUnit As FixedOutdoorUnit = attr.CustomIdu.OutdoorUnit
        If outdoorUnit Is Nothing Then
            Return textList
        End If

        Dim t2 = getString("D0019F0035")

        'APVリモコン名
        Dim t3 As String = String.Empty
        Dim txtRMC As String = String.Empty

        ' In wireless mode the sender and receiver statuses are joined with " , " when both are
        ' present, and one alone stands by itself. When both are empty, txtRMC stays empty, so the
        ' remote-controller line is blank rather than showing the bare label.
        If _wireless Then
            t3 = $"{getString("D0045F0015")}({getString("D0081F0044")}) : " 'ワイヤレス
            '["送信器/受信器として使用"]
            'ツインを選択した場合は「送信器としてのみ表示」
            Dim rcSender = attr.CustomIdu.GetRMCWirelessSender
            Dim txtSender As String = GetRMCStatus(attr.CustomIdu.IndoorUnit, attr.CustomIdu.Detail.WirelessSender, rcSender)

            Dim rcReceiver = attr.CustomIdu.GetRMCWirelessReceiver
            Dim txtReceiver As String = GetRMCStatus(attr.CustomIdu.IndoorUnit, attr.CustomIdu.Detail.WirelessReceiver, rcReceiver)

            If Not String.IsNullOrEmpty(txtSender) AndAlso Not String.IsNullOrEmpty(txtReceiver) Then
                txtRMC = t3 & $"{txtSender} , {txtReceiver}"
            ElseIf Not String.IsNullOrEmpty(txtSender) Then
                txtRMC = t3 & txtSender
            ElseIf Not String.IsNullOrEmpty(txtReceiver) Then
                txtRMC = t3 & txtReceiver
            End If
        Else
            t3 = $"{getString("D0045F0015")}({getString("D0081F0043")}) : " 'ワイヤード
            Dim rcWired = attr.CustomIdu.GetRMCWired
            ' A remote controller bundled with the indoor unit takes precedence over the one from
            ' GetRMCWired; the null-conditional chain keeps a missing indoor unit from throwing at
            ' this point.
            If Not customIdu?.IndoorUnit?.IncludeRemoteController Is Nothing Then
                rcWired = customIdu.IndoorUnit.IncludeRemoteController
            End If

            Dim txtWired As String = String.Empty
            ' With no wired controller found, the line still carries the label t3 with nothing
            ' after it, unlike the wireless branch, which leaves the line empty.
            If Not rcWired Is Nothing Then
                txtWired = GetRMCStatus(attr.CustomIdu.IndoorUnit, attr.CustomIdu.Detail.WiredRC, rcWired)
            End If

            txtRMC = t3 & txtWired
        End If

        Dim idFormatStr As String = " : {0}"
        '室内機(シリーズ)名
        Dim indoorUnit As FixedIndoorUnit = attr.CustomIdu.IndoorUnit
        If indoorUnit Is Nothing Then
            Return textList
        End If

        Dim capacityFormatString = getString("D0004F0021") '能力コード
        Dim t4 = getString("D0001F0623") 'リファレンス容量

        ' Me(detailJp) calls the default GetSetNumber property, so the first line shows the set
        ' number with its wired or wireless suffix, passed through SetEllipsis with a limit of 24;
        ' the indoor model on the last line is not shortened.
        textList.Add(String.Format(t1 & idFormatStr, TextTools.SetEllipsis(Me(detailJp), 24)))
        textList.Add(txtRMC)
        ' The empty entry keeps a blank separator line between the remote-controller text and the
        ' unit models.
        textList.Add("")
        textList.Add(String.Format(t2 & idFormatStr, TextTools.SetEllipsis(outdoorUnit.ModelName, 24)))
        textList.Add(String.Format(capacityFormatString & idFormatStr, indoorUnit.ModelName))


        Return textList
    End Function

    ''' <summary>
    ''' Default property, so Me(detail) elsewhere returns this value: the detail's SetNumber
    ''' followed by SuffixWireless when _wireless is set, otherwise by SuffixWired. For example,
    ''' SetNumber "S1" with suffix "X" gives "S1X". A null detail gives an empty string.
    ''' </summary>
    Default Public ReadOnly Property GetSetNumber(lcDetailJp As FixedLCDetail_JP) As String
        Get
            Dim defaultSetNumberStr As String = String.Empty
            If lcDetailJp Is Nothing Then
                Return defaultSetNumberStr
            End If
            Dim suffix As String = String.Empty
            If _wireless Then
                '[タイプ名]-W
                suffix = lcDetailJp.SuffixWireless
            Else
                '[タイプ名]
                suffix = lcDetailJp.SuffixWired
            End If

            Return $"{lcDetailJp.SetNumber}{suffix}"
        End Get
    End Property

    ''' <summary>
    ''' Tooltip variant with the same null guards as GetAttrTextInfo but no remote-controller line
    ''' or spacer. The outdoor line also appends the reference-capacity label and CapacityinHP after
    ''' "  /  ", which gives three lines in all.
    ''' </summary>
    Private Function GetAttrTextInfo4Tip(attr As LC_QuotationDialog.DataManeger.UCAttribute) As List(Of String)
        Dim textList As New List(Of String)
        textList.Clear()

        If attr Is Nothing Then
            Return textList
        End If

        Dim customIdu As CustomIdu = attr.CustomIdu

        If customIdu Is Nothing Then
            Return textList
        End If

        '入札シリーズ名

        Dim detailJp As FixedLCDetail_JP = customIdu.Detail

        If detailJp Is Nothing Then
            Return textList
        End If

        Dim t1 = getString("D0050F0034")

        '室外機
        Dim outdoorUnit As FixedOutdoorUnit = attr.CustomIdu.OutdoorUnit
        If outdoorUnit Is Nothing Then
            Return textList
        End If

        Dim t2 = getString("D0019F0035")

        '室内機(シリーズ)名
        Dim indoorUnit As FixedIndoorUnit = attr.CustomIdu.IndoorUnit
        If indoorUnit Is Nothing Then
            Return textList
        End If

        Dim capacityFormatString = getString("D0004F0021") '能力コード

        Dim t4 = getString("D0001F0623") 'リファレンス容量

        Dim idFormatStr As String = " : {0}"
        textList.Add(String.Format(t1 & idFormatStr, TextTools.SetEllipsis(Me(detailJp), 24)))
        textList.Add(String.Format(t2 & idFormatStr, TextTools.SetEllipsis(outdoorUnit.ModelName, 24)) + "  /  " + String.Format(t4 & idFormatStr, outdoorUnit.CapacityinHP))
        textList.Add(String.Format(capacityFormatString & idFormatStr, indoorUnit.ModelName))


        Return textList
    End Function

    ''' <summary>
    ''' 選択結果のテキスト、室内機の画像を選択情報に表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSelectedInfo(attr As LC_QuotationDialog.DataManeger.UCAttribute)


        ' The previous text and image are cleared first, so a null, unusable or unchecked
        ' attribute leaves the panel empty. The old image is detached before it is disposed,
        ' because each selection creates a new Bitmap.
        Me._selectInfoTxt.Clear()
        Dim oldImage As Image = Me._setNumberImage.Image
        Me._setNumberImage.Image = Nothing
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If

        If attr Is Nothing Then
            Return
        End If

        Select Case attr.Availability

            ' Unusable attributes do nothing more, leaving the panel cleared.
            Case LC_QuotationDialog.DataManeger.UCAvailability.Unusable

            Case LC_QuotationDialog.DataManeger.UCAvailability.Usable

                Dim checkBox As C1.Win.C1FlexGrid.CheckEnum = CheckEnum.None
                ' An invalid cell range counts as unchecked, so the panel is filled only for a
                ' Usable attribute whose cell checkbox is Checked.
                If attr.CellRange.IsValid Then
                    checkBox = attr.CellRange.Checkbox
                End If

                If checkBox = CheckEnum.Checked AndAlso Not attr.CustomIdu Is Nothing Then

                    Dim indoorUnit As FixedIndoorUnit = attr.CustomIdu.IndoorUnit

                    If indoorUnit Is Nothing Then
                        Return
                    End If

                    ' 選択結果の表示
                    Dim attrText As List(Of String) = GetAttrTextInfo(attr)
                    If attrText.Any Then
                        ' 文字列の設定
                        Me._selectInfoTxt.Lines = attrText.ToArray
                    End If

                    ' 画像の存在確認
                    Dim existsImage As Boolean = _root.ImageManager.Contains(indoorUnit.ImageName)
                    Dim existsDSimage As Boolean = _root.ImageManager.Contains(indoorUnit.Division.ImageName)

                    '画像の設定
                    Dim imageName As String = String.Empty
                    ' The image falls back from the unit's own image to its division's image, then
                    ' to the "no image" entry.
                    If existsImage Then
                        imageName = indoorUnit.ImageName
                    ElseIf existsDSimage Then
                        imageName = indoorUnit.Division.ImageName
                    Else
                        imageName = "no image"
                    End If

                    ' 画像を設定するコントロールのサイズを取得し、そのサイズに合わせて画像をロードする
                    Dim cellSize As Size = New Size(Me._setNumberImage.Width, Me._setNumberImage.Height)
                    ' The bitmap is sized from the picture box's dimensions at the moment of
                    ' selection.
                    Dim img As Image = getIndoorUnitImage(cellSize, imageName)
                    Me._setNumberImage.Image = img

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Runs after the grid toggles a checkbox. The attribute in the cell's UserData goes to
    ''' SetCheckBoxState, then focus moves to the first focusable pipe-length field.
    ''' </summary>
    Private Sub _mainGrid_CellChecked(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _mainGrid.CellChecked

        Dim i As Integer = e.Row
        Dim j As Integer = e.Col

        Dim cellRange As New C1.Win.C1FlexGrid.CellRange
        cellRange = Me._mainGrid.GetCellRange(i, j)

        Dim obj As Object = cellRange.UserData

        SetCheckBoxState(obj)

        SetFocusCheckBox()

    End Sub

    ''' <summary>
    ''' Focuses the first focusable field among the main, branch and indoor pipe text boxes, in that
    ''' order. Nothing happens when the enclosing panel cannot take focus, for example while it is
    ''' disabled.
    ''' </summary>
    Private Sub SetFocusCheckBox()

        If Not Me._pipeLengthPanel.CanFocus Then Return
        If Me._mainPipeText.CanFocus Then
            Me._mainPipeText.Focus()
            Return
        End If

        If Me._brabchPipeText.CanFocus Then
            Me._brabchPipeText.Focus()
            Return
        End If

        If Me._indoorPipeText.CanFocus Then
            Me._indoorPipeText.Focus()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Changing the outdoor-unit series rebuilds the grid: selections are cleared, the query reruns
    ''' for the combo text, and the grid, OK button, focus and pipe panel are refreshed.
    ''' BeforeSelChange is detached meanwhile so its availability checks do not block the
    ''' programmatic repopulation and focus move, and Finally reattaches it even if a step throws.
    ''' </summary>
    Private Sub _ouSeriesCombo_SelectedIndexChanged(sender As Object, e As EventArgs)

        Try
            RemoveHandler _mainGrid.BeforeSelChange, AddressOf _mainGrid_BeforeSelChange
            Me._dataManeger.DeSelectAll(Nothing)
            Me.SetSelectedInfo(Nothing)
            Me._dataManeger.DoQuery(Me._ouSeriesCombo.Text)
            Me.GridSetData(Me._dataManeger)
            Me.SetOKBtnEnabled()
            Me.SetFucusTopCell()
            Me.SetPipelngPnlEnabled()
        Finally
            AddHandler _mainGrid.BeforeSelChange, AddressOf _mainGrid_BeforeSelChange
        End Try

    End Sub

    ''' <summary>
    ''' Editing, which includes checking, is allowed only in cells whose UserData is a Usable
    ''' attribute; anything else, including empty cells, cancels the edit. An availability other
    ''' than the two handled values leaves e.Cancel as it was.
    ''' </summary>
    Private Sub _mainGrid_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _mainGrid.BeforeEdit

        Dim i As Integer = e.Row
        Dim j As Integer = e.Col

        Dim cellRange As New C1.Win.C1FlexGrid.CellRange
        cellRange = Me._mainGrid.GetCellRange(i, j)

        Dim obj As Object = cellRange.UserData

        If TypeOf obj Is LC_QuotationDialog.DataManeger.UCAttribute Then

            Select Case DirectCast(obj, LC_QuotationDialog.DataManeger.UCAttribute).Availability

                Case LC_QuotationDialog.DataManeger.UCAvailability.Unusable
                    e.Cancel = True

                Case LC_QuotationDialog.DataManeger.UCAvailability.Usable
                    e.Cancel = False

            End Select

        Else

            e.Cancel = True

        End If

    End Sub

    ''' <summary>
    ''' OK saves only when IsChanged reports a difference from the opening system, and then returns
    ''' OK. Otherwise it returns Ignore without saving, so the caller can tell an unchanged
    ''' confirmation from a real change.
    ''' </summary>
    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click

        If IsChanged(_activeSystem) Then
            SaveData(ButtonType.OK)
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Ignore
        End If

        Me.Close()

    End Sub

    Private Sub _backButton_Click(sender As Object, e As EventArgs) Handles _backButton.Click

        ' Back always saves with its own button type and closes without setting DialogResult here.
        SaveData(ButtonType.Back)

        Me.Close()

    End Sub

    Private Sub _cancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click

        ' The Cancelled state is recorded before any branch, so it holds even when the close is
        ' stopped.
        _changeState = ChangeStates.Cancelled

        ' Quotation-only users have their state saved and then get the unsaved-document prompt. If
        ' they cancel that prompt, Close is not called and DialogResult becomes Ignore. Otherwise
        ' the form bounds are stored and the document reference is dropped before closing.
        If RootConstants.IsQuotationOnlyUser Then
            ' 見積専用ユーザーの場合は現在の状態を保存する。
            SaveData(ButtonType.Cancel)

            If DocumentCloseValidation() Then
                If Not _document Is Nothing Then
                    _document.AppConfig.SetFormBounds(CType(Me, Form))
                    _document = Nothing
                End If

                ' ダイアログを閉じる
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Ignore
            End If
        Else
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Refuses a selection move onto a range whose UserData is empty, an Unusable attribute or a
    ''' NoUCAttribute, and accepts a Usable attribute. Other UserData types and invalid ranges leave
    ''' the move allowed.
    ''' </summary>
    Private Sub _mainGrid_BeforeSelChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _mainGrid.BeforeSelChange

        Dim newRange As C1.Win.C1FlexGrid.CellRange = e.NewRange
        Dim cellRange As C1.Win.C1FlexGrid.CellRange = _mainGrid.GetCellRange(newRange.TopRow, newRange.LeftCol, newRange.BottomRow, newRange.RightCol)

        If cellRange.IsValid Then

            Dim obj As Object = cellRange.UserData

            If obj Is Nothing Then

                e.Cancel = True

            ElseIf TypeOf obj Is LC_QuotationDialog.DataManeger.UCAttribute Then

                Select Case DirectCast(obj, LC_QuotationDialog.DataManeger.UCAttribute).Availability

                    Case LC_QuotationDialog.DataManeger.UCAvailability.Unusable
                        e.Cancel = True

                    Case LC_QuotationDialog.DataManeger.UCAvailability.Usable
                        e.Cancel = False

                End Select

            ElseIf TypeOf obj Is LC_QuotationDialog.DataManeger.NoUCAttribute Then

                e.Cancel = True

            End If

        End If

    End Sub

    Private Sub _mainGrid_MouseClick(sender As Object, e As MouseEventArgs) Handles _mainGrid.MouseClick

        Dim ht As HitTestInfo = _mainGrid.HitTest(e.X, e.Y)
        Dim rowNdx As Integer = ht.Row
        Dim colNdx As Integer = ht.Column
        ' Clicks on the checkbox glyph itself are excluded and left to the grid's own toggle and
        ' CellChecked. Clicking elsewhere in a checkbox cell toggles it here: Unchecked or Grayed
        ' become Checked, and Checked becomes Unchecked. The same state update and focus move as
        ' in CellChecked then follow.
        If (rowNdx >= 0) AndAlso (colNdx >= 0) AndAlso (Not ht.Type = HitTestTypeEnum.Checkbox) Then

            ' チェックボックスをクリックしたのかどうか確認する。
            If _mainGrid.IsCellCheckBox(rowNdx, colNdx) Then
                ' クリックしたのはチェックボックスである。
                ' チェックステートに応じて処理を行う。
                Dim check As CheckEnum = _mainGrid.GetCellCheck(rowNdx, colNdx)
                If (check = CheckEnum.Unchecked) Or (check = CheckEnum.Grayed) Then
                    _mainGrid.SetCellCheck(rowNdx, colNdx, CheckEnum.Checked)
                Else
                    _mainGrid.SetCellCheck(rowNdx, colNdx, CheckEnum.Unchecked)
                End If

                Dim cellRange As New CellRange
                cellRange = _mainGrid.GetCellRange(rowNdx, colNdx)
                Dim userData As Object = cellRange.UserData
                SetCheckBoxState(userData)
                SetFocusCheckBox()

            Else
                ' A. 選択したセルがNG商品である場合

                Dim successUcAttr As LC_QuotationDialog.DataManeger.UCAttribute = Nothing
                ' フォーカスセット情報が取得できた場合は先頭セルにフォーカスを移す。
                For colIndex As Integer = 2 To _mainGrid.Cols.Count - 1
                    Dim obj As Object = _mainGrid.GetUserData(rowNdx, colIndex)
                    If Not obj Is Nothing Then
                        If (TypeOf obj Is LC_QuotationDialog.DataManeger.UCAttribute) Then
                            Dim ucAttr As LC_QuotationDialog.DataManeger.UCAttribute = DirectCast(obj, LC_QuotationDialog.DataManeger.UCAttribute)
                            If ucAttr.Availability = LC_QuotationDialog.DataManeger.UCAvailability.Usable Then
                                successUcAttr = ucAttr
                                Exit For
                            End If
                        End If
                    End If
                Next

                ' 左から右にOKがみつかったら選択してReturn
                If Not successUcAttr Is Nothing Then
                    successUcAttr.SetCellFocus()
                    Return
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' 冷房専用タイプか否かの判定
    ''' </summary>
    ''' <param name="unitType">UnitTypeKeysの値</param>
    ''' <returns>冷房専用(SHRM)の時True</returns>
    ''' <remarks></remarks>
    Private Function IsCoolingOnly(unitType As UnitTypeKeys) As Boolean

        ' True for the SHRM and PUMH unit types, false for any other value.
        Dim coolingOnly As Boolean = False

        Select Case unitType
            Case UnitTypeKeys.SHRM, UnitTypeKeys.PUMH
                coolingOnly = True
            Case Else
                coolingOnly = False
        End Select

        Return coolingOnly

    End Function

    Private Function GetUsableColumnNdx(rowNdx As Integer) As Integer
        ' Returns the column of the leftmost Usable attribute in the row, starting at column 2, or
        ' -1 when the row has none. It uses the same scan as the non-checkbox branch of the
        ' mouse-click handler.
        Dim successUcAttrColNdx As Integer = -1
        ' フォーカスセット情報が取得できた場合は先頭セルにフォーカスを移す。
        For colNdx As Integer = 2 To _mainGrid.Cols.Count - 1
            Dim obj As Object = _mainGrid.GetUserData(rowNdx, colNdx)
            If Not obj Is Nothing Then
                If (TypeOf obj Is LC_QuotationDialog.DataManeger.UCAttribute) Then
                    Dim ucAttr As LC_QuotationDialog.DataManeger.UCAttribute = DirectCast(obj, LC_QuotationDialog.DataManeger.UCAttribute)
                    If ucAttr.Availability = LC_QuotationDialog.DataManeger.UCAvailability.Usable Then
                        successUcAttrColNdx = colNdx
                        Exit For
                    End If
                End If
            End If
        Next

        Return successUcAttrColNdx

    End Function


    Private Function getIndoorUnitImage(cellSize As Size, imageName As String) As Image

        ' Scales the image found under the lowercased name to fit 80% of the given size, keeping
        ' its aspect ratio, and draws it into a new Bitmap of exactly that scaled size, which the
        ' caller owns.
        Dim tmpImage As Image = _root.ImageManager.GetImage(imageName.ToLower)

        Dim imgWidth As Integer = tmpImage.Width
        Dim imgHeight As Integer = tmpImage.Height

        Dim limitationWidth As Integer = Convert.ToInt32(cellSize.Width * 0.8)
        Dim limitationHeight As Integer = Convert.ToInt32(cellSize.Height * 0.8)

        ' Landscape case: the width is set to the width limit in both branches, so a small image
        ' is enlarged and a large one is shrunk. The height follows by the same ratio; if it then
        ' exceeds the height limit, both sides are scaled down again. Example: a 200x100 cell
        ' gives limits of 160x80, and a 300x200 image becomes 160x107 and is then clamped to
        ' 120x80.
        If (imgWidth > imgHeight) Then
            ' 横長画像の場合

            Dim ratio As Double = 1
            If (imgWidth > limitationWidth) Then
                ' 横幅の方が大きい場合

                ratio = limitationWidth / imgWidth
                imgWidth = limitationWidth
            Else

                ratio = limitationWidth / imgWidth
                imgWidth = limitationWidth

            End If

            ' Products are assigned back to Integer variables, so each scaled side is rounded to a
            ' whole pixel.
            imgHeight = imgHeight * ratio

            If (imgHeight > limitationHeight) Then

                ratio = limitationHeight / imgHeight
                imgHeight = limitationHeight
                imgWidth = imgWidth * ratio

            End If

        Else
            ' 縦長画像の場合

            Dim ratio As Double = 1
            ' Portrait or square case, mirroring the landscape one: the height is set to the
            ' height limit first, then the width is scaled and clamped. Example: with limits of
            ' 160x80, a 100x300 image becomes 27x80.
            If (imgHeight > limitationHeight) Then
                ' 高さの方が大きい場合

                ratio = limitationHeight / imgHeight
                imgHeight = limitationHeight

            Else

                ratio = limitationHeight / imgHeight
                imgHeight = limitationHeight

            End If

            imgWidth = imgWidth * ratio

            If (imgWidth > limitationWidth) Then

                ratio = limitationWidth / imgWidth
                imgWidth = limitationWidth
                imgHeight = imgHeight * ratio

            End If

        End If

        ' The image is drawn at the origin at the scaled size, so the bitmap has no margin around
        ' it.
        Dim img As New Bitmap(imgWidth, imgHeight)

        Using g As Graphics = Graphics.FromImage(img)
            Dim imgTop As Integer = 0

            Dim imgLeft As Integer = 0

            g.DrawImage(tmpImage, imgLeft, imgTop, imgWidth, imgHeight)
        End Using

        Return img

    End Function

    Private Function GetSplitTypeName(splitType As GlobalModule.LCType) As String

        Dim splitTypeName As String = String.Empty

        ' The localised split-type names are loaded into fields on the first call and reused
        ' afterwards. A type other than Single, Twin, Triple or DoubleTwin yields an empty string.
        If String.IsNullOrEmpty(_txtSingle) Then
            _txtSingle = getString("D0081F0036")
        End If

        If String.IsNullOrEmpty(_txtTwin) Then
            _txtTwin = getString("D0081F0037")
        End If

        If String.IsNullOrEmpty(_txtTriple) Then
            _txtTriple = getString("D0081F0038")
        End If

        If String.IsNullOrEmpty(_txtDoubleTwin) Then
            _txtDoubleTwin = getString("D0081F0039")
        End If

        Select Case splitType
            Case GlobalModule.LCType.Single
                splitTypeName = _txtSingle
            Case GlobalModule.LCType.Twin
                splitTypeName = _txtTwin
            Case GlobalModule.LCType.Triple
                splitTypeName = _txtTriple
            Case GlobalModule.LCType.DoubleTwin
                splitTypeName = _txtDoubleTwin
        End Select


        Return splitTypeName

    End Function

    ''' <summary>
    ''' 引数の指定の値が、それより後の引数に指定した値のいずれかとして含まれているかどうか確認する。
    ''' </summary>
    ''' <param name="obj">比較対象のオブジェクト</param>
    ''' <param name="objAry">比較先のオブジェクト配列</param>
    ''' <returns>布尔值</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsInclude(obj As Object, ParamArray objAry() As Object) As Boolean

        ' Returns False when obj or the array is null or empty. Otherwise Contains compares with
        ' default equality, so boxed values match by value; for example, IsInclude(2, 1, 2, 3) is
        ' True.
        If obj Is Nothing Then
            Return False
        End If

        If objAry Is Nothing Then
            Return False
        End If

        If Not objAry.Any Then
            Return False
        End If

        Return objAry.Contains(obj)

    End Function

    Private Function IsOutdoorUnitChanged(initialTS As TubingSystem, selectOdu As FixedOutdoorUnit) As Boolean

        ' A missing piece of the original system (a null system, no outdoor units, no typical
        ' unit) or a null selection counts as changed. Otherwise the Key of the typical unit's
        ' Master is compared with the selected unit's Key.
        If initialTS Is Nothing Then
            '元が設定されていない場合は変更を検知できないためTrue
            Return True
        End If

        If initialTS.OutdoorUnits Is Nothing Then
            'ダイアログ表示時に、元が設定をされている
            Return True
        End If

        If Not initialTS.OutdoorUnits.Any Then
            Return True
        End If

        If initialTS.OutdoorUnits.Typical Is Nothing Then
            Return True
        End If

        If selectOdu Is Nothing Then
            Return True
        End If

        '元と先を比較
        If initialTS.OutdoorUnits.Typical.Master.Key <> selectOdu.Key Then
            Return True
        End If


        Return False
    End Function

    Private Function IsSplitTypeChanged(initialTS As TubingSystem, selectSplitType As GlobalModule.LCType) As Boolean

        ' A null original system counts as unchanged here, unlike in the outdoor-unit check;
        ' otherwise LcType is compared directly.
        If initialTS Is Nothing Then
            Return False
        End If

        If initialTS.LcType <> selectSplitType Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 室内機の変更を確認する
    ''' </summary>
    ''' <param name="initialTS"></param>
    ''' <param name="selectIdu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsIndoorUnitChanged(initialTS As TubingSystem, selectIdu As FixedIndoorUnit) As Boolean

        If initialTS Is Nothing Then
            Return False
        End If

        If selectIdu Is Nothing Then
            Return True
        End If

        ' 元のグルーピング済み情報
        Dim initialMap As Dictionary(Of FixedIndoorUnit, Integer) = Nothing

        If Not initialTS.IndoorUnits.Any Then
            '元が設定されていない場合は変更を検知できないためTrue
            Return True
        End If

        Dim initialList As List(Of IndoorUnit) = initialTS.IndoorUnits.GetIndoorUnits
        ' Groups the original indoor units by Master with a count for each, using the default key
        ' equality of FixedIndoorUnit. Example: three units whose master is A, with A selected,
        ' give {A:3} and False. Masters A, A and B give two keys and True whatever the selection.
        initialMap = (From iu In initialList
                      Group By Master = iu.Master Into Group
                      Select Indoorunit = Master,
                             Count = Group.Count).ToDictionary(Function(row) row.Indoorunit, Function(row) row.Count)

        If initialMap.Count > 1 Then
            Return True
        End If

        If Not initialMap.ContainsKey(selectIdu) Then
            Return True
        End If

        '件数多いなら変わってるfalse
        '件数同じならキー同じか確認する
        Return False
    End Function

    Private Function IsChanged(initialTS As TubingSystem) As Boolean
        '利用者と　国　で当関数の利用の仕方が異なるため
        If initialTS Is Nothing Then
            Return False
        End If

        Select Case _called
            Case CustomCalleds.Quotation
                '見積もり呼び出しの場合は元のシステムが存在する。
                Return True
            Case Else
        End Select

        '※引数用意
        Dim TargetTS As TubingSystem = initialTS

        '室外機に変更が無いことを確認する
        Dim selectOdu As FixedOutdoorUnit = _dataManeger.GetUsedOutdoorunit()
        If IsOutdoorUnitChanged(TargetTS, selectOdu) Then
            Return True
        End If

        '個別設定の個数が変わってきてない
        Dim selectSplitType As GlobalModule.LCType = _dataManeger.GetUsedSplitType()
        If IsSplitTypeChanged(TargetTS, selectSplitType) Then
            Return True
        End If

        '同じ機種だとしても個別設定の内容が変わってる可能性がある
        Dim selectIdu As FixedIndoorUnit = _dataManeger.GetUsedIndoorunit()
        If IsIndoorUnitChanged(TargetTS, selectIdu) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 室内機セレクタにたいして選択が変化するタイミングがいくつかあるので
    ''' 引数、規定順、それぞれもとめて AがNothing以外なら、AにBはかきかえたい
    ''' だからそれぞれBは独立してもとめる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetChangeState() As ChangeStates

        Dim changeState As ChangeStates = ChangeStates.none

        ' All three comparisons with _activeSystem are computed up front. The result is SplitType
        ' whenever the split type differs, whether or not the outdoor unit changed; otherwise it
        ' is IndoorUnit when the indoor unit differs, and none in all other cases. An outdoor-unit
        ' change by itself therefore maps to none.
        Dim oduChanged As Boolean = IsOutdoorUnitChanged(_activeSystem, _dataManeger.GetUsedOutdoorunit)
        Dim splitTypeChanged As Boolean = IsSplitTypeChanged(_activeSystem, _dataManeger.GetUsedSplitType)
        Dim iduChanged As Boolean = IsIndoorUnitChanged(_activeSystem, _dataManeger.GetUsedIndoorunit)

        ' それぞれ 独立してもとめる ...
        If oduChanged Then
            ' 外機かわったのならスプリットタイプか室内機
            If splitTypeChanged Then
                changeState = ChangeStates.SplitType
            End If
        End If

        If changeState = ChangeStates.none Then
            If splitTypeChanged Then
                changeState = ChangeStates.SplitType
            End If
        End If

        If changeState = ChangeStates.none Then
            If iduChanged Then
                changeState = ChangeStates.IndoorUnit
            End If
        End If

        Return changeState

    End Function

    ''' <summary>
    ''' ドキュメントの状態をチェックし、保存状態でないならば、保存するかどうかの問合せダイアログを表示する
    ''' </summary>
    ''' <returns>true:保存or問合わせなし　false:キャンセル</returns>
    ''' <remarks></remarks>
    Protected Function DocumentCloseValidation() As Boolean

        ' A missing or already saved document passes. For an unsaved one, Cancel on the prompt
        ' returns False, Yes returns False only if Save fails, and No returns True without saving.
        Dim bResult As Boolean = True

        If Not Me._document Is Nothing Then
            If (Not Me._document.Saved) Then

                Dim result As DialogResult =
                    MessageBox.Show(String.Format(getString("D0001M0010"), Me._document.Text),
                                    "Solvimex Selection Tool",
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

                If (result = Windows.Forms.DialogResult.Cancel) Then
                    bResult = False

                Else
                    If result = Windows.Forms.DialogResult.Yes Then
                        If (Me._document.Save() = False) Then
                            bResult = False
                        End If
                    End If
                End If

            End If

        End If

        Return bResult

    End Function

#End Region

End Class
