' Builds a grouped kit list (items with quantities) for one tubing system and shows it in a
' C1FlexGrid as a tree of category rows, each followed by its item rows. getSources walks the
' system's units, valves, branches, tubes and controllers and returns category name → item list.
' Within each category, repeated items are merged under one string key, so a repeat raises Qty
' instead of adding a row. RefreshSystemInformation sets the grid columns up on the first call,
' which it detects by an empty caption on column 2, clears old rows and writes the categories in
' ascending or descending order chosen by the sort button text. GetNodeSortButtonText toggles that
' text, and beforeSort sends a click on Model No to the hidden column 1, which holds each row's
' sort key.
Imports C1.Win.C1FlexGrid

Public Class KitListCreator
#Region "Const"
    Private Const SORT_TEXT As String = "Type"
    ''' <summary>
    ''' Button caption for ascending order. RefreshSystemInformation orders categories descending
    ''' only when it gets exactly SORT_TEXT_DESC; any other text, including the empty default, gives
    ''' ascending order.
    ''' </summary>
    Private Const SORT_TEXT_ASC As String = (SORT_TEXT & "    ▲")
    Private Const SORT_TEXT_DESC As String = (SORT_TEXT & "    ▼")

    ''' <summary>
    ''' Captions that the later-call branch of RefreshSystemInformation matches against columns 2 to
    ''' 4 to find the current column positions. beforeSort also compares against COLUMN_MODEL_NO. A
    ''' match needs an exact, case-sensitive equal string; with no match, the default positions 2,
    ''' 3, 4 and width 60 stay in use.
    ''' </summary>
    Private Const COLUMN_QTY As String = "Qty"
    Private Const COLUMN_MODEL_NO As String = "Model No"
    Private Const COLUMN_DESCRIPTION As String = "Description"
    ''' <summary>
    ''' Caption of column 1. That column stays hidden and holds the category name on node rows and
    ''' the sort key on item rows.
    ''' </summary>
    Private Const COLUMN_HIDE As String = "hide"
#End Region

#Region "Class KitListItem"
    ''' <summary>
    ''' One row of the kit list. UniqueKey is the dictionary key the item was merged under, and Qty
    ''' is the only writable member, so getSources can count repeats in place. StringSortValue, then
    ''' SortValue, then ModelNo order the items within a category, unless the category is sorted by
    ''' UniqueKey.
    ''' </summary>
    Private Class KitListItem
        Private _UniqueKey As String
        Public ReadOnly Property UniqueKey() As String
            Get
                Return _UniqueKey
            End Get
        End Property

        Private _Qty As Decimal
        ''' <summary>
        ''' Incremented by 1 for each repeated part. For pipes it grows by tube lengths instead, and
        ''' is then replaced by the unit-converted total, so it is a Decimal rather than an integer
        ''' count.
        ''' </summary>
        Public Property Qty() As Decimal
            Get
                Return _Qty
            End Get
            Set(ByVal value As Decimal)
                _Qty = value
            End Set
        End Property

        Private _ModelNo As String
        Public ReadOnly Property ModelNo() As String
            Get
                Return _ModelNo
            End Get
        End Property

        Private _Description As String
        Public ReadOnly Property Description() As String
            Get
                Return _Description
            End Get
        End Property

        Private _StringSortValue As String
        Public ReadOnly Property StringSortValue() As String
            Get
                Return _StringSortValue
            End Get
        End Property

        Private _SortValue As Decimal
        Public ReadOnly Property SortValue() As Decimal
            Get
                Return _SortValue
            End Get
        End Property

        ''' <summary>
        ''' Used for plain counted parts. Both sort values are set to "" and 0, so among items made
        ''' this way only ModelNo decides the order within a category.
        ''' </summary>
        Public Sub New(ByVal uniqueKey As String, ByVal qty As Decimal, ByVal modelNo As String, ByVal description As String)
            _UniqueKey = uniqueKey
            Me.Qty = qty
            _ModelNo = modelNo
            _Description = description
            _StringSortValue = ""
            _SortValue = 0
        End Sub

        ''' <summary>
        ''' Leaves _StringSortValue as Nothing. The default string comparer puts Nothing before "",
        ''' so in the DX kit category the valves, made here with a capacity sort value, come before
        ''' the controllers, made with the first constructor.
        ''' </summary>
        Public Sub New(ByVal uniqueKey As String, ByVal qty As Decimal, ByVal modelNo As String, ByVal description As String, ByVal sortValue As Decimal)
            _UniqueKey = uniqueKey
            Me.Qty = qty
            _ModelNo = modelNo
            _Description = description
            _SortValue = sortValue
        End Sub

        ''' <summary>
        ''' Used only for pipe diameter change items, where the division type name is the string
        ''' sort key and the capacity is the numeric one.
        ''' </summary>
        Public Sub New(ByVal uniqueKey As String, ByVal qty As Decimal, ByVal modelNo As String, ByVal description As String, ByVal stringSortValue As String, ByVal sortValue As Decimal)
            _UniqueKey = uniqueKey
            Me.Qty = qty
            _ModelNo = modelNo
            _Description = description
            _StringSortValue = stringSortValue
            _SortValue = sortValue
        End Sub

    End Class
#End Region

#Region "Public Method"

    ''' <summary>
    ''' Toggles the sort button caption: ASC gives DESC, and any other input gives ASC, including
    ''' DESC, the empty string or unrelated text. For example, "" returns SORT_TEXT_ASC.
    ''' </summary>
    Public Shared Function GetNodeSortButtonText(ByVal text As String) As String
        Dim result As String
        If (text = SORT_TEXT_ASC) Then
            result = SORT_TEXT_DESC
        Else
            result = SORT_TEXT_ASC
        End If
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the grid's rows from activeSystem every time it is called. The column layout is
    ''' created only on the first call. The empty default for sortButtonText gives ascending
    ''' category order.
    ''' </summary>
    Public Overloads Shared Sub RefreshSystemInformation(ByVal activeSystem As TubingSystem, ByRef target As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal sortButtonText As String = "")

        ' Shared resource lookup used for the column captions on first setup.
        Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

        ' Default positions of the Qty, Model No and Description columns. They are kept on first
        ' setup and may be moved to wherever a matching caption is found on later calls.
        Dim qtyCol As Integer = 2
        Dim modelNoCol As Integer = 3
        Dim descriptionCol As Integer = 4

        ' Default widths. On later calls each one is replaced by the width of the column whose
        ' caption matched, so widths the user set survive a refresh.
        Dim titleQtyWidth As Integer = 60
        Dim titleModelNoWidth As Integer = 60
        Dim titleDescriptionWidth As Integer = 60

        ' Keep existing style when the screen was open
        Dim keepColWidthFlg As Boolean = False

        ' Check existing columns with column caption, re-add/reset when caption is empty
        ' (caption assigned on CEL the very first time)
        ' 2019/06/27 change creteria from the very start of the table header to specific column header
        If String.IsNullOrEmpty(target.Cols(2).Caption) Then
            ' True only when the layout is built here. It causes the Model No width to be
            ' recalculated from the client width after the rows are filled.
            keepColWidthFlg = True

            ' Fixed layout: column 0 holds the tree glyphs, column 1 holds the hidden sort key,
            ' and columns 2 to 4 hold the visible Qty, Model No and Description captions taken
            ' from resources.
            target.Cols.Count = 5
            target.Cols(1).Caption = COLUMN_HIDE
            target.Cols(2).Caption = resource.GetString("D0019F0023")
            target.Cols(3).Caption = resource.GetString("D0001F0332")
            target.Cols(4).Caption = resource.GetString("D0001F0309")
            ' Only the three data columns can be resized by the user; the tree column and the
            ' hidden key column cannot.
            DirectCast(target.Cols(0), RowCol).AllowResizing = False
            DirectCast(target.Cols(1), RowCol).AllowResizing = False
            DirectCast(target.Cols(1), RowCol).Visible = False
            DirectCast(target.Cols(2), RowCol).AllowResizing = True
            DirectCast(target.Cols(3), RowCol).AllowResizing = True
            DirectCast(target.Cols(4), RowCol).AllowResizing = True

            ' Column 3 and 4 widths are not set here; they come from the title widths applied
            ' after the rows are cleared.
            target.Cols(0).Width = 30
            target.Cols(1).Width = 0
            target.Cols(2).Width = 60

            ' Each header cell in row 0 gets its own named style with the scrollbar background and
            ' a dark border, so the header looks like the fixed column.
            For Each col As Column In target.Cols
                Dim sBg As CellStyle = target.Styles.Add("col" & col.Index)
                sBg.BackColor = SystemColors.ScrollBar
                sBg.Border.Color = SystemColors.ControlDark
                target.SetCellStyle(0, col.Index, sBg)
            Next
            target.AllowFiltering = True

            '2015/06/27 : Reset Format FlexGrid
            target.AllowMerging = AllowMergingEnum.Custom

            ' Category node rows inserted later become collapsible tree nodes drawn in column 0
            ' with plus/minus symbols. Row 0 is the glyph row.
            target.Tree.Column = 0
            target.Tree.Style = TreeStyleFlags.Symbols
            target.Rows.GlyphRow = 0

            ' Makes column 0 a fixed column, so the tree column stays put when the grid scrolls
            ' horizontally.
            target.Cols.Fixed = 1

            target.ExtendLastCol = True

            ' Clears the selection and, with HighLight Never below, keeps rows from showing a
            ' selection highlight.
            target.RowSel = -1

            target.ColSel = -1


            target.HighLight = HighLightEnum.Never


            HighDpiInitialize.InitFlexGrid(target)

            ' If sort is not override or sort button is slider(below code is not free sort mode), set Asc before set free sort mode
            RemoveHandler target.BeforeSort, AddressOf beforeSort
            ' Removing the handler before adding it means it is attached only once, even if this
            ' setup block runs again on the same grid.
            AddHandler target.BeforeSort, AddressOf beforeSort

        Else
            ' 2019/06/27 change creteria from the very start of the table header to specific column header
            For i As Integer = 2 To 4
                ' Re-calculate column positions instead of hard-code static
                Select Case target.Cols(i).Caption
                    ' Searches by caption rather than by index, so a column the user has dragged
                    ' to another position still gets its own values and width.
                    Case COLUMN_QTY
                        qtyCol = i
                        titleQtyWidth = target.Cols(i).Width
                    Case COLUMN_MODEL_NO
                        modelNoCol = i
                        titleModelNoWidth = target.Cols(i).Width
                    Case COLUMN_DESCRIPTION
                        descriptionCol = i
                        titleDescriptionWidth = target.Cols(i).Width
                End Select
            Next

        End If

        ' Clears the cells of all data rows, drops every merged range and cuts the grid back to
        ' the header row, so each refresh rebuilds the list from nothing.
        If target.Rows.Count > 1 Then
            target.Clear(ClearFlags.All, target.GetCellRange(1, 0, target.Rows.Count - 1, 3))
        End If
        target.MergedRanges.Clear()
        target.Rows.Count = 1

        ' Column 3 - 5: remain the current width
        target.Cols(qtyCol).Width = titleQtyWidth
        ' Reapplies the widths found above, or 60 on first setup. Clearing and rebuilding the rows
        ' must not change what the user sees as column widths.
        target.Cols(modelNoCol).Width = titleModelNoWidth
        target.Cols(descriptionCol).Width = titleDescriptionWidth

        '*** Kit List Widths for Kit List PDF ***
        If activeSystem.Text <> "Central Controls" Then
            ' The whole list is filled only when the system's Text is not "Central Controls"; for
            ' that system the grid is left with just the header row. Every item row shares this
            ' one ellipsis style, so long descriptions are cut off with an ellipsis.
            Dim inputStyle As CellStyle = target.Styles.Add("Ellipsis")
            inputStyle.Trimming = StringTrimming.EllipsisCharacter

            ' Filled by getSources with the names of categories whose items must be ordered by
            ' UniqueKey. For branches this puts O/U connect branches, keyed with a "0" prefix,
            ' before the "1"-prefixed ones.
            Dim sortUseUniqueKeyList As New List(Of String) ' used for sort by UniqueKey

            ' Next row to write. It starts under the header and grows by one for each node row and
            ' each item row, so at the end it equals the number of rows.
            Dim insertIndex As Integer = 1
            If (sortButtonText = SORT_TEXT_DESC) Then
                ' Descending path: categories are ordered by their display name from Z to A. The
                ' body of this loop is the same as in the ascending path below.
                For Each kvp As KeyValuePair(Of String, List(Of KitListItem)) In getSources(activeSystem, sortUseUniqueKeyList).OrderByDescending(Function(item) item.Key)
                    ' Inserts a level-0 tree node row for the category at the current position.
                    target.Rows.InsertNode(insertIndex, 0)

                    ' The category name goes into the hidden column 1 as well as the visible
                    ' columns, so the node row has a sort key like the item rows do.
                    target.Rows(insertIndex)(1) = kvp.Key
                    target.Rows(insertIndex)(2) = kvp.Key
                    target.Rows(insertIndex)(3) = kvp.Key
                    target.Rows(insertIndex)(4) = kvp.Key

                    ' StyleNew gives this node row its own style, so the gray background does not
                    ' spread to other rows.
                    DirectCast(target.Rows(insertIndex), RowCol).StyleNew.BackColor = Color.LightGray

                    ' Merges columns 2 to 4 of the node row, so the category name spans the whole
                    ' visible width under custom merging.
                    Dim range As CellRange = target.GetCellRange(insertIndex, 2, insertIndex, 4)
                    target.MergedRanges.Add(range)

                    insertIndex += 1

                    Dim useUniqueKey As Boolean = False
                    ' Default item order: StringSortValue, then SortValue, then ModelNo. For pipes
                    ' SortValue is the diameter, so pipes are listed from the smallest diameter
                    ' up.
                    Dim uniqueOrderItems As IOrderedEnumerable(Of KitListItem) = kvp.Value.OrderBy(Function(item) item.StringSortValue).ThenBy(Function(item) item.SortValue).ThenBy(Function(item) item.ModelNo)
                    ' For categories listed by getSources, such as branches, the order is replaced
                    ' by plain UniqueKey order; for example "0ABC" comes before "1ABC".
                    If (sortUseUniqueKeyList.Contains(kvp.Key)) Then
                        uniqueOrderItems = kvp.Value.OrderBy(Function(item) item.UniqueKey)
                        useUniqueKey = True
                    End If
                    For Each kitListItem As KitListItem In uniqueOrderItems
                        ' Rows.Add appends at the end, which is insertIndex because rows are
                        ' written in sequence. The white background is set on the shared ellipsis
                        ' style that every item row uses.
                        Dim row As Row = target.Rows.Add()
                        DirectCast(row, RowCol).Style = inputStyle
                        DirectCast(row, RowCol).Style.BackColor = Color.White

                        row(qtyCol) = kitListItem.Qty
                        row(modelNoCol) = kitListItem.ModelNo
                        row(descriptionCol) = kitListItem.Description

                        ' Column 1 gets the value that sorting on Model No will use: the UniqueKey
                        ' for UniqueKey-ordered categories, otherwise the model number.
                        If useUniqueKey Then
                            row(1) = kitListItem.UniqueKey
                        Else
                            row(1) = kitListItem.ModelNo
                        End If

                        insertIndex += 1
                    Next
                Next
            Else
                ' Ascending path, taken for every sortButtonText except SORT_TEXT_DESC: categories
                ' are ordered by display name from A to Z, and each row is built exactly as in the
                ' descending path.
                For Each kvp As KeyValuePair(Of String, List(Of KitListItem)) In getSources(activeSystem, sortUseUniqueKeyList).OrderBy(Function(item) item.Key)
                    target.Rows.InsertNode(insertIndex, 0)

                    target.Rows(insertIndex)(1) = kvp.Key
                    target.Rows(insertIndex)(2) = kvp.Key
                    target.Rows(insertIndex)(3) = kvp.Key
                    target.Rows(insertIndex)(4) = kvp.Key

                    DirectCast(target.Rows(insertIndex), RowCol).StyleNew.BackColor = Color.LightGray

                    Dim range As CellRange = target.GetCellRange(insertIndex, 2, insertIndex, 4)
                    target.MergedRanges.Add(range)

                    insertIndex += 1

                    Dim useUniqueKey As Boolean = False
                    Dim uniqueOrderItems As IOrderedEnumerable(Of KitListItem) = kvp.Value.OrderBy(Function(item) item.StringSortValue).ThenBy(Function(item) item.SortValue).ThenBy(Function(item) item.ModelNo)
                    If (sortUseUniqueKeyList.Contains(kvp.Key)) Then
                        uniqueOrderItems = kvp.Value.OrderBy(Function(item) item.UniqueKey)
                        useUniqueKey = True
                    End If

                    For Each kitListItem As KitListItem In uniqueOrderItems
                        Dim row As Row = target.Rows.Add()
                        DirectCast(row, RowCol).Style = inputStyle
                        DirectCast(row, RowCol).Style.BackColor = Color.White

                        row(qtyCol) = kitListItem.Qty
                        row(modelNoCol) = kitListItem.ModelNo
                        row(descriptionCol) = kitListItem.Description

                        If useUniqueKey Then
                            row(1) = kitListItem.UniqueKey
                        Else
                            row(1) = kitListItem.ModelNo
                        End If

                        insertIndex += 1
                    Next
                Next
            End If

            ' Sets the row count to the number of rows written, leaving no extra rows below the
            ' last item.
            target.Rows.Count = insertIndex

            ' Gives column 0 of every row, header included, its own named style that matches the
            ' header look, so the tree column reads as a fixed gutter.
            For Each r As Row In target.Rows
                Dim sBg As CellStyle = target.Styles.Add("row" & r.Index)
                sBg.BackColor = SystemColors.ScrollBar
                sBg.Border.Color = SystemColors.ControlDark
                target.SetCellStyle(r.Index, 0, sBg)
            Next

            ' Hides the key column again after the rebuild.
            DirectCast(target.Cols(1), RowCol).Visible = False

            ' On first setup, Model No takes half of the width left after Qty and Description. For
            ' example, a client width of 500 with Qty 60 and Description 60 gives (500 − 120) ×
            ' 0.5 = 190.
            If keepColWidthFlg Then
                target.Cols(modelNoCol).Width = CInt(((target.ClientSize.Width _
                            - (target.Cols(qtyCol).Width + target.Cols(descriptionCol).Width)) * 0.5))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles a sort on any column whose caption is Model No. It cancels the grid's own sort,
    ''' sorts by hidden column 1 in the requested order and puts the sort glyph back on the clicked
    ''' column. Sorts on other columns go ahead unchanged.
    ''' </summary>
    Private Shared Sub beforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = sender
        If flex.Cols(e.Col).Caption = COLUMN_MODEL_NO Then
            e.Cancel = True
            flex.Sort(e.Order, 1)
            flex.ShowSortAt(e.Order, e.Col)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Returns category display name → items. Every name is the "D0020F0007" resource string
    ''' followed by a category-specific text. Each category is built in a fresh dictionary keyed by
    ''' an identifying string and is added only if it has at least one item. The ByRef list gets the
    ''' names of categories that must be ordered by UniqueKey.
    ''' </summary>
    Private Shared Function getSources(activeSystem As TubingSystem, ByRef itemSortUseUniqueKeyList As List(Of String)) As Dictionary(Of String, List(Of KitListItem))

        Dim kitLists As Dictionary(Of String, List(Of KitListItem)) = New Dictionary(Of String, List(Of KitListItem))
        Dim unitSetting As UnitSetting = activeSystem.Document.UnitSetting

        ' Only units whose Shape is set are counted for panels, DX kit parts, pipe diameter
        ' change, ventilators and controllers. Other loops below walk every indoor or outdoor
        ' unit.
        Dim indoorShaped As IEnumerable(Of IndoorUnit) = activeSystem.IndoorUnits.Where(Function(item) item.Shape IsNot Nothing)
        Dim outdoorShaped As IEnumerable(Of OutdoorUnit) = activeSystem.OutdoorUnits.Where(Function(item) item.Shape IsNot Nothing)
        Dim ventilatorShaped As IEnumerable(Of Ventilator) = activeSystem.Ventilators.Where(Function(item) item.Shape IsNot Nothing)


        '*** Kit List : Accessories ***
        Dim kitList As Dictionary(Of String, KitListItem)
        Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()


        ' True for custom systems that are not LC_DifferCombi. It removes header joints, N split
        ' branches and pipe diameter change, and selects the set-number form of the anticorrosion
        ' category.
        Dim isCustomCombineLCDifferCombi As Boolean = False
        If Not activeSystem Is Nothing Then

            If activeSystem.IsCustom AndAlso Not activeSystem.LC_DifferCombi Then

                isCustomCombineLCDifferCombi = True

            End If
        End If

        ' Controllers and the panel taken from the LC detail data. Later loops check this list so
        ' these parts are not counted again under Accessories or Control Items.
        Dim addedBKitList As New List(Of Object)

        If Not activeSystem Is Nothing Then

            If activeSystem.IsCustom Then

                Dim lcData As FixedDatas.LCDetailData = Nothing
                ' The LC detail data is read only for custom systems, and used only when
                ' GetLCDetailData returns True.
                If activeSystem.GetLCDetailData(lcData, -1, -1) Then

                    Dim wiredRCMo As Integer = lcData.WiredRC
                    Dim wirelessSenderMo As Integer = lcData.WirelessSender
                    Dim wirelessReceiverMo As Integer = lcData.WirelessReceiver
                    Dim panelKey As Integer = lcData.PanelKey

                    Dim wiredRC As FixedRemoteController = Nothing
                    Dim wirelessSender As FixedRemoteController = Nothing
                    Dim wirelessReceiver As FixedRemoteController = Nothing
                    Dim panel As FixedIndoorUnit_Option = Nothing

                    ' Only non-LC_DifferCombi systems add parts here: either the wireless sender
                    ' and receiver or the wired controller, depending on LC_UseWireless, and the
                    ' panel in both cases. Model numbers missing from the fixed tables are
                    ' skipped.
                    If Not activeSystem.LC_DifferCombi Then

                        If activeSystem.LC_UseWireless Then

                            If FixedDatas.RemoteControllers.Contains(wirelessSenderMo) Then
                                wirelessSender = FixedDatas.RemoteControllers(wirelessSenderMo)
                                addedBKitList.Add(wirelessSender)
                            End If

                            If FixedDatas.RemoteControllers.Contains(wirelessReceiverMo) Then
                                wirelessReceiver = FixedDatas.RemoteControllers(wirelessReceiverMo)
                                addedBKitList.Add(wirelessReceiver)
                            End If

                        Else

                            If FixedDatas.RemoteControllers.Contains(wiredRCMo) Then
                                wiredRC = FixedDatas.RemoteControllers(wiredRCMo)
                                addedBKitList.Add(wiredRC)

                            End If
                        End If

                        If FixedDatas.IndoorUnit_Options.Contains(panelKey) Then

                            panel = FixedDatas.IndoorUnit_Options(panelKey)
                            addedBKitList.Add(panel)
                        End If

                    End If

                End If
            End If

        End If

        ' Accessories category: ceiling panels first, then accessories of ventilators, indoor
        ' units, shutoff valves, flow selectors and leak detector interfaces.
        kitList = New Dictionary(Of String, KitListItem)

        ' The panel is the unit's CeilingPanel if it has one. Otherwise, for MultiSplit products,
        ' it is the master's DefaultPanel; a master with no panels or no default panel makes the
        ' loop skip that unit. Panels already taken from the LC data are not counted.
        For Each iu As IndoorUnit In indoorShaped
            Dim panel As FixedIndoorUnit_Option = Nothing

            If iu.CeilingPanel IsNot Nothing Then
                panel = iu.CeilingPanel
            ElseIf (activeSystem.Product = GlobalModule.ProductEnum.MultiSplit) Then

                Dim dxKit As FixedIndoorUnit = iu.Master(False)
                If (dxKit IsNot Nothing) Then
                    If (dxKit.Panels Is Nothing) OrElse (dxKit.Panels.Count = 0) OrElse (dxKit.DefaultPanel Is Nothing) Then
                        Continue For
                    End If
                    panel = dxKit.DefaultPanel
                End If

            End If
            If (panel IsNot Nothing) Then
                If addedBKitList Is Nothing OrElse Not addedBKitList.Contains(panel) Then
                    ' Panels are keyed by model number alone and all get the same resource
                    ' description, so every unit with the same panel model adds to one row.
                    Dim key As String = panel.ModelNumber

                    If (kitList.ContainsKey(key)) Then
                        kitList(key).Qty += 1
                    Else
                        Dim description As String = resource.GetString("D0020F0094")
                        kitList.Add(key, New KitListItem(key, 1, key, description))
                    End If
                End If
            End If
        Next

        For Each vent As Ventilator In ventilatorShaped
            For Each kit As FixedIndoorUnit_Option In vent.Accessories

                ' 2019/08/01 Clone vent accecssory, must combine two key to be a kit item key. ex) VKIT0006:SCTO1122LDC-E
                Dim itemKey As String = kit.ModelNumber & ":" & kit.Name
                If kitList.ContainsKey(itemKey) Then
                    kitList(itemKey).Qty += 1
                Else
                    kitList.Add(itemKey, New KitListItem(itemKey, 1, kit.ModelNumber, kit.Name))
                End If
            Next
        Next

        ' Walks every indoor unit, not only shaped ones, but counts only leak detectors, leak
        ' detector interfaces and battery kits.
        For Each iu As IndoorUnit In activeSystem.IndoorUnits
            For Each opt As FixedIndoorUnit_Option In iu.Accessories

                If opt.IsLeakDetector OrElse opt.IsLeakDetectorInterface OrElse opt.IsBatteryKit Then

                    '2019/08/01 Separate other item in Kitlist sheet "Accessories" but not included: "LC kit, BMS interface, Timer, Wireless".
                    Dim itemKey As String = opt.ModelNumber & ":" & opt.Name
                    If kitList.ContainsKey(itemKey) Then
                        kitList(itemKey).Qty += 1
                    Else
                        kitList.Add(itemKey, New KitListItem(itemKey, 1, opt.ModelNumber, opt.Name))
                    End If

                End If
            Next
        Next

        ' LC kit and other item in kitlist sheet for ShutoffValves
        For Each sov As ShutoffValve In activeSystem.ShutoffValves
            ' Every leak detector on a shutoff valve is counted, but among the valve's options
            ' only battery kits are.
            For Each leak As FixedIndoorUnit_Option In sov.LeakDetectors
                Dim key As String = leak.ModelNumber & ":" & leak.Name
                If (kitList.ContainsKey(key)) Then
                    kitList(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, leak.ModelNumber, leak.Name))
                End If
            Next

            For Each opt As FixedIndoorUnit_Option In sov.Options
                '# 157 Separate LC kit out in Kit Lift "Accessories" sheet always. 
                If opt.IsBatteryKit Then
                    Dim key As String = opt.ModelNumber & ":" & opt.Name
                    If (kitList.ContainsKey(key)) Then
                        kitList(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, opt.ModelNumber, opt.Name))
                    End If
                End If
            Next
        Next

        ' LC kit and other item in kitlist sheet for FlowSelectors
        For Each fc As FlowSelector In activeSystem.FlowSelectors
            ' Same rule for flow selectors: all leak detectors are counted, and among the options
            ' only battery kits.
            For Each leak As FixedIndoorUnit_Option In fc.LeakDetectors
                Dim key As String = leak.ModelNumber & ":" & leak.Name
                If (kitList.ContainsKey(key)) Then
                    kitList(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, leak.ModelNumber, leak.Name))
                End If
            Next
            For Each opt As FixedIndoorUnit_Option In fc.Options
                If opt.IsBatteryKit Then
                    Dim key As String = opt.ModelNumber & ":" & opt.Name
                    If (kitList.ContainsKey(key)) Then
                        kitList(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, opt.ModelNumber, opt.Name))
                    End If
                End If
            Next
        Next
        ' LC kit and other item in kitlist sheet for LeakDetectorIFs
        For Each leakIF As LeakDetectorIF In activeSystem.LeakDetectorIFs

            ' Interfaces without a master add nothing. Each one with a master counts itself, its
            ' master's leak detector when HasLeakDetector is set, and one battery kit, the first
            ' battery option, when HasBatteryKit is set.
            If leakIF.Master IsNot Nothing Then

                Dim key As String = leakIF.Master.ModelName & ":" & leakIF.Master.Description

                If kitList.ContainsKey(key) Then
                    kitList(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, leakIF.Master.ModelName, leakIF.Master.Description))
                End If



                If leakIF.HasLeakDetector Then

                    Dim leakMo As FixedIndoorUnit_Option = leakIF.Master.LeakDetector
                    key = leakMo.ModelNumber & ":" & leakMo.Name

                    If kitList.ContainsKey(key) Then
                        kitList(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, leakMo.ModelNumber, leakMo.Name))
                    End If

                End If

                If leakIF.HasBatteryKit Then

                    Dim batteryMo As FixedIndoorUnit_Option = leakIF.Options.FirstOrDefault(Function(opt) opt.IsBatteryKit)
                    key = batteryMo.ModelNumber & ":" & batteryMo.Name

                    If kitList.ContainsKey(key) Then
                        kitList(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, batteryMo.ModelNumber, batteryMo.Name))
                    End If

                End If
            End If

        Next

        ' Added only when at least one accessory was found; empty categories never reach the grid.
        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0501"), kitList.Values.ToList)
        End If


        '*** Kit List : Header Joint ***

        kitList = New Dictionary(Of String, KitListItem)

        ' Header joints are keyed by ModelName. The description comes from the master or, without
        ' one, from a fallback resource string, and only the first joint of a model sets it.
        If Not isCustomCombineLCDifferCombi Then
            For Each jt As HeaderJoint In activeSystem.HeaderJoints
                Dim key As String = jt.ModelName

                If (kitList.ContainsKey(key)) Then
                    kitList.Item(key).Qty += 1
                Else
                    Dim description As String = ""
                    If (jt.Master IsNot Nothing) Then
                        description = jt.Master.Description
                    Else
                        description = resource.GetString("D0001F0229")
                    End If

                    kitList.Add(key, New KitListItem(key, 1, jt.ModelName, description))
                End If

            Next
        End If


        ' Inner headers of Flex Air stand units go into the same dictionary as the header joints,
        ' so a matching model name raises the joint's count.
        For Each iu As IndoorUnit In activeSystem.IndoorUnits.Where(Function(item) item.IsFlexAirStand AndAlso item.FlexAirInnerHeader IsNot Nothing)
            Dim key As String = iu.FlexAirInnerHeader.ModelName

            If (kitList.ContainsKey(key)) Then
                kitList.Item(key).Qty += 1
            Else
                kitList.Add(key, New KitListItem(key, 1, iu.FlexAirInnerHeader.ModelName, iu.FlexAirInnerHeader.Description))
            End If
        Next


        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0021F0005"), kitList.Values.ToList)
        End If


        '*** Kit List : Ball Valve ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Every ball valve uses the same empty key, so the category has one row whose Qty is the
        ' number of ball valves. For example, three valves give one row with Qty 3 and a blank
        ' model number.
        For Each bv As BallValve In activeSystem.BallValves
            Dim key As String = String.Empty

            If kitList.Any Then
                kitList.Item(key).Qty += 1
            Else
                Dim description As String = resource.GetString("D0001F0230") '"Ball Valve"
                kitList.Add(key, New KitListItem(key, 1, String.Empty, description))
            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0230"), kitList.Values.ToList)
        End If

        '*** Kit List : Shutoff Valve ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Keyed by the master's Model; valves without a master are skipped. The category name uses
        ' the description of the last valve that has a master.
        Dim sovDescription As String = ""
        For Each sov As ShutoffValve In activeSystem.ShutoffValves
            If sov.Master IsNot Nothing Then
                Dim key As String = sov.Master.Model
                sovDescription = sov.Master.Description
                If kitList.ContainsKey(key) Then
                    kitList.Item(key).Qty += 1
                Else

                    kitList.Add(key, New KitListItem(key, 1, sov.Master.Model, sov.Master.Description))
                End If
            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & sovDescription, kitList.Values.ToList)
        End If

        '*** Kit List : Branches (O/U Connect) ***
        kitList = New Dictionary(Of String, KitListItem)

        ' All branches share one category. O/U connect keys start with "0", while N split, Flex
        ' Air inner and DX kit branches start with "1", so under UniqueKey ordering the O/U
        ' connect rows come first. The same model with a different prefix stays a separate row.
        For Each branch As Branch In activeSystem.OuConnectBranches
            If branch.Master IsNot Nothing Then
                Dim key As String = "0" & branch.Master.Model
                If kitList.ContainsKey(key) Then
                    kitList.Item(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, branch.Master.Model, branch.Master.Description))

                End If
            End If
        Next

        '*** Kit List : Branches (N Split) ***
        If Not isCustomCombineLCDifferCombi Then

            ' For LC branch kits the loop stops after the first branch that has a master, so one
            ' branch row with Qty 1 is written whatever the number of branches.
            Dim isLcBranchkit As Boolean = activeSystem.IsLCBranchKit

            For Each branch As Branch In activeSystem.Branches
                If branch.Master IsNot Nothing Then
                    Dim key As String = "1" & branch.Master.Model
                    If kitList.ContainsKey(key) Then
                        kitList.Item(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, branch.Master.Model, branch.Master.Description))
                    End If
                    If isLcBranchkit Then
                        Exit For
                    End If
                End If
            Next
        End If

        ' same as outdoor connect branch. add DX kit detail branct/pipe
        ' use branchMaster item : It's default item, user (or auto set) select
        For Each iu As IndoorUnit In activeSystem.IndoorUnits.Where(Function(item) item.IsFlexAirStand AndAlso item.FlexAirInnerBranch.Any)

            For Each detailBranch As FixedBranch In iu.FlexAirInnerBranch
                Dim key As String = "1" & detailBranch.Model
                If (kitList.ContainsKey(key)) Then
                    kitList.Item(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, detailBranch.Model, detailBranch.Description))
                End If
            Next
        Next

        ' OU detail branches
        For Each kvp As KeyValuePair(Of FixedBranch, Integer) In activeSystem.GetDxKitBranches()

            ' Each entry maps a branch to a count, so Qty grows by that count rather than by 1.
            ' For example, counts 2 and 3 for the same model give 5.
            Dim key As String = "1" & kvp.Key.Model
            If (kitList.ContainsKey(key)) Then
                kitList.Item(key).Qty += kvp.Value
            Else
                kitList.Add(key, New KitListItem(key, kvp.Value, kvp.Key.Model, kvp.Key.Description))
            End If
        Next

        If kitList.Any Then
            Dim category As String = resource.GetString("D0020F0007") & resource.GetString("D0001F0223")
            kitLists.Add(category, kitList.Values.ToList)
            ' The branch category is registered here so RefreshSystemInformation orders it by
            ' UniqueKey.
            itemSortUseUniqueKeyList.Add(category)
        End If


        '*** Kit List : DX Kit Include item ***
        ' sample project : master/kitlist/DX_Controllers_01.ckdz
        kitList = New Dictionary(Of String, KitListItem)
        ' For each shaped DX kit unit, its detail record is looked up by the master's key. Its
        ' controllers and valves are counted under ModelName:TypeName, and units with no detail
        ' record add nothing.
        For Each iu As IndoorUnit In indoorShaped
            If iu.IsDxKit Then

                Dim xKitDetail As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(iu.Master(False).Key)
                If xKitDetail IsNot Nothing Then

                    '* Controller: DX kit event PCB etc *
                    For Each controller As FixedDXKit_Detail In xKitDetail.Controllers

                        Dim key As String = controller.ModelName & ":" & controller.TypeName
                        If (kitList.ContainsKey(key)) Then
                            kitList.Item(key).Qty += 1
                        Else
                            kitList.Add(key,
                                    New KitListItem(
                                        key, 1, controller.ModelName, controller.TypeName))
                        End If
                    Next

                    '* Valve: Branch expansion *
                    For Each valve As FixedDXKit_Detail In xKitDetail.Valves

                        Dim key As String = valve.ModelName & ":" & valve.TypeName
                        If (kitList.ContainsKey(key)) Then
                            kitList.Item(key).Qty += 1
                        Else
                            ' Valves carry the unit's capacity code as SortValue. Controllers do
                            ' not, so within this category they follow the valves.
                            kitList.Add(key,
                                    New KitListItem(
                                        key, 1, valve.ModelName, valve.TypeName, iu.Master(False).CapacityCode))
                        End If
                    Next

                End If
            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0502"), kitList.Values.ToList)
        End If

        '*** Kit List : Endcap ***
        kitList = New Dictionary(Of String, KitListItem)

        ' End caps are counted like ball valves: one row with a blank model number, whose Qty is
        ' the number of end caps.
        For Each ec As EndCap In activeSystem.EndCaps
            Dim key As String = String.Empty

            If kitList.Any Then
                kitList.Item(key).Qty += 1
            Else
                Dim description As String = resource.GetString("D0001F0503") '"End Cap"
                kitList.Add(key, New KitListItem(key, 1, String.Empty, description))
            End If
        Next


        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0503"), kitList.Values.ToList)
        End If

        '*** Kit List : Flow Select Unit ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Selectors without a master are skipped. With no downstream DX kit, the selector's own
        ' master model is counted. With one, that kit's inner flow select units are counted
        ' instead and the selector's own model is not.
        For Each fc As FlowSelector In activeSystem.FlowSelectors
            If fc.Master IsNot Nothing Then
                Dim dxkit As IndoorUnit = fc.GetDownStreamDx
                If dxkit Is Nothing Then
                    Dim key As String = fc.Master.Model
                    If kitList.ContainsKey(key) Then
                        kitList.Item(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, fc.Master.Model, fc.Master.Description))
                    End If

                Else
                    For Each flowSel As FixedFlowSelector In dxkit.GetDxInnerFsUnits() 'D_KIT_M FsUnit
                        Dim key As String = flowSel.Model
                        If kitList.ContainsKey(key) Then
                            kitList.Item(key).Qty += 1
                        Else
                            kitList.Add(key, New KitListItem(key, 1, flowSel.Model, flowSel.Description))
                        End If
                    Next
                End If

            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0504"), kitList.Values.ToList)
        End If

        ' PAC pipe diameter change
        ' PAC do not have pipe diameter change
        If Not isCustomCombineLCDifferCombi AndAlso Not activeSystem.IsLargePAC() Then

            '*** Kit List : Pipe Diameter Change ***
            kitList = New Dictionary(Of String, KitListItem)

            ' Skipped for custom non-DifferCombi systems and large PACs. Units of Terminal or
            ' Unknown division add nothing; the rest are keyed by model and division type name.
            For Each iu As IndoorUnit In indoorShaped
                If (iu.Master(False) IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing) Then
                    If (iu.MasterDivision.TypeEnum <> GlobalModule.DivisionEnum.Terminal) AndAlso (iu.MasterDivision.TypeEnum <> GlobalModule.DivisionEnum.Unknown) Then
                        Dim key As String = iu.Master(False).ModelName & ":" & iu.MasterDivision.TypeName

                        If kitList.ContainsKey(key) Then
                            kitList(key).Qty += 1
                        Else

                            Dim capacity As Decimal = 0
                            ' Select Case True takes the first true case: IMS reads the
                            ' combination capacity for this unit, LC and RAC parse CapacityinHP,
                            ' and all others use CapacityCode. A failed TryParse leaves capacity
                            ' at 0, so that item sorts first among same-type rows.
                            Select Case True
                                Case activeSystem.IsIMS
                                    If (activeSystem.IMSCombination IsNot Nothing) Then
                                        capacity = activeSystem.IMSCombination.IuCapas(iu.Key)
                                    End If
                                Case activeSystem.IsLC, activeSystem.IsRAC
                                    Decimal.TryParse(iu.Master(False).CapacityinHP, capacity)
                                Case Else
                                    capacity = iu.Master(False).CapacityCode
                            End Select

                            kitList.Add(key, New KitListItem(key, 1, iu.Master(False).ModelName, iu.MasterDivision.TypeName, iu.MasterDivision.TypeName, capacity))
                        End If
                    End If
                End If
            Next

            If kitList.Any Then
                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0226"), kitList.Values.ToList)
            End If
        End If

        '*** Kit List : Ventilators ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Shaped ventilators with both a master and a division are keyed by model and division
        ' type. The maximum air volume becomes the sort value, so within a type smaller units come
        ' first.
        For Each vent As Ventilator In ventilatorShaped
            If (vent.Master IsNot Nothing) AndAlso (vent.MasterDivision IsNot Nothing) Then
                Dim key As String = vent.Master.ModelName & ":" & vent.MasterDivision.TypeName

                If kitList.ContainsKey(key) Then
                    kitList(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, vent.Master.ModelName, vent.MasterDivision.TypeName, vent.Master.AirVolumeMax))
                End If
            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0505"), kitList.Values.ToList)
        End If

        '*** Kit List : O/U Options ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Option boards of every outdoor unit are counted under ModelNumber:Name.
        For Each ou As OutdoorUnit In activeSystem.OutdoorUnits
            For Each opt As KeyValuePair(Of Integer, FixedOutdoorUnit_Option) In ou.OptionBords

                Dim key As String = opt.Value.ModelNumber & ":" & opt.Value.Name
                If kitList.ContainsKey(key) Then
                    kitList(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, opt.Value.ModelNumber, opt.Value.Name))
                End If
            Next
        Next

        ' Include all OU enumerable options if is Large PAC
        If activeSystem.isLargePAC() Then

            ' For large PACs, the units of system positions 1 to 3 add their boards to the same
            ' dictionary, so a board matching one found above raises that count.
            For System As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
                For Each outdoorUnit As OutdoorUnit In activeSystem.LargePACUnits.Item(System).Units
                    For Each alloptebord As KeyValuePair(Of Integer, FixedOutdoorUnit_Option) In outdoorUnit.OptionBords

                        Dim outdoorUnitAllKey As String = alloptebord.Value.ModelNumber & ":" & alloptebord.Value.Name
                        If kitList.ContainsKey(outdoorUnitAllKey) Then
                            kitList(outdoorUnitAllKey).Qty += 1
                        Else
                            kitList.Add(outdoorUnitAllKey, New KitListItem(outdoorUnitAllKey, 1, alloptebord.Value.ModelNumber, alloptebord.Value.Name))
                        End If

                    Next

                Next

            Next

        End If

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0507"), kitList.Values.ToList)
        End If


        ' Custom non-DifferCombi only: every shaped outdoor unit uses the system's set number as
        ' key, which gives one row whose Qty is the number of shaped outdoor units.
        If isCustomCombineLCDifferCombi Then

            '*** Anticorrosion ***
            kitList = New Dictionary(Of String, KitListItem)
            For Each ou As OutdoorUnit In outdoorShaped
                Dim key As String = String.Empty
                key = activeSystem.GetSetNumber

                If kitList.ContainsKey(key) Then
                    kitList(key).Qty += 1
                Else
                    Dim description As String = resource.GetString("D0050F0034")
                    kitList.Add(key, New KitListItem(key, 1, key, description))
                End If
            Next

            If kitList.Any Then
                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0050F0034"), kitList.Values.ToList)
            End If

        End If

        '*** PAC: Package code ***
        If activeSystem.isLargePAC() Then

            ' A large PAC always adds one package row, with Qty 1 and the PAC model name as both
            ' key and model number.
            kitList = New Dictionary(Of String, KitListItem)

            Dim PACItem As String = activeSystem.LargePACDetail.PACModelName
            Dim PACDescription = resource.GetString("D0050F0034")

            kitList.Add(PACItem, New KitListItem(PACItem, 1, PACItem, PACDescription))

            If kitList.Any Then
                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0050F0034"), kitList.Values.ToList)
            End If
        End If
        '*** Anticorrosion ***
        If Not isCustomCombineLCDifferCombi _
        AndAlso Not activeSystem.isLargePAC() Then

            'N or LC with PAC don't include this kitlist
            kitList = New Dictionary(Of String, KitListItem)

            ' The key is the model name with the unit's anticorrosion setting, taken from the
            ' system's set outdoor unit if there is one, else from the unit's master. With
            ' neither, the key stays empty and such units share one row.
            For Each ou As OutdoorUnit In outdoorShaped
                Dim key As String = String.Empty

                If activeSystem.SetOutdoorUnit IsNot Nothing Then
                    key = activeSystem.SetOutdoorUnit.ModelName(ou.AntiCorrosion)
                ElseIf ou.Master IsNot Nothing Then
                    key = ou.Master.ModelName(ou.AntiCorrosion)
                End If

                If kitList.ContainsKey(key) Then
                    kitList(key).Qty += 1
                Else

                    Dim description As String = resource.GetString("D0001F0221")

                    kitList.Add(key, New KitListItem(key, 1, key, description))
                End If
            Next

            If kitList.Any Then
                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0221"), kitList.Values.ToList)
            End If
        End If

        '*** Kit List : PMV ***
        kitList = New Dictionary(Of String, KitListItem)

        ' Keyed by the master's model name when there is a master, else by the kit's own; without
        ' a master the description is empty.
        For Each kit As PmvKit In activeSystem.PMVKits
            Dim key As String = kit.ModelName
            If kit.Master IsNot Nothing Then
                key = kit.Master.ModelName
            End If

            If kitList.ContainsKey(key) Then
                kitList(key).Qty += 1
            Else
                Dim description As String = If(kit.Master IsNot Nothing, kit.Master.Description, "")

                kitList.Add(key, New KitListItem(key, 1, key, description))
            End If
        Next

        If kitList.Any Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0508"), kitList.Values.ToList)
        End If

        '*** Kit List : Pipes ***
        If activeSystem.Text <> "Ventilators" AndAlso activeSystem.Text <> "ERV" Then

            ' Pipes, left out for systems whose Text is "Ventilators" or "ERV". Rows are keyed by
            ' diameter, which becomes a string key because the dictionary is keyed by String. Qty
            ' adds up tube length and SortValue is the diameter. For example, tubes of 10 and 5
            ' that both carry liquid 6.35 give one 6.35 row with Qty 15.
            kitList = New Dictionary(Of String, KitListItem)

            'O/U Connect Tube
            For Each tube As Tube In activeSystem.OuConnectTubes
                Dim pipes As List(Of Decimal) = New List(Of Decimal)
                pipes.Add(tube.BasePipes.Gaz)
                ' A three-way tube adds its discharge diameter, so it contributes to three
                ' diameter rows instead of two.
                If tube.Type = GlobalModule.TubeTypes._3Way Then
                    pipes.Add(tube.BasePipes.Discharge)
                End If
                pipes.Add(tube.BasePipes.Liquid)

                For Each pipe As Decimal In pipes
                    If kitList.ContainsKey(pipe) Then
                        kitList(pipe).Qty += tube.Length
                    Else
                        Dim size As String = FixedDatas.GetPipeDiameterText(activeSystem.Document, pipe)
                        Dim description As String = FixedDatas.GetPipeDiameterDescription(pipe)

                        kitList.Add(pipe, New KitListItem(pipe, tube.Length, size, description, pipe))
                    End If
                Next
            Next

            'Normal Tube
            For Each tube As Tube In activeSystem.Tubes
                Dim pipes As List(Of Decimal) = New List(Of Decimal)
                pipes.Add(tube.BasePipes.Gaz)
                If tube.Type = GlobalModule.TubeTypes._3Way Then
                    pipes.Add(tube.BasePipes.Discharge)
                End If
                pipes.Add(tube.BasePipes.Liquid)

                For Each pipe As Decimal In pipes
                    If kitList.ContainsKey(pipe) Then
                        kitList(pipe).Qty += tube.Length
                    Else
                        Dim size As String = FixedDatas.GetPipeDiameterText(activeSystem.Document, pipe)
                        Dim description As String = FixedDatas.GetPipeDiameterDescription(pipe)

                        kitList.Add(pipe, New KitListItem(pipe, tube.Length, size, description, pipe))
                    End If
                Next
            Next

            'Vertical Tube
            For Each tube As Tube In activeSystem.VerticalTubes
                Dim pipes As List(Of Decimal) = New List(Of Decimal)
                pipes.Add(tube.BasePipes.Gaz)
                If tube.Type = GlobalModule.TubeTypes._3Way Then
                    pipes.Add(tube.BasePipes.Discharge)
                End If
                pipes.Add(tube.BasePipes.Liquid)

                For Each pipe As Decimal In pipes
                    If kitList.ContainsKey(pipe) Then
                        kitList(pipe).Qty += tube.Length
                    Else
                        Dim size As String = FixedDatas.GetPipeDiameterText(activeSystem.Document, pipe)
                        Dim description As String = FixedDatas.GetPipeDiameterDescription(pipe)

                        kitList.Add(pipe, New KitListItem(pipe, tube.Length, size, description, pipe))
                    End If
                Next
            Next

            'IndoorUnit Dictinct Inner Tube
            For Each iu As IndoorUnit In activeSystem.IndoorUnits
                ' SetDxInnerTubes is called before DxDetailTubes is read, because the loop below
                ' depends on those tube entries. Sizes of 0 or less are skipped.
                iu.SetDxInnerTubes(False)
                For Each tube As IndoorUnit.DxInnerTube In iu.DxDetailTubes.Values
                    Dim pipes As List(Of Decimal) = New List(Of Decimal)
                    If tube.SuctionSize > 0 Then pipes.Add(tube.SuctionSize)
                    If tube.LiquidSize > 0 Then pipes.Add(tube.LiquidSize)
                    If tube.DischargeSize > 0 Then pipes.Add(tube.DischargeSize)

                    For Each pipe As Decimal In pipes
                        If kitList.ContainsKey(pipe) Then
                            kitList(pipe).Qty += tube.Length
                        Else
                            Dim size As String = FixedDatas.GetPipeDiameterText(activeSystem.Document, pipe)
                            Dim description As String = FixedDatas.GetPipeDiameterDescription(pipe)

                            kitList.Add(pipe, New KitListItem(pipe, tube.Length, size, description, pipe))
                        End If
                    Next
                Next

                'Flexair Branch
                For Each tube As IndoorUnit.FlexAirTube In iu.FlexAirInnerTubes.Values
                    ' Flex Air inner tubes add only suction and liquid sizes; they have no
                    ' discharge size.
                    Dim pipes As List(Of Decimal) = New List(Of Decimal)
                    If tube.SuctionSize > 0 Then pipes.Add(tube.SuctionSize)
                    If tube.LiquidSize > 0 Then pipes.Add(tube.LiquidSize)

                    For Each pipe As Decimal In pipes
                        If kitList.ContainsKey(pipe) Then
                            kitList(pipe).Qty += tube.Length
                        Else
                            Dim size As String = FixedDatas.GetPipeDiameterText(activeSystem.Document, pipe)
                            Dim description As String = FixedDatas.GetPipeDiameterDescription(pipe)

                            kitList.Add(pipe, New KitListItem(pipe, tube.Length, size, description, pipe))
                        End If
                    Next
                Next
            Next

            If kitList.Any Then

                ' Lengths are summed in the base unit and converted once per diameter, by
                ' formatting to unit text and parsing it back, so each total is rounded only once.
                For Each item As KitListItem In kitList.Values
                    item.Qty = Decimal.Parse(unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, item.Qty))
                Next

                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0001F0509"), kitList.Values.ToList)
            End If

            '*** Kit List : Refrigerant ***
            kitList = New Dictionary(Of String, KitListItem)

            ' The additional charge is converted to the weight unit for display. If the
            ' refrigerant type is not found, the model stays empty and the description stays
            ' "Refrigerant".
            Dim totalRefrigerant As Decimal = Decimal.Parse(unitSetting.BaseUnitToUnitText(PhysicalUnitType.Weight, activeSystem.AdditionalChargeAmount))
            Dim refKey As String = String.Empty
            Dim refDescription As String = "Refrigerant"

            Dim refType As RefrigerantTypeKeys = activeSystem.RefrigerantTypeROM

            If FixedDatas.Region_ModelEnums.ContainsKey(refType) Then

                refKey = FixedDatas.Region_ModelEnums.Item(refType).SystemModelShort
                refDescription = FixedDatas.Region_ModelEnums.Item(refType).SystemModelFull

            End If

            ' A single row is stored under a fixed empty key, so this category always has exactly
            ' one item.
            kitList.Add("", New KitListItem(refKey, totalRefrigerant, refKey, refDescription))

            If kitList.Any Then
                kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0050F0015"), kitList.Values.ToList)
            End If
        End If

        '*** Kit List : Acsessories for Control Items ***
        Dim IsSecondRC As Boolean = False
        ' IsSecondRC is declared outside the unit loop, so its state carries over from one indoor
        ' unit to the next for the wireless sender rule below.
        kitList = New Dictionary(Of String, KitListItem)
        For Each iu As IndoorUnit In indoorShaped
            If (iu.RemoteControllers IsNot Nothing) Then

                Dim isFound As Boolean = False
                Dim isDxKitRC As Boolean = False
                ' Two exclusions, each applied at most once per unit. When the master includes no
                ' controller, the first controller found in the LC list is skipped for a
                ' non-follower unit. The controller the master includes is skipped unless the
                ' system is custom and the unit is a follower. Every other controller is counted.
                For Each rc As FixedRemoteController In iu.RemoteControllers
                    If Not isFound Then
                        If iu.Master(False)?.IncludeRemoteController Is Nothing Then
                            If addedBKitList IsNot Nothing AndAlso addedBKitList.Contains(rc) Then
                                If iu.GroupControl <> GlobalModule.GroupControlStats.Follwer Then
                                    isFound = True
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    '16.10.26 dx is always display remotecontrollers, wireless as wired
                    If Not isDxKitRC Then
                        If rc Is iu.Master(False)?.IncludeRemoteController Then
                            If Not activeSystem.IsCustom OrElse iu.GroupControl <> GlobalModule.GroupControlStats.Follwer Then
                                isDxKitRC = True
                                Continue For
                            End If
                        End If
                    End If
                    Dim key As String = rc.ModelNumber & ":" & rc.Name

                    If (kitList.ContainsKey(key)) Then
                        kitList.Item(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, rc.ModelNumber, rc.Name))
                    End If
                Next

                ' A wireless sender not in the LC list is counted for every unit. One that is in
                ' the LC list is counted only once IsSecondRC is set. The first non-follower only
                ' sets the flag, while a follower sets it and is counted; so a leader followed by
                ' a follower gives Qty 1.
                If iu.WirelessSender IsNot Nothing Then
                    If Not addedBKitList.Contains(iu.WirelessSender) Then
                        Dim key As String = iu.WirelessSender.ModelNumber & ":" & iu.WirelessSender.Name

                        If (kitList.ContainsKey(key)) Then
                            kitList.Item(key).Qty += 1
                        Else
                            kitList.Add(key, New KitListItem(key, 1, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name))
                        End If

                    Else
                        '2017/06/07 wireless reciver is display ignored follower condition. only add once
                        If iu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                            IsSecondRC = True
                        End If
                        If IsSecondRC Then
                            Dim key As String = iu.WirelessSender.ModelNumber & ":" & iu.WirelessSender.Name

                            If (kitList.ContainsKey(key)) Then
                                kitList.Item(key).Qty += 1
                            Else
                                kitList.Add(key, New KitListItem(key, 1, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name))
                            End If
                        Else
                            IsSecondRC = True
                        End If

                    End If
                End If

                ' Schedule timers are counted once for each unit that has one.
                If iu.ScheduleTimer IsNot Nothing Then

                    Dim key As String = iu.ScheduleTimer.ModelNumber & ":" & iu.ScheduleTimer.Name

                    If (kitList.ContainsKey(key)) Then
                        kitList.Item(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, iu.ScheduleTimer.ModelNumber, iu.ScheduleTimer.Name))
                    End If

                End If
            End If

            ' For Flex Air stand units, the first and second remote controllers of each inner unit
            ' are counted. This happens even when the unit's RemoteControllers is Nothing.
            If iu.IsFlexAirStand Then
                For Each flexAirUnit As IndoorUnit.FlexAirUnit In iu.FlexAirUnits.Values
                    Dim rcs As List(Of FixedRemoteController) = New List(Of FixedRemoteController)
                    If flexAirUnit.Remocon1st IsNot Nothing Then
                        rcs.Add(flexAirUnit.Remocon1st)
                    End If
                    If flexAirUnit.Remocon2nd IsNot Nothing Then
                        rcs.Add(flexAirUnit.Remocon2nd)
                    End If

                    For Each rc As FixedRemoteController In rcs
                        Dim key As String = rc.ModelNumber & ":" & rc.Name

                        If (kitList.ContainsKey(key)) Then
                            kitList.Item(key).Qty += 1
                        Else
                            kitList.Add(key, New KitListItem(key, 1, rc.ModelNumber, rc.Name))
                        End If
                    Next
                Next
            End If
        Next

        ' Ventilator controllers and schedule timers are counted with no exclusions and go into
        ' the same dictionary as the indoor unit controllers.
        For Each vent As Ventilator In ventilatorShaped
            If (vent.RemoteControllers IsNot Nothing) Then
                For Each rc As FixedRemoteController In vent.RemoteControllers
                    Dim key As String = rc.ModelNumber & ":" & rc.Name
                    If (kitList.ContainsKey(key)) Then
                        kitList.Item(key).Qty += 1
                    Else
                        kitList.Add(key, New KitListItem(key, 1, rc.ModelNumber, rc.Name))
                    End If
                Next
            End If

            If (vent.ScheduleTimer IsNot Nothing) Then
                Dim key As String = vent.ScheduleTimer.ModelNumber & ":" & vent.ScheduleTimer.Name
                If (kitList.ContainsKey(key)) Then
                    kitList.Item(key).Qty += 1
                Else
                    kitList.Add(key, New KitListItem(key, 1, vent.ScheduleTimer.ModelNumber, vent.ScheduleTimer.Name))
                End If
            End If
        Next

        If (kitList.Any) Then
            kitLists.Add(resource.GetString("D0020F0007") & resource.GetString("D0045F0015"), kitList.Values.ToList)
        End If

        ' Categories are stored in build order, but RefreshSystemInformation reorders them by
        ' name, so this order is not what the grid shows.
        Return kitLists
    End Function
End Class
