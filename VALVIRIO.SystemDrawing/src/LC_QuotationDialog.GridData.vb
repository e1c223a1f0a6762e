' Fills and drives a quotation grid whose rows are indoor unit divisions and whose columns are
' split types crossed with unit class keys, with each cell carrying an attribute object in its
' UserData. GridSetData rebuilds the grid from the data manager and remembers the first attribute
' it places, which SetFucusTopCell later focuses. SetCheckBoxState reacts to a cell's checkbox by
' changing the attribute's Use flag. SetPipelngPnlEnabled and SetOKBtnEnabled then both read the
' data manager's used attribute to enable the pipe length inputs and the OK button.
' RenewOutdoorUnit replaces a tubing system's outdoor units with those of a fixed outdoor unit and
' redraws one shape at the old position.
Imports System.Windows
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

#Region "メソッド"

    ''' <summary>
    ''' グリッドにデータをセットする処理
    ''' </summary>
    ''' <param name="dataMngr">データマネージャー</param>
    Private Sub GridSetData(dataMngr As DataManeger)
        ' The Finally block sets highlighting, auto-sizes columns and ends the panel update on
        ' every exit, including the early return for unqueried data.
        Try
            BeginControlUpdate(_mainGridLayoutPanel)

            'データをクリア
            _mainGrid.Cols.RemoveRange(2, _mainGrid.Cols.Count - 2)
            ' Together with the previous line, this keeps only columns 0 and 1 (icon and type
            ' name) and the fixed header rows. For example, with 10 columns, Cols.RemoveRange(2,
            ' 8) drops columns 2 through 9.
            _mainGrid.Rows.RemoveRange(_mainGrid.Rows.Fixed, _mainGrid.Rows.Count - _mainGrid.Rows.Fixed)

            ' Clearing happens before this check, so a manager that has not been queried leaves an
            ' empty grid.
            If Not dataMngr.IsAlreadyQueried Then
                Return
            End If

            Call SetTitleSplitType(dataMngr)

            '属性なしの取付可能セルが使用するセルアトリビュート
            Dim noUCAttribute = New DataManeger.NoUCAttribute()

            ' Reset so that the first attribute placed during this rebuild becomes the focus
            ' target. It stays Nothing if no cell receives an attribute, and SetFucusTopCell then
            ' does nothing.
            _cellLeftTop = Nothing

            ' 各行の作成
            For Each currentUnit In _dataManeger.GetIndoorunitDivisions()

                ' Attributes of the current division are grouped by SplitType into Key/values
                ' pairs. The LINQ query is deferred, so it is evaluated again by Any, by the
                ' Select for splitTypes and by the For Each below.
                Dim groupedUCAttributeRows =
                    _dataManeger.AllAttributes _
                                                .Where(Function(attr) attr.CustomSysDiv.Key = currentUnit.Key) _
                                                .GroupBy(Function(attr) attr.SplitType, Function(SplitType, a) New With {.SplitType = SplitType, .Group = a}) _
                                                .Select(Function(grp) New With {.Key = grp.Group.First().SplitType, .values = grp.Group})

                ' A division with no attributes gets no row at all.
                If groupedUCAttributeRows.Any Then
                    '行追加
                    Dim currentRow As C1.Win.C1FlexGrid.Row = _mainGrid.Rows.Add()
                    Dim rowNdx = currentRow.Index
                    currentRow.HeightDisplay = _gridRowHeight

                    Dim cellRange As New C1.Win.C1FlexGrid.CellRange

                    'アイコン
                    cellRange = _mainGrid.GetCellRange(rowNdx, 0, rowNdx, 0)
                    ' A Nothing UserData marks the icon cell as carrying no attribute.
                    cellRange.UserData = Nothing

                    'セル結合
                    _mainGrid.MergedRanges.Add(cellRange)

                    'グリッドサイズに合わせてアイコンをロードする
                    _mainGrid.Cols(0).Width = _iconImageWidth
                    ' The icon is sized from the column's display width after its width is set,
                    ' and from the current row's display height.
                    Dim iconSize = New Size(_mainGrid.Cols(0).WidthDisplay, currentRow.HeightDisplay)
                    cellRange.Image = getIndoorUnitImage(iconSize, currentUnit.ImageName)
                    cellRange.Style = _styleIndoorUnitImg

                    'タイプ名
                    cellRange = _mainGrid.GetCellRange(rowNdx, 1, rowNdx, 1)
                    _mainGrid.Item(rowNdx, 1) = currentUnit.TypeName
                    'セル結合
                    _mainGrid.MergedRanges.Add(cellRange)
                    _mainGrid.Cols(1).Width = _typeNameWidth
                    'セルの背景色を設定する
                    cellRange.UserData = Nothing
                    SetCellStyle(cellRange)
                    cellRange.Style.WordWrap = True
                    ' Long type names wrap inside _typeNameWidth, and text that still does not fit
                    ' is cut with an ellipsis.
                    cellRange.Style.Trimming = StringTrimming.EllipsisCharacter

                    ' This is used only as a membership test against _displaySplits.
                    Dim splitTypes = groupedUCAttributeRows.Select(Function(row) row.Key).OrderBy(Function(SplitType) SplitType)

                    '室内機ユニットが持たない規格の列を非使用で置き換え
                    For Each splt In _displaySplits.Where(Function(dispSplit) Not splitTypes.Contains(dispSplit))
                        ' Each displayed split type that this division lacks has every one of its
                        ' unit class key columns filled with the shared noUCAttribute. Here each
                        ' key from GetUnitClassKeys is indexed directly.
                        Dim columnNdx = _columnNdxDict(splt)
                        For Each key In GetUnitClassKeys(splt, _isMidTemp)
                            Dim columnNo As Integer = columnNdx(key)
                            cellRange = _mainGrid.GetCellRange(rowNdx, columnNo, rowNdx, columnNo)
                            _mainGrid.MergedRanges.Add(cellRange)
                            'セルの背景色を設定する
                            cellRange.UserData = noUCAttribute
                            SetCellStyle(cellRange)
                        Next
                    Next

                    '室内機ユニットと規格が交わる列にアトリビュートを設定する
                    For Each row In groupedUCAttributeRows
                        ' Split types without a column map are skipped, and so are keys missing
                        ' from a split's map.
                        If _columnNdxDict.ContainsKey(row.Key) Then
                            Dim splt = row.Key
                            Dim columnNdx = _columnNdxDict(splt)
                            For Each key In GetUnitClassKeys(splt, _isMidTemp)
                                If columnNdx.ContainsKey(key) Then
                                    Dim columnNo As Integer = columnNdx(key)
                                    cellRange = _mainGrid.GetCellRange(rowNdx, columnNo, rowNdx, columnNo)
                                    _mainGrid.MergedRanges.Add(cellRange)
                                    Dim uCAttributes = row.values.Where(Function(attr) attr.UnitClassKey = key)

                                    'No.130
                                    For Each attr In uCAttributes
                                        ' Every attribute matching this cell is reset to unused
                                        ' and bound to the same cell range. Only the first of them
                                        ' becomes the cell's UserData.
                                        attr.Use = False
                                        attr.CellRange = cellRange
                                    Next

                                    '最初のアトリビュートをセルに設定する
                                    Dim ucAttribute = uCAttributes.FirstOrDefault()

                                    ' A key with no attribute gets noUCAttribute, just like the
                                    ' columns of missing split types.
                                    If ucAttribute IsNot Nothing Then
                                        cellRange.UserData = ucAttribute
                                        ucAttribute.Use = False
                                        ucAttribute.CellRange = cellRange
                                        'フォーカスを設定する左上のセルを取得する
                                        If _cellLeftTop Is Nothing Then
                                            _cellLeftTop = ucAttribute
                                        End If
                                    Else
                                        cellRange.UserData = noUCAttribute
                                    End If
                                    SetCellStyle(cellRange)
                                End If
                            Next
                        End If
                    Next
                End If

            Next

        Finally
            _mainGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
            DoAutoSizeColumns(2)
            EndControlUpdate(_mainGridLayoutPanel)
        End Try
    End Sub

    ''' <summary>
    ''' 対象系統コンボをセットする処理
    ''' </summary>
    Private Sub InitSeriesCombo()

        ' Index 0 holds the select-all text, so series item i sits at combo index i + 1.
        ' SelectedIndex 0 makes select-all the default.
        Dim uSeriesList = _dataManeger.UsableSeriesList
        _ouSeriesCombo.Items.Clear()

        _ouSeriesCombo.Items.Add(GetTextSelectAll)
        For Each uSeries In uSeriesList
            _ouSeriesCombo.Items.Add(uSeries.Value)
        Next
        _ouSeriesCombo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' フォーカスを左上のセルに設定する処理
    ''' </summary>
    Private Sub SetFucusTopCell()
        ' This guard covers a grid in which no cell received an attribute.
        If _cellLeftTop IsNot Nothing Then
            _cellLeftTop.SetCellFocus()
        End If
    End Sub

    ''' <summary>
    ''' チェックボックスの状態をセットする処理
    ''' </summary>
    ''' <param name="obj"></param>
    Private Sub SetCheckBoxState(obj As Object)
        ' Any object that is not a UCAttribute skips straight to the OK button update.
        If TypeOf obj Is DataManeger.UCAttribute Then
            Dim ucAttribute = CType(obj, DataManeger.UCAttribute)
            ' The selected info is cleared first and then set again to this attribute after every
            ' availability case.
            SetSelectedInfo(Nothing)
            Select Case ucAttribute.Availability
                Case DataManeger.UCAvailability.Unusable
                    '非対象
                    '配管 無効設定
                    _mainPipeText.Enabled = False
                    _brabchPipeText.Enabled = False
                    _indoorPipeText.Enabled = False
                Case DataManeger.UCAvailability.Unselected
                    'なにもしない
                Case DataManeger.UCAvailability.Usable
                    'OUの系統チェック処理
                    '選択可能
                    Dim chk = C1.Win.C1FlexGrid.CheckEnum.None
                    ' The checkbox is read only from a valid range; an invalid range counts as
                    ' None, so Use becomes False.
                    If ucAttribute.CellRange.IsValid Then
                        chk = ucAttribute.CellRange.Checkbox
                    End If

                    If chk = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                        'チェックされている
                        _dataManeger.DeSelectAll(ucAttribute)
                        ucAttribute.Use = True
                    Else
                        ucAttribute.Use = False
                    End If
                    ' The pipe panel is recomputed only in the Usable case.
                    SetPipelngPnlEnabled()


            End Select
            SetSelectedInfo(ucAttribute)
        End If

        ' This runs for any obj, including non-attributes.
        SetOKBtnEnabled()

    End Sub

    ''' <summary>
    ''' 配管長さパネル、配管長さタイトルの入力許可を設定する処理
    ''' </summary>
    Private Sub SetPipelngPnlEnabled()

        Try
            BeginControlUpdate(_pipeLengthPanel)
            ' Every decision below depends on the attribute that GetUsedAttribute returns.
            Dim usUCAttribute = _dataManeger.GetUsedAttribute()
            'アトリビュートなし？
            If usUCAttribute Is Nothing Then
                'なし
                SetCtrlEnabled(_pipeLengthPanel, False)
                ' This Return still runs the Finally block, but it skips syncing the labels.
                Return
            End If

            If usUCAttribute.Use Then
                '選択済みならば'
                Select Case _called
                    Case CustomCalleds.System
                        '[系統]ボタンが押された。
                        SetCtrlEnabled(_pipeLengthPanel, True)

                    Case CustomCalleds.Button
                        '[追加]ボタンが押された
                        If _activeSystem.LcType <> usUCAttribute.SplitType Then
                            SetCtrlEnabled(_pipeLengthPanel, True)
                        Else
                            SetCtrlEnabled(_pipeLengthPanel, False)
                        End If

                    Case Else
                        SetCtrlEnabled(_pipeLengthPanel, False)
                End Select
            Else
                '選択済みでもない時'
                SetCtrlEnabled(_pipeLengthPanel, False)
            End If

            If _pipeLengthPanel.Enabled Then
                '有効な場合'
                '選択行の系統（UC.SplitType）を取得し、分岐管の入力可否の設定をする
                Dim splitType = usUCAttribute.SplitType
                _mainPipeText.Enabled = True

                ' The main pipe is enabled whenever the panel is. The branch pipe needs LC, and
                ' the indoor pipe needs Heat_MP, Heat_LP or LC. For example, Heat_LP enables the
                ' main and indoor pipes and disables the branch pipe.
                If IsInclude(splitType, LCType.LC) Then
                    _brabchPipeText.Enabled = True
                Else
                    _brabchPipeText.Enabled = False
                End If

                If IsInclude(splitType, LCType.Heat_MP, LCType.Heat_LP, LCType.LC) Then
                    _indoorPipeText.Enabled = True
                Else
                    _indoorPipeText.Enabled = False
                End If

            End If
            ' The labels mirror whatever Enabled state the text boxes now hold, including states
            ' left over from earlier calls when the panel is disabled.
            _mainPipeLabel.Enabled = _mainPipeText.Enabled
            _brabchPipeLabel.Enabled = _brabchPipeText.Enabled
            _indoorPipeLabel.Enabled = _indoorPipeText.Enabled

        Finally
            EndControlUpdate(_pipeLengthPanel)
        End Try
    End Sub

    ''' <summary>
    ''' OKボタンのEnabledをセットする処理
    ''' </summary>
    Private Sub SetOKBtnEnabled()
        ' OK is enabled exactly when a used attribute exists.
        If _dataManeger.GetUsedAttribute() IsNot Nothing Then
            _okButton.Enabled = True
        Else
            _okButton.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' 設定された室外機の情報に基づいて接続配管管理クラスの情報を更新する処理
    ''' </summary>
    ''' <param name="activeTS">アクティブな系統管理クラス</param>
    ''' <param name="fxOdu">既存室外機管理クラス</param>
    Private Sub RenewOutdoorUnit(activeTS As TubingSystem, fxOdu As FixedOutdoorUnit)
        ' If either argument is Nothing, the method does nothing.
        If activeTS IsNot Nothing AndAlso fxOdu IsNot Nothing Then
            Dim allDelete As Boolean = False
            Dim tplt As New SdoPoint
            ' Groups are reset, the position is captured and shapes are removed only when Typical
            ' has a shape. The unit collection is cleared and allDelete is set whenever any units
            ' existed.
            If activeTS.OutdoorUnits.Any Then
                If activeTS.OutdoorUnits.Typical.Shape IsNot Nothing Then

                    ' This yields the distinct group names of non-dummy indoor units, one per
                    ' group.
                    Dim idus = activeTS.IndoorUnits.Where(Function(idu) idu.isDummy = False).GroupBy(Function(idu) idu.GroupName, Function(GroupName, a) New With {.GroupName = GroupName, .Group = a}) _
                                                                .Select(Function(grp) grp.Group.First().GroupName)

                    '既にOUがある場合、IDU.Garouping.ResetGroupを呼んでIDU配置上で操作する
                    For Each group In idus
                        _document.IndoorUnitGroups.ResetGroupControl(group)
                    Next

                    '左上の座標を記憶

                    Dim tpCnr As SdoPoint = New SdoPoint()
                    tpCnr = activeTS.OutdoorUnits.Typical.Shape.Pin
                    ' The Typical shape's Pin is copied into tplt so the new shape can be placed
                    ' where the old one was.
                    tplt = New SdoPoint(tpCnr.X, tpCnr.Y)

                    For Each ou As OutdoorUnit In activeTS.OutdoorUnits
                        ' Each unit's shape is removed and its options are cleared before the
                        ' collection itself is cleared.
                        RemoveOduShape(activeTS, ou)

                        ou.Options.Clear()
                    Next

                End If
                activeTS.OutdoorUnits.Clear()
                allDelete = True
            End If

            ' A set adds up to five units in the order SetUnit1 through SetUnit5, skipping Nothing
            ' slots, and only SetUnit1 is marked primary. For example, if only SetUnit1 and
            ' SetUnit3 are present, two units are added and the first is primary. Connection tubes
            ' are refreshed only in this branch.
            If fxOdu.SetFlag Then
                activeTS.SetOutdoorUnit = fxOdu
                'セットはあたらしい場合でも３台以下の可能性がある
                If fxOdu.SetUnit1 IsNot Nothing Then
                    '新しい管理クラスの追加
                    Dim addOut1 = activeTS.OutdoorUnits.Add()
                    '追加した要素に対して既存データを設定
                    addOut1.Master = fxOdu.SetUnit1
                    addOut1.MasterDivision = fxOdu.Division
                    addOut1.IsPrimary = True
                End If
                If fxOdu.SetUnit2 IsNot Nothing Then
                    '新しい管理クラスの追加
                    Dim addOut2 = activeTS.OutdoorUnits.Add()
                    '追加した要素に対して既存データを設定
                    addOut2.Master = fxOdu.SetUnit2
                    addOut2.MasterDivision = fxOdu.Division
                End If
                If fxOdu.SetUnit3 IsNot Nothing Then
                    '新しい管理クラスの追加
                    Dim addOut3 = activeTS.OutdoorUnits.Add()
                    '追加した要素に対して既存データを設定
                    addOut3.Master = fxOdu.SetUnit3
                    addOut3.MasterDivision = fxOdu.Division
                End If
                If fxOdu.SetUnit4 IsNot Nothing Then
                    '新しい管理クラスの追加
                    Dim addOut4 = activeTS.OutdoorUnits.Add()
                    '追加した要素に対して既存データを設定
                    addOut4.Master = fxOdu.SetUnit4
                    addOut4.MasterDivision = fxOdu.Division
                End If
                If fxOdu.SetUnit5 IsNot Nothing Then
                    '新しい管理クラスの追加
                    Dim addOut5 = activeTS.OutdoorUnits.Add()
                    '追加した要素に対して既存データを設定
                    addOut5.Master = fxOdu.SetUnit5
                    addOut5.MasterDivision = fxOdu.Division
                End If

                '接続配管を再生成する
                activeTS.Connection.RefreshOutdoorUnitConnectionTubes()
            Else
                '新しい管理クラスの追加
                Dim addOut = activeTS.OutdoorUnits.Add()
                '追加した要素に対して既存データを設定
                addOut.Master = fxOdu
                ' For a non-set unit, the fixed unit itself becomes the single master.
                addOut.MasterDivision = fxOdu.Division
            End If


            ' A new image is created only when earlier units were removed. It is placed at tplt,
            ' which remains a default SdoPoint if the old Typical had no shape.
            If allDelete Then
                Dim outdoorUnit As OutdoorUnit = activeTS.OutdoorUnits.Typical
                Dim newImage As SdoImageShape = activeTS.SpgAddSdoImageShape(activeTS.SdoPage.Shapes, tplt, outdoorUnit.Master.ImageName, ObjectTypeKeys.othersSymbol, ReservedLayerKeys.OthersSymbol, False)
                newImage.Tag = outdoorUnit
                ' The shape and the unit are linked both ways, through Tag and through Shape.
                outdoorUnit.Shape = newImage
                newImage.Refresh()
            End If

        End If

    End Sub

#End Region


End Class
