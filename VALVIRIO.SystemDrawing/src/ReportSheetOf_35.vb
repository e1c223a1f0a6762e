' Fills a landscape report sheet for one tubing system that lists each flex-air standard indoor
' unit with its model name and a generated piping diagram, four units per page. GetPageCnt must
' run first, because UpdateSheet reads the page count it stores in order to copy body rows and to
' decide when to start a new page. For each unit, getValues rebuilds the shared _values structure.
' outputFlexAir then picks the unit's slot cells, renders a bitmap through DrawFlexAir using the
' scaled geometry in _ds, and either places the bitmap in the Excel sheet or saves it as a PNG for
' the PDF image list. The draw settings exist only for one UpdateSheet call and are disposed in
' its Finally block.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Public Class ReportSheetOf_35
    Inherits ReportSheet


    '/// <summary>ヘッダー行数</summary>
    Private Const _HeadRowCnt = 5
    '/// <summary>ページ行数</summary>
    Private Const _PageRowCnt As Integer = 42
    Private Const _UnitCountOfPage As Integer = 4
    ''' <summary>
    ''' Cell keys of the sheet's title area, written by setSheetTitle.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
    End Enum
    ''' <summary>
    ''' Template cell keys for the system name and for each of the four unit slots on a page: a
    ''' model name cell plus the start and end cells that bound the diagram image; getOutputPosition
    ''' selects one slot's three keys.
    ''' </summary>
    Private Enum Ckey
        System = 1001
        Model1Name = 1011
        Model1ImageStart = 1012
        Model1ImageEnd = 1013
        Model2Name = 1021
        Model2ImageStart = 1022
        Model2ImageEnd = 1023
        Model3Name = 1031
        Model3ImageStart = 1032
        Model3ImageEnd = 1033
        Model4Name = 1041
        Model4ImageStart = 1042
        Model4ImageEnd = 1043
    End Enum
    ''' <summary>
    ''' Drawing state of a tube, set by getValues and getPipeInfo: None when no tube exists (also
    ''' the default of a fresh TubeInfo), Zero when its length is 0, Input otherwise; getTubePen
    ''' maps each state to a pen colour.
    ''' </summary>
    Public Enum TubeStatus
        None
        Zero
        Input
    End Enum
    ''' <summary>
    ''' Diameter and Length are ready-made display texts; the drawing code joins them with a space.
    ''' </summary>
    Public Structure TubeInfo
        Public Status As TubeStatus
        Public Diameter As String
        Public Length As String
    End Structure
    ''' <summary>
    ''' ToBranch is only filled for Y-branch layouts on the 1am and 3am positions; both members keep
    ''' status None when no tube data is found.
    ''' </summary>
    Public Structure UnitTubeInfo
        Public ToBranch As TubeInfo
        Public ToUnit As TubeInfo
    End Structure
    ''' <summary>
    ''' Per-unit data rebuilt by getValues before each outputFlexAir call and read by every drawing
    ''' method through the _values field. OuterTubeDiameter and HeaderBranchName stay Nothing when
    ''' no connect tube or inner header exists, and the text helpers then draw nothing.
    ''' </summary>
    Public Structure OutputValues
        Public ModelName As String
        Public UseBranch As FlexAirInternalBranch
        Public OuterTubeStatus As TubeStatus
        Public OuterTubeDiameter As String
        Public HeaderBranchName As String
        Public InnerUnitList As Dictionary(Of FlexAirUnitPos, InnerUnitValue)
    End Structure
    ''' <summary>
    ''' IsLastUnit is set on exactly one entry when the list isn't empty; in the Y-branch layout
    ''' that entry's tube is drawn from the top of the trunk and it gets no Y-branch symbol.
    ''' </summary>
    Public Structure InnerUnitValue
        Public YBrName As String
        Public UnitName As String
        Public IsLastUnit As Boolean
        Public Tubes As UnitTubeInfo
    End Structure
