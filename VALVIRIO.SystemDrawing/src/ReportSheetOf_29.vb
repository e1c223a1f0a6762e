' Builds a one-page isometric drawing report sheet. The item's paper orientation decides several
' things: whether template 29 (landscape, 42 rows) or template 30 (portrait, 62 rows) is used, the
' shape of the offscreen panel, and where out-of-spec markers go. UpdateSheet follows a fixed
' sequence: check the tubing system, write the titles, initialize the sheet, render the drawing to
' a bitmap, place it between the image start and end keys, then add out-of-spec markers. The
' bitmap is produced by redrawing the drawing offscreen, saving it as a temporary DXF file and
' reopening it before capture.
Imports VALVIRIO.SystemDrawing.Model
Imports DRAWDLL = Belnedex.Win.Drawing

''' <summary>
''' シートクラス@OF-29, OF-30@アイソメ図
''' </summary>
Public Class ReportSheetOf_29
    Inherits ReportSheet

#Region "定数宣言"

    ''' <summary>
    '''  キー定数
    ''' </summary>
    Private Enum Ckey
        ''' <summary>
        ''' イメージ開始位置
        ''' </summary>
        ImageStart = 1001

        ''' <summary>
        ''' イメージ終了位置
        ''' </summary>
        ImageEnd = 1002
    End Enum

    ''' <summary>
    ''' キー定数（タイトル）
    ''' </summary>
    Private Enum TitleCkey
        ''' <summary>
        ''' タイトル
        ''' </summary>
        Title001 = 1

        ''' <summary>
        ''' Written only in simple mode with Excel output, by setSheetTitle.
        ''' </summary>
        Title10001 = 10001
    End Enum
    ''' <summary>
    ''' ページ行数
    ''' </summary>
    Dim _PageRowCnt As Integer = 42

    ''' <summary>
    ''' ヘッダー行数
    ''' </summary>
    Const _HeadRowCnt As Integer = 5

#End Region

#Region "メンバー変数"

    Dim _root As Root = Nothing
    ''' <summary>
    ''' Assigned in the constructor. It supplies the tubing system, the orientation, the sheet names
    ''' and the drawing that GetImage renders.
    ''' </summary>
    Dim _item As IsometricData = Nothing

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="item">アイソメデータ</param>
    ''' <param name="document">ドキュメントデータ</param>
    ''' <param name="pageNumber">文書内通し番号</param>
    Public Sub New(ByVal item As IsometricData, ByVal document As Document, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)

        _item = item
        _isDraw = False
        ' Registers the item's tubing system in the inherited list. Later steps read TubingSystem
        ' for the index name and for the checks.
        _tsList.Add(_item.TubingSystem)


        ' The same orientation test is repeated in setOutOfSpec and GetImage, so all three places
        ' stay consistent for a given item.
        If _item.PaperOrientationKey = IsometricDrawingPage.PaperOrientationKeys.LandScape Then
            'OF-29
            Me.Orientation = OrientationMode.Landscape

            Me.BaseSheetName = GetSheetName(29)
            _PageRowCnt = 42
        Else
            'OF-30
            Me.Orientation = OrientationMode.Portrait

            Me.BaseSheetName = GetSheetName(30)
            _PageRowCnt = 62
        End If

        ' Must run before the name assignments below, because they read TitleName.
        GetTitleName(26, "")


        Me.InsertAfterSheetName = GetSheetName(14)

        Me.IndexName = TubingSystem.SystemName.Trim
        Me.SubIndexName = item.Text & " " & TitleName

        Me._sheetName = item.Text & " " & TitleName

    End Sub

#End Region

#Region "シートを更新する"

    ''' <summary>
    ''' シートを更新する
    ''' </summary>
    ''' <param name="exSheet">対象のシートクラス</param>
    ''' <returns>True:成功 / False:失敗</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Output mode is set first because setOutOfSpec returns early in any other mode.
        Mode = Modes.Output

        If Not checkTS(TubingSystem, False) Then
            Return False
        End If

        '初期化
        setSheetTitle(exSheet)
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        ' The bitmap belongs to this method and is disposed once SetImage has placed it.
        Dim img As Bitmap = GetImage(_item)
        If Not img Is Nothing Then

            SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, img, True, 0, 0, 0, 0)
            img.Dispose()
        End If

        setOutOfSpec(exSheet)

        Return True

    End Function

    ''' <summary>
    ''' ページ数を返す
    ''' </summary>
    ''' <param name="exSheet">対象のシートクラス</param>
    ''' <param name="isReacquire">再取得の有無</param>
    ''' <returns>ページ数</returns>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        ' A failed check reports zero pages and marks PrePageCnt as -1. Otherwise the sheet is
        ' always exactly one page.
        If Not checkTS(TubingSystem, False) Then
            PrePageCnt = -1
            Return 0
        End If
        PrePageCnt = 1
        Return PrePageCnt


    End Function

