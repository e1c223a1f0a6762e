' Builds the report sheet for one tubing system, with one page per indoor unit flagged as a DX
' kit; each page holds a table of kit values and a rendered piping diagram. GetPageCnt counts
' those units into PrePageCnt, and UpdateSheet uses that count to copy the page template rows and
' to decide when to add a new page. For each unit, getValues is called first, and then
' setExSheetValues and DrawDXKit both read the per-unit state in _values. Drawing goes through the
' shared DrawSettings _ds, built and disposed inside UpdateSheet. Each bitmap is either embedded
' in the sheet or saved as a temporary PNG listed in ImageList by page index.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Belnedex.ExBook.EC
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class ReportSheetOf_28
    Inherits ReportSheet

#Region " Private Variables 宣言 "
    ''' <summary>
    ''' Rows per printed page. InitializeSheet receives it, and it is the first row where copied
    ''' template rows are pasted for the second page.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42
    ''' <summary>
    ''' Header rows above the page body. The rows copied for extra pages start at this row.
    ''' </summary>
    Private Const _HeadRowCnt As Integer = 5
    ''' <summary>
    ''' Drawing geometry, images and pens, built in UpdateSheet from the document and the DPI
    ''' magnification and disposed at its end, so the drawing methods can only run in between.
    ''' </summary>
    Private _ds As DrawSettings = Nothing
    Private _diaUnitStr As String = ""
    Private _lngUnitStr As String = ""
    Private _capUnitStr As String = " HP"
    Private _is3Pipe As Boolean = False
    ''' <summary>
    ''' Fixed flow selectors indexed by the kit's position in the diagram. A model label is drawn
    ''' only when the list has an entry at that index.
    ''' </summary>
    Private _fsList As List(Of FixedFlowSelector) = Nothing
    ''' <summary>
    ''' When set, an extra row for fixed flow selector models is labelled, boxed and filled, and a
    ''' model name is drawn beside each FS unit image.
    ''' </summary>
    Private _drawFSmodel As Boolean = False
    ''' <summary>
    ''' Per-indoor-unit values read by both the cell writer and the drawing methods. getValues is
    ''' called before each page is written.
    ''' </summary>
    Private _values As OutputValues
#End Region

