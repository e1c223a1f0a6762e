' Fills a C1FlexGrid with a two-column, tree-structured property list ([項目] captions and [内容]
' values) for the shape or system currently selected. RefreshSystemInformation calls getSources to
' get an ordered list of UnitProperties, then writes one grid row per property and inserts tree
' nodes and collapses branches from each property's nodeLevel, isNode and isNodeEnd flags. LC and
' RAC systems use their own node and collapse rules; other systems use a simpler rule. getSources
' picks a DataSourceCreator method from the system kind and the object type in the shape's Tag.
' DataSourceCreator caches unit texts from UnitSetting for its list builders and has small helpers
' for formatting values and picking temperature limits.
Partial Public Class UnitPropertiesCreator

#Region "Public Methods"

    ''' <summary>
    ''' システムに関する情報を更新する
    ''' </summary>
    ''' <param name="activeSystem"></param>
    ''' <param name="target"></param>
    ''' <remarks>PG_個別設定_設計＿システム設定.LoadSystemGrid_Infomation</remarks>
    Public Shared Sub RefreshSystemInformation(
        sp As Belnedex.DrawingObjects.SdoShape,
        activeSystem As TubingSystem,
        ByRef target As C1.Win.C1FlexGrid.C1FlexGrid,
        firstRegionKey As GlobalModule.FirstRegionKeys)

        'グリッドを初期化する
        If String.IsNullOrEmpty(CType(target.Tag, String)) Then
            ' The Tag marker makes HighDpiInitialize.InitFlexGrid run only on the first refresh of
            ' a given grid; later calls see a non-empty Tag and skip it.
            target.Tag = "Initialized"
            HighDpiInitialize.InitFlexGrid(target)
        End If

