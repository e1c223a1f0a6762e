' Fills a C1FlexGrid with the accessory and option parts that belong to the equipment object
' stored in a drawing shape's Tag. RefreshSystemInformation sets the grid up once, using the
' grid's own Tag as the marker, then clears old rows and merges and picks column captions by
' whether the shape holds an OutdoorUnit. It then writes the groups returned by getSources and
' getOptSources. Both functions return a dictionary that maps a localized heading to a list of
' AccessoryItem, and they return an empty dictionary when the shape is Nothing. Each group becomes
' a gray, merged heading row followed by white item rows, addressed through the ColKeys column
' indices.
Imports System.Collections.Generic
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

''' <summary>
''' Every method is Shared and the class holds only constants, so all display state lives in the
''' target grid that is passed in.
''' </summary>
Public Class AccessoriesCreator

    Private Const COLUMN_QTY As String = "Qty"
    Private Const COLUMN_MODEL_NO As String = "Model No"
    Private Const COLUMN_DESCRIPTION As String = "Description"

    ''' <summary>
    ''' Data for one item row; Qty is writable so that repeated entries with the same key can be
    ''' counted up in place while model number and description stay fixed.
    ''' </summary>
    Private Class AccessoryItem

        Public Sub New(qty As Decimal, modelNo As String, description As String)
            Me.Qty = qty
            _ModelNo = modelNo
            _Description = description
        End Sub

        ''' <summary>
        ''' A value of 0 is what getOptSources gives its items, and RefreshSystemInformation shows a
        ''' blank quantity cell for 0 in the option groups.
        ''' </summary>
        Public Property Qty As Decimal
        Public ReadOnly Property ModelNo As String
        Public ReadOnly Property Description As String

    End Class

    ''' <summary>
    ''' activeSystem must not be Nothing because its Text is read. sp may be Nothing: the
    ''' non-outdoor captions are used and both source functions return no groups, so only the header
    ''' row remains.
    ''' </summary>
    Public Shared Sub RefreshSystemInformation(activeSystem As TubingSystem, ByRef target As C1.Win.C1FlexGrid.C1FlexGrid, sp As SdoShape)

        ' These defaults apply only on the first call for a grid. Later calls read back the
        ' current widths, which may have been resized by the user, and restore them after
        ' clearing, so manual resizing survives a refresh.
        Dim wQty As Integer = 60
        Dim wPart As Integer = 60
        Dim wDesc As Integer = 60

        Dim initialized As Boolean = False

        ' An empty Tag marks a grid that has not been configured. Writing a non-empty Tag makes
        ' this block run once per grid instance, and initialized records that this call did the
        ' setup so the Part No width is recalculated at the end.
        If String.IsNullOrEmpty(target.Tag) Then

            initialized = True

            target.Tag = "Initialized"


            ' Column 0 is the fixed tree and glyph column and stays at a set width; the three data
            ' columns may be resized.
            target.Cols(0).AllowResizing = False
            target.Cols(1).AllowResizing = True
            target.Cols(2).AllowResizing = True
            target.Cols(3).AllowResizing = True

            target.Cols(0).Width = 30
            target.Cols(1).Width = 60

            'Caption Settings.
            For Each col As C1.Win.C1FlexGrid.Column In target.Cols
                ' Each column gets its own named style ("col0", "col1", ...) applied only to its
                ' header cell in row 0.
                Dim colName As String = "col" & col.Index
                Dim headerStyle As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add(colName)
                headerStyle.BackColor = System.Drawing.SystemColors.ScrollBar
                headerStyle.Border.Color = System.Drawing.SystemColors.ControlDark
                target.SetCellStyle(0, col.Index, headerStyle)
            Next

            ' With Custom merging, only ranges added to MergedRanges are joined; that is how the
            ' group headings and repeated descriptions are merged below.
            target.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

            ' The tree lives in column 0 and its glyphs in row 0, so each row inserted with
            ' InsertNode becomes a level-0 node that can collapse the item rows under it.
            target.Tree.Column = 0
            target.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols
            target.Rows.GlyphRow = 0

            target.Cols.Fixed = 1
            target.Cols.Count = 4

            target.ExtendLastCol = True
            target.Rows.Count = 2

            target.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            HighDpiInitialize.InitFlexGrid(target)

        Else
            wQty = target.Cols(1).Width
            wPart = target.Cols(2).Width
            wDesc = target.Cols(3).Width
        End If

        ' Rows 1 onward across columns 0 to 3 are cleared of data and styles before the count
        ' drops to the header row alone. Merges from the previous refresh are removed so they
        ' cannot span the new rows.
        If target.Rows.Count > 1 Then
            target.Clear(C1.Win.C1FlexGrid.ClearFlags.All, target.GetCellRange(1, 0, target.Rows.Count - 1, 3))
        End If
        target.MergedRanges.Clear()   'Undo MergeCells.
        target.Rows.Count = 1  ' clear all rows.
        ' Widths are reapplied after clearing, using the defaults or the values read back earlier.
        target.Cols(1).Width = wQty
        target.Cols(2).Width = wPart
        target.Cols(3).Width = wDesc

        Dim resUtil As ResourceUtility = ResourceUtility.GetInstance()

        ' Outdoor units get a different caption set from every other equipment type, including
        ' when sp is Nothing.
        If sp IsNot Nothing AndAlso TypeOf sp.Tag Is OutdoorUnit Then

            ' For OutdoorUnit
            target.Cols(1).Caption = resUtil.GetString("D0001F1140")  ' Model No.
            target.Cols(2).Caption = resUtil.GetString("D0001F1139")  ' Unit No.
            target.Cols(3).Caption = resUtil.GetString("D0001F1138")  ' Total

        Else

            ' For Indoor Unit, Fix Indoor Unit, Flow Selector, Shut off Valve.
            target.Cols(1).Caption = resUtil.GetString("D0019F0023")  'Q'ty
            target.Cols(2).Caption = resUtil.GetString("D0001F0332")  'Part.No
            target.Cols(3).Caption = resUtil.GetString("D0001F0309")  'Description

        End If

        Dim row As Integer

        ' When the active system's Text equals "Central Controls", nothing more is written and the
        ' grid keeps only its header row.
        If activeSystem.Text <> "Central Controls" Then

            ' The same named style is fetched or added on every refresh and is shared by all item
            ' rows written below.
            Dim ellipsisStyle As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add("Ellipsis")
            ellipsisStyle.Trimming = StringTrimming.EllipsisCharacter

            'Set initial row index for display
            row = 1

            ' Groups are written in order of their heading key text.
            Dim itemCatSources = getSources(sp)
            Dim acList = From item In itemCatSources Order By item.Key

            target.MergedRanges.Clear()

            For Each c In acList

                ' Heading row: the key is written into all three data cells and the cells are
                ' merged across columns 1 to 3, so one heading spans the row; its gray back color
                ' sets it apart from the white item rows.
                target.Rows.InsertNode(row, 0)
                target.Rows(row).Item(ColKeys.Qty) = c.Key
                target.Rows(row).Item(ColKeys.ModelNo) = c.Key
                target.Rows(row).Item(ColKeys.Description) = c.Key
                DirectCast(target.Rows(row), C1.Win.C1FlexGrid.RowCol).StyleNew.BackColor = Color.LightGray

                Dim mergeRange As C1.Win.C1FlexGrid.CellRange = target.GetCellRange(row, 1, row, 3)
                target.MergedRanges.Add(mergeRange)

                row += 1

                ' If outdoor, don't sort by part number.
                If TypeOf sp.Tag Is OutdoorUnit Then

                    ' Outdoor items keep the order getSources produced, which follows the
                    ' enumeration of the unit's options. rowStart and row bound this group's item
                    ' rows for the merge pass that follows.
                    Dim rowStart As Integer = row
                    Dim rowCount As Integer = 0

                    For Each item In c.Value

                        Dim newRow As C1.Win.C1FlexGrid.Row = target.Rows.Add

                        DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style = ellipsisStyle

                        DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style.BackColor = Color.White

                        newRow.Item(ColKeys.Qty) = item.Qty
                        newRow.Item(ColKeys.ModelNo) = item.ModelNo
                        newRow.Item(ColKeys.Description) = item.Description

                        row += 1
                        rowCount += 1
                    Next

                    ' rowCountForSameCells is the length of the current run of equal descriptions
                    ' ending at row i. Example: items at rows 5 to 8 described A, A, A, B give row
                    ' = 9; at i = 7 the run of 3 breaks, so rows 5 to 7 are merged in column 3.
                    ' Described B, A, A, A instead, the run reaches i = row - 2 = 7 with count 3
                    ' and rows 6 to 8 are merged. With fewer than two items the loop does not run.
                    Dim rowCountForSameCells As Integer = 1
                    For i As Integer = rowStart To row - 2

                        Dim curItemName As String = target.Rows(i).Item(ColKeys.Description)
                        Dim nextItemName As String = target.Rows(i + 1).Item(ColKeys.Description)

                        If curItemName = nextItemName Then
                            rowCountForSameCells += 1
                            If i = row - 2 Then
                                Dim mergeRangeFromRow As Integer = i - (rowCountForSameCells - 2)
                                Dim mergeRangeToRow As Integer = i + 1

                                ' Merge cells for same accessories.
                                mergeRange = target.GetCellRange(mergeRangeFromRow, 3, mergeRangeToRow, 3)

                                target.MergedRanges.Add(mergeRange)

                            End If
                        Else
                            If rowCountForSameCells >= 2 Then
                                Dim mergeRangeFromRow As Integer = i - (rowCountForSameCells - 1)
                                Dim mergeRangeToRow As Integer = i

                                ' Merge cells for same accessories.
                                mergeRange = target.GetCellRange(mergeRangeFromRow, 3, mergeRangeToRow, 3)

                                target.MergedRanges.Add(mergeRange)

                            End If
                            ' Initialize count.
                            rowCountForSameCells = 1

                        End If

                    Next

                Else
                    ' Items of non-outdoor equipment are listed by model number within each group.
                    For Each item In From it In c.Value Order By it.ModelNo

                        Dim newRow As C1.Win.C1FlexGrid.Row = target.Rows.Add
                        DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style = ellipsisStyle

                        DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style.BackColor = Color.White

                        newRow.Item(ColKeys.Qty) = item.Qty
                        newRow.Item(ColKeys.ModelNo) = item.ModelNo
                        newRow.Item(ColKeys.Description) = item.Description

                        row += 1

                    Next

                End If


            Next

            ' Option groups follow after all accessory groups, using the same heading layout.
            Dim itemCatOptSources = getOptSources(sp)

            For Each c In itemCatOptSources

                target.Rows.InsertNode(row, 0)
                target.Rows(row).Item(ColKeys.Qty) = c.Key
                target.Rows(row).Item(ColKeys.ModelNo) = c.Key
                target.Rows(row).Item(ColKeys.Description) = c.Key
                DirectCast(target.Rows(row), C1.Win.C1FlexGrid.RowCol).StyleNew.BackColor = Color.LightGray

                Dim mergeRange As C1.Win.C1FlexGrid.CellRange = target.GetCellRange(row, 1, row, 3)
                target.MergedRanges.Add(mergeRange)


                row += 1

                For Each item In From it In c.Value Order By it.ModelNo

                    Dim newRow As C1.Win.C1FlexGrid.Row = target.Rows.Add
                    DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style = ellipsisStyle

                    DirectCast(newRow, C1.Win.C1FlexGrid.RowCol).Style.BackColor = Color.White

                    ' A zero quantity is shown as an empty cell rather than "0"; getOptSources
                    ' always builds its items with 0.
                    If item.Qty = 0 Then
                        newRow.Item(ColKeys.Qty) = Nothing
                    Else
                        newRow.Item(ColKeys.Qty) = item.Qty
                    End If

                    newRow.Item(ColKeys.ModelNo) = item.ModelNo

                    ' The model number cell is merged with the description column, so the model
                    ' number text spans both; no description is written for option rows.
                    mergeRange = target.GetCellRange(row, 2, row, 3)

                    target.MergedRanges.Add(mergeRange)

                    row += 1

                Next
            Next

            ' row is the index after the last row written, so this makes the row count match the
            ' rows filled.
            target.Rows.Count = row

            ' Every row, including the header, gets its own named style ("row0", "row1", ...) on
            ' its column 0 cell, so the tree column looks like a header.
            For Each r As C1.Win.C1FlexGrid.Row In target.Rows
                Dim rowName As String = "row" & r.Index
                Dim headerStyle As C1.Win.C1FlexGrid.CellStyle = target.Styles.Add(rowName)
                headerStyle.BackColor = System.Drawing.SystemColors.ScrollBar
                headerStyle.Border.Color = System.Drawing.SystemColors.ControlDark
                target.SetCellStyle(r.Index, 0, headerStyle)
            Next

            'Revise Part.No column width Only Accessory table initializing.
            If initialized Then
                ' Only on the first refresh is the Part No column given half the space left by the
                ' other two data columns. Example: a client width of 400 with Qty 60 and
                ' Description 60 gives (400 - 120) * 0.5 = 140.
                target.Cols(2).Width = CInt((target.ClientSize.Width - (target.Cols(1).Width + target.Cols(3).Width)) * 0.5)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds at most two groups, each keyed by a common parent caption joined to a category
    ''' caption. The first holds accessories outside categories 4 and 12, or outdoor options; the
    ''' second holds categories 4 and 12 plus flow selector, shutoff valve and leak detector
    ''' interface items. A group with no items is not added.
    ''' </summary>
    Private Shared Function getSources(sp As SdoShape) As Dictionary(Of String, List(Of AccessoryItem))

        getSources = New Dictionary(Of String, List(Of AccessoryItem))

        If sp IsNot Nothing Then

            Dim resUtil As ResourceUtility = ResourceUtility.GetInstance()

            Dim accParentKey As String = resUtil.GetString("D0001F1142")
            Dim accKey As String = resUtil.GetString("D0001F1143")

            Dim accDict As New Dictionary(Of String, AccessoryItem)
            Select Case True
                Case TypeOf sp.Tag Is IndoorUnit

                    Dim indoor As IndoorUnit = DirectCast(sp.Tag, IndoorUnit)
                    For Each opt In From item In indoor.Accessories Where item.CategoryKey <> 4 AndAlso
                        item.CategoryKey <> 12

                        ' Items are merged on a "ModelNumber:Name" key, so three accessories with
                        ' the same model number and name become one row with Qty 3.
                        Dim key As String = opt.ModelNumber & ":" & opt.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, opt.ModelNumber, opt.Name))
                        End If
                    Next

                Case TypeOf sp.Tag Is OutdoorUnit

                    Dim outdoor As OutdoorUnit = DirectCast(sp.Tag, OutdoorUnit)
                    ' Outdoor entries are keyed by a running counter instead of model and name, so
                    ' identical parts stay as separate rows. The counter also keeps Add from
                    ' meeting a duplicate key.
                    Dim i As Integer = 0
                    For Each kvp As KeyValuePair(Of FixedOutdoorUnit_Option2, System.Collections.Generic.Dictionary(Of Integer, Integer)) In outdoor.Options  ' 選択されたＯＰ

                        Dim Category As Integer = kvp.Key.Category
                        ' For each set item of a selected option, ItemKey looks up the part in
                        ' FixedDatas. The quantity comes from the option's own Integer dictionary,
                        ' and set items missing from that dictionary are skipped.
                        For j As Integer = 0 To kvp.Key.SetItemCount - 1
                            '' 新アサインに合わせて選択されたOPに応じて、セット品（部品）を選択する.
                            Dim ItemKey As Integer = kvp.Key.ItemKey(j)
                            Dim Opt As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(ItemKey)

                            'セット品の数を取得する(1の場合と2の場合がある)
                            If kvp.Value.ContainsKey(ItemKey) Then
                                Dim optQty As Integer = kvp.Value(ItemKey)
                                ' A part is listed if it was found and is either not hidden or has
                                ' a quantity above zero; a hidden part with quantity 0 is left
                                ' out.
                                If Opt IsNot Nothing AndAlso ((Not Opt.HideFlag) OrElse optQty > 0) Then
                                    accDict.Add(i.ToString(), New AccessoryItem(optQty, Opt.ModelNumber, Opt.Name))
                                    i += 1
                                End If
                            End If
                        Next
                    Next
                    ' The outdoor group uses its own category caption, replaced here before the
                    ' group key is built.
                    accKey = resUtil.GetString("D0001F1145")

                Case TypeOf sp.Tag Is Ventilator

                    Dim indoor As Ventilator = DirectCast(sp.Tag, Ventilator)
                    For Each opt In From item In indoor.Accessories Where item.CategoryKey <> 4 AndAlso
                        item.CategoryKey <> 12

                        Dim key As String = opt.ModelNumber & ":" & opt.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, opt.ModelNumber, opt.Name))
                        End If
                    Next

                Case Else

            End Select

            If accDict.Any Then

                getSources.Add(accParentKey & accKey, accDict.Values.ToList)

            End If

            ' 別カテゴリの追加

            accDict = New Dictionary(Of String, AccessoryItem)
            ' A fresh dictionary starts the second group, so counts from the first group do not
            ' carry over. Outdoor units have no case here and therefore never produce a second
            ' group.
            accKey = resUtil.GetString("D0001F1144")

            Select Case True
                Case TypeOf sp.Tag Is IndoorUnit

                    Dim indoor As IndoorUnit = DirectCast(sp.Tag, IndoorUnit)
                    ' Items in categories 4 and 12 for which IsJpCustomAccPanel returns True for
                    ' the unit's tubing system are skipped.
                    For Each opt In From item In indoor.Accessories Where item.CategoryKey = 4 OrElse
                        item.CategoryKey = 12
                        ' RC品は、アクセサリシートでは何処で選択したｶｽﾀﾑﾊﾟﾈﾙを表示する

                        If Not opt.IsJpCustomAccPanel(indoor.TubingSystem) Then
                            Dim key As String = opt.ModelNumber & ":" & opt.Name
                            If accDict.ContainsKey(key) Then
                                accDict(key).Qty += 1D
                            Else
                                accDict.Add(key, New AccessoryItem(1D, opt.ModelNumber, opt.Name))
                            End If
                        End If

                    Next

                Case TypeOf sp.Tag Is Ventilator

                    Dim indoor As Ventilator = DirectCast(sp.Tag, Ventilator)
                    For Each opt In From item In indoor.Accessories Where item.CategoryKey = 4 OrElse
                        item.CategoryKey = 12

                        Dim key As String = opt.ModelNumber & ":" & opt.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, opt.ModelNumber, opt.Name))
                        End If

                    Next

                Case TypeOf sp.Tag Is FlowSelector

                    Dim flow As FlowSelector = DirectCast(sp.Tag, FlowSelector)

                    For Each fss In flow.Options
                        Dim key As String = fss.ModelNumber & ":" & fss.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, fss.ModelNumber, fss.Name))
                        End If
                    Next
                    ' Leak detectors share the dictionary with the options, so an entry with the
                    ' same model number and name as an option adds to that option's count.
                    For Each ld In flow.LeakDetectors
                        Dim key As String = ld.ModelNumber & ":" & ld.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, ld.ModelNumber, ld.Name))
                        End If
                    Next

                Case TypeOf sp.Tag Is ShutoffValve

                    Dim solenoidValve As ShutoffValve = DirectCast(sp.Tag, ShutoffValve)

                    For Each ssov In solenoidValve.Options
                        Dim key As String = ssov.ModelNumber & ":" & ssov.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, ssov.ModelNumber, ssov.Name))
                        End If
                    Next
                    For Each ld In solenoidValve.LeakDetectors
                        Dim key As String = ld.ModelNumber & ":" & ld.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, ld.ModelNumber, ld.Name))
                        End If
                    Next

                Case TypeOf sp.Tag Is LeakDetectorIF

                    Dim lw As LeakDetectorIF = DirectCast(sp.Tag, LeakDetectorIF)

                    ' Display leak detector items.
                    If lw.HasLeakDetector Then
                        ' The master's leak detector is counted once, only when HasLeakDetector is
                        ' True, and merges with any option that has the same key.
                        Dim masterItem As String = lw.Master.LeakDetector.ModelNumber & ":" & lw.Master.LeakDetector.Name
                        If accDict.ContainsKey(masterItem) Then
                            accDict(masterItem).Qty += 1D
                        Else
                            accDict.Add(masterItem, New AccessoryItem(1D, lw.Master.LeakDetector.ModelNumber, lw.Master.LeakDetector.Name))
                        End If
                    End If

                    For Each opt In lw.Options
                        Dim key As String = opt.ModelNumber & ":" & opt.Name
                        If accDict.ContainsKey(key) Then
                            accDict(key).Qty += 1D
                        Else
                            accDict.Add(key, New AccessoryItem(1D, opt.ModelNumber, opt.Name))
                        End If
                    Next

                Case Else

            End Select

            If accDict.Any Then

                getSources.Add(accParentKey & accKey, accDict.Values.ToList)

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns at most one group, keyed by a localized caption, holding a single item when the
    ''' equipment's RoomWithin710mofLD flag is set. The item uses the w710noDict resource string as
    ''' its model number, an empty description and Qty 0.
    ''' </summary>
    Private Shared Function getOptSources(sp As SdoShape) As Dictionary(Of String, List(Of AccessoryItem))

        getOptSources = New Dictionary(Of String, List(Of AccessoryItem))

        Dim resUtil As ResourceUtility = ResourceUtility.GetInstance()

        Dim modelNo As String = resUtil.GetString("D0020F0059")

        Dim optDict As New Dictionary(Of String, AccessoryItem)

        Dim w710noDict As String = resUtil.GetString("D0084F0005")

        If sp IsNot Nothing Then

            ' FC品は追加する
            ' 710 mm Wireless-wired signal converter を表示するものを判断する
            Select Case True
                Case TypeOf sp.Tag Is IndoorUnit

                    Dim indoor As IndoorUnit = DirectCast(sp.Tag, IndoorUnit)
                    ' Each supported type adds the item under the same key, and only one case
                    ' runs, so Add cannot meet a duplicate.
                    If indoor.RoomWithin710mofLD Then
                        optDict.Add(w710noDict, New AccessoryItem(0D, w710noDict, ""))
                    End If

                Case TypeOf sp.Tag Is FlowSelector

                    Dim flow As FlowSelector = DirectCast(sp.Tag, FlowSelector)
                    If flow.RoomWithin710mofLD Then
                        optDict.Add(w710noDict, New AccessoryItem(0D, w710noDict, ""))
                    End If

                Case TypeOf sp.Tag Is ShutoffValve

                    Dim solenoidValve As ShutoffValve = DirectCast(sp.Tag, ShutoffValve)
                    If solenoidValve.RoomWithin710mofLD Then
                        optDict.Add(w710noDict, New AccessoryItem(0D, w710noDict, ""))
                    End If

                Case Else

            End Select

            If optDict.Any Then

                getOptSources.Add(modelNo, optDict.Values.ToList)

            End If

        End If

    End Function

    ''' <summary>
    ''' Values start at 1 so that Qty, ModelNo and Description address grid columns 1, 2 and 3,
    ''' leaving column 0 for the tree.
    ''' </summary>
    Private Enum ColKeys
        Qty = 1
        ModelNo
        Description
    End Enum

End Class
