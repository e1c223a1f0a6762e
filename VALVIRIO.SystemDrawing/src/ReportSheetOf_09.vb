' Builds the system-drawing report sheet for one tubing system: each floor's piping drawing is
' rendered as one or more page images, split wherever page-break markers sit on tubes, and each
' image is written onto its own sheet page together with a legend. UpdateSheet sizes the sheet and
' gathers legend data through GetLegendValue, then updateFloors renders each floor through
' GetImages and GetPage, which lazily fills a per-floor page cache via GetAllPages, SplitPageBreak
' and SplitShapeKeys. The legend position chosen for each (floor key, page index) pair is stored
' in _LegendPos, so GetPage and GetLegendAreas can lay out drawn pages the same way later. Legend
' blocks are written either as sheet cells, whose bold and colored styling is collected and
' applied at the end by SetStyleCell, or as shapes on a drawing page. GetAllPages changes layer
' visibility, branch names and capacity display flags on the shared model while rendering, and
' restores them in Finally blocks.
Option Strict Off

Imports VALVIRIO.SystemDrawing.Model

Imports ExcelCreator6


Public Class ReportSheetOf_09 : Inherits ReportSheet

    ''' <summary>
    ''' Cell keys resolved against the sheet template through GetRow and GetCol. Legend keys are
    ''' used as they are for the Left layout; GetCol adds _UnderCkey for the Under layout, so
    ''' SysInfoItem 1101 is looked up as 1201 there.
    ''' </summary>
    Private Enum Ckey
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        SysInfoItem = 1101
        SysInfoValue = 1102
        SysInfoEnd = 1109
        OIUnitItem1 = 1111
        OIUnitItem2 = 1112
        OIUnitCool = 1113
        OIUnitHeat = 1114
        OIUnitEnd = 1119
        PipeItem = 1121
        PipeEnd = 1129
        BranchesName = 1131
        BranchesModel = 1132
        BranchesQty = 1133
        BranchesEnd = 1139

        Floor = 1005
        Elevation = 1006
    End Enum
    ''' <summary>
    ''' Keys of the title cells filled in UpdateSheet; Title10001 and Title10002 are written only
    ''' when their mode or region conditions hold.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
        Title10002 = 10002
    End Enum
    ''' <summary>
    ''' Where a page's legend goes: Left beside the image, Under below it, NewPage on a separate
    ''' final page, and None when legends are hidden or the sheet is not in output mode.
    ''' </summary>
    Private Enum LPos
        Left
        Under
        NewPage
        None
    End Enum
    ''' <summary>
    ''' Legend block of label and value rows; the Add overload without a color uses black, which the
    ''' writers treat as needing no explicit color.
    ''' </summary>
    Public Structure SysInfos
        Public Title As String
        Public Items As List(Of SysInfoItems)

        Public Sub New(title As String)
            Me.Title = title
            Me.Items = New List(Of SysInfoItems)
        End Sub

        Public Sub Add(item As String, value As String)
            Items.Add(New SysInfoItems(item, value, Color.Black))
        End Sub

        Public Sub Add(item As String, value As String, color As Color)
            Items.Add(New SysInfoItems(item, value, color))
        End Sub
    End Structure
    Public Structure SysInfoItems
        Public Item As String
        Public Value As String
        Public Color As Color

        Public Sub New(item As String, value As String, color As Color)
            Me.Item = item
            Me.Value = value
            Me.Color = color
        End Sub
    End Structure
    ''' <summary>
    ''' Unit legend. Entries added with an image also get fixed cool and heat captions, which the
    ''' writers draw in blue and red; text-only entries leave those captions empty.
    ''' </summary>
    Public Structure OILegends
        Public Title As String
        Public Items As List(Of OILegendItems)

        Public Sub New(title As String)
            Me.Title = title
            Me.Items = New List(Of OILegendItems)
        End Sub

        Public Sub Add(item As String)
            Items.Add(New OILegendItems(item, Color.Black, Nothing, "", ""))
        End Sub

        Public Sub Add(item As String, color As Color)
            Items.Add(New OILegendItems(item, color, Nothing, "", ""))
        End Sub

        Public Sub Add(item As String, image As Image)
            Items.Add(New OILegendItems(item, Color.Black, image, "Tot./Sens./", "Heat."))
        End Sub
    End Structure
    Public Structure OILegendItems
        Public Item As String
        Public Color As Color
        Public Image As Image
        Public Cool As String
        Public Heat As String

        Public Sub New(item As String, color As Color, image As Image, cool As String, heat As String)
            Me.Item = item
            Me.Color = color
            Me.Image = image
            Me.Cool = cool
            Me.Heat = heat
        End Sub
    End Structure
    ''' <summary>
    ''' Piping legend: a title and plain text lines, written one per row.
    ''' </summary>
    Public Structure PLegends
        Public Title As String
        Public Items As List(Of String)

        Public Sub New(title As String)
            Me.Title = title
            Me.Items = New List(Of String)
        End Sub

        Public Sub Add(item As String)
            Items.Add(item)
        End Sub
    End Structure
    ''' <summary>
    ''' Counts fittings per model name. When IsHasName is set, each new model gets the next letter
    ''' mark in first-seen order, and GetMark later prefixes that mark to branch names on the
    ''' drawing.
    ''' </summary>
    Public Structure BLegends
        Public Title As String
        Public Items As Dictionary(Of String, BLegendItems)
        Public IsHasName As Boolean

        Public Sub New(title As String, isHasName As Boolean)
            Me.Title = title
            Me.Items = New Dictionary(Of String, BLegendItems)
            Me.IsHasName = isHasName
        End Sub

        Public Sub Add(model As String)
            ' BLegendItems is a value type, so the stored entry is copied out, incremented and
            ' written back; raising only the local copy would leave the stored count unchanged.
            Dim item As New BLegendItems
            If Items.ContainsKey(model) Then
                item = Items(model)
                item.Qty += 1
                Items(model) = item
            Else
                If IsHasName Then
                    ' The mark index is the count before insertion: the first model gets index 0
                    ' ("a") and the third gets index 2 ("c").
                    item.Name = ToAlphabet(Items.Count)
                End If
                item.Qty = 1
                Items.Add(model, item)
            End If
        End Sub
        ''' <summary>
        ''' Index 0 gives "a", 25 gives "z" and 26 gives "aa".
        ''' </summary>
        Private Function ToAlphabet(index As Integer) As String
            ' Bijective base 26: each pass takes the last letter from index Mod 26, then index \
            ' 26 - 1 moves to the next place. Tracing 27: 27 Mod 26 = 1 gives "b" and 27 \ 26 - 1
            ' = 0; then 0 gives "a" and the index becomes -1, so the loop stops with "ab".
            Dim word As String = "abcdefghijklmnopqrstuvwxyz"
            Dim value As String = String.Empty
            Dim p As Integer = 0
            Do
                p = index Mod 26
                value = word(p) & value
                index = index \ 26 - 1
            Loop While 0 <= index
            Return value
        End Function
        ''' <summary>
        ''' Returns an empty string for a model that was never added.
        ''' </summary>
        Public Function GetMark(model As String) As String
            Dim value As String = ""
            If Items.ContainsKey(model) Then
                value = Items(model).Name
            End If
            Return value
        End Function
    End Structure
    ''' <summary>
    ''' Name is assigned only when the owning legend has IsHasName set.
    ''' </summary>
    Public Structure BLegendItems
        Public Name As String
        Public Qty As Integer
    End Structure
    ''' <summary>
    ''' Counts PMV kits per model; the image is kept from the first add of a model, and later adds
    ''' only raise the quantity.
    ''' </summary>
    Public Structure PMVLegends
        Public Title As String
        Public Items As Dictionary(Of String, PMVLegendItems)

        Public Sub New(title As String)
            Me.Title = title
            Me.Items = New Dictionary(Of String, PMVLegendItems)
        End Sub

        Public Sub Add(model As String, image As Image)
            Dim item As New PMVLegendItems
            If Items.ContainsKey(model) = False Then
                item.Image = image
                item.Qty = 1
                Items.Add(model, item)
            Else
                ' Same copy, modify and store pattern as BLegends.Add, because PMVLegendItems is a
                ' structure.
                item = Items(model)
                item.Qty += 1
                Items(model) = item
            End If
        End Sub
    End Structure
    Public Structure PMVLegendItems
        Public Image As Image
        Public Qty As Integer
    End Structure

    'Legendの印刷を行うかの設定フラグ
    Public Property IsHideLegend() As Boolean
        Get
            Return isHideLegendValue
        End Get
        Set(value As Boolean)
            isHideLegendValue = value
        End Set
    End Property

    '凡例のみをシートの最後のページに印刷する設定の値(ディフォルト値=False)
    Public Property IsShowLegendOnNewpage() As Boolean
        Get
            Return isShowLegendOnNewpageValue
        End Get
        Set(value As Boolean)
            isShowLegendOnNewpageValue = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to InitializeSheet as the page row count, and used as the first target row when
    ''' UpdateSheet copies the template for extra pages.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42

    ''' <summary>
    ''' Header row count: the copy source size in UpdateSheet and the row base for the out-of-spec
    ''' image.
    ''' </summary>
    Private Const _HeadRowCnt As Integer = 5
    ''' <summary>
    ''' Offset that GetCol adds to a Ckey to reach the Under-layout version of a legend cell.
    ''' </summary>
    Private Const _UnderCkey As Integer = 100
    ''' <summary>
    ''' Shown as the heating capacity when both the system type and every indoor unit are
    ''' cooling-only.
    ''' </summary>
    Private Const _CoolOnlyHeatStr As String = "n/a"
    ''' <summary>
    ''' Legend position for each (floor key, page index) pair, where floor key 0 means no floor. It
    ''' is recreated on each UpdateSheet, filled by updateFloors and the legend-page step, and read
    ''' by GetPage and GetLegendAreas.
    ''' </summary>
    Private _LegendPos As Dictionary(Of Tuple(Of Integer, Integer), LPos)
    Private isHideLegendValue As Boolean
    Private isShowLegendOnNewpageValue As Boolean

    ''' <summary>
    ''' Cells collected while legend titles and texts are written, as points of (column, row).
    ''' SetStyleCell applies bold and font colors after everything is written and then starts new
    ''' empty collections.
    ''' </summary>
    Private _BoldCells As List(Of Point) = New List(Of Point)
    Private _ColorCells As New Dictionary(Of Point, Color)
    Private _LegendRow As Integer = 0

    ''' <summary>
    ''' Wraps a single tubing system, printed landscape with page breaks enabled. The sheet name
    ''' joins the trimmed system name and a localized suffix with an underscore; the sub index joins
    ''' them with a space.
    ''' </summary>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        _tsList.Add(ts)
        Me._isDraw = True
        _isPageBreak = True
        Orientation = ReportSheet.OrientationMode.Landscape
        '必ず呼出し元でtubingSystem値を初期化してください。

        BaseSheetName = GetSheetName(9)
        GetTitleName(9, "")
        InsertAfterSheetName = GetSheetName(14)
        IndexName = TubingSystem.SystemName.Trim '"System"
        SubIndexName = TubingSystem.SystemName.Trim & " " & GetString("D0053F0011").Trim
        _sheetName = TubingSystem.SystemName.Trim & "_" & GetString("D0053F0011").Trim

    End Sub

    ''' <summary>
    ''' The page count must match GetPageCnt: at least one page even with no floors, one more per
    ''' page break, and one more when the legend goes on its own page. For example, 2 floors, 1 page
    ''' break and a separate legend page give 4 pages.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Mode = Modes.Output

        If Not checkTS(Me.TubingSystem, False) Then Return False

        Dim pageCount As Integer
        pageCount = Math.Max(1, GetFloorCnt(Nothing)) + TubingSystem.PageBreaks.Count
        Dim showLegendPage As Boolean = (Me.IsHideLegend = False And Me.IsShowLegendOnNewpage = True)
        If showLegendPage Then pageCount += 1
        ' Extends the sheet by copying the header template once for each extra page. The target
        ' row starts at _PageRowCnt and advances 37 rows each time, so 4 pages copy to rows 42, 79
        ' and 116.
        If pageCount > 1 Then
            Dim rowHeight As Integer = 37
            Dim rowCnt As Integer = _PageRowCnt

            For i As Integer = 1 To pageCount - 1 'page
                CopyRow(exSheet, _HeadRowCnt, rowHeight, rowCnt)
                rowCnt += rowHeight
            Next
        End If

        ' State from a previous run is reset before the legend and floors are rebuilt; setting
        ' _allPages to Nothing makes GetPage rebuild the page cache.
        _LegendPos = New Dictionary(Of Tuple(Of Integer, Integer), LPos)
        _floorList.Clear()
        _floorPageCnt = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        _allPages = Nothing

        ' Legend data must exist before updateFloors runs, because chkLegendPos measures the
        ' legend row counts to choose each position.
        GetLegendValue()

        exSheet.SetValue(TitleCkey.Title001, GetString("D0111F0000"))

        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If
        If GlobalModule.IsRefrigerantSavingRegion AndAlso TubingSystem.RefrigerantSaveForSHRMe Then
            exSheet.SetValue(TitleCkey.Title10002, GetString("D0059M0002"))
        End If

        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        updateFloors(exSheet)

        ' The extra legend page is appended after the last floor page, using the same AddNewPage
        ' plus 37 rows step as updateFloors, and always uses the Left layout. It is registered
        ' under floor key 0 and the last page index so GetLegendAreas and GetPage can find it.
        If showLegendPage Then
            OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
            OffsetRow += 37
            SetLegend(exSheet, LPos.Left)

            Dim p = New Tuple(Of Integer, Integer)(0, PageCnt - 1)
            If Not _LegendPos.ContainsKey(p) Then _LegendPos.Add(p, LPos.Left)

            setOutOfSpec(exSheet)
        End If

        ' Bold and color attributes are applied only once all cells are written; after that, the
        ' cached drawing pages are disposed.
        SetStyleCell(exSheet)

        ClearAllPages()

        Return True
    End Function

    ''' <summary>
    ''' Uses the same formula as UpdateSheet. When the system check fails, PrePageCnt is set to -1
    ''' and 0 is returned.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer
        If Not checkTS(Me.TubingSystem, False) Then
            PrePageCnt = -1
            Return 0
        End If

        PrePageCnt = Math.Max(1, GetFloorCnt(Nothing)) + TubingSystem.PageBreaks.Count
        If Me.IsHideLegend = False And Me.IsShowLegendOnNewpage = True Then PrePageCnt += 1
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' Renders the system's floors in order: each floor yields one image per page-break section,
    ''' and each image takes one sheet page. The floor list and per-floor image counts are stored
    ''' here because GetPage and GetAllPages read _floorList while the images are made.
    ''' </summary>
    Private Sub updateFloors(exSheet As Belnedex.ExBook.EC.ExSheet)
        Dim floorItems = GetFloors(Nothing)

        _floorList.Add(TubingSystem.Key, floorItems)
        ' -1 means the last floor entry is Nothing (a drawing without floors); in that case only
        ' the image index decides whether another page is added.
        Dim lastFloorKey As Integer = If(floorItems.Last IsNot Nothing, floorItems.Last.Key, -1)

        _floorPageCnt.Add(TubingSystem.Key, New Dictionary(Of Integer, Integer))
        For Each curFloor In floorItems
            ' A drawing without floors is keyed by 0, matching GetPage and GetLegendAreas.
            Dim floorKey As Integer = IIf(curFloor Is Nothing, 0, curFloor?.Key)
            Dim images As List(Of Bitmap) = GetImages(curFloor)
            Dim pageIndexes As New List(Of Integer)
            For ii = 0 To images.Count - 1
                Dim pageImage As Bitmap = images(ii)
                pageIndexes.Add(ii)
                Dim offset As Integer = 0
                Dim endr As Integer = 0
                ' chkLegendPos returns offset and endr to narrow the image: a column offset for a
                ' Left legend, or a negative row offset for an Under legend.
                Dim p As LPos = chkLegendPos(exSheet, pageImage.Height, pageImage.Width, offset, endr)
                ' In PDF mode no cells or images are written here; only the legend position is
                ' recorded, so the drawn pages can be laid out later.
                If ProcessingMode <> OutputMode.PDF Then
                    exSheet.SetValue(Ckey.System, OffsetRow, 0, TubingSystem.SystemName)

                    If curFloor IsNot Nothing Then
                        exSheet.SetValue(Ckey.Floor, OffsetRow, 0, GetFloorString(curFloor))
                        exSheet.SetValue(Ckey.Elevation, OffsetRow, 0, GetElevationString(curFloor))
                    End If

                    SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, pageImage, False, 0, offset, endr, 0)
                    If p = LPos.Left OrElse p = LPos.Under Then SetLegend(exSheet, p)
                End If
                setOutOfSpec(exSheet)
                ' The bitmap is released once it has been placed rather than kept for the whole
                ' sheet.
                pageImage.Dispose()

                Dim tp = New Tuple(Of Integer, Integer)(floorKey, ii)
                If Not _LegendPos.ContainsKey(tp) Then _LegendPos.Add(tp, p)

                ' A new page follows every image except the last image of the final floor.
                ' Example: floors A and B with 2 and 1 images add a page after each of A's images,
                ' but not after B's only image.
                If ii <> images.Count - 1 OrElse (lastFloorKey <> -1 AndAlso curFloor.Key <> lastFloorKey) Then
                    OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
                    OffsetRow += 37
                End If
            Next

            _floorPageCnt(TubingSystem.Key).Add(floorKey, images.Count)
        Next
    End Sub

    ''' <summary>
    ''' Chooses the legend position for one image. A NewPage setting wins; otherwise a wide image
    ''' goes Under, for example 1000 by 500, because 500 * 1.9 = 950 &lt; 1000. A taller image takes
    ''' Left only if the stacked legend rows fit between the System and ImageEnd rows; otherwise it
    ''' goes Under.
    ''' </summary>
    Private Function chkLegendPos(exSheet As Belnedex.ExBook.EC.ExSheet, height As Double, width As Double, ByRef startColOffset As Integer, ByRef endRowOffset As Integer) As LPos
        Dim pos As LPos = LPos.None

        If Mode <> Modes.Output Then Return pos
        If isHideLegendValue Then Return pos
        If isShowLegendOnNewpageValue Then
            pos = LPos.NewPage
        ElseIf height * 1.9 < width Then
            pos = LPos.Under
        Else
            If GetLegendTotalRowCount() > (exSheet.GetRow(Ckey.ImageEnd) - exSheet.GetRow(Ckey.System) + 1) Then
                pos = LPos.Under
            Else
                pos = LPos.Left
            End If
        End If

        ' The ByRef outputs shrink the image area. Left shifts the image start by the column
        ' distance between the System and ImageStart cells. Under lifts the image end by the
        ' tallest legend column plus one row, so 8 rows give -9.
        If pos = LPos.Left Then
            startColOffset = exSheet.GetCol(Ckey.System) - exSheet.GetCol(Ckey.ImageStart)
        ElseIf pos = LPos.Under Then
            endRowOffset = -1 * (GetLegendMaxRowCount() + 1)
        End If

        Return pos
    End Function

    ''' <summary>
    ''' The image is placed only in output mode and when the system reports errors; its row is the
    ''' header row count shifted by the current page offset.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As Belnedex.ExBook.EC.ExSheet)
        If Mode <> Modes.Output Then Exit Sub
        If TubingSystem.ErrorCheckClass.IsReportError = False Then Exit Sub

        SetOutOfSpecImage(exSheet, _HeadRowCnt + OffsetRow, _HeadRowCnt, 610, -1)
    End Sub

    ''' <summary>
    ''' Builds one bitmap per page-break section: one plus the page breaks on the target floor, or
    ''' plus all page breaks when there is no floor, so two breaks give three images. The caller
    ''' owns the returned bitmaps.
    ''' </summary>
    Private Function GetImages(targetFloor As Floor) As List(Of Bitmap)
        Dim cnt As Integer = 1
        For Each pb As PageBreak In TubingSystem.PageBreaks
            If targetFloor Is Nothing OrElse pb.FloorKey = targetFloor.Key Then cnt += 1
        Next

        Dim images As New List(Of Bitmap)

        For i = 0 To cnt - 1
            Dim page As Belnedex.DrawingObjects.SdoPage = GetPage(TubingSystem, targetFloor, i)
            images.Add(GetPageImage(page, GetShapesRect(page.Shapes, Nothing, 0)))
            page.Dispose()
        Next

        Return images
    End Function
    ''' <summary>
    ''' Returns the drawing for one floor and page section. In the legend-only PDF case it only
    ''' builds the legend page and returns Nothing. When _isLoaded is set, it also rebuilds the
    ''' legend values and a legend page laid out by the position stored for this floor and index,
    ''' falling back to None. The page itself comes from the _allPages cache, which is rebuilt
    ''' whenever the floor or index is missing.
    ''' </summary>
    Public Overrides Function GetPage(ByVal ts As TubingSystem, ByVal floor As Floor, ByVal pageIndex As Integer) As Belnedex.DrawingObjects.SdoPage
        Dim floorKey As Integer = If(floor?.Key, 0)

        If IsNewPageLegendPDF Then
            GetLegendValue()
            _legendPage = New List(Of Belnedex.DrawingObjects.SdoPage)
            _legendPage.Add(New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root))
            SetLegend(_legendPage(0), LPos.Left)
            Return Nothing
        End If

        If _isLoaded Then
            GetLegendValue()
            _legendPage = New List(Of Belnedex.DrawingObjects.SdoPage)
            If isHideLegendValue = False Then
                _legendPage.Add(New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root))

                Dim pp = New Tuple(Of Integer, Integer)(floorKey, pageIndex)
                If _LegendPos.ContainsKey(pp) Then
                    SetLegend(_legendPage(0), _LegendPos(pp))
                Else
                    SetLegend(_legendPage(0), LPos.None)
                End If
            End If

        End If

        ' Any miss rebuilds the cache for every floor in _floorList at once.
        If _allPages Is Nothing OrElse _allPages.ContainsKey(floorKey) = False OrElse _allPages(floorKey) Is Nothing OrElse _allPages(floorKey).Count - 1 < pageIndex Then
            GetAllPages(ts)
        End If

        Return _allPages(floorKey)(pageIndex)
    End Function
    Private _allPages As Dictionary(Of Integer, List(Of Belnedex.DrawingObjects.SdoPage))
    Private _shapeKeys As List(Of Integer)

    Private _nextPageIndex As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Disposes every cached page and empties the cache, or creates the empty dictionary when none
    ''' exists yet, so _allPages is non-null afterwards.
    ''' </summary>
    Public Sub ClearAllPages()
        If _allPages IsNot Nothing Then
            For Each pages In _allPages.Values
                If pages IsNot Nothing AndAlso pages.Count > 0 Then
                    For Each page As Belnedex.DrawingObjects.SdoPage In pages
                        If page IsNot Nothing Then page.Dispose()
                    Next
                    pages.Clear()
                End If
            Next
            _allPages.Clear()
        Else
            _allPages = New Dictionary(Of Integer, List(Of Belnedex.DrawingObjects.SdoPage))
        End If
    End Sub
    ''' <summary>
    ''' Renders each floor into its split pages while changing the shared model for the duration:
    ''' all layers are hidden with their visibility saved, branch names get legend marks, and
    ''' capacity display flags may be forced. For each floor, only that floor's drawing layers are
    ''' shown and PMV connection lines are added before SplitPageBreak copies the page. The inner
    ''' Finally undoes the per-floor changes; the outer Finally restores names, layer visibility,
    ''' display flags and the information layer even if rendering throws.
    ''' </summary>
    Private Sub GetAllPages(ByVal ts As TubingSystem)
        ClearAllPages()
        _shapeKeys = New List(Of Integer)

        Dim showRatedCapacity As Boolean = _document.Properties.ShowRatedCapacity
        Dim showRquiredCapacity As Boolean = _document.Properties.ShowRquiredCapacity
        Dim showCorrectedCapacity As Boolean = _document.Properties.ShowCorrectedCapacity
        Dim showCapabillities As Boolean = _document.Properties.ShowCapabillities

        Dim books = New Dictionary(Of Integer, Boolean)

        ' books keeps each layer's original visibility, keyed by layer key, so the outer Finally
        ' can restore it.
        For Each layer In ts.SdoPage.Layers
            books.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next
        Dim brList As Dictionary(Of Integer, String) = Nothing
        '最初のLegend表示で塗りつぶしている
        If Me.isHideLegendValue = False AndAlso _BranchesLegends.Items.Any Then
            brList = New Dictionary(Of Integer, String)
            For Each tb In ts.Branches
                If tb.Master IsNot Nothing Then

                    brList.Add(tb.Key, tb.Name)

                    If tb.Name.Length > 0 Then
                        tb.Name = _BranchesLegends.GetMark(tb.Master.ModelName) + "," & tb.Name
                    Else
                        tb.Name = _BranchesLegends.GetMark(tb.Master.ModelName)
                    End If

                End If
            Next
        End If

        Try
            ' Without correction output, only the rated capacity is shown on the drawing; the
            ' saved flags are put back in the outer Finally.
            If _document.IsOutputCorrectionValue = False Then
                _document.Properties.ShowRatedCapacity = True
                _document.Properties.ShowRquiredCapacity = False
                _document.Properties.ShowCorrectedCapacity = False
                _document.Properties.ShowCapabillities = False
            End If

            ' The information layer is refreshed after the flags change so the drawn text matches
            ' them; the call in Finally refreshes it again once they are restored.
            ts.Drawing.RefreshInformationLayer(True, True)
            AutoWiring.PowerSupplyShapeOffset(ts)

            For i = 0 To _floorList(ts.Key).Count - 1
                Dim f As Floor = _floorList(ts.Key)(i)
                Dim floorKey As Integer = If(f?.Key, 0)
                Dim _layers As New List(Of Integer)

                Try
                    For Each layer In ts.SdoPage.Layers
                        ' Layer keys encode the floor as key \ 1000 and the layer kind as key Mod
                        ' 1000, so layer 3001 is kind 1 on floor 3. Only the listed kinds of the
                        ' current floor are shown, and their keys are remembered so they can be
                        ' hidden again.
                        If layer.Key \ 1000 = floorKey Then
                            Select Case layer.Key Mod 1000
                                Case 1
                                    layer.Visible = True 'Tube
                                Case 102
                                    layer.Visible = True 'Ball Valve
                                Case 11
                                    layer.Visible = True 'Y Joint
                                Case 10
                                    layer.Visible = True 'End Cap
                                Case 108
                                    layer.Visible = True 'Power Wire
                                Case 120
                                    layer.Visible = True 'Control Wire
                                Case 500
                                    layer.Visible = True 'Information
                                Case 270
                                    layer.Visible = True 'PageBreak
                            End Select
                            If layer.Visible Then
                                _layers.Add(layer.Key)
                            End If
                        End If
                    Next
                    ' PMV lines must exist before splitting so they are copied into the pages;
                    ' Finally removes them from the model right after.
                    AddPmvPipeLength(ts, f)
                    Dim pages As List(Of Belnedex.DrawingObjects.SdoPage) = SplitPageBreak(ts, floorKey)
                    _allPages.Add(floorKey, pages)
                Finally
                    RemovePmvPipeLength(ts, f)
                    For Each k In _layers
                        ts.SdoPage.Layers(k).Visible = False
                    Next
                End Try
            Next

        Finally
            AutoWiring.ResetPowerSupplyShapeOffset(ts)

            '180,205から取り出し
            If brList IsNot Nothing Then
                ' Names are restored by branch key, which undoes the prefixing even when rendering
                ' stopped partway.
                For Each key In brList.Keys
                    ts.Branches(key).Name = brList(key)
                Next
            End If
            For Each kv In books
                ts.SdoPage.Layers(kv.Key).Visible = kv.Value
            Next

            _document.Properties.ShowRatedCapacity = showRatedCapacity
            _document.Properties.ShowRquiredCapacity = showRquiredCapacity
            _document.Properties.ShowCorrectedCapacity = showCorrectedCapacity
            _document.Properties.ShowCapabillities = showCapabillities


            ts.Drawing.RefreshInformationLayer(False, False)


        End Try

    End Sub
    ''' <summary>
    ''' Splits one floor's drawing into pages. SplitShapeKeys walks the connections from each root
    ''' shape and groups shape keys into buckets, opening a new bucket at each tube that carries a
    ''' page break. One full copy of the source page is made per bucket, and each copy is then
    ''' pruned to its own bucket's shapes.
    ''' </summary>
    Private Function SplitPageBreak(ts As TubingSystem, floorKey As Integer) As List(Of Belnedex.DrawingObjects.SdoPage)
        Dim source As Belnedex.DrawingObjects.SdoPage = ts.SdoPage

        Dim pages As New List(Of Belnedex.DrawingObjects.SdoPage)

        Dim shapes As List(Of Belnedex.DrawingObjects.SdoShape) = GetOriginShape(ts, floorKey)

        _nextPageIndex = New Dictionary(Of Integer, Integer)
        Dim shapeKeys As New List(Of List(Of Integer))

        For Each curShape As Belnedex.DrawingObjects.SdoShape In shapes
            SplitShapeKeys(ts, floorKey, curShape, 0, shapeKeys)
        Next
            For i = 0 To shapeKeys.Count - 1
                Dim page As New Belnedex.DrawingObjects.SdoPage(source.Root)
                page.Import(source)
                pages.Add(page)
            Next

            ' Rules per shape and page: hidden or zero-size shapes are removed everywhere. A shape
            ' in page k's bucket stays, and a bucketed tube with a page break is split. PMV line
            ' shapes stay only with their kit. Other tubes are kept but drawn only on page 0, and
            ' only when they belong to no bucket. Other shapes stay on information layers (kind
            ' 500), and on page 0 when they belong to no bucket; everywhere else they are removed.
            For Each shape As Belnedex.DrawingObjects.SdoShape In source.Shapes
                Dim hasTubeShape As Boolean = False
                ' Pages are visited from last to first. Once a shape is found in a bucket,
                ' hasTubeShape stays set for the lower pages, so the shape is no longer treated as
                ' unassigned when page 0 is reached.
                For k = shapeKeys.Count - 1 To 0 Step -1
                    If shape.Layer.Visible = False OrElse (shape.RectRegion.Width = 0 AndAlso shape.RectRegion.Height = 0) Then
                        pages(k).Shapes.Remove(shape.Key, True)
                    Else
                        If shapeKeys(k).Contains(shape.Key) Then
                            If _nextPageIndex.ContainsKey(shape.Key) Then AddPageBreakShape(ts, pages, k, shape)
                            hasTubeShape = True
                        ElseIf TypeOf shape.Tag Is PmvKit Then
                            ' Shapes tagged with a PmvKit include the lines and length texts from
                            ' AddPmvPipeLength; they follow whichever page holds the kit's own
                            ' shape.
                            If shapeKeys(k).Contains(CType(CType(shape.Tag, PmvKit).Shape, Belnedex.DrawingObjects.SdoShape).Key) = False Then
                                pages(k).Shapes.Remove(shape.Key, True)
                            End If

                        ElseIf Tube.IsTubeShape(shape) Then
                            pages(k).Shapes.Item(shape.Key).LineDraw = k = 0 And hasTubeShape = False
                        Else
                            If shape.LayerKey Mod 1000 <> 500 AndAlso Not (k = 0 And hasTubeShape = False) Then
                                pages(k).Shapes.Remove(shape.Key, True)
                            End If
                        End If
                    End If
                Next
            Next

        Return pages
    End Function

    ''' <summary>
    ''' Depth-first walk that puts curShape and its attached shapes in bucket pageIndex, creating
    ''' the bucket when pageIndex equals the count. Attached shapes are owned comments (the whole
    ''' group when a comment belongs to one), PMV kits of an indoor unit, accessory icons of an
    ''' indoor or outdoor unit, and ball valves, end caps and page breaks on a tube.
    ''' </summary>
    Private Sub SplitShapeKeys(ts As TubingSystem, floorKey As Integer, curShape As Belnedex.DrawingObjects.SdoShape, pageIndex As Integer, shapeKeys As List(Of List(Of Integer)))
        Dim tag As Object = curShape.Tag
        If pageIndex > shapeKeys.Count - 1 Then
            shapeKeys.Add(New List(Of Integer))
        End If
        shapeKeys(pageIndex).Add(curShape.Key)
        For Each cc As Comment In ts.Comments
            If cc.OwnerObject Is tag Then
                If cc.Shape.ParentShapeKey >= 0 Then
                    shapeKeys(pageIndex).Add(cc.Shape.ParentShapeKey)
                    shapeKeys(pageIndex).AddRange(ts.SdoPage.Shapes(cc.Shape.ParentShapeKey).ChildShapeKeys)
                Else
                    shapeKeys(pageIndex).Add(cc.Shape.Key)
                End If
            End If
        Next
        Dim iu As IndoorUnit = TryCast(curShape.Tag, IndoorUnit)
        If iu IsNot Nothing Then
            For Each pmv As PmvKit In ts.PMVKits
                If pmv.OwnerIndoorUnit.Key = iu.Key Then
                    shapeKeys(pageIndex).Add(pmv.Shape.Key)
                End If
            Next
        End If
        Dim ou As OutdoorUnit = TryCast(curShape.Tag, OutdoorUnit)
        If iu IsNot Nothing OrElse ou IsNot Nothing Then
            Dim results = ts.SdoPage.Shapes.Where(Function(shape) shape.Tag IsNot Nothing AndAlso TypeOf shape.Tag Is GlobalModule.IuAccIcon)
            For Each shape In results
                Dim acc As GlobalModule.IuAccIcon = TryCast(shape.Tag, GlobalModule.IuAccIcon)
                If acc IsNot Nothing Then
                    If (iu IsNot Nothing AndAlso acc.OwnerIU IsNot Nothing AndAlso acc.OwnerIU Is iu) OrElse (ou IsNot Nothing AndAlso acc.OwnerOU IsNot Nothing AndAlso acc.OwnerOU Is ou) Then
                        shapeKeys(pageIndex).Add(shape.Key)
                    End If
                End If
            Next
        End If

        Dim tu As Tube = TryCast(curShape.Tag, Tube)
        If tu IsNot Nothing Then
            For Each bb As BallValve In ts.BallValves
                If bb.OwnerTube.Key = tu.Key Then
                    shapeKeys(pageIndex).Add(bb.Shape.Key)
                End If
            Next
            For Each ec As EndCap In ts.EndCaps
                If ec.OwnerTube.Key = tu.Key Then
                    shapeKeys(pageIndex).Add(ec.Shape.Key)
                End If
            Next
            For Each pb As PageBreak In ts.PageBreaks
                If pb.OwnerTube.Key = tu.Key Then
                    shapeKeys(pageIndex).Add(pb.Shape.Key)
                End If
            Next
        End If
        ' A tube that carries a page break starts a new bucket seeded with the break shape, and
        ' everything downstream of the tube is walked into that bucket. _nextPageIndex maps the
        ' tube shape key to the new bucket for AddPageBreakShape, so the break shape ends up in
        ' both buckets.
        If tu IsNot Nothing Then
            For Each page As PageBreak In ts.PageBreaks
                If page.OwnerTube.Key = tu.Key Then
                    pageIndex = shapeKeys.Count
                    shapeKeys.Add(New List(Of Integer))
                    shapeKeys(pageIndex).Add(page.Shape.Key)
                    _nextPageIndex.Add(curShape.Key, pageIndex)
                    Exit For
                End If
            Next
        End If
        ' _shapeKeys lists visited shapes and stops repeated walks. It is reset only in
        ' GetAllPages, so it spans all floors of one rebuild.
        _shapeKeys.Add(curShape.Key)
        ' An outdoor unit continues into the system's main tube; other objects follow their
        ' OutItems, skipping risers that belong to another floor.
        If TypeOf tag Is OutdoorUnit Then
            Dim shape As Belnedex.DrawingObjects.SdoShape = GetShape(ts, ts.MainTube)
            If shape IsNot Nothing Then
                SplitShapeKeys(ts, floorKey, shape, pageIndex, shapeKeys)
            End If
        Else
            For Each itm In CType(tag, ISystemObject).OutItems
                If TypeOf itm IsNot Riser OrElse CType(itm, Riser).FloorKey = floorKey Then
                    Dim shape As Belnedex.DrawingObjects.SdoShape = GetShape(ts, itm)
                    If shape IsNot Nothing AndAlso Not _shapeKeys.Contains(shape.Key) Then
                        SplitShapeKeys(ts, floorKey, shape, pageIndex, shapeKeys)
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Maps a model object to its drawing shape by type, returning Nothing for Nothing or an
    ''' unlisted type. A tube with no shape of its own falls back to the shape of the tube with the
    ''' same key in the system's tube collection.
    ''' </summary>
    Private Function GetShape(ts As TubingSystem, obj As Object) As Belnedex.DrawingObjects.SdoShape
        If obj Is Nothing Then Return Nothing
        If TypeOf obj Is Tube Then
            Dim shape As Belnedex.DrawingObjects.SdoPolylineShape = CType(obj, Tube).Shape
            If shape Is Nothing Then
                If ts.Tubes.Contains(CType(obj, Tube).Key) Then
                    shape = ts.Tubes.Item(CType(obj, Tube).Key).Shape
                End If
            End If
            Return shape
        ElseIf TypeOf obj Is ControlWire Then
            Return CType(obj, ControlWire).Shape
        ElseIf TypeOf obj Is PowerWire Then
            Return CType(obj, PowerWire).Shape
        ElseIf TypeOf obj Is Branch Then
            Return CType(obj, Branch).Shape
        ElseIf TypeOf obj Is OutdoorUnit Then
            Return CType(obj, OutdoorUnit).Shape
        ElseIf TypeOf obj Is IndoorUnit Then
            Return CType(obj, IndoorUnit).Shape
        ElseIf TypeOf obj Is Ventilator Then
            Return CType(obj, Ventilator).Shape
        ElseIf TypeOf obj Is ERVKit Then
            Return CType(obj, ERVKit).Shape
        ElseIf TypeOf obj Is PmvKit Then
            Return CType(obj, PmvKit).Shape
        ElseIf TypeOf obj Is HeaderJoint Then
            Return CType(obj, HeaderJoint).Shape
        ElseIf TypeOf obj Is FlowSelector Then
            Return CType(obj, FlowSelector).Shape
        ElseIf TypeOf obj Is TripleBranch Then
            Return CType(obj, TripleBranch).Shape
        ElseIf TypeOf obj Is GlobalModule.AccessoriesEnum Then
            Select Case CType(obj, GlobalModule.AccessoriesEnum)
                Case GlobalModule.AccessoriesEnum.BallValve
                    Return CType(obj, BallValve).Shape
                Case GlobalModule.AccessoriesEnum.EndCap
                    Return CType(obj, EndCap).Shape
                Case GlobalModule.AccessoriesEnum.PageBreak
                    Return CType(obj, PageBreak).Shape
            End Select
        ElseIf TypeOf obj Is BallValve Then
            Return CType(obj, BallValve).Shape
        ElseIf TypeOf obj Is EndCap Then
            Return CType(obj, EndCap).Shape
        ElseIf TypeOf obj Is PageBreak Then
            Return CType(obj, PageBreak).Shape
        ElseIf TypeOf obj Is LinkSystem Then
            Return CType(obj, LinkSystem).Shape
        ElseIf TypeOf obj Is Reducer Then
            Return CType(obj, Reducer).Shape
        ElseIf TypeOf obj Is PowerSwitch Then
            Return CType(obj, PowerSwitch).Shape
        ElseIf TypeOf obj Is Riser Then
            Return CType(obj, Riser).Shape
        ElseIf TypeOf obj Is Comment Then
            Return CType(obj, Comment).Shape
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Collects the roots from which SplitShapeKeys starts: outdoor units on the floor (all of them
    ''' when floorKey is 0), the first large PAC unit with a shape on the floor, and, on a real
    ''' floor, the risers that begin that floor, meaning risers fed by another riser or by nothing.
    ''' </summary>
    Private Function GetOriginShape(ts As TubingSystem, floorKey As Integer) As List(Of Belnedex.DrawingObjects.SdoShape)
        Dim shapes As New List(Of Belnedex.DrawingObjects.SdoShape)
        For Each obj As OutdoorUnit In ts.OutdoorUnits
            If obj.Shape IsNot Nothing Then
                If floorKey = 0 OrElse obj.FloorKey = floorKey Then
                    shapes.Add(obj.Shape)
                End If
            End If
        Next
        If ts.isLargePAC Then
            For Each obj In ts.LargePACUnits(0).Units
                If obj.Shape IsNot Nothing Then
                    If floorKey = 0 OrElse obj.FloorKey = floorKey Then
                        shapes.Add(obj.Shape)
                        Exit For
                    End If
                End If
            Next
        End If

        If floorKey <> 0 Then
            For Each obj As Riser In ts.Risers
                If obj.Shape IsNot Nothing Then
                    If obj.FloorKey = floorKey AndAlso obj.InItems.Count > 0 AndAlso TypeOf obj.InItems(0) Is Riser Then
                        shapes.Add(obj.Shape)
                    ElseIf obj.FloorKey = floorKey AndAlso obj.InItems.Count = 0 Then
                        shapes.Add(obj.Shape)
                    End If
                End If
            Next
        End If
        Return shapes
    End Function
    ''' <summary>
    ''' Row height in drawing units for legend shapes on a page; it is also the side length of the
    ''' unit legend icons.
    ''' </summary>
    Private Const _rowHeight As Double = 10.0#
    ''' <summary>
    ''' Replaces the page copy of a tube with two polylines split at its page break. The upstream
    ''' part stays on pageIndex, the rest goes to the page recorded in _nextPageIndex, and the
    ''' original copy stops drawing its line. Both parts carry the same label, the next page index
    ''' formatted with "C#", so 2 becomes "C2".
    ''' </summary>
    Private Sub AddPageBreakShape(ts As TubingSystem, pages As List(Of Belnedex.DrawingObjects.SdoPage), pageIndex As Integer, sourceTubeShape As Belnedex.DrawingObjects.SdoShape)
        '于Page["<page key>"(Floorなしの場合はNothing)][pageIndex]に属しているsourceTubeShapeを分解し、PageBreakPointで分割してから存在するpageに追加
        Dim tubeShape As Belnedex.DrawingObjects.SdoShape = pages(pageIndex).Shapes.Item(sourceTubeShape.Key)
        Dim tubeKey As Integer = CType(tubeShape.Tag, Tube).Key
        Dim pb As PageBreak = Nothing
        For Each ppb As PageBreak In ts.PageBreaks
            If ppb.OwnerTube.Key = tubeKey Then
                pb = ppb
                Exit For
            End If
        Next
        If pb IsNot Nothing Then
            Dim listOfEachTubeVertexes As List(Of Belnedex.DrawingObjects.SdoPointCollection) = SplitTubeVertexes(ts, sourceTubeShape, tubeShape, pb.Shape)
            Dim pbText As String = _nextPageIndex(sourceTubeShape.Key).ToString("C#")
            AddReportPageBreakItems(ts, pages(pageIndex), tubeShape, listOfEachTubeVertexes(0), pb.Shape, pbText, False)
            Dim nextPageIdx As Integer = _nextPageIndex(sourceTubeShape.Key)
            AddReportPageBreakItems(ts, pages(nextPageIdx), tubeShape, listOfEachTubeVertexes(1), pb.Shape, pbText, True)
            tubeShape.LineDraw = False
            tubeShape.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Follows first InItems upstream to the nearest object that has a shape, and orders the tube's
    ''' vertexes starting from the end at that shape's pin; it returns an empty list when no
    ''' upstream shape exists. Whenever Tube.PointOnLine, using the line width, puts the page-break
    ''' pin on the segment from the previous vertex to the current one, the current part ends at the
    ''' pin and a new part starts there. Vertexes A, B and C with the pin on B-C give [A, B, P] and
    ''' [P, C].
    ''' </summary>
    Private Function SplitTubeVertexes(ts As TubingSystem, sourceTubeShape As Belnedex.DrawingObjects.SdoShape, tubeShape As Belnedex.DrawingObjects.SdoShape, pageBreakShape As Belnedex.DrawingObjects.SdoShape) As List(Of Belnedex.DrawingObjects.SdoPointCollection)
        Dim ownerTube As Tube = tubeShape.Tag
        Dim pageBreakOnTubePin As Belnedex.DrawingObjects.SdoPoint = pageBreakShape.Pin
        Dim obj As Object = sourceTubeShape.Tag
        Dim shape As Belnedex.DrawingObjects.SdoShape
        Do
            If CType(obj, ISystemObject).InItems.Count <= 0 Then Return New List(Of Belnedex.DrawingObjects.SdoPointCollection)
            obj = CType(obj, ISystemObject).InItems(0)
            shape = GetShape(ts, obj)
        Loop While shape Is Nothing
        Dim pp As Integer = 0
        Dim dd As Integer = tubeShape.Vertexes.Count - 1
        ' If vertex 0 is not at the upstream pin, the tube is traversed from its last vertex back
        ' to the first.
        If tubeShape.Vertexes.Item(0).Equals(shape.Pin) = False Then
            pp = tubeShape.Vertexes.Count - 1
            dd = 0
        End If
        Dim vertexWay As Integer = 1
        If pp > dd Then vertexWay = -1
        Dim result As New List(Of Belnedex.DrawingObjects.SdoPointCollection)
        result.Add(New Belnedex.DrawingObjects.SdoPointCollection)

        For ii As Integer = pp To dd Step vertexWay
            Dim vertex As Belnedex.DrawingObjects.SdoPoint = tubeShape.Vertexes.Item(ii)
            If (result.Last.Count > 0) AndAlso Tube.PointOnLine(pageBreakOnTubePin, vertex, result.Last.Item(result.Last.Count - 1), tubeShape.LineWidth) Then
                result.Last.Add(pageBreakOnTubePin)
                result.Add(New Belnedex.DrawingObjects.SdoPointCollection)
                result.Last.Add(pageBreakOnTubePin)
            End If
            result.Last.Add(vertex)
        Next

        Return result
    End Function
    ''' <summary>
    ''' Adds one part of a split tube to a page with the tube's style, placed in front of the tube
    ''' copy. The tube's info comment is removed from the page; only the continuation part
    ''' (addTubeInfo) gets a new text with the same content and font at the polyline midpoint, with
    ''' its pin type picked by the line direction. Last, a purple size-10 label with the given text
    ''' is placed beside the page-break pin, offset by (5, -4).
    ''' </summary>
    Private Sub AddReportPageBreakItems(ts As TubingSystem, page As Belnedex.DrawingObjects.SdoPage, tubeShape As Belnedex.DrawingObjects.SdoShape, vertexes As Belnedex.DrawingObjects.SdoPointCollection, pageBreakShape As Belnedex.DrawingObjects.SdoShape, text As String, Optional addTubeInfo As Boolean = False)
        Dim newPolyline As Belnedex.DrawingObjects.SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape(tubeShape.LayerKey)
        newPolyline.Import(tubeShape)
        newPolyline.Vertexes = vertexes
        newPolyline.LineDraw = True
        newPolyline.Refresh()
        page.Shapes.SetOrderFront(newPolyline, tubeShape)

        Dim tubeInfo As Belnedex.DrawingObjects.SdoTextShape = Nothing
        For Each com As Comment In ts.Comments
            If com.OwnerObject Is tubeShape.Tag Then
                tubeInfo = com.Shape
                Exit For
            End If
        Next
        If tubeInfo IsNot Nothing Then
            If addTubeInfo Then
                Dim midPoint As Belnedex.DrawingObjects.SdoPoint
                Dim lineDirKey As GlobalModule.LineDirectionKeys
                midPoint = ts.GetSdoPolylineHalfPoint(newPolyline, lineDirKey)
                Dim info As Belnedex.DrawingObjects.SdoTextShape = page.Shapes.AddText(midPoint, tubeInfo.Text, tubeShape.LayerKey)
                If lineDirKey = GlobalModule.LineDirectionKeys.Left Then
                    info.PinType = CType(5, Belnedex.DrawingObjects.SdoShapePinTypes)
                Else
                    info.PinType = CType(1, Belnedex.DrawingObjects.SdoShapePinTypes)
                End If
                info.TextFontHeight = tubeInfo.TextFontHeight
                info.TextFontName = tubeInfo.TextFontName
                info.TextColor = tubeInfo.TextColor
                info.TextHAligin = tubeInfo.TextHAligin
                info.TextVAligin = tubeInfo.TextVAligin
                info.Refresh()
                page.Shapes.SetOrderFront(info, tubeShape)
            End If
            page.Shapes.Remove(tubeInfo.Key, True)
        End If

        'Pin座標位置からOffsetさせる
        Dim pbPin As Belnedex.DrawingObjects.SdoPoint = pageBreakShape.Pin
        pbPin.Offset(5, -4)
        Dim pbText As Belnedex.DrawingObjects.SdoTextShape = page.Shapes.AddText(pbPin, text, pageBreakShape.LayerKey)
        pbText.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop

        pbText.TextFontHeight = 10
        pbText.TextFontName = GlobalModule.SpgConstants.ReportFont
        pbText.TextColor = Color.Purple

        pbText.Refresh()
        page.Shapes.SetOrderFront(pbText, pageBreakShape)
    End Sub

    ''' <summary>
    ''' Writes the legend blocks onto the current sheet page. Left stacks every block in one column
    ''' group from the System row, with one empty row between blocks. Under starts the blocks on one
    ''' row, chosen so the tallest column ends at ImageEnd; the system, unit and piping blocks sit
    ''' side by side in their Under columns, and the fitting and PMV blocks stack in one further
    ''' column.
    ''' </summary>
    Private Sub SetLegend(exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos)
        Dim r As Integer

        Select Case legendPos
            Case LPos.Left
                'System Information (Left)
                r = exSheet.GetRow(Ckey.System) + OffsetRow
                SetSystemInfo(exSheet, legendPos, r)

                'ODU Legend (Left)
                r += 1
                SetOIUnitLegend(exSheet, legendPos, r)

                'Piping Legend (Left)
                r += 1
                SetPipingLegend(exSheet, legendPos, r)

                'Branches/TriBranches Legend (Left)
                If _BranchesLegends.Items.Count > 0 Then
                    r += 1
                    SetBranchesLegend(_BranchesLegends, exSheet, legendPos, r)
                End If

                If _HeaderLegends.Items.Count > 0 Then
                    r += 1
                    SetBranchesLegend(_HeaderLegends, exSheet, legendPos, r)
                End If

                '200x200から取り出し
                If _FlowSelectorLegends.Items.Count > 0 Then
                    r += 1
                    SetBranchesLegend(_FlowSelectorLegends, exSheet, legendPos, r)
                End If

                'PMV Legend (Left)
                If _PMVLegends.Items.Count > 0 Then
                    r += 1
                    SetPMVLegend(_PMVLegends, exSheet, legendPos, r)
                End If
            Case LPos.Under
                ' Example: with ImageEnd at row 40, 8 rows in the tallest column and a page offset
                ' of 0, the start row is 33, so the last row lands on row 40.
                Dim co As Integer = exSheet.GetRow(Ckey.ImageEnd) - (GetLegendMaxRowCount() - 1) + OffsetRow
                Dim tr As Integer = co
                'System Information (Under)
                r = tr
                SetSystemInfo(exSheet, legendPos, r)

                'ODU Legend (Under)
                r = tr
                SetOIUnitLegend(exSheet, legendPos, r)

                'Piping Legend (Under)
                r = tr
                SetPipingLegend(exSheet, legendPos, r)

                'Branches/TriBranches Legend (Under)
                r = tr
                If _BranchesLegends.Items.Count > 0 Then
                    SetBranchesLegend(_BranchesLegends, exSheet, legendPos, r)
                    r += 1
                End If

                If _HeaderLegends.Items.Count > 0 Then
                    SetBranchesLegend(_HeaderLegends, exSheet, legendPos, r)
                    r += 1
                End If

                '200x200から取り出し
                If _FlowSelectorLegends.Items.Count > 0 Then
                    SetBranchesLegend(_FlowSelectorLegends, exSheet, legendPos, r)
                    r += 1
                End If

                'PMV Legend (Under)
                If _PMVLegends.Items.Count > 0 Then
                    SetPMVLegend(_PMVLegends, exSheet, legendPos, r)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes the title, then one row per item with its value in the second column; row comes back
    ''' one past the last written row. The frame runs from the title row to the last item row, or
    ''' covers only the title row when there are no items.
    ''' </summary>
    Private Sub SetSystemInfo(exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos, ByRef row As Integer)
        Dim c1 As Integer = GetCol(exSheet, Ckey.SysInfoItem, legendPos)
        Dim c2 As Integer = GetCol(exSheet, Ckey.SysInfoValue, legendPos)
        Dim c3 As Integer = GetCol(exSheet, Ckey.SysInfoEnd, legendPos)

        Dim s As New Point(c1, row) 'Start Point
        Dim e As New Point(c3, row) 'End Point

        SetLegendTitle(exSheet, row, c1, _SystemInfos.Title)
        row += 1
        For Each v In _SystemInfos.Items
            SetLegendText(exSheet, row, c1, v.Item)
            SetLegendText(exSheet, row, c2, v.Value, v.Color)
            e.Y = row
            row += 1
        Next

        SetLegendFrame(exSheet, s.X, s.Y, e.X, e.Y)
    End Sub
    ''' <summary>
    ''' Text-only entries fill the first column. Image entries put the icon in the first column,
    ''' then the caption and the blue cool and red heat labels in the next three columns.
    ''' </summary>
    Private Sub SetOIUnitLegend(exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos, ByRef row As Integer)
        Dim c1 As Integer = GetCol(exSheet, Ckey.OIUnitItem1, legendPos)
        Dim c2 As Integer = GetCol(exSheet, Ckey.OIUnitItem2, legendPos)
        Dim c3 As Integer = GetCol(exSheet, Ckey.OIUnitCool, legendPos)
        Dim c4 As Integer = GetCol(exSheet, Ckey.OIUnitHeat, legendPos)
        Dim c5 As Integer = GetCol(exSheet, Ckey.OIUnitEnd, legendPos)

        Dim s As New Point(c1, row)
        Dim e As New Point(c5, row)

        SetLegendTitle(exSheet, row, c1, _OIUnitLegends.Title)
        row += 1

        For Each v In _OIUnitLegends.Items
            If v.Image Is Nothing Then
                SetLegendText(exSheet, row, c1, v.Item, v.Color)
            Else
                SetLegendImage(exSheet, row, c1, v.Image)
                SetLegendText(exSheet, row, c2, v.Item, v.Color)
                SetLegendText(exSheet, row, c3, v.Cool, Color.Blue)
                SetLegendText(exSheet, row, c4, v.Heat, Color.Red)
            End If
            e.Y = row
            row += 1
        Next

        SetLegendFrame(exSheet, s.X, s.Y, e.X, e.Y)
    End Sub
    Private Sub SetPipingLegend(exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos, ByRef row As Integer)
        Dim c1 As Integer = GetCol(exSheet, Ckey.PipeItem, legendPos)
        Dim c2 As Integer = GetCol(exSheet, Ckey.PipeEnd, legendPos)

        Dim s As New Point(c1, row)
        Dim e As New Point(c2, row)

        SetLegendTitle(exSheet, row, c1, _PipingLegends.Title)
        row += 1

        For Each v In _PipingLegends.Items
            SetLegendText(exSheet, row, c1, v)
            e.Y = row
            row += 1
        Next

        SetLegendFrame(exSheet, s.X, s.Y, e.X, e.Y)
    End Sub
    ''' <summary>
    ''' Each row shows the mark, the model and the quantity as "(x3)". Writing stops after the first
    ''' row at or past the ImageEnd row of the current page.
    ''' </summary>
    Private Sub SetBranchesLegend(legends As BLegends, exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos, ByRef row As Integer)
        Dim c1 As Integer = GetCol(exSheet, Ckey.BranchesName, legendPos)
        Dim c2 As Integer = GetCol(exSheet, Ckey.BranchesModel, legendPos)
        Dim c3 As Integer = GetCol(exSheet, Ckey.BranchesQty, legendPos)
        Dim c4 As Integer = GetCol(exSheet, Ckey.BranchesEnd, legendPos)

        Dim td As Integer = exSheet.GetRow(Ckey.ImageEnd) + OffsetRow

        Dim s As New Point(c1, row)
        Dim e As New Point(c4, row)

        SetLegendTitle(exSheet, row, c1, legends.Title)
        row += 1

        For Each kv In legends.Items
            SetLegendText(exSheet, row, c1, kv.Value.Name)
            SetLegendText(exSheet, row, c2, kv.Key)
            SetLegendText(exSheet, row, c3, String.Format("(x{0})", kv.Value.Qty))
            e.Y = row
            row += 1
            If row > td Then Exit For
        Next

        SetLegendFrame(exSheet, s.X, s.Y, e.X, e.Y)
    End Sub
    ''' <summary>
    ''' Uses the branch legend columns: the image goes in the name column and the model in the model
    ''' column, and no quantity is written. It stops at the ImageEnd row in the same way as
    ''' SetBranchesLegend.
    ''' </summary>
    Private Sub SetPMVLegend(legends As PMVLegends, exSheet As Belnedex.ExBook.EC.ExSheet, legendPos As LPos, ByRef row As Integer)
        Dim c1 As Integer = GetCol(exSheet, Ckey.BranchesName, legendPos)
        Dim c2 As Integer = GetCol(exSheet, Ckey.BranchesModel, legendPos)
        Dim c3 As Integer = GetCol(exSheet, Ckey.BranchesQty, legendPos)
        Dim c4 As Integer = GetCol(exSheet, Ckey.BranchesEnd, legendPos)

        Dim td As Integer = exSheet.GetRow(Ckey.ImageEnd) + OffsetRow

        Dim s As New Point(c1, row)
        Dim e As New Point(c4, row)

        SetLegendTitle(exSheet, row, c1, legends.Title)
        row += 1

        For Each kv In legends.Items
            SetPMVLegendImage(exSheet, row, c1, kv.Value.Image)
            SetLegendText(exSheet, row, c2, kv.Key)
            e.Y = row
            row += 1
            If row > td Then Exit For
        Next

        SetLegendFrame(exSheet, s.X, s.Y, e.X, e.Y)
    End Sub
    ''' <summary>
    ''' Draws thin black borders on the four edges of the cell rectangle from (sx, sy) to (ex, ey),
    ''' with x as the column and y as the row.
    ''' </summary>
    Private Sub SetLegendFrame(exSheet As Belnedex.ExBook.EC.ExSheet, sx As Integer, sy As Integer, ex As Integer, ey As Integer)
        exSheet.XlBook.Pos(sx, sy, ex, sy).Attr.LineTop(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(sx, sy, sx, ey).Attr.LineLeft(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(ex, sy, ex, ey).Attr.LineRight(xlBorderStyle.xlLineThin, Color.Black)
        exSheet.XlBook.Pos(sx, ey, ex, ey).Attr.LineBottom(xlBorderStyle.xlLineThin, Color.Black)
    End Sub

    ''' <summary>
    ''' Height in rows of the Left layout: each non-empty block adds its items plus a title row, and
    ''' one spacer row separates blocks. Example: 6 system rows, 5 unit rows and 6 piping rows give
    ''' 7 + 1 + 6 + 1 + 7 = 22.
    ''' </summary>
    Private Function GetLegendTotalRowCount() As Integer
        Dim cnt As Integer = 0

        If _SystemInfos.Items.Count > 0 Then
            cnt += _SystemInfos.Items.Count + 1
        End If

        If _OIUnitLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _OIUnitLegends.Items.Count + 1
        End If

        If _PipingLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _PipingLegends.Items.Count + 1
        End If

        If _BranchesLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _BranchesLegends.Items.Count + 1
        End If

        If _HeaderLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _HeaderLegends.Items.Count + 1
        End If

        If _FlowSelectorLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _FlowSelectorLegends.Items.Count + 1
        End If

        If _PMVLegends.Items.Count > 0 Then
            If cnt > 0 Then cnt += 1
            cnt += _PMVLegends.Items.Count + 1
        End If

        Return cnt
    End Function
    ''' <summary>
    ''' Height in rows of the Under layout: the larger of the tallest of the three side-by-side
    ''' blocks and the stacked fitting and PMV column with its spacer rows. Example: blocks of 7, 6
    ''' and 7 rows against branches of 4 rows plus PMV of 1 + 3 give max(7, 8) = 8.
    ''' </summary>
    Private Function GetLegendMaxRowCount() As Integer
        Dim cnt1 As Integer = Math.Max(0, _SystemInfos.Items.Count + 1)
        cnt1 = Math.Max(cnt1, _OIUnitLegends.Items.Count + 1)
        cnt1 = Math.Max(cnt1, _PipingLegends.Items.Count + 1)

        Dim cnt2 As Integer = 0
        If _BranchesLegends.Items.Count > 0 Then
            cnt2 += _BranchesLegends.Items.Count + 1
        End If

        If _HeaderLegends.Items.Count > 0 Then
            If cnt2 > 0 Then cnt2 += 1
            cnt2 += _HeaderLegends.Items.Count + 1
        End If

        If _FlowSelectorLegends.Items.Count > 0 Then
            If cnt2 > 0 Then cnt2 += 1
            cnt2 += _FlowSelectorLegends.Items.Count + 1
        End If

        If _PMVLegends.Items.Count > 0 Then
            If cnt2 > 0 Then cnt2 += 1
            cnt2 += _PMVLegends.Items.Count + 1
        End If

        Return Math.Max(cnt1, cnt2)
    End Function
    Private Function GetCol(exSheet As Belnedex.ExBook.EC.ExSheet, cellKey As Integer, legendPos As LPos) As Integer
        Dim offset As Integer = If(legendPos = LPos.Under, _UnderCkey, 0)
        Return exSheet.GetCol(cellKey + offset)
    End Function
    ''' <summary>
    ''' Titles are queued for bold, and the Contains check keeps one entry per cell.
    ''' </summary>
    Private Sub SetLegendTitle(exSheet As Belnedex.ExBook.EC.ExSheet, row As Integer, col As Integer, value As String)
        exSheet.SetValueByAddress(row, col, value)
        Dim c = New Point(col, row)
        If _BoldCells.Contains(c) = False Then _BoldCells.Add(c)
    End Sub
    ''' <summary>
    ''' Writes the value at once and records any color that is not black for the cell; a later color
    ''' for the same cell replaces the earlier one.
    ''' </summary>
    Private Sub SetLegendText(exSheet As Belnedex.ExBook.EC.ExSheet, row As Integer, col As Integer, value As String, Optional textColor As Color = Nothing)
        exSheet.SetValueByAddress(row, col, value)

        If IsNothing(textColor) = False AndAlso Not textColor.Equals(Color.Black) Then
            Dim c = New Point(col, row)
            If _ColorCells.ContainsKey(c) = False Then
                _ColorCells.Add(c, textColor)
            Else
                _ColorCells(c) = textColor
            End If
        End If
    End Sub
    Private Sub SetLegendImage(exSheet As Belnedex.ExBook.EC.ExSheet, row As Integer, col As Integer, legendImage As Image)
        exSheet.SetImageByAddress(row, col, row, col, legendImage, 2, 2, 15, 15)
    End Sub
    Private Sub SetPMVLegendImage(exSheet As Belnedex.ExBook.EC.ExSheet, row As Integer, col As Integer, legendImage As Image)
        exSheet.SetImageByAddress(row, col, row, col, legendImage, 6, 6, 6, 6)
    End Sub
    ''' <summary>
    ''' Applies the queued styles, then replaces both collections with new empty ones so the next
    ''' UpdateSheet starts clean. The points are (column, row), hence Cell(Y, X).
    ''' </summary>
    Private Sub SetStyleCell(exSheet As Belnedex.ExBook.EC.ExSheet)
        For Each c In _BoldCells
            exSheet.Cell(c.Y, c.X).Attr.FontStyle = xlFontStyle.fsBold
        Next
        _BoldCells = New List(Of Point)

        For Each kv In _ColorCells
            exSheet.Cell(kv.Key.Y, kv.Key.X).Attr.FontColor = kv.Value
        Next
        _ColorCells = New Dictionary(Of Point, Color)
    End Sub
    ''' <summary>
    ''' Splits a drawn page's graph area by the stored legend position for (floor key, page index).
    ''' Left gives the left quarter to the legend: an 800-wide area yields a 200-wide legend and a
    ''' 600-wide drawing starting at x + 200. Under gives the bottom 18 percent: a 600-high area
    ''' yields a 492-high drawing and a 108-high legend. A missing, None or NewPage position, or a
    ''' hidden legend, gives the whole area to the drawing and returns False.
    ''' </summary>
    Public Overrides Function GetLegendAreas(floor As Floor, pageIndex As Integer, graphArea As System.Drawing.RectangleF, ByRef drawingArea As System.Drawing.RectangleF, ByRef legendArea As System.Collections.Generic.List(Of System.Drawing.RectangleF)) As Boolean
        Dim result As Boolean = False
        Dim floorKey As Integer = 0
        If Not floor Is Nothing Then floorKey = floor.Key
        Dim pp = New Tuple(Of Integer, Integer)(floorKey, pageIndex)
        If Not _LegendPos.ContainsKey(pp) OrElse _LegendPos(pp) = LPos.None OrElse _LegendPos(pp) = LPos.NewPage OrElse Me.IsHideLegend Then
            drawingArea = New System.Drawing.RectangleF(graphArea.Location, graphArea.Size)
            legendArea = Nothing
        ElseIf _LegendPos(pp) = LPos.Left Then
            Dim width As Single = graphArea.Width * 0.25
            legendArea.Add(New System.Drawing.RectangleF(graphArea.Location, New System.Drawing.SizeF(width, graphArea.Height)))
            drawingArea = New System.Drawing.RectangleF(graphArea.Location.X + width, graphArea.Location.Y, graphArea.Width - width, graphArea.Height)
            result = True
        ElseIf _LegendPos(pp) = LPos.Under Then
            Dim height As Single = graphArea.Height * 0.18
            drawingArea = New System.Drawing.RectangleF(graphArea.Location, New System.Drawing.SizeF(graphArea.Width, graphArea.Height - height))
            legendArea.Add(New System.Drawing.RectangleF(graphArea.Location.X, graphArea.Location.Y + drawingArea.Height, graphArea.Width, height))
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' Builds legend shapes on a drawing page, for Left or Under only. Coordinates start at (paper
    ''' height, 0), and rows go downward by decreasing y. Left stacks every block by subtracting
    ''' each frame's height; Under places the system, unit and piping blocks side by side by adding
    ''' frame widths. The fitting and PMV blocks then stack in one column; under Under, a block that
    ''' would bring that column to 7 or more rows starts a new column at y = 0 beside the previous
    ''' block.
    ''' </summary>
    Private Sub SetLegend(page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos)
        If legendPos <> LPos.Left AndAlso legendPos <> LPos.Under Then
            Return
        End If
        Dim x As Double = page.PaperSize.Height
        Dim y As Double = 0

        'System Information (Left |)
        SetSystemInfo(page, legendPos, x, y)

        'ODU Legend (Left |)
        SetOIUnitLegend(page, legendPos, x, y)

        'Piping Legend (Left |)
        SetPipingLegend(page, legendPos, x, y)

        'Branches/TriBranches Legend (Left |)
        Dim rowCount As Integer = 0
        Dim prvShape As Belnedex.DrawingObjects.SdoShape = Nothing
        If _BranchesLegends.Items.Count > 0 Then
            prvShape = SetBranchesLegend(_BranchesLegends, page, legendPos, x, y)
            rowCount += _BranchesLegends.Items.Count + 1
        End If
        If _HeaderLegends.Items.Count > 0 Then
            If prvShape IsNot Nothing Then
                If legendPos = LPos.Left Then
                    y -= prvShape.Height
                ElseIf legendPos = LPos.Under Then
                    ' Example: a branch block of 3 items counts 4 rows; a header block of 2 items
                    ' would make 4 + 3 = 7, so it moves to a new column and the count restarts at
                    ' zero.
                    If rowCount + _HeaderLegends.Items.Count + 1 >= 7 Then
                        y = 0
                        x += prvShape.Width
                        rowCount = 0
                    Else
                        y -= prvShape.Height
                        rowCount += _HeaderLegends.Items.Count + 1
                    End If
                End If
            End If
            '200x200から取り出し
            prvShape = SetBranchesLegend(_HeaderLegends, page, legendPos, x, y)
        End If
        If _FlowSelectorLegends.Items.Count > 0 Then
            If prvShape IsNot Nothing Then
                If legendPos = LPos.Left Then
                    y -= prvShape.Height
                ElseIf legendPos = LPos.Under Then
                    If rowCount + _FlowSelectorLegends.Items.Count + 1 >= 7 Then
                        y = 0
                        x += prvShape.Width
                        rowCount = 0
                    Else
                        y -= prvShape.Height
                        rowCount += _FlowSelectorLegends.Items.Count + 1
                    End If
                End If
            End If
            '200x200から取り出し
            prvShape = SetBranchesLegend(_FlowSelectorLegends, page, legendPos, x, y)
        End If
        'PMV Legend (Left |)
        If _PMVLegends.Items.Count > 0 Then
            If prvShape IsNot Nothing Then
                If legendPos = LPos.Left Then
                    y -= prvShape.Height
                ElseIf legendPos = LPos.Under Then
                    If rowCount + _PMVLegends.Items.Count + 1 >= 7 Then
                        y = 0
                        x += prvShape.Width
                        rowCount = 0
                    Else
                        y -= prvShape.Height
                        rowCount += _PMVLegends.Items.Count + 1
                    End If
                End If
            End If
            prvShape = SetPMVLegend(_PMVLegends, page, legendPos, x, y)
        End If
    End Sub
    ''' <summary>
    ''' Each item row is two 100-wide cells, the label and then the value in its color, with
    ''' _rowHeight as the height. Afterwards x or y advances by the padded frame size, depending on
    ''' the layout.
    ''' </summary>
    Private Sub SetSystemInfo(page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos, ByRef x As Double, ByRef y As Double)
        Dim nshpX As Double = x
        Dim nshpY As Double = y
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList
        Dim nshp = SetLegendText(page, nshpX, nshpY, _SystemInfos.Title)
        nshpY -= nshp.Height
        shapeList.Add(nshp)

        For Each v In _SystemInfos.Items
            nshpX = x
            shapeList.Add(SetText(page, nshpX, nshpY, 100, _rowHeight, v.Item))
            nshpX += 100
            shapeList.Add(SetText(page, nshpX, nshpY, 100, _rowHeight, v.Value, v.Color))
            nshpY -= _rowHeight
        Next
        Dim frame = SetLegendFrame(page, shapeList)
        If legendPos = LPos.Left Then
            y -= frame.Height
        ElseIf legendPos = LPos.Under Then
            x += frame.Width
        End If
    End Sub
    ''' <summary>
    ''' Text-only entries take one 200-wide cell. Image entries use a square icon of _rowHeight
    ''' followed by cells 90, 50 and 50 wide, so both kinds span 200 units.
    ''' </summary>
    Private Sub SetOIUnitLegend(page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos, ByRef x As Double, ByRef y As Double)
        Dim nshpX As Double = x
        Dim nshpY As Double = y
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList

        Dim nshp = SetLegendText(page, nshpX, nshpY, _OIUnitLegends.Title)
        nshpY -= nshp.Height
        shapeList.Add(nshp)

        For Each v In _OIUnitLegends.Items
            nshpX = x

            If v.Image Is Nothing Then
                shapeList.Add(SetText(page, nshpX, nshpY, 200, _rowHeight, v.Item, v.Color))
            Else
                shapeList.Add(SetLegendImage(page, nshpX, nshpY, _rowHeight, _rowHeight, v.Image))
                nshpX += _rowHeight

                shapeList.Add(SetText(page, nshpX, nshpY, 90, _rowHeight, v.Item, v.Color))
                nshpX += 90

                shapeList.Add(SetText(page, nshpX, nshpY, 50, _rowHeight, v.Cool, Color.Blue))
                nshpX += 50

                shapeList.Add(SetText(page, nshpX, nshpY, 50, _rowHeight, v.Heat, Color.Red))
            End If

            nshpY -= _rowHeight
        Next
        Dim sdgFrame = SetLegendFrame(page, shapeList)
        If legendPos = LPos.Left Then
            y -= sdgFrame.Height
        ElseIf legendPos = LPos.Under Then
            x += sdgFrame.Width
        End If
    End Sub
    Private Sub SetPipingLegend(page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos, ByRef x As Double, ByRef y As Double)

        Dim nshpX As Double = x
        Dim nshpY As Double = y
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList

        Dim nshp As Belnedex.DrawingObjects.SdoTextShape = SetLegendText(page, nshpX, nshpY, _PipingLegends.Title)
        nshpY -= nshp.Height
        shapeList.Add(nshp)

        For Each v In _PipingLegends.Items
            nshpX = x
            shapeList.Add(SetText(page, nshpX, nshpY, 200, _rowHeight, v))
            nshpY -= _rowHeight
        Next
        Dim sdgFrame = SetLegendFrame(page, shapeList)
        If legendPos = LPos.Left Then
            y -= sdgFrame.Height
        ElseIf legendPos = LPos.Under Then
            x += sdgFrame.Width
        End If
    End Sub
    ''' <summary>
    ''' Rows are a mark cell (50), a model cell (100) and a quantity cell (50). The padded frame is
    ''' returned and x and y are left unchanged; SetLegend places the next block from the frame's
    ''' size.
    ''' </summary>
    Private Function SetBranchesLegend(legends As BLegends, page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos, ByRef x As Double, ByRef y As Double) As Belnedex.DrawingObjects.SdoShape
        Dim namePos As Double = 50
        Dim modelPos As Double = 100
        Dim qtyPos As Double = 50

        Dim nshpX As Double = x
        Dim nshpY As Double = y
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList
        Dim nshp = SetLegendText(page, nshpX, nshpY, legends.Title)
        nshpY -= nshp.Height
        shapeList.Add(nshp)

        For Each kv In legends.Items
            nshpX = x
            shapeList.Add(SetText(page, nshpX, nshpY, namePos, _rowHeight, kv.Value.Name))
            nshpX += namePos
            shapeList.Add(SetText(page, nshpX, nshpY, modelPos, _rowHeight, kv.Key))
            nshpX += modelPos
            shapeList.Add(SetText(page, nshpX, nshpY, qtyPos, _rowHeight, String.Format("(x{0})", kv.Value.Qty)))
            nshpY -= _rowHeight
        Next
        Return SetLegendFrame(page, shapeList)
    End Function
    ''' <summary>
    ''' Each row holds a 5 by 5 image inset by 3 units, then the model in a 100-wide cell that
    ''' starts 50 units in.
    ''' </summary>
    Private Function SetPMVLegend(legends As PMVLegends, page As Belnedex.DrawingObjects.SdoPage, legendPos As LPos, ByRef x As Double, ByRef y As Double) As Belnedex.DrawingObjects.SdoShape
        Dim modelPos As Double = 50
        Dim qtyPos As Double = 100

        Dim nshpX As Double = x
        Dim nshpY As Double = y
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList
        Dim nshp = SetLegendText(page, nshpX, nshpY, legends.Title)
        nshpY -= nshp.Height
        shapeList.Add(nshp)

        For Each kv In legends.Items
            nshpX = x
            shapeList.Add(SetLegendImage(page, nshpX + 3, nshpY - 3, 5, 5, kv.Value.Image))
            nshpX += modelPos
            shapeList.Add(SetText(page, nshpX, nshpY, qtyPos, _rowHeight, kv.Key))
            nshpX += qtyPos
            nshpY -= _rowHeight
        Next
        Return SetLegendFrame(page, shapeList)
    End Function
    ''' <summary>
    ''' Groups the block's shapes, draws a black 0.5-wide border 1 unit outside the group's bounds,
    ''' and returns an undrawn rectangle 3 units further out. Callers advance by the returned
    ''' rectangle, so blocks end up separated by this padding.
    ''' </summary>
    Private Function SetLegendFrame(page As Belnedex.DrawingObjects.SdoPage, shapeList As Belnedex.DrawingObjects.SdoShapeList) As Belnedex.DrawingObjects.SdoShape
        '描写(文字)
        Dim grpShape As Belnedex.DrawingObjects.SdoShape = page.Shapes.AddGroup(shapeList, -1)
        Dim left As Double = grpShape.RectRegion.X1 - 1
        Dim top As Double = grpShape.RectRegion.Y1 - 1
        Dim right As Double = grpShape.RectRegion.X2 + 1
        Dim bottom As Double = grpShape.RectRegion.Y2 + 1
        '描写・外枠(黒線)
        Dim llShape As Belnedex.DrawingObjects.SdoShape = page.Shapes.AddRectangle(left, top, right, bottom, -1)
        llShape.LineDraw = True
        llShape.LineColor = Color.Black
        llShape.LinePrintWidth.Items.Clear()
        llShape.LineWidth = 0.5
        llShape.FillDraw = False
        llShape.Refresh()
        '描写(透明Rectangle)透明ｵﾌﾞｼﾞｪｸﾄ...Groupedオブジェクトとしてしまう為
        left -= 3 : top -= 3
        right += 3 : bottom += 3
        Dim trShape As Belnedex.DrawingObjects.SdoShape = page.Shapes.AddRectangle(left, top, right, bottom, -1)
        trShape.LineDraw = False
        trShape.FillDraw = False
        trShape.Refresh()
        Return trShape
    End Function
    ''' <summary>
    ''' Fixed-size text cell pinned at its left-top corner, with font height 9. Empty or Nothing
    ''' values become a single space. The color is set only when it is neither empty nor black.
    ''' </summary>
    Private Function SetText(page As Belnedex.DrawingObjects.SdoPage, x As Double, y As Double, width As Double, height As Double, value As String, Optional textColor As Color = Nothing) As Belnedex.DrawingObjects.SdoTextShape
        Dim nshp As Belnedex.DrawingObjects.SdoTextShape = page.Shapes.AddText(0, 0, "", -1)
        nshp.Width = width
        nshp.Height = height
        nshp.TextFontName = GlobalModule.SpgConstants.ReportFont
        nshp.Text = If(value IsNot Nothing AndAlso value.Length > 0, value, " ")
        nshp.TextFontHeight = 9
        nshp.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
        nshp.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        If Not textColor.IsEmpty AndAlso Not textColor.Equals(Color.Black) Then
            nshp.TextColor = textColor
        End If
        nshp.Refresh()
        Return nshp
    End Function
    ''' <summary>
    ''' Bold title text whose size comes from the shape itself; callers read its Height to place the
    ''' first row.
    ''' </summary>
    Private Function SetLegendText(page As Belnedex.DrawingObjects.SdoPage, x As Double, y As Double, value As String, Optional textColor As Color = Nothing) As Belnedex.DrawingObjects.SdoTextShape
        Dim nshp As Belnedex.DrawingObjects.SdoTextShape = page.Shapes.AddText(0, 0, "", -1)
        nshp.TextFontName = GlobalModule.SpgConstants.ReportFont
        nshp.Text = value
        nshp.TextFontHeight = 9
        nshp.TextFontBold = True
        nshp.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
        nshp.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        If Not textColor.IsEmpty AndAlso Not textColor.Equals(Color.Black) Then
            nshp.TextColor = textColor
        End If
        nshp.Refresh()
        Return nshp
    End Function
    ''' <summary>
    ''' Fits the image into the width by height box while keeping its aspect ratio. A 20 by 10 image
    ''' (ratio 2) in a 10 by 10 box becomes 10 by 5, and a 10 by 20 image (ratio 0.5) becomes 5 by
    ''' 10.
    ''' </summary>
    Private Function SetLegendImage(page As Belnedex.DrawingObjects.SdoPage, x As Double, y As Double, width As Double, height As Double, legendImage As Image) As Belnedex.DrawingObjects.SdoShape
        Dim newLegendImage As Belnedex.DrawingObjects.SdoImageShape = page.Shapes.AddImage(New Belnedex.DrawingObjects.SdoPoint(0, 0), legendImage, -1)
        newLegendImage.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop
        newLegendImage.Pin = New Belnedex.DrawingObjects.SdoPoint(x, y)
        Dim rate As Double = legendImage.Width / legendImage.Height
        If width / rate <= height Then
            newLegendImage.Width = width
            newLegendImage.Height = width / rate
        Else
            newLegendImage.Width = height * rate
            newLegendImage.Height = height
        End If

        newLegendImage.Refresh()
        Return newLegendImage
    End Function
    ''' <summary>
    ''' After the base cleanup, disposes the unit legend icons created by the last GetOIUnitLegend.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        If _OIUnitLegends.Items IsNot Nothing Then
            For Each i In _OIUnitLegends.Items
                If i.Image IsNot Nothing Then
                    i.Image.Dispose()
                    i.Image = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Legend data rebuilt by GetLegendValue; these fields are left unchanged while legends are
    ''' hidden.
    ''' </summary>
    Private _SystemInfos As SysInfos
    Private _OIUnitLegends As OILegends
    Private _PipingLegends As PLegends
    Private _BranchesLegends As BLegends
    Private _HeaderLegends As BLegends
    Private _FlowSelectorLegends As BLegends
    Private _PMVLegends As PMVLegends
    ''' <summary>
    ''' Rebuilds all legend blocks from the current system and document settings; does nothing when
    ''' legends are hidden.
    ''' </summary>
    Private Sub GetLegendValue()
        If isHideLegendValue Then Return

        GetSystemInfo()
        GetOIUnitLegend()
        GetPipingLegend()
        GetBranchesLegend()
    End Sub

    ''' <summary>
    ''' Produces six rows: the indoor unit count against its maximum, the capacity ratio, the total
    ''' pipe length, the corrected cooling and sensible totals in blue, the heating total in red,
    ''' and the diversity or an empty row.
    ''' </summary>
    Private Sub GetSystemInfo()
        _SystemInfos = New SysInfos(GetString("D0013F0027"))


        ' Picks the outdoor model whose indoor-unit limit is shown. It may stay Nothing, in which
        ' case the limit is shown as 0 for systems that are not LC or RAC.
        Dim tsOU = TubingSystem.SetOutdoorUnit
        If tsOU Is Nothing AndAlso TubingSystem.OutdoorUnits IsNot Nothing AndAlso TubingSystem.OutdoorUnits.Count > 0 Then
            tsOU = TubingSystem.OutdoorUnits.ItemAt(0).Master
        ElseIf TubingSystem.isLargePAC Then
            If TubingSystem.LargePACUnits(0).SetUnit IsNot Nothing Then
                tsOU = TubingSystem.LargePACUnits(0).SetUnit
            ElseIf TubingSystem.LargePACUnits(0).Units IsNot Nothing AndAlso TubingSystem.LargePACUnits(0).Units.Count > 0 Then
                tsOU = TubingSystem.LargePACUnits(0).Units.ItemAt(0).Master
            End If
        End If

        Dim totalIUCnt As Integer = 0
        Dim iuCapa As String = GetString("D0111F0001")

        ' LC and RAC systems show the indoor unit count against itself, for example 4 of 4; other
        ' systems use the outdoor model's MaxIndoorunits.
        If TubingSystem.IsLC OrElse TubingSystem.IsRAC Then
            totalIUCnt = TubingSystem.IndoorUnits.Count
        Else
            totalIUCnt = If(tsOU IsNot Nothing, tsOU.MaxIndoorunits, 0)
        End If

        iuCapa = String.Format(iuCapa, TubingSystem.IndoorUnits.Count, totalIUCnt)
        _SystemInfos.Add(GetString("D0039F0020"), iuCapa)
        Dim ruRate As String = ""
        Dim rate As Double = 0
        ' LC, RAC and IMS systems always show 100.0%. Other systems show the cooling capacity
        ' ratio as a percentage, so 0.953 becomes "95.3%".
        If TubingSystem.IsLC OrElse TubingSystem.IsRAC OrElse TubingSystem.IsIMS Then
            rate = 100
        Else
            rate = TubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.Cool) * 100
        End If
        ruRate = rate.ToString("#0.0") & "%"
        _SystemInfos.Add(GetString("D0001F0568"), ruRate)
        ' Total length adds system tubes, outdoor connection tubes, vertical (riser) tubes and,
        ' unless psi is defined, every large PAC outdoor tube.
        Dim totalLength As Decimal = 0
        For Each t As Tube In TubingSystem.Tubes
            totalLength += t.Length
        Next
        For Each t As Tube In TubingSystem.OuConnectTubes
            totalLength += t.Length
        Next
        For Each t As Tube In TubingSystem.VerticalTubes
            totalLength += t.Length
        Next