#Region " Public Methods コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="ts"></param>
    ''' <param name="pageNumber"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem, ByVal pageNumber As PageNumber)
        MyBase.New(document, pageNumber)
        ' The tubing system is added to the inherited list before the names below are built from
        ' Me.TubingSystem.
        _tsList.Add(ts)
        Me.Orientation = OrientationMode.Landscape
        Me.BaseSheetName = Me.GetSheetName(31)
        Me.InsertAfterSheetName = Me.GetSheetName(14)
        Me.IndexName = Me.TubingSystem.SystemName.Trim
        ' Index and sheet names both join the trimmed system name to the same localized suffix,
        ' with a space for the index and an underscore for the sheet.
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim + " " + Me.GetString("D0053F0050").Trim
        Me._sheetName = Me.TubingSystem.SystemName.Trim + "_" + Me.GetString("D0053F0050").Trim

        _fsList = New List(Of FixedFlowSelector)
    End Sub
#End Region

#Region " Public Methods シートの作成 "
    ''' <summary>
    ''' シートの作成
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        Me.Mode = Modes.Output

        ' An invalid tubing system writes nothing and reports failure to the caller.
        If Me.checkTS(Me.TubingSystem) = False Then Return False

        Me.setSheetTitle(exSheet)

        ' PrePageCnt is set by GetPageCnt, which must run first, and equals the number of DX kit
        ' units to print.
        Dim preCnt As Integer = Me.PrePageCnt
        ' Each page after the first gets a copy of the 37 template rows starting at row 5. With
        ' preCnt = 3, the copies land at rows 42 and 79.
        If preCnt > 1 Then
            Dim srcRow As Integer = _HeadRowCnt
            Dim srcRowCnt As Integer = 37
            Dim pdRow As Integer = _PageRowCnt
            For i As Integer = 1 To preCnt - 1
                Me.CopyRow(exSheet, srcRow, srcRowCnt, pdRow)
                pdRow += srcRowCnt
            Next
        End If

        ' The render DPI is 144 by default, 192 for Medium and 288 for High, so the magnification
        ' passed to DrawSettings is 1.5, 2 or 3.
        Dim _stdDpi As Integer = 96
        Dim _imgDpi As Integer = 144
        Select Case Me.Quarity
            Case QuarityMode.Medium
                _imgDpi = 192
            Case QuarityMode.High
                _imgDpi = 288
        End Select
        Dim _mag As Double = _imgDpi / _stdDpi
        _ds = New DrawSettings(_document, _mag)

        _diaUnitStr = _document.UnitSetting.GetUnitText(PhysicalUnitType.UnitOfPipeDiameter, True)
        ' The length unit text carries a leading space so it can be appended straight after a
        ' number. The diameter unit text is used as is.
        _lngUnitStr = " " + _document.UnitSetting.GetUnitText(PhysicalUnitType.UnitOfPipeLength, True)

        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt)

        ' Maps a page index to its images and is only filled when the output is not Excel.
        Me.ImageList = New Dictionary(Of Integer, List(Of ImageInfo))

        ' Zero-based page of the current DX kit unit. It stops advancing on the last page.
        Dim ptIndex As Integer = 0

        For Each indoor As IndoorUnit In Me.TubingSystem.IndoorUnits

            ' Only DX kit indoor units get a page, matching the count made by GetPageCnt.
            If indoor.IsDxKit = False Then Continue For

            ' シート名展開
            exSheet.SetValue(Ckey.System, Me.OffsetRow, 0, Me.TubingSystem.SystemName)

            ' Must run before the cell writing and drawing below, which read _values.
            Me.getValues(indoor)

            ' The FS model label goes one row below key 15. The two cells to its right are merged,
            ' and all three cells are boxed with a black border.
            If Me._drawFSmodel Then
                exSheet.SetValue(15, Me.OffsetRow + 1, 0, GetString("D0087F0010"))
                Dim cx As Integer = exSheet.GetCol(15)
                Dim cy As Integer = exSheet.GetRow(15) + 1 + Me.OffsetRow
                exSheet.JointCell(cx + 1, cy, cx + 2, cy)
                Dim ca As ExcelCreator6.XlsCellAttr = exSheet.XlBook.Pos(cx, cy, cx + 2, cy).Attr
                ca.LineTop(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
                ca.LineBottom(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
                ca.LineLeft(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
                ca.LineRight(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
            End If

            Me.setExSheetValues(exSheet)

            Dim bmp As New Bitmap(_ds.ImgWidth, _ds.ImgHeight)
            ' The bitmap is tagged with the render DPI chosen above.
            bmp.SetResolution(_imgDpi, _imgDpi)

            Dim g As Graphics = Graphics.FromImage(bmp)

            Me.DrawDXKit(g)

            ' The Graphics is released before the bitmap is embedded or saved.
            g.Dispose()

            ' Excel output embeds the bitmap directly between the ImageStart and ImageEnd cells of
            ' this page. Other outputs need a file on disk.
            If Me.ProcessingMode = OutputMode.Excel Then
                Me.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, Me.OffsetRow, bmp, True, 0, 0, 0, 0)
            Else
                ' GetTempFileName creates an empty file. That file is deleted, and its unique path
                ' is reused for the PNG, which is listed in ImageList under this page index with
                ' fixed padding.
                Dim fPath As String = Path.GetTempFileName
                File.Delete(fPath)
                bmp.Save(fPath, Imaging.ImageFormat.Png)
                Me.ImageList.Add(ptIndex, New List(Of ImageInfo))
                Me.ImageList(ptIndex).Add(New ImageInfo(New Padding(48, 15, -52, 15), fPath))
            End If

            bmp.Dispose()

            ' The out-of-spec image is placed using the OffsetRow of the page just written.
            Me.setOutOfSpec(exSheet)

            ' No page is added after the last one. Otherwise OffsetRow advances by the rows
            ' AddNewPage reports plus 37 rows of page body.
            If ptIndex <> preCnt - 1 Then
                Me.OffsetRow += Me.AddNewPage(exSheet, exSheet.PageRows + Me.OffsetRow, False)
                Me.OffsetRow += 37
                ptIndex += 1
            End If

        Next

        ' Drawing resources are released once every page is drawn.
        Me._ds.Dispose()

        Return True
    End Function
#End Region

#Region " Public Methods ページ数の取得 "
    ''' <summary>
    ''' ページ数の取得
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <returns>ページ数</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        ' A failed check sets PrePageCnt to -1 and reports zero pages.
        If Me.checkTS(Me.TubingSystem) = False Then
            Me.PrePageCnt = -1
            Return 0
        End If

        Me.PrePageCnt = 0

        ' Only VRF systems get pages, one per DX kit indoor unit; for any other system the count
        ' stays 0. For example, indoor units A (DX kit), B (not) and C (DX kit) give 2.
        If Me.TubingSystem.IsVRF Then
            For Each indoor As IndoorUnit In Me.TubingSystem.IndoorUnits
                If indoor.IsDxKit = False Then Continue For
                Me.PrePageCnt += 1
            Next
        End If

        Return Me.PrePageCnt
    End Function
#End Region

#Region " Private Methods Excel 出力 "
    ''' <summary>
    ''' Writes the model name and then one column per kit entry into the table cells found by Ckey,
    ''' on the current page's OffsetRow.
    ''' </summary>
    Private Sub setExSheetValues(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        ' Indoor Model
        exSheet.SetValue(Ckey.DxkitModel, Me.OffsetRow, 0, _values.ModelName)

        ' dxIndex is the column offset for the next kit. xovs and xove hold the first and last
        ' column of the boxed block, with -1 meaning no block yet.
        Dim dxIndex As Integer = 0
        Dim xovs As Integer = -1
        Dim xove As Integer = -1
        ' Columns follow the dictionary's enumeration order, not its key values.
        For Each pair As KeyValuePair(Of Integer, DxkitValue) In _values.DxkitList

            ' Fitting size, DxControl, DxValve, Elevation
            exSheet.SetValue(Ckey.Size, Me.OffsetRow, dxIndex, pair.Value.Size)
            exSheet.SetValue(Ckey.DxControl, Me.OffsetRow, dxIndex, pair.Value.DxControl)
            exSheet.SetValue(Ckey.DxValve, Me.OffsetRow, dxIndex, pair.Value.DxValve)
            exSheet.SetValue(Ckey.Elevation, Me.OffsetRow, dxIndex, pair.Value.Elevation)

            ' Dxkit model
            exSheet.SetValue(Ckey.Name, Me.OffsetRow, dxIndex, pair.Value.Name)

            ' FS model names go one row below the kit names, in the same column.
            If Me._drawFSmodel Then
                ' Fixed flow selector model
                exSheet.SetValue(Ckey.Name, Me.OffsetRow + 1, dxIndex, pair.Value.FsName)
            End If

            ' The first kit sits at offset 0 and the second at 2, skipping a column; later kits
            ' are adjacent. With three kits the offsets are 0, 2 and 3, and the box spans Size
            ' column + 2 to + 3.
            If dxIndex = 0 Then
                dxIndex += 2
            Else
                If xovs = -1 Then
                    xovs = exSheet.GetCol(Ckey.Size) + dxIndex
                    xove = xovs
                Else
                    xove += 1
                End If
                dxIndex += 1
            End If

        Next

        ' With a single kit no block exists and no border is drawn. Otherwise the box runs from
        ' the Size row to the Name row, or one row lower when FS models are shown.
        If xovs >= 0 Then
            Dim yovs As Integer = exSheet.GetRow(Ckey.Size)
            Dim yove As Integer = exSheet.GetRow(Ckey.Name)
            If Me._drawFSmodel Then
                yove += 1
            End If
            Dim ca As ExcelCreator6.XlsCellAttr = exSheet.XlBook.Pos(xovs, yovs + Me.OffsetRow, xove, yove + Me.OffsetRow).Attr
            ca.LineTop(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
            ca.LineBottom(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
            ca.LineLeft(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
            ca.LineRight(CType(16777216, ExcelCreator6.xlBorderStyle), Color.Black)
        End If

    End Sub

    Private Sub setOutOfSpec(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        If Me.Mode <> Modes.Output Then Return
        ' The image is added only in output mode and when the system's error check reports an
        ' error, at row 5 of the current page.
        If Me.TubingSystem.ErrorCheckClass.IsReportError Then
            Me.SetOutOfSpecImage(exSheet, 5 + Me.OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' Fills fixed cell keys with localized strings. Key 10001 is written only in simple mode with
    ''' Excel output.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        ' シートタイトル
        exSheet.SetValue(1, Me.GetString("D0108F0000"))

        ' 絵印
        exSheet.SetValue(11, Me.GetString("D0087F0000"))
        exSheet.SetValue(12, Me.GetString("D0087F0001"))
        exSheet.SetValue(13, Me.GetString("D0087F0002"))

        ' タイトル
        exSheet.SetValue(14, Me.GetString("D0020F0076"))
        exSheet.SetValue(15, Me.GetString("D0019F0021"))

        ' SystemDrawingMode
        If RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel Then
            exSheet.SetValue(10001, Me.GetString("D0059F0022"))
        End If

    End Sub