#Region "0B47に対応"

        ' The LC/RAC branch builds the whole grid and returns early; unlike the path below, it
        ' does not skip a shape whose Tag is Nothing.
        If activeSystem.IsLC OrElse activeSystem.IsRAC Then '*** LC ***'

            Dim curRowIndex As Integer = 1
            Dim curID As Integer = 1
            ' When sp is Nothing, getSources returns an empty list, so the grid ends up holding
            ' only its header row.
            Dim properties As List(Of UnitProperties) = getSources(sp, activeSystem, firstRegionKey) '新かんたん版用パラメータ'

            '**静的ラベル、設定の中で決まるラベルを設定する.
            Dim resourceUtil As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

            ' BeginUpdate is paired with the EndUpdate just before the Return, so there is no exit
            ' from this branch between the two.
            target.BeginUpdate()

            '一旦グリッドをクリアする.
            target.Clear()
            ' The 100 preallocated rows are blank slots: non-node properties are written into
            ' existing rows, InsertNode adds extra rows, and the count is cut back after the loop.
            target.Rows.Count = 100

            ' Row 0 is the header row; data rows start at curRowIndex = 1.
            target(0, 1) = resourceUtil.GetString("D0001F0469") '[項目]
            target(0, 2) = resourceUtil.GetString("D0001F0470") '[内容]

            'カラムの幅を設定する.
            target.Cols(0).Width = 30 '子ノード展開ボタン'
            CType(target.Cols(0), C1.Win.C1FlexGrid.RowCol).AllowResizing = False

            target.Cols(1).Width = 180 '項目'
            CType(target.Cols(1), C1.Win.C1FlexGrid.RowCol).AllowEditing = False

            CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).AllowEditing = False
            CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            'グリッドの固定サイズを設定する.（最左列）
            target.Cols.Fixed = 1

            'Nodeの設定
            target.Tree.Column = 0
            target.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols
            target.Tree.Indent = 0

            '文字列トリミング
            Dim myStyle As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("Ellipsis")
            myStyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter

            ' i is the position in properties, so the loop can look one item ahead; edge is the
            ' item count.
            Dim i As Integer = 0
            Dim edge As Integer = properties.Count
            For Each prop As UnitProperties In properties

                'インデントCHAR
                Dim indentStr_base As String = ""
                Dim isStayParent As Boolean = False
                'ひとつ先に進めてNodeLevelが現在より大きかったら、親を閉じず残す
                If i + 1 < edge Then

                    Dim nextProp As UnitProperties = properties(i + 1)
                    ' isStayParent becomes True when the next item is at the same or a shallower
                    ' level. For levels 0 then 1 it stays False; for 1 then 1, or 2 then 0, it is
                    ' True.
                    If prop.nodeLevel >= nextProp.nodeLevel Then isStayParent = True
                End If

                'Node設定
                If (prop.isNode) OrElse (isStayParent AndAlso prop.nodeLevel < 2) OrElse i + 1 = edge Then
                    target.Rows.InsertNode(curRowIndex, prop.nodeLevel)
                End If

                '---------
                'インデント追加
                '---------
                For j As Integer = 1 To prop.indent
                    ' Prefixes the caption with indentChar repeated indent times; an indent of 0
                    ' or less adds nothing.
                    indentStr_base = indentStr_base & prop.indentChar
                Next

                target.Rows(curRowIndex).Style = myStyle
                target(curRowIndex, curID) = indentStr_base & prop.propertyName
                target(curRowIndex, curID + 1) = prop.value

                ' A node-end row collapses its own node, then walks up one ancestor per level that
                ' the next item climbs back.
                If prop.isNodeEnd Then
                    With target.Rows(curRowIndex).Node
                        .Collapsed = True
                        Dim tmpParent As C1.Win.C1FlexGrid.Node = .Parent

                        'NodeEnd階層の+１のレベルの次にあるNodeENDを畳む'
                        Dim nextNodeLevel As Integer = 0
                        If i + 1 < edge Then
                            nextNodeLevel = properties(i + 1).nodeLevel
                        End If

                        ' The loop runs from nextNodeLevel + 1 to the current level. For level 2
                        ' followed by level 0, it collapses two ancestors. For the last item,
                        ' nextNodeLevel stays 0. When the next item is as deep or deeper, it
                        ' collapses none.
                        For mm As Integer = nextNodeLevel + 1 To prop.nodeLevel
                            If tmpParent IsNot Nothing Then
                                tmpParent.Collapsed = False '"false"と"true"二回通さないと、次のNODEEND+1にNodeが残る'
                                tmpParent.Collapsed = True
                                tmpParent = tmpParent.Parent
                            End If
                        Next

                    End With
                End If

                i += 1
                curRowIndex += 1
            Next

            ' Trims the unused preallocated rows: with three properties, curRowIndex ends at 4,
            ' leaving the header plus three data rows.
            target.Rows.Count = curRowIndex

            '全てのカラムのカラーを設定する.
            For Each col As C1.Win.C1FlexGrid.Column In target.Cols

                'スタイルを生成する.
                Dim myStyle4C As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("col" & col.Index)
                ' Only the header-row cell of each column gets this colour; each column gets its
                ' own style, named by its index.
                myStyle4C.BackColor = System.Drawing.SystemColors.ScrollBar
                myStyle4C.Border.Color = System.Drawing.SystemColors.ControlDark

                '背景色を設定する.
                target.SetCellStyle(0, col.Index, myStyle4C)

            Next

            '次に行に対して設定する.
            target.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            ' Colours column 0 of every remaining row, the header included, with a per-row style
            ' named by row index.
            For Each row As C1.Win.C1FlexGrid.Row In target.Rows
                'スタイルを生成する.
                Dim myStyle4R As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("row" & row.Index)
                myStyle4R.BackColor = System.Drawing.SystemColors.ScrollBar
                myStyle4R.Border.Color = System.Drawing.SystemColors.ControlDark

                '背景色を設定する.
                target.SetCellStyle(row.Index, 0, myStyle4R)
            Next

            target.EndUpdate()

            Return
        End If