#If Not psi Then
        If TubingSystem.isLargePAC = True Then
            For unitPos = GlobalModule.LargePACSysPos.Mid To GlobalModule.LargePACSysPos.Top
                If TubingSystem.LargePACUnits(unitPos) IsNot Nothing Then
                    If TubingSystem.LargePACUnits(unitPos).OuTubes IsNot Nothing AndAlso TubingSystem.LargePACUnits(unitPos).OuTubes.Any Then
                        For Each t As Tube In TubingSystem.LargePACUnits(unitPos).OuTubes
                            totalLength += t.Length
                        Next
                    End If
                End If
            Next
        End If
#End If
        Dim totalLengthText As String = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, totalLength, False, False)
        _SystemInfos.Add(GetString("D0001F0189"), totalLengthText)
        Dim totalCorCool As Decimal = 0
        Dim totalCorSens As Decimal = 0
        Dim totalCorHeat As Decimal = 0
        Dim canCalc As Boolean = True
        Dim isCoolingOnly As Boolean = True
        If TubingSystem.UnitType <> UnitTypeKeys.CoolOnly_with_HighEfficiency AndAlso TubingSystem.UnitType <> UnitTypeKeys.CoolOnly Then
            isCoolingOnly = False
        End If
        ' For LC and RAC systems, canCalc turns False after the first indoor unit, so only that
        ' unit's corrected values are totaled. isCoolingOnly stays True only when the system type
        ' is a cooling-only type and every indoor unit is cooling-only.
        For Each iu As IndoorUnit In TubingSystem.IndoorUnits
            If canCalc Then
                totalCorCool += iu.CorrectedCooling
                totalCorSens += iu.CorrectedSensible
                totalCorHeat += iu.CorrectedHeating
            End If
            If TubingSystem.IsLC OrElse TubingSystem.IsRAC Then
                canCalc = False
            End If
            If iu.IsCoolingOnly = False Then
                isCoolingOnly = False
            End If
        Next
        ' Cooling is shown as total/sensible in the document's heat unit.
        Dim iuCorCool As String = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Heat, totalCorCool, False, False) & "/" & _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Heat, totalCorSens, False, False)
        _SystemInfos.Add(GetString("D0111F0002"), iuCorCool, Color.Blue)

        Dim iuCorHeat As String = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Heat, totalCorHeat, False, False)
        If isCoolingOnly Then
            iuCorHeat = _CoolOnlyHeatStr
        End If
        _SystemInfos.Add(GetString("D0111F0003"), iuCorHeat, Color.Red)

        ' The diversity row, such as 130 shown as "130%", is added only when corrected values are
        ' output; otherwise an empty row keeps the block at six rows.
        If _document.IsOutputCorrectionValue = True Then
            Dim showDiversity As Integer = 1
            GlobalModule.GetBuildRegionKey()
            If showDiversity <> 0 Then
                Dim maxBulidingDiversity As String = String.Concat(TubingSystem.MaximumBuildingDiversity.ToString, "%")
                _SystemInfos.Add(GetString("D0111F0004"), maxBulidingDiversity)
            Else
                _SystemInfos.Add("", "")
            End If
        Else
            _SystemInfos.Add("", "")
        End If

    End Sub
    ''' <summary>
    ''' Disposes the icons of the previous legend before rebuilding. Three text entries come first,
    ''' the third in red, followed by icon entries: only the rated one without correction output,
    ''' otherwise one per enabled capacity display flag, in corrected, required, capability, rated
    ''' order.
    ''' </summary>
    Private Sub GetOIUnitLegend()
        If _OIUnitLegends.Items IsNot Nothing Then
            For Each i In _OIUnitLegends.Items
                If i.Image IsNot Nothing Then i.Image.Dispose()
            Next
        End If
        _OIUnitLegends = New OILegends(GetString("D0111F0005"))

        With _OIUnitLegends
            .Add(GetString("D0111F0006"))
            .Add(GetString("D0097F0002"))
            .Add(GetString("D0097F0020"), Color.Red)
            If Not _document.IsOutputCorrectionValue Then
                .Add(GetString("D0111F0008"), My.Resources.d_rated)
            Else
                If _document.Properties.ShowCorrectedCapacity Then
                    .Add(GetString("D0024F0026"), My.Resources.d_corrected)
                End If
                If _document.Properties.ShowRquiredCapacity Then
                    .Add(GetString("D0020F0060"), My.Resources.d_required_noroom)
                End If
                If _document.Properties.ShowCapabillities Then
                    .Add(GetString("D0111F0007"), My.Resources.d_capacity)
                End If
                If _document.Properties.ShowRatedCapacity Then
                    .Add(GetString("D0111F0008"), My.Resources.d_rated)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Always six lines; the second line depends on whether any non-suction tube has discharge
    ''' piping.
    ''' </summary>
    Private Sub GetPipingLegend()
        _PipingLegends = New PLegends(GetString("D0111F0009"))
        With _PipingLegends
            .Add(GetString("D0111F0010"))
            If Me.ExistDischargePiping Then
                .Add(GetString("D0111F0011"))
            Else
                .Add(GetString("D0111F0012"))
            End If
            .Add(GetString("D0111F0013"))
            .Add(GetString("D0111F0014"))
            .Add(GetString("D0111F0015"))
            .Add(GetString("D0111F0016"))
        End With
    End Sub
    ''' <summary>
    ''' Only the branch legend gives letter marks; the header joint and flow selector legends list
    ''' models without marks.
    ''' </summary>
    Private Sub GetBranchesLegend()
        Dim title As String = GetString("D0111F0017")
        _BranchesLegends = GetBranchesLegend(TubingSystem, title, True)
        title = GetString("D0111F0018")
        _HeaderLegends = GetHeaderJointsLegend(TubingSystem, title, False)

        '200x200から取り出し
        title = GetString("D0111F0019")
        _FlowSelectorLegends = GetFlowSelectorLegend(TubingSystem, title, False)

        '200x200から取り出し
        title = GetString("D0111F0020")
        _PMVLegends = GetPMVLegend(_document, TubingSystem, title)
    End Sub
    ''' <summary>
    ''' Counts branch models. For a system with an LC branch kit, only the first branch with a
    ''' master is counted, so the legend shows one entry with quantity 1.
    ''' </summary>
    Public Shared Function GetBranchesLegend(ts As TubingSystem, Optional title As String = "Branches Legend", Optional isHasName As Boolean = True) As BLegends
        Dim legends As New BLegends(title, isHasName)

        If ts.Branches IsNot Nothing Then
            Dim isLC = ts.IsLCBranchKit
            For Each b In ts.Branches
                If b.Master Is Nothing Then Continue For
                legends.Add(b.Master.Model)
                If isLC Then Exit For   'onlyOne
            Next
        End If

        Return legends
    End Function
    Public Overloads Shared Function GetHeaderJointsLegend(ts As TubingSystem, Optional title As String = "HeaderJoints Legend", Optional isHasName As Boolean = False) As BLegends
        Dim legends As New BLegends(title, isHasName)

        If ts.HeaderJoints IsNot Nothing Then
            For Each hj In ts.HeaderJoints
                If hj.Master Is Nothing Then Continue For
                legends.Add(hj.Master.Model)
            Next
        End If

        Return legends
    End Function
    ''' <summary>
    ''' Multi-type flow selectors are added in a second pass after the single ones; the quantity per
    ''' model does not depend on this order.
    ''' </summary>
    Public Overloads Shared Function GetFlowSelectorLegend(ts As TubingSystem, Optional title As String = "Flow Selector Legend", Optional isHasName As Boolean = False) As BLegends
        Dim legends As New BLegends(title, isHasName)
        Dim multis As New List(Of FlowSelector)

        If ts.FlowSelectors IsNot Nothing Then
            For Each fs In ts.FlowSelectors
                If fs.Master Is Nothing Then Continue For
                If fs.Master.IsMulti Then
                    multis.Add(fs)
                Else
                    legends.Add(fs.Master.Model)
                End If
            Next

            For Each fs In multis
                legends.Add(fs.Master.Model)
            Next
        End If

        Return legends
    End Function
    ''' <summary>
    ''' Every kit gets the same image from the document's image manager, and only the first image
    ''' per model is kept.
    ''' </summary>
    Public Overloads Shared Function GetPMVLegend(doc As Document, ts As TubingSystem, Optional title As String = "PMV Legend") As PMVLegends
        Dim legends As New PMVLegends(title)

        If ts.PMVKits IsNot Nothing Then
            For Each pmv In ts.PMVKits
                legends.Add(pmv.Master.Model, doc.ImageManager.GetImage("pmv_onsystem"))
            Next
        End If

        Return legends
    End Function
    ''' <summary>
    ''' Returns True as soon as any tube that is not suction gas has a non-zero discharge base pipe;
    ''' returns False when there are no tubes.
    ''' </summary>
    Private Function ExistDischargePiping() As Boolean
        If TubingSystem.Tubes IsNot Nothing Then
            For Each tb In TubingSystem.Tubes
                If tb.Type = TubeTypes.SuctionGas Then Continue For
                If tb.BasePipes.Discharge <> 0 Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Draws a red line from each PMV kit toward its indoor unit on a temporary layer for the
    ''' floor, with the PMV-to-unit length at its midpoint when pipe lengths are shown. Kits without
    ''' a shape or an owner are skipped, and with a floor given, only kits on that floor are drawn.
    ''' Lines and texts are tagged with their kit so SplitPageBreak keeps them on the kit's page,
    ''' and RemovePmvPipeLength deletes them afterwards.
    ''' </summary>
    Private Sub AddPmvPipeLength(ts As TubingSystem, targetFloor As Floor)
        If ts.PMVKits.Count <= 0 Then Exit Sub

        Dim page As Belnedex.DrawingObjects.SdoPage = ts.SdoPage
        Dim layerKey As Integer = GetPMVPipeLayerKey(ts, targetFloor)
        If Not page.Layers.Contains(layerKey) Then page.Layers.Add(layerKey)

        Dim floorKey As Integer = If(targetFloor IsNot Nothing, targetFloor.Key, -1)

        For Each pmv As PmvKit In ts.PMVKits
            If pmv.Shape Is Nothing OrElse pmv.OwnerIndoorUnit Is Nothing Then Continue For

            If floorKey >= 0 AndAlso floorKey <> pmv.FloorKey Then Continue For 'フロアごとの場合は一致したフロアのみ

            Dim iu As IndoorUnit = pmv.OwnerIndoorUnit
            Dim pP As Belnedex.DrawingObjects.SdoPoint = pmv.Shape.Pin
            Dim pM As Belnedex.DrawingObjects.SdoPoint = iu.Shape.Pin

            Dim offsetX As Double = 0
            Dim offsetY As Double = 0
            Dim rad As Double = Belnedex.DrawingObjects.SdoTools.GetLineAngle(pM, pP)
            Dim txtPinTypeKey As Belnedex.DrawingObjects.SdoShapePinTypes

            ' When the angle from the unit to the kit is 45 to 135 or 225 to 315 degrees, the kit
            ' pin shifts left by the kit width and the line runs vertically to the unit's Y.
            ' Otherwise the pin shifts by minus the kit height in Y, and the line runs
            ' horizontally to the unit's X.
            If (rad >= System.Math.PI * 45 / 180 AndAlso rad <= System.Math.PI * 135 / 180) OrElse (rad >= System.Math.PI * 225 / 180 AndAlso rad < System.Math.PI * 315 / 180) Then
                offsetX = -pmv.Shape.Width
                pP.Offset(offsetX, offsetY)
                pM = New Belnedex.DrawingObjects.SdoPoint(pP.X, pM.Y)
                txtPinTypeKey = CType(7, Belnedex.DrawingObjects.SdoShapePinTypes)
            Else
                offsetY = -pmv.Shape.Height
                pP.Offset(offsetX, offsetY)
                pM = New Belnedex.DrawingObjects.SdoPoint(pM.X, pP.Y)
                txtPinTypeKey = CType(3, Belnedex.DrawingObjects.SdoShapePinTypes)
            End If

            Dim printWidth = New Belnedex.DrawingObjects.SdoScalePrintValuePair(1, 1)
            Dim newLine As Belnedex.DrawingObjects.SdoShape = page.Shapes.AddLine(pP, pM, layerKey)
            newLine.LinePrintWidth.Items.Clear()
            newLine.LinePrintWidth.Items.Add(printWidth)
            newLine.LineColor = Color.Red
            newLine.LineStartTipPointStyleInfo = New Belnedex.DrawingObjects.SdoLineTipPointStyleInfo(Belnedex.DrawingObjects.SdoRoot.LineTipPointStyles.ItemOfText("四角").Key, 0.02, 0.001)
            newLine.LineStartTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Flat
            newLine.LineEndTipPointStyleInfo = New Belnedex.DrawingObjects.SdoLineTipPointStyleInfo(Belnedex.DrawingObjects.SdoRoot.LineTipPointStyles.ItemOfText("四角").Key, 0.02, 0.001)
            newLine.LineEndTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Flat
            newLine.Tag = pmv
            newLine.Refresh()
            ' The line is sent behind the indoor unit shape, so the unit is drawn over the line's
            ' end.
            page.Shapes.SetOrderBack(newLine, iu.Shape)

            If _document.Properties.ShowPipeLength Then
                Dim t As Belnedex.DrawingObjects.SdoPoint = Belnedex.DrawingObjects.SdoTools.GetMiddlePoint(pP, pM)
                Dim txt As Belnedex.DrawingObjects.SdoTextShape = page.Shapes.AddText(t, ts.OwnerCollection.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, iu.PMVtoIULength, False, False), layerKey)
                txt.PinType = txtPinTypeKey
                txt.TextFontHeight = 10
                txt.TextFontName = GlobalModule.SpgConstants.ReportFont

                txt.Tag = pmv
                txt.Refresh()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes every shape on the floor's temporary PMV layer and then the layer itself; nothing
    ''' happens when the layer does not exist.
    ''' </summary>
    Private Sub RemovePmvPipeLength(ts As TubingSystem, targetFloor As Floor)
        Dim page As Belnedex.DrawingObjects.SdoPage = ts.SdoPage
        Dim layerKey As Integer = GetPMVPipeLayerKey(ts, targetFloor)
        If page.Layers.Contains(layerKey) Then
            page.Shapes.RemoveAll(layerKey)
            page.Layers.Remove(layerKey)
        End If
    End Sub

    ''' <summary>
    ''' The key is 510 plus 1000 per floor key, so floor 3 gives 3510. Its key \ 1000 part matches
    ''' the floor encoding that GetAllPages uses.
    ''' </summary>
    Private Function GetPMVPipeLayerKey(ts As TubingSystem, targetFloor As Floor) As Integer
        Dim floorKey As Integer = 0
        If targetFloor IsNot Nothing Then
            floorKey = 510 + targetFloor.Key * 1000
        Else
            floorKey = 510
        End If
        Return floorKey
    End Function

End Class