#End Region

#Region " Private Methods DXkit描画方法別呼び出し "
    ''' <summary>
    ''' Chooses a drawing routine from the interface type and draw pattern, and any combination not
    ''' listed leaves the bitmap blank. TcEu always uses the TCEU routine. TcTc and TcTcEf share
    ''' patterns 1 to 4, and TcTcEf adds the EF patterns and TCEU.
    ''' </summary>
    Private Sub DrawDXKit(ByVal g As Graphics)
        Select Case Me._values.DxType
            Case DxIFType.TcEu
                Me.DrawDXKitByTCEU(g)
            Case DxIFType.TcTc
                Select Case Me._values.DrawPattern
                    Case DxDrawPatterns.Pattern1
                        Me.DrawDXKitByTccPt1(g)
                    Case DxDrawPatterns.Pattern2
                        Me.DrawDXKitByTccPt2(g)
                    Case DxDrawPatterns.Pattern3
                        Me.DrawDXKitByTccPt3(g)
                    Case DxDrawPatterns.Pattern4
                        Me.DrawDXKitByTccPt4(g)
                End Select
            Case DxIFType.TcTcEf
                Select Case Me._values.DrawPattern
                    Case DxDrawPatterns.Pattern1
                        Me.DrawDXKitByTccPt1(g)
                    Case DxDrawPatterns.Pattern2
                        Me.DrawDXKitByTccPt2(g)
                    Case DxDrawPatterns.Pattern3
                        Me.DrawDXKitByTccPt3(g)
                    Case DxDrawPatterns.Pattern4
                        Me.DrawDXKitByTccPt4(g)
                    Case DxDrawPatterns.PatternEF1
                        Me.DrawDXKitByV4TCTC(g)
                    Case DxDrawPatterns.PatternEF2
                        Me.DrawDXKitByV5TCTC(g)
                    Case DxDrawPatterns.PatternEF3
                        Me.DrawDXKitByV6TCTC(g)
                    Case DxDrawPatterns.TCEU
                        Me.DrawDXKitByTCEU(g)
                End Select
        End Select
    End Sub
#End Region

#Region " Private Methods DXkitTCEU 描画 "
    ''' <summary>
    ''' Draws trunk lines up to the first branch. Then, for each kit, it draws a branch fitting, the
    ''' run to the next branch, the drop to the kit (through an FS unit in 3-pipe systems) and the
    ''' pipe labels. Each kit is shifted right by DxKitOffsetX, and each branch is raised by
    ''' BrOffsetY.
    ''' </summary>
    Private Sub DrawDXKitByTCEU(ByVal g As Graphics)

        ' The kit frame image comes from the per-unit image name; the FS unit image name is fixed.
        Dim dxImg As Image = Me._document.ImageManager.GetImage(Me._values.ImageName)
        Dim fsImg As Image = Me._document.ImageManager.GetImage("singlefs_dxdetail")

        Dim pts As New List(Of PointF)

        ' Right-aligned and vertically centred, so FS model text ends at the left edge of the FS
        ' image.
        Dim strFsPt2 As New StringFormat
        strFsPt2.Alignment = StringAlignment.Far
        strFsPt2.LineAlignment = StringAlignment.Center

        Dim fnt As New Font("Arial", 8)
        ' Brushes.Black is a shared system brush, so it is not disposed below.
        Dim brs As Brush = Brushes.Black

        Me.drawString(g, Me._values.DrawingNumber, _ds.TitleX, _ds.TitleY, Nothing, Nothing)

        With _ds.TCEU

            ' The discharge trunk is drawn only in 3-pipe systems, while the liquid and gas trunks
            ' are always drawn. Each is a horizontal line at its start Y that ends at the first
            ' branch X.
            If Me._values.Is3pipe Then
                pts.Clear()
                pts.Add(New Point(.DisTubeStrtX, .DisTubeStrtY))
                pts.Add(New Point(.DisTubeBrX, .DisTubeStrtY))
                g.DrawLines(.DisTubePen, pts.ToArray)
            End If

            pts.Clear()
            pts.Add(New Point(.LiqTubeStrtX, .LiqTubeStrtY))
            pts.Add(New Point(.LiqTubeBrX, .LiqTubeStrtY))
            g.DrawLines(.LiqTubePen, pts.ToArray)

            pts.Clear()
            pts.Add(New Point(.GasTubeStrtX, .GasTubeStrtY))
            pts.Add(New Point(.GasTubeBrX, .GasTubeStrtY))
            g.DrawLines(.GasTubePen, pts.ToArray)

            Me.drawStringFar(g, Me._values.TubeDiameter, .TubeUprTxt1X, .TubeUprTxt2Y, Nothing, Nothing)

            ' ofsX grows by DxKitOffsetX and btOfsY shrinks by BrOffsetY for each kit, so every
            ' next branch sits further right and higher. dxIndex counts kits from 0 for _fsList.
            Dim ofsX As Integer = 0
            Dim btOfsY As Integer = 0
            Dim dxIndex As Integer = 0

            For Each pair As KeyValuePair(Of Integer, DxkitValue) In Me._values.DxkitList

                ' Every entry keyed below Count gets a branch fitting. The entry keyed Count,
                ' which is read below as the final kit, is drawn as the plain end of the run.
                If pair.Key < Me._values.DxkitList.Count Then

                    If Me._values.Is3pipe Then
                        g.DrawImage(_ds.BrRImg, ofsX + .DisTubeBrX, btOfsY + .DisTubeBrY, _ds.BrWidth, _ds.BrHeight)

                        pts.Clear()
                        ' From the fitting's right edge, the upper line continues to the next
                        ' branch position, and the lower line turns down to the middle of the FS
                        ' unit image.
                        pts.Add(New Point(ofsX + .DisTubeBrX + _ds.BrWidth, btOfsY - _ds.BrOffsetY + .DisTubeStrtY))
                        pts.Add(New Point(ofsX + _ds.DxKitOffsetX + .DisTubeBrX, btOfsY - _ds.BrOffsetY + .DisTubeStrtY))
                        g.DrawLines(.DisTubePen, pts.ToArray)

                        pts.Clear()
                        pts.Add(New Point(ofsX + .DisTubeBrX + _ds.BrWidth, btOfsY + _ds.BrOffsetY + .DisTubeStrtY))
                        pts.Add(New Point(ofsX + .DisTubeEndX, btOfsY + _ds.BrOffsetY + .DisTubeStrtY))
                        ' CInt rounds the half height to even, so a height of 25 gives 12 and a
                        ' height of 27 gives 14.
                        pts.Add(New Point(ofsX + .DisTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        g.DrawLines(.DisTubePen, pts.ToArray)
                    End If

                    ' The liquid line branches the same way, but its drop ends at the middle of
                    ' the kit image and bypasses the FS unit.
                    g.DrawImage(_ds.BrRImg, ofsX + .LiqTubeBrX, btOfsY + .LiqTubeBrY, _ds.BrWidth, _ds.BrHeight)

                    pts.Clear()
                    pts.Add(New Point(ofsX + .LiqTubeBrX + _ds.BrWidth, btOfsY - _ds.BrOffsetY + .LiqTubeStrtY))
                    pts.Add(New Point(ofsX + _ds.DxKitOffsetX + .LiqTubeBrX, btOfsY - _ds.BrOffsetY + .LiqTubeStrtY))
                    g.DrawLines(.LiqTubePen, pts.ToArray)

                    pts.Clear()
                    pts.Add(New Point(ofsX + .LiqTubeBrX + _ds.BrWidth, btOfsY + _ds.BrOffsetY + .LiqTubeStrtY))
                    pts.Add(New Point(ofsX + .LiqTubeEndX, btOfsY + _ds.BrOffsetY + .LiqTubeStrtY))
                    pts.Add(New Point(ofsX + .LiqTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                    g.DrawLines(.LiqTubePen, pts.ToArray)

                    g.DrawImage(_ds.BrRImg, ofsX + .GasTubeBrX, btOfsY + .GasTubeBrY, _ds.BrWidth, _ds.BrHeight)

                    pts.Clear()
                    pts.Add(New Point(ofsX + .GasTubeBrX + _ds.BrWidth, btOfsY - _ds.BrOffsetY + .GasTubeStrtY))
                    pts.Add(New Point(ofsX + _ds.DxKitOffsetX + .GasTubeBrX, btOfsY - _ds.BrOffsetY + .GasTubeStrtY))
                    ' The gas pen depends on pipe length. A run to a further branch uses this
                    ' kit's ToBranch length, and the run into the final kit uses that kit's
                    ' ToFSunit (3-pipe) or ToKit length. With Count = 3, key 1 uses its own
                    ' ToBranch and key 2 uses key 3's pipe.
                    Dim tceuPen As Pen
                    If pair.Key < Me._values.DxkitList.Count - 1 Then
                        tceuPen = getTceuGasPen(pair.Value.TCEUPipes.ToBranch.Length)
                    Else
                        If Me._values.Is3pipe Then
                            tceuPen = getTceuGasPen(Me._values.DxkitList(Me._values.DxkitList.Count).TCEUPipes.ToFSunit.Length)
                        Else
                            tceuPen = getTceuGasPen(Me._values.DxkitList(Me._values.DxkitList.Count).TCEUPipes.ToKit.Length)
                        End If
                    End If
                    g.DrawLines(tceuPen, pts.ToArray)

                    ' In 3-pipe systems the gas drop is split at the FS unit, so the upper part
                    ' takes the ToFSunit length and the lower part the ToKit length.
                    If Me._values.Is3pipe Then
                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeBrX + _ds.BrWidth, btOfsY + .GasTubeStrtY + _ds.BrOffsetY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, btOfsY + .GasTubeStrtY + _ds.BrOffsetY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        g.DrawLines(getTceuGasPen(pair.Value.TCEUPipes.ToFSunit.Length), pts.ToArray)

                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        pts.Add(New Point(ofsX + .GasTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                        g.DrawLines(getTceuGasPen(pair.Value.TCEUPipes.ToKit.Length), pts.ToArray)
                    Else
                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeBrX + _ds.BrWidth, btOfsY + .GasTubeStrtY + _ds.BrOffsetY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, btOfsY + .GasTubeStrtY + _ds.BrOffsetY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                        g.DrawLines(getTceuGasPen(pair.Value.TCEUPipes.ToKit.Length), pts.ToArray)
                    End If

                    If _document.Properties.ShowBranchName Then
                        ' ブランチアイソレーション名称描画
                        If _is3Pipe Then
                            Me.drawString(g, pair.Value.BranchName, ofsX + .BrTxtX - 10, btOfsY + .BrTxtY, Nothing, Nothing)
                        Else
                            Me.drawString(g, pair.Value.BranchName, ofsX + .BrTxtX, btOfsY + .BrTxtY, Nothing, Nothing)
                        End If
                    End If

                    ' Labels for the run to the next branch are skipped on the branch that feeds
                    ' the final kit. They are offset by one kit step and one branch rise so that
                    ' they sit on that run.
                    If pair.Key < Me._values.DxkitList.Count - 1 Then

                        Dim kitOfsX As Integer = ofsX + _ds.DxKitOffsetX
                        Dim kitOfsY As Integer = btOfsY - _ds.BrOffsetY

                        ' Without length display, the diameter takes the position of the length
                        ' label.
                        If _document.Properties.ShowPipeLength Then
                            ' ブランチ-キット間 配管_径描画
                            Me.drawStringFar(g, pair.Value.TCEUPipes.ToBranch.Diameter, .TubeUprTxt1X + kitOfsX, .TubeUprTxt1Y + kitOfsY, Nothing, Nothing)

                            'ブランチ-キット間 配管_長さ描画
                            Me.drawStringFar(g, pair.Value.TCEUPipes.ToBranch.Length, .TubeUprTxt2X + kitOfsX, .TubeUprTxt2Y + kitOfsY, Nothing, Nothing)
                        Else
                            ' ブランチ-キット間 配管_径描画
                            Me.drawStringFar(g, pair.Value.TCEUPipes.ToBranch.Diameter, .TubeUprTxt2X + kitOfsX, .TubeUprTxt2Y + kitOfsY, Nothing, Nothing)
                        End If
                    End If

                Else

                    ' For the final kit, lines start at the branch X without a fitting and turn
                    ' down at EndX.
                    If Me._values.Is3pipe Then
                        pts.Clear()
                        pts.Add(New Point(ofsX + .DisTubeBrX, btOfsY + .DisTubeStrtY))
                        pts.Add(New Point(ofsX + .DisTubeEndX, btOfsY + .DisTubeStrtY))
                        pts.Add(New Point(ofsX + .DisTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        g.DrawLines(.DisTubePen, pts.ToArray)
                    End If

                    pts.Clear()
                    pts.Add(New Point(ofsX + .LiqTubeBrX, btOfsY + .LiqTubeStrtY))
                    pts.Add(New Point(ofsX + .LiqTubeEndX, btOfsY + .LiqTubeStrtY))
                    pts.Add(New Point(ofsX + .LiqTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                    g.DrawLines(.LiqTubePen, pts.ToArray)

                    If Me._values.Is3pipe Then
                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeBrX, btOfsY + .GasTubeStrtY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, btOfsY + .GasTubeStrtY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        Dim tceuPen As Pen
                        ' With a single kit, the upper gas line keeps the default gas pen; only
                        ' multi-kit layouts take a pen from the ToFSunit length. The FS-to-kit
                        ' segment always uses the ToKit length.
                        If Me._values.DxkitList.Count > 1 Then
                            tceuPen = getTceuGasPen(pair.Value.TCEUPipes.ToFSunit.Length)
                        Else
                            tceuPen = .GasTubePen
                        End If
                        g.DrawLines(tceuPen, pts.ToArray)
                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeEndX, .FSunitImgY + CInt(.FSunitImgHeight / 2)))
                        pts.Add(New Point(ofsX + .GasTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                        g.DrawLines(getTceuGasPen(pair.Value.TCEUPipes.ToKit.Length), pts.ToArray)
                    Else
                        pts.Clear()
                        pts.Add(New Point(ofsX + .GasTubeBrX, btOfsY + .GasTubeStrtY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, btOfsY + .GasTubeStrtY))
                        pts.Add(New Point(ofsX + .GasTubeEndX, _ds.DxKitImgY + CInt(_ds.DxKitImgHeight / 2)))
                        Dim tceuPen As Pen
                        ' The same rule holds for 2-pipe systems: a single kit keeps the default
                        ' gas pen.
                        If Me._values.DxkitList.Count > 1 Then
                            tceuPen = getTceuGasPen(pair.Value.TCEUPipes.ToKit.Length)
                        Else
                            tceuPen = .GasTubePen
                        End If
                        g.DrawLines(tceuPen, pts.ToArray)
                    End If

                End If

                ' Middle labels are drawn only when there is more than one kit. Their Y is fixed,
                ' so only X follows the kit offset. 3-pipe systems label the branch-to-FS pipe,
                ' and the others label the branch-to-kit pipe.
                If Me._values.DxkitList.Count > 1 Then
                    'ﾌﾟﾚｰﾄFSﾕﾆｯﾄ-DXﾕﾆｯﾄ間配管_径
                    If Me._values.Is3pipe Then
                        Me.drawStringFar(g, pair.Value.TCEUPipes.ToFSunit.Diameter, ofsX + .TubeMdlTxt1X, .TubeMdlTxt1Y, Nothing, Nothing)

                        'ﾌﾟﾚｰﾄFSﾕﾆｯﾄ-DXﾕﾆｯﾄ間配管_長さ
                        If _document.Properties.ShowPipeLength Then
                            Me.drawStringFar(g, pair.Value.TCEUPipes.ToFSunit.Length, ofsX + .TubeMdlTxt2X, .TubeMdlTxt2Y, Nothing, Nothing)
                        End If
                    Else
                        'ブランチ-DXユニット間配管_径
                        Me.drawStringFar(g, pair.Value.TCEUPipes.ToKit.Diameter, ofsX + .TubeMdlTxt1X, .TubeMdlTxt1Y, Nothing, Nothing)

                        'ブランチ-DXユニット間配管_長さ
                        If _document.Properties.ShowPipeLength Then
                            Me.drawStringFar(g, pair.Value.TCEUPipes.ToKit.Length, ofsX + .TubeMdlTxt2X, .TubeMdlTxt2Y, Nothing, Nothing)
                        End If
                    End If

                End If

                ' 3-pipe systems label the FS-to-kit pipe at the bottom and draw an FS unit image
                ' for every kit.
                If Me._values.Is3pipe Then
                    'ﾌﾟﾚｰﾄFSﾕﾆｯﾄ-DXキット間配管_径
                    Me.drawStringFar(g, pair.Value.TCEUPipes.ToKit.Diameter, ofsX + .TubeBtmTxt1X, .TubeBtmTxt1Y, Nothing, Nothing)

                    'ﾌﾟﾚｰﾄFSﾕﾆｯﾄ-DXキット間配管_長さ
                    If _document.Properties.ShowPipeLength Then
                        Me.drawStringFar(g, pair.Value.TCEUPipes.ToKit.Length, ofsX + .TubeBtmTxt2X, .TubeBtmTxt2Y, Nothing, Nothing)
                    End If

                    'ﾌﾟﾚｰﾄFSﾕﾆｯﾄ描画
                    g.DrawImage(fsImg, ofsX + .FSunitImgX, .FSunitImgY, .FSunitImgWidth, .FSunitImgHeight)
                    If _drawFSmodel Then
                        ' The model name is drawn only when _fsList has an entry at this kit
                        ' position, so a shorter list leaves the later FS units unlabelled.
                        If _fsList.Count > dxIndex Then
                            g.DrawString(_fsList(dxIndex).ModelName, fnt, brs, New Point(ofsX + .FSunitImgX, .FSunitImgY + CInt(.FSunitImgHeight / 2)), strFsPt2)
                        End If
                    End If
                End If

                'ＤＸキットの図枠描画
                Me.drawDXkitImage(g, dxImg, ofsX + _ds.DxKitImgX, _ds.DxKitImgY)

                'ＤＸキットの名称描画
                Me.drawString(g, pair.Value.Title, ofsX + _ds.DxKitTxtX, _ds.DxKitTxtY, Nothing, Nothing)

                ' Moves to the next kit column and raises the next branch.
                ofsX += _ds.DxKitOffsetX
                btOfsY -= _ds.BrOffsetY
                dxIndex += 1
            Next

        End With

        ' The font and format created in this method are released here. The two images come from
        ' ImageManager and are not disposed.
        fnt.Dispose()
        strFsPt2.Dispose()

    End Sub
#End Region

End Class