#End Region

        ' On the non-LC path, a selected shape that has no Tag leaves the grid as it is. An sp of
        ' Nothing goes on and produces an empty grid.
        If sp IsNot Nothing AndAlso sp.Tag Is Nothing Then '未選択状態では設定を行わない.
            Return
        End If

        Dim curRowIndexField As Integer = 1
        Dim curIDField As Integer = 1
        Dim properties_ As List(Of UnitProperties) = getSources(sp, activeSystem, firstRegionKey) 'マスタからシステムの初期表示'

        '**静的ラベル、設定の中で決まるラベルを設定する.
        Dim resourceUtil_ As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

        target.BeginUpdate()

        '一旦グリッドをクリアする.
        target.Clear()
        target.Rows.Count = 100
        target(0, 1) = resourceUtil_.GetString("D0001F0469") '[項目]
        target(0, 2) = resourceUtil_.GetString("D0001F0470") '[内容]


        'カラムの幅を設定する.
        target.Cols(0).Width = 30 '子ノード展開ボタン'
        CType(target.Cols(0), C1.Win.C1FlexGrid.RowCol).AllowResizing = False

        target.Cols(1).Width = 180 '項目'
        CType(target.Cols(1), C1.Win.C1FlexGrid.RowCol).AllowEditing = False

        CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).AllowEditing = False
        CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        CType(target.Cols(2), C1.Win.C1FlexGrid.RowCol).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter


        'グリッドの固定サイズを設定する.（最左列）
        target.Cols.Fixed = 1

        'Nodeの設定
        target.Tree.Column = 0
        target.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols
        target.Tree.Indent = 0

        '文字列トリミング
        Dim myStyle2 As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("Ellipsis")
        myStyle2.Trimming = System.Drawing.StringTrimming.EllipsisCharacter


        For Each prop As UnitProperties In properties_

            'インデントCHAR
            Dim indentStr_base As String = ""

            'Node設定
            If prop.isNode OrElse prop.nodeLevel = 0 Then
                ' Here a row becomes a node only if it is flagged isNode or sits at level 0; there
                ' is no look-ahead as in the LC branch.
                target.Rows.InsertNode(curRowIndexField, prop.nodeLevel)
            End If

            '---------
            'インデント追加
            '---------
            For j As Integer = 1 To prop.indent
                indentStr_base = indentStr_base & prop.indentChar
            Next

            target.Rows(curRowIndexField).Style = myStyle2
            target(curRowIndexField, curIDField) = indentStr_base & prop.propertyName
            target(curRowIndexField, curIDField + 1) = prop.value

            If prop.isNodeEnd Then
                With target.Rows(curRowIndexField).Node
                    .Collapsed = True
                    ' Only the immediate parent is collapsed, and only when the property's own
                    ' isStayParent flag is False. This branch takes the flag from the data instead
                    ' of computing it from the next item.
                    If .Parent IsNot Nothing AndAlso prop.isStayParent = False Then
                        .Parent.Collapsed = False '"false"と"true"二回通さないと、次のNODEEND+1にNodeが残る'
                        .Parent.Collapsed = True
                    End If

                End With
            End If

            curRowIndexField += 1
        Next
        ' Cuts the grid back to the header plus one row per property, as in the LC branch.
        target.Rows.Count = curRowIndexField

        '全てのカラムのカラーを設定する.
        For Each col As C1.Win.C1FlexGrid.Column In target.Cols

            'スタイルを生成する.
            Dim myStyle4C As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("col" & col.Index)
            myStyle4C.BackColor = System.Drawing.SystemColors.ScrollBar
            myStyle4C.Border.Color = System.Drawing.SystemColors.ControlDark

            '背景色を設定する.
            target.SetCellStyle(0, col.Index, myStyle4C)

        Next

        target.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        '次に行に対して設定する.
        For Each row As C1.Win.C1FlexGrid.Row In target.Rows

            'スタイルを生成する.
            Dim myStyle As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("row" & row.Index)
            myStyle.BackColor = System.Drawing.SystemColors.ScrollBar
            myStyle.Border.Color = System.Drawing.SystemColors.ControlDark

            '背景色を設定する.
            target.SetCellStyle(row.Index, 0, myStyle)
        Next

        target.EndUpdate()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Chooses the property-list builder. sp Nothing gives an empty list. LC/RAC and IMS systems
    ''' use their own builders. Simple mode handles only indoor units. Otherwise the object type
    ''' found in sp.Tag selects the overload.
    ''' </summary>
    Private Shared Function getSources(sp As Belnedex.DrawingObjects.SdoShape, activeSystem As TubingSystem, firstRegionKey As GlobalModule.FirstRegionKeys) As List(Of UnitProperties)
        Dim result As List(Of UnitProperties)
        If sp Is Nothing Then
            result = New List(Of UnitProperties) ' 追加されている場合はクリアする.
        Else
            Dim creator As New DataSourceCreator(firstRegionKey)
            If activeSystem.IsLC OrElse activeSystem.IsRAC Then '*** LC ***'
                ' LC/RAC lists are built from the system alone; sp.Tag is not examined.
                result = creator.GetDataSourceLC(activeSystem)

            Else
                If activeSystem.IsIMS Then '*** IMS ***'
                    result = creator.GetDataSourceIMS(sp, activeSystem)
                    Return result
                End If

                ' In simple mode, any Tag whose type is not ObjectTypeKeys.室内機 leads to an empty
                ' list.
                If RootConstants.IsSimpleMode Then
                    If GetObjectType(sp.Tag) <> ObjectTypeKeys.室内機 Then
                        GoTo EXIT_
                    End If

                    Dim id As IndoorUnit = DirectCast(sp.Tag, IndoorUnit)
                    '初回しか通ることはない前提なので、追加内容はbreakする.
                    result = creator.GetDataSource(id, activeSystem)
                    Return result
                End If

                Dim key As ObjectTypeKeys = GetObjectType(sp.Tag)
                Select Case key
                    Case ObjectTypeKeys.室外機
                        Dim oud As OutdoorUnit = sp.Tag
                        Dim svSysOu As FixedOutdoorUnit = activeSystem.GetSystemOuMaster
                        ' The free-combination builder is used when the system is a free
                        ' combination or its outdoor master is a free preset; a missing master
                        ' counts as not a preset.
                        If activeSystem.FreeCombination OrElse If(svSysOu Is Nothing, False, svSysOu.isFreePresetData) Then
                            result = creator.GetDataSourceFreeCombi(oud, activeSystem)
                        Else
                            result = creator.GetDataSource(oud, activeSystem)
                        End If
                    Case ObjectTypeKeys.室内機
                        Dim id As IndoorUnit = sp.Tag
                        result = creator.GetDataSource(id, activeSystem)
                    Case ObjectTypeKeys.全熱交換ユニット
                        Dim vent As Ventilator = sp.Tag
                        result = creator.GetDataSource(vent, activeSystem)
                    Case ObjectTypeKeys.配管
                        Dim tube As Tube = sp.Tag
                        result = creator.GetDataSource(tube, activeSystem)
                    Case Else
                        ' Unlisted object types fall through to the empty-list result.
                        GoTo EXIT_
                End Select

                Return result
' Reached only through GoTo, from the simple-mode type check or the Case Else above.
EXIT_:
                result = New List(Of UnitProperties)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' This returns the Limit of the first violating result that matches the key. When several
    ''' match, the order of Results decides which one. When none match, it returns Nothing.
    ''' </summary>
    Private Shared Function getUnitPropetiesLimitValue(activeSystem As TubingSystem, targetCheckKey As TubingSystemErrorCheck.SystemCheckKeys) As Nullable(Of Decimal)
        ' Stays Nothing when no result matches, which callers see as a null Decimal?.
        Dim result As Decimal?
        ' The filter is lazy, so Any and First each enumerate Results again.
        Dim query = activeSystem.ErrorCheckClass.Results.Where(Function(x) x.Value.IsError AndAlso x.Value.ItemKey = targetCheckKey) '並行システムも含む
        If query.Any Then
            result = query.First.Value.Limit
        End If
        Return result
    End Function

#End Region

    Partial Private Class DataSourceCreator

        ''' <summary>
        ''' Unit labels are read once per creator in the constructor and reused by its list
        ''' builders.
        ''' </summary>
        Private _unitSetting As UnitSetting
        Private _temperatureUnit As String = String.Empty
        Private _lengthUnit As String = String.Empty
        Private _diameterUnit As String = String.Empty
        Private _capacityUnit As String = String.Empty
        ''' <summary>
        ''' This field and the other empty-string unit fields that the constructor does not assign
        ''' keep these initial values.
        ''' </summary>
        Private _fixedUnitkW As String = ""
        Private _weightUnit As String = String.Empty
        Private _horsepowerUnit As String = ""
        ''' <summary>
        ''' The decibel label is a fixed literal, not taken from UnitSetting.
        ''' </summary>
        Private _decibelUnit As String = "dBA"
        Private _ampereUnit As String = ""
        Private _AirFlowUnit As String = String.Empty
        Private _pressureUnit As String = ""
        Private _fixedUnitPa As String = ""
        Private _resourceUtilInstance As MultiLanguageUtility.ResourceUtility = Nothing
        Private _firstRegionKey As GlobalModule.FirstRegionKeys

        ''' <summary>
        ''' Boolean flags whose names give the append rule: False for the case where a null value is
        ''' not appended, True for always appending.
        ''' </summary>
        Private Const NULL_IS_NO_APPEND As Boolean = False
        Private Const ALWAYS_APPEND As Boolean = True

        ''' <summary>
        ''' Named values for tree depths 0 to 2, matching the nodeLevel range tested by the grid
        ''' code.
        ''' </summary>
        Private Const NODE_ROOT As Integer = 0
        Private Const NODE_1 As Integer = 1
        Private Const NODE_2 As Integer = 2

        Private Const NONE As Integer = 0
        Private Const NODE_CHILD_BEGIN As Integer = 1
        Private Const NODE_CHILD_END As Integer = 2

        Public Sub New(firstRegionKey As GlobalModule.FirstRegionKeys)
            ' All labels depend on firstRegionKey, so a creator is tied to the region it was built
            ' for.
            _unitSetting = New UnitSetting(firstRegionKey)
            _temperatureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            _diameterUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.AirFlow, False)
            _resourceUtilInstance = MultiLanguageUtility.ResourceUtility.GetInstance()
            _firstRegionKey = firstRegionKey
        End Sub

        '値と単位を結合する.
        Private Function getCombineValueAndUnitText(valueText As String, unitText As String) As String
            Dim result As String
            ' A null or empty value gives an empty string, so no unit is shown alone; "25" with
            ' "m" gives "25 m".
            If String.IsNullOrEmpty(valueText) Then
                result = String.Empty
            Else
                result = String.Format("{0} {1}", valueText, unitText)
            End If
            Return result
        End Function

        '0より大きい場合のみ数値を文字列にする.
        Private Function getNumericValueText(value As Decimal) As String
            Dim result As String = String.Empty
            ' Zero and negative values give an empty string, which getCombineValueAndUnitText then
            ' turns into an empty cell; 12.5 gives "12.5".
            If value > 0 Then
                result = value.ToString()
            End If
            Return result
        End Function

        Public Function GetDataSource(ou As OutdoorUnit, activeSystem As TubingSystem) As List(Of UnitProperties)
            Dim result As List(Of UnitProperties)
            Dim emptyList As New List(Of UnitProperties)
            ' GetDataSource2 runs only when FixedDatas.OutdoorUnitProperties2 exists and has at
            ' least one entry; otherwise the result is an empty list.
            If FixedDatas.OutdoorUnitProperties2 IsNot Nothing AndAlso FixedDatas.OutdoorUnitProperties2.Count > 0 Then
                result = GetDataSource2(ou, activeSystem)
            Else
                result = emptyList
            End If
            Return result
        End Function

        '運転温度範囲の最小値、最大値を取得する.
        Private Function GetTempMinMax(typ As OperatingTemperatures, fxOdu As FixedOutdoorUnit, ByRef minValue As Decimal, ByRef maxValue As Decimal) As Boolean
            Dim result As Boolean
            Dim isInvalid As Boolean = False
            ' With no unit master or no Division, both outputs are 0 and the function returns
            ' False, so callers can tell that no range is available.
            If fxOdu Is Nothing Then
                isInvalid = True
            ElseIf fxOdu.Division Is Nothing Then
                isInvalid = True
            End If

            If isInvalid Then
                minValue = 0
                maxValue = 0
                result = False
            Else
                Dim ouMinValue As Decimal
                Dim divisionMinValue As Decimal
                Dim defaultMinValue As Decimal
                Dim ouMaxValue As Decimal
                Dim divisionMaxValue As Decimal
                Dim defaultMaxValue As Decimal
                ' Cooling takes the CoolOuDB limits and heating the HeatOuWB limits. Any other typ
                ' leaves all six locals at 0, so both outputs are 0 while the result is still
                ' True.
                Select Case typ
                    Case OperatingTemperatures.Cooling
                        ouMinValue = fxOdu.CoolOuDBMin
                        divisionMinValue = fxOdu.Division.CoolOuDBMin
                        defaultMinValue = 41
                        ouMaxValue = fxOdu.CoolOuDBMax
                        divisionMaxValue = fxOdu.Division.CoolOuDBMax
                        defaultMaxValue = 42
                    Case OperatingTemperatures.Heating
                        ouMinValue = fxOdu.HeatOuWBMin
                        divisionMinValue = fxOdu.Division.HeatOuWBMin
                        defaultMinValue = 49
                        ouMaxValue = fxOdu.HeatOuWBMax
                        divisionMaxValue = fxOdu.Division.HeatOuWBMax
                        defaultMaxValue = 50
                End Select
                ' Each limit prefers the unit's own value, then the Division value, then the
                ' literal fallback.
                minValue = CDec(GetTempMinMaxSub(ouMinValue, divisionMinValue, defaultMinValue))
                maxValue = CDec(GetTempMinMaxSub(ouMaxValue, divisionMaxValue, defaultMaxValue))
                result = True
            End If
            Return result
        End Function

        '未設定(999999)でない最初の値を返す.
        Private Function GetTempMinMaxSub(value1 As Decimal, value2 As Decimal, value3 As Decimal) As Object
            Dim result As Object
            ' 999999 marks an unset value. For example, (999999, -5, 41) returns -5, and (999999,
            ' 999999, 41) returns 41.
            If value1 <> 999999 Then
                result = value1
            ElseIf value2 <> 999999 Then
                result = value2
            Else
                result = value3
            End If
            Return result
        End Function

    End Class

End Class