#Region " 帳票項目、描画設定 "

    '/// <summary>出力データ</summary>
    '/// <summary>図描画設定</summary>
    Private _dpi As Integer
    ''' <summary>
    ''' Created by initializeDrawSetting during UpdateSheet and disposed in its Finally block, so
    ''' the drawing methods may use it only within that call.
    ''' </summary>
    Private _ds As DrawSettings = Nothing
    ''' <summary>
    ''' Holds every pen, brush, font, image and pixel coordinate of the diagram. Coordinates are
    ''' written for 96 dpi and multiplied by the quality scale in the constructor, so the layout
    ''' stays the same at any quality; at scale 1.5 the 262 x 600 image becomes 393 x 900 and
    ''' InTubeOffsetY 130 becomes 195.
    ''' </summary>
    Private Class DrawSettings
        Implements IDisposable
        Public ScaleDpi As Double = 1.0#
        Public ImgWidth As Integer = 262
        Public ImgHeight As Integer = 600

        Public NonTubePen As Pen
        Public ZeroTubePen As Pen
        Public TubePen As Pen
        Public HeaderBrPortPen As Pen
        Public TubeWidth As Single = 5

        Public BlackFramePen As Pen
        Public GrayFramePen As Pen
        Public FrameWidth As Single = 1.0

        Public DisabledTxtBrush As Brush
        Public DisabledBackBrush As Brush
        Public HBrBackBrush As Brush

        ''' <summary>
        ''' H4BrSize and H8BrSize are the header box sizes for four and eight ports; HBrPos gives
        ''' the box's left edge and its vertical centre.
        ''' </summary>
        Public H4BrSize As Size = New Size(60, 12)
        Public H8BrSize As Size = New Size(120, 12)
        Public HBrPos As Point = New Point(15, 40)
        Public HBrPortLen As Integer = 10
        Public HBrTxtPos As Point = New Point(100, 50)
        Public HBrDownPos As Point = New Point(20, 40)

        Public YBrImg As Image
        Public YBrSize As Size = New Size(20, 20)
        Public YBrTxtPos As Point = New Point(35, 175)

        ''' <summary>
        ''' OutTubeStrtPos is the top end of the outer tube; OutTubeDownPos is the corner where it
        ''' turns down into the trunk or, in the header layout, where it ends.
        ''' </summary>
        Public OutTubeStrtPos As Point = New Point(160, 0)
        Public OutTubeDownPos As Point = New Point(30, 40)
        Public OutTubeTxtPos As Point = New Point(150, 10)
        Public ToBrTubeTxtPos As Point = New Point(35, 95)
        Public ToUnitTubeEndPos As Point = New Point(175, 170)
        Public ToUnitTubeTxtPos As Point = New Point(55, 150)
        ''' <summary>
        ''' InTubeOffsetX is the horizontal spacing of header ports and of the tubes hanging from
        ''' them; InTubeOffsetY is the vertical step between the four unit rows.
        ''' </summary>
        Public InTubeOffsetX As Integer = 10
        Public InTubeOffsetY As Integer = 130

        Public UnitTitlePos As Point = New Point(175, 80)
        Public UnitNameSize As Size = New Size(80, 20)
        Public UnitNamePos As Point = New Point(177, 100)
        Public UnitImg As Image
        Public UnitSize As Size = New Size(84, 124)
        Public UnitPos As Point = New Point(175, 80)
        ''' <summary>
        ''' The font size is in points and is not scaled; because the bitmap's resolution is set to
        ''' the render dpi, text grows with the rest of the drawing.
        ''' </summary>
        Public DefaultFontSize As Single = 8.0
        Public DefaultFont As Font
        ''' <summary>
        ''' Right-aligns text at its X, so the outer tube's diameter ends at OutTubeTxtPos instead
        ''' of starting there.
        ''' </summary>
        Public StringFar As StringFormat

        ''' <summary>
        ''' Each Integer field multiplied by the Double scale is converted back to Integer on
        ''' assignment, so fractional results are rounded; pen widths are Single and keep their
        ''' fractions. The two images are fetched by name from the document's image manager.
        ''' </summary>
        Public Sub New(doc As Document, dpiScale As Double)
            Me.ScaleDpi = dpiScale
            ImgWidth *= dpiScale
            ImgHeight *= dpiScale
            NonTubePen = New Pen(Color.LightGray, TubeWidth * dpiScale)
            ZeroTubePen = New Pen(Color.Peru, TubeWidth * dpiScale)
            TubePen = New Pen(Color.DarkBlue, TubeWidth * dpiScale)
            HeaderBrPortPen = New Pen(Color.Black, TubeWidth * dpiScale)
            BlackFramePen = New Pen(Color.Black, FrameWidth * dpiScale)
            GrayFramePen = New Pen(Color.Gray, FrameWidth * dpiScale)
            DisabledTxtBrush = Brushes.Gray
            DisabledBackBrush = Brushes.WhiteSmoke
            HBrBackBrush = Brushes.Orange
            H4BrSize.Width *= dpiScale
            H4BrSize.Height *= dpiScale
            H8BrSize.Width *= dpiScale
            H8BrSize.Height *= dpiScale
            HBrPos.X *= dpiScale
            HBrPos.Y *= dpiScale
            HBrPortLen *= dpiScale
            HBrTxtPos.X *= dpiScale
            HBrTxtPos.Y *= dpiScale
            HBrDownPos.X *= dpiScale
            HBrDownPos.Y *= dpiScale
            YBrImg = doc.ImageManager.GetImage("tc_branch_down")
            YBrSize.Width *= dpiScale
            YBrSize.Height *= dpiScale
            YBrTxtPos.X *= dpiScale
            YBrTxtPos.Y *= dpiScale
            OutTubeStrtPos.X *= dpiScale
            OutTubeStrtPos.Y *= dpiScale
            OutTubeDownPos.X *= dpiScale
            OutTubeDownPos.Y *= dpiScale
            OutTubeTxtPos.X *= dpiScale
            OutTubeTxtPos.Y *= dpiScale
            ToBrTubeTxtPos.X *= dpiScale
            ToBrTubeTxtPos.Y *= dpiScale
            ToUnitTubeEndPos.X *= dpiScale
            ToUnitTubeEndPos.Y *= dpiScale
            ToUnitTubeTxtPos.X *= dpiScale
            ToUnitTubeTxtPos.Y *= dpiScale
            InTubeOffsetX *= dpiScale
            InTubeOffsetY *= dpiScale
            UnitTitlePos.X *= dpiScale
            UnitTitlePos.Y *= dpiScale
            UnitNameSize.Width *= dpiScale
            UnitNameSize.Height *= dpiScale
            UnitNamePos.X *= dpiScale
            UnitNamePos.Y *= dpiScale
            UnitImg = doc.ImageManager.GetImage("FlexAirIcon")
            UnitSize.Width *= dpiScale
            UnitSize.Height *= dpiScale
            UnitPos.X *= dpiScale
            UnitPos.Y *= dpiScale
            DefaultFont = New Font("Arial", DefaultFontSize)
            StringFar = New StringFormat
            StringFar.Alignment = StringAlignment.Far
        End Sub
        ''' <summary>
        ''' The two images are only released by reference, not disposed; the pens, the font and the
        ''' string format are disposed. The brushes come from the shared Brushes class and are left
        ''' alone.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If YBrImg IsNot Nothing Then
                YBrImg = Nothing
            End If
            If UnitImg IsNot Nothing Then
                UnitImg = Nothing
            End If
            NonTubePen.Dispose()
            ZeroTubePen.Dispose()
            TubePen.Dispose()
            HeaderBrPortPen.Dispose()
            BlackFramePen.Dispose()
            GrayFramePen.Dispose()
            If DefaultFont IsNot Nothing Then
                DefaultFont.Dispose()
                DefaultFont = Nothing
            End If
            If StringFar IsNot Nothing Then
                StringFar.Dispose()
                StringFar = Nothing
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Written by getValues for one indoor unit at a time and read by the drawing calls that follow
    ''' it.
    ''' </summary>
    Private _values As OutputValues
#End Region
#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ Output用
    ''' </summary>
    Public Sub New(document As Model.Document, ts As TubingSystem, pageNumber As PageNumber)
        MyBase.New(document, pageNumber)
        _tsList.Add(ts)

        Me.Orientation = OrientationMode.Landscape
        Me.BaseSheetName = GetSheetName(39)
        Me.InsertAfterSheetName = GetSheetName(14)
        Me.IndexName = TubingSystem.SystemName.Trim
        Me.SubIndexName = TubingSystem.SystemName.Trim + " " + GetString("D0053F0057").Trim    '所属(0057)リスト(0053)
        Me._sheetName = TubingSystem.SystemName.Trim + "_" + GetString("D0053F0057").Trim
    End Sub