#End Region

#Region "箇所不良の出力"
    ''' <summary>
    ''' Draws markers only in output mode and only when the system reports errors. The arguments
    ''' depend on orientation: 5, 4, 610 for landscape, and 11, 1, 750 for portrait.
    ''' </summary>
    Private Sub setOutOfSpec(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        If Mode <> Modes.Output Then Return
        'レポート箇所不良作成   
        If TubingSystem.ErrorCheckClass.IsReportError Then
            If _item.PaperOrientationKey = IsometricDrawingPage.PaperOrientationKeys.LandScape Then
                SetOutOfSpecImage(exSheet, _HeadRowCnt, 4, 610, -1)
            Else
                SetOutOfSpecImage(exSheet, _HeadRowCnt + 6, 1, 750, -1)
            End If

        End If

    End Sub


#End Region

#Region "シートタイトルを設定する"
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        exSheet.SetValue(TitleCkey.Title001, GetString("D0107F0000"))
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = ReportSheet.OutputMode.Excel Then 'Excel出力の際に簡易モードの場合、「D0059F0022」を１シート目のC11セルに出力する。
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If
    End Sub

#End Region

#Region "アイソメ図をビットマップに変換"

    ''' <summary>
    ''' Renders the item on a hidden panel through an IsometricDrawingPage, round-trips the result
    ''' through a DXF file, then captures a bitmap. The preview flag, the page and the panel are
    ''' always restored or disposed in Finally.
    ''' </summary>
    Private Function GetImage(ByVal item As IsometricData) As Bitmap

        Dim img As Bitmap = Nothing

        Dim orgMode As Boolean
        Dim ipage As IsometricDrawingPage
        ' This value becomes the pixel length of the panel's long side.
        Dim dpi As Double = 2500

        Dim pnl As New Panel

        If item.PaperOrientationKey = IsometricDrawingPage.PaperOrientationKeys.LandScape Then
            ' Landscape example: the height is CInt(2500 / (109 / 63)), which is about 1444.95 and
            ' rounds to 1445, and the width is 2500.
            Dim vo As Double = 109 / 63
            pnl.Height = CInt(dpi / vo)
            pnl.Width = CInt(dpi)
        Else
            ' Portrait example: the width is CInt(2500 * 34 / 45), which is about 1888.9 and
            ' rounds to 1889, and the height is 2500.
            Dim ho As Double = 34 / 45
            pnl.Width = CInt(dpi * ho)
            pnl.Height = CInt(dpi)
        End If


        ' The item's preview flag is forced to True while rendering, and the saved value is
        ' restored in Finally.
        orgMode = item.OutputPreview
        ipage = New IsometricDrawingPage(pnl)

        Try
            item.OutputPreview = True

            ipage.RefreshPage(item, False, False, Color.White)
            ' Any stale temp.dxf is removed first. The page is then saved as DXF, reopened and
            ' invalidated, so the capture reflects the reloaded file.
            Dim tmpPath As String = IO.Path.Combine(ipage.TemporaryFolderPath, "temp.dxf")
            If IO.File.Exists(tmpPath) Then
                IO.File.Delete(tmpPath)
            End If
            ipage.DrawingPage.SaveFile(tmpPath, DRAWDLL.DrawingPage.FileFormats.DXF, DRAWDLL.DrawingPage.FileVersions.AC2010, False)
            ipage.OpenFile(tmpPath)
            ipage.DrawingPage.Invalidate()

            ' Each failed capture forces a garbage collection and waits 500 ms before retrying.
            ' Tracing the counter, the loop gives up after the twelfth failed attempt, and the
            ' last exception is then rethrown.
            Dim androidCount As Integer = 0
            Dim maxRetryCount As Integer = 10
            Dim ex As Exception = Nothing

            '※AndroidでのGetImage()処理に対する暫定処理!!
            Do
                Try
                    img = ipage.DrawingPage.GetImage()
                Catch ex
                    If androidCount > maxRetryCount Then
                        Exit Do
                    End If
                    GC.Collect()
                    Threading.Thread.Sleep(500)
                End Try
                androidCount += 1
            Loop While (img Is Nothing)

            If img Is Nothing Then
                Throw ex
            End If

        Finally
            ' Restored even when rendering or capture throws.
            item.OutputPreview = orgMode
            ipage.Dispose()
            pnl.Dispose()
        End Try

        Return img

    End Function

#End Region

End Class
