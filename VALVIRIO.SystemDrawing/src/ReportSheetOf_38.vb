' Turns one diagram page into a single report sheet that holds the diagram's name and a rendered
' image of it. The constructor stores the page, and the diagram's orientation chooses the sheet
' name and the rows per page. UpdateSheet writes the title cells, initializes the layout, then
' places the name and the image. The image comes from GetImage, which renders a working page and
' disposes it afterward. Nothing is produced unless IsOutput is True, and GetPageCnt reports 1 or
' 0 to match.
Imports ValviRio.SystemDrawing.Model
Imports ST.Common
Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects

Public Class ReportSheetOf_38
    Inherits ReportSheet

#Region "Constants"

    ''' <summary>
    ''' Rows per page; the constructor resets this to 42 for landscape or 62 for portrait.
    ''' </summary>
    Private _PageRowCnt As Integer = 42
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>1シートで作成するのか？（外部アプリにSdoPage[図面]を渡した場合Trueになる）</summary>
    ''' <remarks></remarks>
    Public Property IsOutput As Boolean = False

    ''' <summary>単一図面の場合ここにSdoPage(図面データ)が入る</summary>
    Public Property OutputSdoPage As SdoPage = Nothing

    ''' <summary>
    ''' Cell keys passed to SetValue and SetImage; ImageStart and ImageEnd mark the two ends of the
    ''' image area.
    ''' </summary>
    Private Enum Ckey
        Name = 1001                  '名称
        ImageStart = 1002            '図面イメージ
        ImageEnd = 1003
    End Enum

    ''' <summary>
    ''' Title10001 is filled only in simple mode with Excel output.
    ''' </summary>
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
    End Enum

#End Region

#Region "イニシャライズ"

    ''' <summary>
    ''' 05-38.アライメントチャート(作成要求)
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="instDiag"></param>
    ''' <param name="sdoPage"></param>
    ''' <param name="pageNumber"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Model.Document, ByVal instDiag As InstrumentDiagram, ByVal sdoPage As SdoPage, ByVal pageNumber As PageNumber)

        MyBase.New(document, pageNumber)
        OutputSdoPage = sdoPage
        _instDiagName = instDiag.TabName
        _IsDraw = True

        ' A landscape diagram uses sheet name 42 with 42 rows; every other orientation uses sheet
        ' name 43 with 62 rows.
        If instDiag.Orientation = SdoPaperOrientations.Landscape Then
            Orientation = OrientationMode.Landscape
            BaseSheetName = GetSheetName(42)        '"05-38.アライメントチャート"
            _PageRowCnt = 42
        Else
            Orientation = OrientationMode.Portrait
            BaseSheetName = GetSheetName(43)        '"05-38.アライメントチャート(作成要求)"
            _PageRowCnt = 62
        End If

        'タイトル文字列取得
        GetTitleName(38, "")

        '"アライメントチャート"
        IndexName = GetString("D0013F0065").Trim

        SubIndexName = _instDiagName & " " & IndexName

        'シート名
        _SheetName = _instDiagName & "_" & IndexName

    End Sub

#End Region

#Region "インターフェース"
    ''' <summary>
    ''' シート出力
    ''' </summary>
    ''' <param name="exSheet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean

        ' Mode is set before the IsOutput check, so it is Output even when the method returns
        ' False.
        Mode = Modes.Output

        Dim ret As Boolean = True

        '実際に図面を作成する場合のみシート内容を作成する
        If IsOutput = False Then Return False

        'シートタイトル情報設定
        setSheetTitle(exSheet)

        '初期化
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        If ProcessingMode <> ReportSheet.OutputMode.PDF Then
            '日本語以外の環境でPDFの場合は処理しない（フォントがないため）
            Dim row As Integer = 0
            '名称
            exSheet.SetValue(Ckey.Name, OffsetRow + row, 0, _instDiagName)

            Dim newImage1 As System.Drawing.Bitmap = Me.GetImage
            'ページ付き
            Me.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, newImage1, True, row, 0, 0, 0)
            ' The bitmap is disposed right after SetImage has consumed it.
            newImage1.Dispose()
        End If

        Return ret

    End Function

    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If IsOutput Then
            PrePageCnt = 1
        Else
            PrePageCnt = 0
        End If
        Return PrePageCnt
    End Function

    Private Function GetImage() As System.Drawing.Bitmap
        Dim sdoPage As SdoPage = Me.GetPage()
        ' Only the first tubing system is used to compute the shapes' bounding rectangle.
        Dim ts As TubingSystem = _document.TubingSystems.ItemAt(0)

        Dim newImage As System.Drawing.Bitmap = Me.GetPageImage(sdoPage, Me.GetShapesRect(sdoPage.Shapes, ts, 0))

        '後始末
        sdoPage.Dispose()

        Return newImage

    End Function
    ''' <summary>
    ''' SdoPage生成メソッド
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <param name="floor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPage(ByVal ts As TubingSystem, ByVal floor As Floor) As SdoPage
        ' Builds a separate page on the same root and imports the stored page, so GetImage can
        ' dispose its page without disposing OutputSdoPage; ts and floor are ignored.
        Dim sdoPage As New SdoPage(OutputSdoPage.Root)
        sdoPage.Import(OutputSdoPage)
        Return sdoPage
    End Function

    Private Sub setSheetTitle(ByVal exSheet As ExSheet)

        ' The same string key as IndexName in the constructor, here written to the title cell.
        exSheet.SetValue(TitleCkey.Title001, GetString("D0013F0065"))

        'INSTセルのタイトルに記載する文字列の追加
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
            'タイトルセルは図面2枚あるので、１枚目のみ
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If

    End Sub
#End Region

End Class