#End Region
#Region " パブリックメソッド "
    ''' <summary>
    ''' 帳票式にデータをセットする 
    ''' </summary>
    ''' <param name="exSheet"></param>
    Public Overrides Function UpdateSheet(exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        ' Mode is set to Output first because setOutOfSpec only adds the out-of-spec image in that
        ' mode.
        Mode = Modes.Output

        If Not checkTS(TubingSystem, False) Then
            Return False
        Else
            '' [D0053F0057]リスト（所属）
            setSheetTitle(exSheet)
            ' PrePageCnt is the value stored by GetPageCnt, so that call must come first. Before
            ' any value is written, each page after the first gets body rows copied below the 5
            ' header rows; needRowCnt grows by 37 per page, so three pages call CopyRow with 42
            ' and then 79.
            Dim pageCnt = PrePageCnt
            If pageCnt > 1 Then
                Dim orgBodyRowCnt = 37  'CopyRowで追加できる行数
                Dim needRowCnt = _PageRowCnt
                For i As Integer = 1 To pageCnt - 1
                    CopyRow(exSheet, _HeadRowCnt, orgBodyRowCnt, needRowCnt)
                    needRowCnt += orgBodyRowCnt
                Next i
            End If

            '' データセット前処理
            '' 図描画設定初期化
            initializeDrawSetting()
            ' The draw settings are built just before this Try, so the Finally disposes them even
            ' when output fails partway.
            Try
            '' 図イメージ格納リスト
            ImageList = New Dictionary(Of Integer, List(Of ImageInfo))
            '' 単位タイトル
            _unitTitle = GetString("D0019F0070")
            '' シートの初期設定（ヘッダー行、ヘッダー右、オフセット行取得）
            InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
            '' System
            exSheet.SetValue(CType(Ckey.System, Integer), OffsetRow, 0, TubingSystem.SystemName)

            ' unitCnt counts only flex-air units, and unitCnt Mod 4 is the slot on the current
            ' page; pageIndex selects the PDF image list entry.
            Dim unitCnt As Integer = 0
            Dim pageIndex As Integer = 0
            For Each iu In TubingSystem.IndoorUnits
                '' フレキエア室内機のみ対象
                If Not iu.IsFlexAirStand Then
                    Continue For
                End If

                '' モデルデータセット
                getValues(iu)
                outputFlexAir(exSheet, unitCnt Mod 4, pageIndex)
                ' After every fourth unit a new page starts, except on the last page counted by
                ' GetPageCnt. With six units pageCnt is 2: units 0-3 fill slots 0-3 of page 0,
                ' after unit 3 the out-of-spec mark is set and page 1 opens, and units 4 and 5 go
                ' to slots 0 and 1 there.
                If pageIndex <> pageCnt - 1 AndAlso (unitCnt + 1) Mod 4 = 0 Then
                    setOutOfSpec(exSheet)
                    'Out of Spec
                    OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
                    'ヘッダーコピー（カスタム）
                    OffsetRow += 37
                    pageIndex += 1
                    ' The system name is repeated in the new page's System cell, relative to the
                    ' advanced OffsetRow.
                    exSheet.SetValue(CType(Ckey.System, Integer), OffsetRow, 0, TubingSystem.SystemName)
                End If
                unitCnt += 1
            Next
            ' The last page gets its out-of-spec mark here, since the loop only marks the pages it
            ' leaves.
            setOutOfSpec(exSheet)

            '' 後処理
            Finally
                _ds.Dispose()
            End Try
            Return True
        End If

    End Function
    ''' <summary>
    ''' Sheetのページ数を返す
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer

        ' On failure PrePageCnt becomes -1 while 0 pages are reported.
        If Not checkTS(TubingSystem, False) Then
            PrePageCnt = -1
            Return 0
        Else
            '出図対象、除外対象取得
            Dim unitCnt As Integer = 0
            For Each iu In TubingSystem.IndoorUnits
                If iu.IsFlexAirStand Then
                    unitCnt += 1
                End If
            Next
            ' Four units fit on a page, so 5 flex-air units give Ceiling(1.25) = 2 pages and none
            ' give 0.
            PrePageCnt = CInt(Math.Ceiling(unitCnt / 4))
            Return PrePageCnt
        End If
    End Function
#End Region
#Region "private method"
    ''' <summary>
    ''' Maps the quality setting to a render dpi and divides it by 96 to get the geometry scale:
    ''' Medium 192 gives 2.0, High 288 gives 3.0, and any other value gives 144, or 1.5.
    ''' </summary>
    Private Sub initializeDrawSetting()
        Select Case Quarity
            Case ReportSheet.QuarityMode.Medium
                _dpi = 192
            Case ReportSheet.QuarityMode.High
                _dpi = 288
            Case Else
                _dpi = 144
        End Select
        Dim writeDpi = 96
        Dim scale As Double = _dpi / writeDpi

        _ds = New DrawSettings(_document, scale)
    End Sub

    ''' <summary>
    ''' Slot-dependent results of getOutputPosition, consumed by the rest of outputFlexAir.
    ''' </summary>
    Private _modelNameCellKey As Ckey
    Private _imageStartCellKey As Ckey
    Private _imageEndCellKey As Ckey
    Private _pdfImageLeft As Integer
    Private _pdfImageRight As Integer
    ''' <summary>
    ''' Set in UpdateSheet and drawn as the title of every unit box.
    ''' </summary>
    Private _unitTitle As String

    ''' <summary>
    ''' For slot index 0 to 3, chooses the template cells and the PDF padding for the image. The
    ''' page width is 800, or 740 for Letter paper; for index 2 on a non-Letter page the left
    ''' padding is 400 and the right padding is -200. Any index other than 1 to 3 falls to slot 0.
    ''' </summary>
    Private Sub getOutputPosition(index As Integer)
        Dim sheetSize As Integer = 800
        If Me.PaperKind = System.Drawing.Printing.PaperKind.Letter Then sheetSize = 740

        If index = 3 Then
            _modelNameCellKey = Ckey.Model4Name
            _imageStartCellKey = Ckey.Model4ImageStart
            _imageEndCellKey = Ckey.Model4ImageEnd
            _pdfImageLeft = sheetSize / 4 * 3
            _pdfImageRight = 0
        ElseIf index = 2 Then
            _modelNameCellKey = Ckey.Model3Name
            _imageStartCellKey = Ckey.Model3ImageStart
            _imageEndCellKey = Ckey.Model3ImageEnd
            _pdfImageLeft = sheetSize / 4 * 2
            _pdfImageRight = -1 * sheetSize / 4 * 1
        ElseIf index = 1 Then
            _modelNameCellKey = Ckey.Model2Name
            _imageStartCellKey = Ckey.Model2ImageStart
            _imageEndCellKey = Ckey.Model2ImageEnd
            _pdfImageLeft = sheetSize / 4 * 1
            _pdfImageRight = -1 * sheetSize / 4 * 2
        Else
            _modelNameCellKey = Ckey.Model1Name
            _imageStartCellKey = Ckey.Model1ImageStart
            _imageEndCellKey = Ckey.Model1ImageEnd
            _pdfImageLeft = 0
            _pdfImageRight = -1 * sheetSize / 4 * 3
        End If
    End Sub
    ''' <summary>
    ''' Draws the current _values into a fresh bitmap whose resolution matches _dpi, then hands it
    ''' on according to the processing mode. Excel output places it between the slot's start and end
    ''' cells; other modes save a PNG and record its path with the slot padding in ImageList under
    ''' pageIndex. The bitmap is disposed once it has been placed or saved.
    ''' </summary>
    Private Sub outputFlexAir(exSheet As Belnedex.ExBook.EC.ExSheet, index As Integer, pageIndex As Integer)
        getOutputPosition(index)
        exSheet.SetValue(CType(_modelNameCellKey, Integer), OffsetRow, 0, _values.ModelName)
        Dim img As New Bitmap(_ds.ImgWidth, _ds.ImgHeight)
        img.SetResolution(_dpi, _dpi)
        Dim g = Graphics.FromImage(img)
        DrawFlexAir(g)
        g.Dispose()
        If ProcessingMode = OutputMode.Excel Then
            SetImage(exSheet, CType(_imageStartCellKey, Integer), CType(_imageEndCellKey, Integer), OffsetRow, img, True, 0, 0, 0, 0)
        Else
            ' GetTempFileName creates an empty file; it is deleted so that Save writes the PNG to
            ' that unique path.
            Dim imageName = IO.Path.GetTempFileName()
            IO.File.Delete(imageName)
            img.Save(imageName, System.Drawing.Imaging.ImageFormat.Png)
            If Not ImageList.ContainsKey(pageIndex) Then ImageList.Add(pageIndex, New List(Of ImageInfo))
            ImageList(pageIndex).Add(New ImageInfo(New Padding(_pdfImageLeft, 70, _pdfImageRight, -120), imageName))
        End If
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Adds the out-of-spec image at row 5 of the current page, only in Output mode and only when
    ''' the system's error check reports an error.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As Belnedex.ExBook.EC.ExSheet)
        '' OutOfSpec
        If Mode = Modes.Output AndAlso TubingSystem.ErrorCheckClass.IsReportError Then
            SetOutOfSpecImage(exSheet, 5 + OffsetRow, 2, 610, -1)
        End If
    End Sub
    ''' <summary>
    ''' The second title cell is only filled in simple mode for Excel output.
    ''' </summary>
    Private Sub setSheetTitle(exSheet As Belnedex.ExBook.EC.ExSheet)
        exSheet.SetValue(CType(TitleCkey.Title001, Integer), GetString("D0053F0057"))
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then exSheet.SetValue(CType(TitleCkey.Title10001, Integer), GetString("D0059F0022"))
    End Sub

#Region "Drawing"
    ''' <summary>
    ''' Draws the Y-branch layout. The outer tube runs down from OutTubeStrtPos, left to
    ''' OutTubeDownPos and down the trunk to the first unit row. Each unit then gets a horizontal
    ''' tube from the trunk to the unit, a trunk segment for its ToBranch tube and, except for the
    ''' last unit, a Y-branch symbol where they meet. Rows are stacked by InTubeOffsetY in the
    ''' dictionary's insertion order.
    ''' </summary>
    Private Sub DrawYBrTube(g As Graphics)

		Dim points As New List(Of PointF)
		points.Clear()
		points.Add(_ds.OutTubeStrtPos)
		points.Add(New Point(_ds.OutTubeStrtPos.X, _ds.OutTubeDownPos.Y))
		points.Add(_ds.OutTubeDownPos)
		points.Add(New Point(_ds.OutTubeDownPos.X, _ds.ToUnitTubeEndPos.Y))
		drawTube(g, _values.OuterTubeStatus, points)
		drawStringFar(g, _values.OuterTubeDiameter, _ds.OutTubeTxtPos.X, _ds.OutTubeTxtPos.Y)

		Dim LineOffsetY As Integer = 0
		For Each inner In _values.InnerUnitList
			Dim tube = inner.Value.Tubes.ToUnit

			points.Clear()
			' The last unit has no Y branch above it, so its unit tube also covers the trunk
			' segment from the row's top down to the turn.
			If inner.Value.IsLastUnit Then
				points.Add(New Point(_ds.OutTubeDownPos.X, LineOffsetY + _ds.OutTubeDownPos.Y))
			End If
			points.Add(New Point(_ds.OutTubeDownPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y))
			points.Add(New Point(_ds.ToUnitTubeEndPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y))
			drawTube(g, tube.Status, points)
			drawString(g, tube.Diameter + " " + tube.Length, _ds.ToUnitTubeTxtPos.X, LineOffsetY + _ds.ToUnitTubeTxtPos.Y)

			tube = inner.Value.Tubes.ToBranch
			' Without a branch tube, this row's trunk segment is not drawn.
			If tube.Status <> TubeStatus.None Then
				points.Clear()
				points.Add(New Point(_ds.OutTubeDownPos.X, LineOffsetY + _ds.OutTubeDownPos.Y))
				points.Add(New Point(_ds.OutTubeDownPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y))
				drawTube(g, tube.Status, points)
				drawString(g, tube.Diameter + " " + tube.Length, _ds.ToBrTubeTxtPos.X, LineOffsetY + _ds.ToBrTubeTxtPos.Y)
			End If

			LineOffsetY += _ds.InTubeOffsetY
		Next

		' A second pass draws the Y-branch images after all the tubes, so the symbols sit on top
		' of the tube lines.
		LineOffsetY = 0
		For Each inner In _values.InnerUnitList
			If Not inner.Value.IsLastUnit Then
				drawYBranch(g, _ds.OutTubeDownPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y)
				drawString(g, inner.Value.YBrName, _ds.YBrTxtPos.X, LineOffsetY + _ds.YBrTxtPos.Y)
			End If
			LineOffsetY += _ds.InTubeOffsetY
		Next

	End Sub
	''' <summary>
	''' Draws the header-branch layout: the outer tube stops at OutTubeDownPos, and each unit's tube
	''' drops from its own header port and turns right to the unit. Ports are used right to left;
	''' with three units at scale 1.5 the offsets are 30, 15 and 0, so the first unit's tube turns
	''' highest from the rightmost used port and the tubes do not cross. The header box is drawn
	''' last, so its filled box is painted over the tops of the port tubes.
	''' </summary>
	Private Sub DrawHeaderBrTube(g As Graphics)
		Dim LineOffsetX As Integer = (_values.InnerUnitList.Count - 1) * (_ds.InTubeOffsetX)
		Dim LineOffsetY As Integer = 0

		Dim points As New List(Of PointF)
		points.Clear()
		points.Add(_ds.OutTubeStrtPos)
		points.Add(New Point(_ds.OutTubeStrtPos.X, _ds.OutTubeDownPos.Y))
		points.Add(_ds.OutTubeDownPos)
		drawTube(g, _values.OuterTubeStatus, points)
		drawStringFar(g, _values.OuterTubeDiameter, _ds.OutTubeTxtPos.X, _ds.OutTubeTxtPos.Y)

		For Each inner In _values.InnerUnitList
			Dim tube = inner.Value.Tubes.ToUnit

			points.Clear()
			points.Add(New Point(LineOffsetX + _ds.HBrDownPos.X, _ds.HBrDownPos.Y))
			points.Add(New Point(LineOffsetX + _ds.HBrDownPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y))
			points.Add(New Point(_ds.ToUnitTubeEndPos.X, LineOffsetY + _ds.ToUnitTubeEndPos.Y))
			drawTube(g, tube.Status, points)
			drawString(g, tube.Diameter + " " + tube.Length, _ds.ToUnitTubeTxtPos.X, LineOffsetY + _ds.ToUnitTubeTxtPos.Y)

			LineOffsetX -= _ds.InTubeOffsetX
			LineOffsetY += _ds.InTubeOffsetY
		Next
		drawHeaderBranch(g, Me._values.UseBranch, _ds.HBrPos.X, _ds.HBrPos.Y)
		drawString(g, Me._values.HeaderBranchName, _ds.HBrTxtPos.X, _ds.HBrTxtPos.Y)

	End Sub
	''' <summary>
	''' Clears the bitmap and draws the tube layout chosen by UseBranch (Niny gives Y branches, any
	''' other value a header). It then draws the four unit boxes in the fixed order 1pm, 1am, 3am,
	''' 3pm; positions missing from InnerUnitList appear as grayed empty boxes.
	''' </summary>
	Private Sub DrawFlexAir(g As Graphics)
		g.Clear(Color.White)
		If _values.UseBranch = FlexAirInternalBranch.Niny Then
			DrawYBrTube(g)
		Else
			DrawHeaderBrTube(g)
		End If

		Dim LineOffsetY As Integer = 0
		For pos = 0 To 3 Step 1
			Dim unitpos As FlexAirUnitPos = 0
			If pos = 0 Then
				unitpos = FlexAirUnitPos.OnePm
			ElseIf pos = 1 Then
				unitpos = FlexAirUnitPos.OneAm
			ElseIf pos = 2 Then
				unitpos = FlexAirUnitPos.ThreeAm
			ElseIf pos = 3 Then
				unitpos = FlexAirUnitPos.ThreePm
			End If

			If _values.InnerUnitList.ContainsKey(unitpos) Then
				drawUnit(g, _values.InnerUnitList(unitpos), LineOffsetY)
			Else
				drawUnit(g, Nothing, LineOffsetY)
			End If

			LineOffsetY += _ds.InTubeOffsetY
		Next

		' Subtracting 1 from width and height keeps the frame's right and bottom edges inside the
		' bitmap.
		g.DrawRectangle(_ds.BlackFramePen, New Rectangle(0, 0, g.VisibleClipBounds.Width - 1, g.VisibleClipBounds.Height - 1))

	End Sub

	Private Sub drawTube(g As Graphics, status As ReportSheetOf_35.TubeStatus, points As List(Of PointF))
		Dim pen = getTubePen(status)
		g.DrawLines(pen, points.ToArray)
	End Sub
	''' <summary>
	''' None gives light gray, Input dark blue, and Zero or any other value the Peru colour.
	''' </summary>
	Private Function getTubePen(status As TubeStatus) As Pen
		Select Case status
			Case TubeStatus.None
				Return _ds.NonTubePen
			Case TubeStatus.Input
				Return _ds.TubePen
			Case Else
				Return _ds.ZeroTubePen
		End Select
	End Function
	''' <summary>
	''' The text helpers skip null or whitespace values, so absent names and diameters leave no
	''' trace; they fall back to the default font and black.
	''' </summary>
	Private Sub drawString(g As Graphics, value As String, X As Integer, Y As Integer, Optional font As Font = Nothing, Optional brush As Brush = Nothing)
		If Not String.IsNullOrWhiteSpace(value) Then
			If font Is Nothing Then
				font = _ds.DefaultFont
			End If
			If brush Is Nothing Then
				brush = Brushes.Black
			End If
			g.DrawString(value, font, brush, X, Y)
		End If
	End Sub
	Private Sub drawStringFar(g As Graphics, value As String, X As Integer, Y As Integer, Optional font As Font = Nothing, Optional brush As Brush = Nothing)
		If Not String.IsNullOrWhiteSpace(value) Then
			If font Is Nothing Then
				font = _ds.DefaultFont
			End If
			If brush Is Nothing Then
				brush = Brushes.Black
			End If
			g.DrawString(value, font, brush, X, Y, _ds.StringFar)
		End If
	End Sub
	''' <summary>
	''' Centres one line vertically within height, starting at Y; Font.Height is multiplied by
	''' ScaleDpi so it matches the scaled coordinates.
	''' </summary>
	Private Sub drawStringCenter(g As Graphics, value As String, height As Integer, X As Integer, Y As Integer, Optional font As Font = Nothing, Optional brush As Brush = Nothing)
		If Not String.IsNullOrWhiteSpace(value) Then
			If font Is Nothing Then
				font = _ds.DefaultFont
			End If
			If brush Is Nothing Then
				brush = Brushes.Black
			End If
			Dim strafY As Integer = (height - font.Height * _ds.ScaleDpi) / 2
			g.DrawString(value, font, brush, X, strafY + Y)
		End If
	End Sub
	''' <summary>
	''' Uses the same vertical centring for a rectangle. rc is a structure passed by value, so
	''' moving its top and shrinking it to one line leaves the caller's rectangle unchanged; the
	''' text starts at the rectangle's left edge.
	''' </summary>
	Private Sub drawStringCenter(g As Graphics, value As String, rc As Rectangle, Optional font As Font = Nothing, Optional brush As Brush = Nothing)
		If Not String.IsNullOrWhiteSpace(value) Then
			If font Is Nothing Then
				font = _ds.DefaultFont
			End If
			If brush Is Nothing Then
				brush = Brushes.Black
			End If
			Dim strafY As Integer = (rc.Height - font.Height * _ds.ScaleDpi) / 2
			rc.Y += strafY
			rc.Height = font.Height * _ds.ScaleDpi
			g.DrawString(value, font, brush, rc)
		End If
	End Sub
	''' <summary>
	''' Centres the Y-branch image on (X, Y).
	''' </summary>
	Private Sub drawYBranch(g As Graphics, X As Integer, Y As Integer)
		g.DrawImage(_ds.YBrImg, X - CInt(_ds.YBrSize.Width / 2), Y - CInt(_ds.YBrSize.Height / 2), _ds.YBrSize.Width, _ds.YBrSize.Height)
	End Sub
	''' <summary>
	''' Hachi gets the wide eight-port box and any other value the four-port box; the box is centred
	''' vertically on Y. Ports hang below it at InTubeOffsetX spacing from HBrDownPos.X, the same x
	''' positions DrawHeaderBrTube uses for its tubes; Yon stops after four ports, and any other
	''' value draws eight.
	''' </summary>
	Private Sub drawHeaderBranch(g As Graphics, branch As FlexAirInternalBranch, X As Integer, Y As Integer)
		Dim size As Size
		If branch = FlexAirInternalBranch.Hachi Then size = _ds.H8BrSize Else size = _ds.H4BrSize
		Dim rc8 As New Rectangle(New Point(X, Y - CInt(size.Height / 2)), size)
		g.FillRectangle(_ds.HBrBackBrush, rc8)
		g.DrawRectangle(_ds.BlackFramePen, rc8)
		Dim points As New List(Of PointF)
		Dim LineOffsetX As Integer = 0
		For pos = 0 To 7 Step 1
			If branch = FlexAirInternalBranch.Yon AndAlso pos >= 4 Then
				Exit For
			End If
			points.Clear()
			points.Add(New Point(LineOffsetX + _ds.HBrDownPos.X, rc8.Y + size.Height))
			points.Add(New Point(LineOffsetX + _ds.HBrDownPos.X, rc8.Y + size.Height + _ds.HBrPortLen))
			g.DrawLines(_ds.HeaderBrPortPen, points.ToArray)
			LineOffsetX += _ds.InTubeOffsetX
		Next

	End Sub
	''' <summary>
	''' A unit with a value shows its image, framed, with the unit title and its name; Nothing draws
	''' the same boxes in gray with the title only. Both rectangles are shifted down by offsetY to
	''' the slot's row.
	''' </summary>
	Private Sub drawUnit(g As Graphics, unit As InnerUnitValue?, offsetY As Integer)
		Dim rcF As New Rectangle(_ds.UnitPos.X, offsetY + _ds.UnitPos.Y, _ds.UnitSize.Width, _ds.UnitSize.Height)
		Dim rcN As New Rectangle(_ds.UnitNamePos.X, offsetY + _ds.UnitNamePos.Y, _ds.UnitNameSize.Width, _ds.UnitNameSize.Height)

		If unit.HasValue Then
			g.DrawImage(_ds.UnitImg, rcF)
			g.DrawRectangle(_ds.BlackFramePen, rcF)
			drawStringCenter(g, Me._unitTitle, _ds.UnitNameSize.Height, _ds.UnitTitlePos.X, offsetY + _ds.UnitTitlePos.Y)
			drawStringCenter(g, unit.Value.UnitName, rcN)
			g.DrawRectangle(_ds.BlackFramePen, rcN)
		Else
			g.FillRectangle(_ds.DisabledBackBrush, rcF)
			g.DrawRectangle(_ds.GrayFramePen, rcF)
			drawStringCenter(g, Me._unitTitle, _ds.UnitNameSize.Height, _ds.UnitTitlePos.X, offsetY + _ds.UnitTitlePos.Y, Nothing, _ds.DisabledTxtBrush)
			g.DrawRectangle(_ds.GrayFramePen, rcN)
		End If

	End Sub

#End Region
#Region "値セット"
	''' <summary>
	''' Replaces _values with a fresh structure for iu, so no field carries over from the previous
	''' unit.
	''' </summary>
	Private Sub getValues(iu As IndoorUnit)
		_values = New OutputValues
		_values.InnerUnitList = New Dictionary(Of FlexAirUnitPos, InnerUnitValue)
		_values.ModelName = iu.Master.ModelName
		_values.UseBranch = iu.FlexAirUseBranch
		Dim pipe = iu.GetConnectTube()
		' Without a connect tube the outer tube is None and no diameter text is set.
		If pipe Is Nothing Then
			_values.OuterTubeStatus = TubeStatus.None
		Else
			If pipe.Length = 0 Then
				_values.OuterTubeStatus = TubeStatus.Zero
			Else
				_values.OuterTubeStatus = TubeStatus.Input
			End If
			_values.OuterTubeDiameter = pipe.GetTubingSizeMergedText(" / ")
		End If
		' The header name is only taken for header layouts that have an inner header.
		If _values.UseBranch <> FlexAirInternalBranch.Niny AndAlso iu.FlexAirInnerHeader IsNot Nothing Then
			_values.HeaderBranchName = iu.FlexAirInnerHeader.ModelName
		End If


		If iu.FlexAirUnits IsNot Nothing Then
			' minU ends as the last key newly added from FlexAirUnits, and that entry is flagged
			' IsLastUnit. If FlexAirUnits is empty, minU stays 0, the list stays empty, and no
			' unit is flagged.
			Dim minU As FlexAirUnitPos = 0
			For Each unitPair In iu.FlexAirUnits
				If Not _values.InnerUnitList.ContainsKey(unitPair.Key) Then
					Dim iuV As InnerUnitValue = Nothing
					iuV.Tubes = Nothing
					_values.InnerUnitList(unitPair.Key) = iuV
					minU = unitPair.Key
				End If
				' InnerUnitValue is a structure, so the dictionary returns a copy; the copy is
				' changed and written back, otherwise the edit would be lost.
				Dim inner = _values.InnerUnitList(unitPair.Key)
				inner.UnitName = unitPair.Value.Name
				_values.InnerUnitList(unitPair.Key) = inner
			Next
			If _values.InnerUnitList.Count > 0 Then
				Dim lu = _values.InnerUnitList(minU)
				lu.IsLastUnit = True
				_values.InnerUnitList(minU) = lu
			End If
			' Maps each inner tube key to a unit position: the four direct keys fill ToUnit, and
			' the two branch keys fill ToBranch of 1am or 3am. Other keys, and tubes for positions
			' not in InnerUnitList, are skipped.
			If iu.FlexAirInnerTubes IsNot Nothing Then
				For Each innerTubePair In iu.FlexAirInnerTubes
					Dim uPos As FlexAirUnitPos = 0
					Dim isBr As Boolean = False
					If innerTubePair.Key = FlexAirTubePos.To1pm Then
						uPos = FlexAirUnitPos.OnePm
					ElseIf innerTubePair.Key = FlexAirTubePos.To3pm Then
						uPos = FlexAirUnitPos.ThreePm
					ElseIf innerTubePair.Key = FlexAirTubePos.To1am Then
						uPos = FlexAirUnitPos.OneAm
					ElseIf innerTubePair.Key = FlexAirTubePos.To3am Then
						uPos = FlexAirUnitPos.ThreeAm
					ElseIf innerTubePair.Key = FlexAirTubePos.BranchToYbr1am Then
						uPos = FlexAirUnitPos.OneAm
						isBr = True

					ElseIf innerTubePair.Key = FlexAirTubePos.BranchToYbr3am Then
						uPos = FlexAirUnitPos.ThreeAm
						isBr = True
					Else
						Continue For
					End If
					If _values.InnerUnitList.ContainsKey(uPos) Then
						' Branch tubes are kept only in the Y-branch layout; the header layout
						' draws no trunk segments for them.
						If Not isBr OrElse _values.UseBranch = FlexAirInternalBranch.Niny Then
							Dim iu1 = _values.InnerUnitList(uPos)
							If isBr Then
								iu1.Tubes.ToBranch = getPipeInfo(innerTubePair.Value)
							Else
								iu1.Tubes.ToUnit = getPipeInfo(innerTubePair.Value)
							End If
							_values.InnerUnitList(uPos) = iu1
						End If
					End If
				Next
			End If

			' Y-branch models are assigned by list index to 1pm, 1am and 3am; entries from the
			' fourth on are ignored, as are positions without a unit.
			If _values.UseBranch = FlexAirInternalBranch.Niny AndAlso iu.FlexAirInnerBranch IsNot Nothing Then
				For i = 0 To iu.FlexAirInnerBranch.Count - 1 Step 1
					Dim pos As FlexAirUnitPos = 0
					If i = 0 Then
						pos = FlexAirUnitPos.OnePm
					ElseIf i = 1 Then
						pos = FlexAirUnitPos.OneAm
					ElseIf i = 2 Then
						pos = FlexAirUnitPos.ThreeAm
					Else
						Continue For
					End If
					If _values.InnerUnitList.ContainsKey(pos) Then
						Dim iu1 = _values.InnerUnitList(pos)
						iu1.YBrName = iu.FlexAirInnerBranch(i).ModelName
						_values.InnerUnitList(pos) = iu1
					End If
				Next
			End If
		End If

	End Sub

	''' <summary>
	''' Zero-length tubes get status Zero and all others Input; starting from Nothing clears every
	''' field first. Diameter joins the liquid and suction size texts with " / ", and Length is the
	''' tube length converted through the document's unit setting.
	''' </summary>
	Private Function getPipeInfo(tube As IndoorUnit.FlexAirTube) As TubeInfo
		Dim _info As TubeInfo = Nothing
		If tube.Length = 0 Then
			_info.Status = TubeStatus.Zero
		Else
			_info.Status = TubeStatus.Input
		End If
		_info.Diameter = FixedDatas.GetPipeDiameterText(_document, tube.LiquidSize, True) + " / " + FixedDatas.GetPipeDiameterText(_document, tube.SuctionSize, True)
		_info.Length = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, tube.Length, False, False)
		Return _info
	End Function
#End Region

#End Region

End Class
