''' <summary>
''' Fills a landscape report sheet with a picture of the first tubing system whose text is exactly
''' "Central Controls", plus title strings and the project name. UpdateSheet writes the titles,
''' initializes the sheet and sets the project name, then finds the matching system. It renders that
''' system through GetImage, which uses GetPage, and hands the bitmap to SetImage. GetPage saves and
''' restores the source page's layer visibility around building a filtered copy.
''' IsShowDetailsInLegend must be set before UpdateSheet, because it decides whether legend cells
''' are kept and which color count SetImage receives. The sheet always counts as one page.
''' </summary>
Public Class ReportSheetOf_15
    Inherits ReportSheet

#Region "Property"
    ''' <summary>サマリ（AC）詳細計 凡例詳細設定する（画面 true/false）</summary>
    ''' <remarks></remarks>
    Private isShowDetailsInLegendValue As Boolean
    ''' <summary>
    ''' Read only by UpdateSheet: True passes a color count of -3 to SetImage, while False keeps the
    ''' count at 0 and clears cells B40:F41.
    ''' </summary>
    Public Property IsShowDetailsInLegend() As Boolean
        Get
            Return Me.isShowDetailsInLegendValue
        End Get
        Set(ByVal value As Boolean)
            Me.isShowDetailsInLegendValue = value
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal document As Model.Document, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)

        Me.Orientation = OrientationMode.Landscape

        ' The template sheet is looked up by the number 15, and generated sheets are inserted
        ' directly after that template.
        Me.BaseSheetName = Me.GetSheetName(15)
        Me.InsertAfterSheetName = Me.BaseSheetName
        Me.IndexName = Me.GetString("D0053F0033").Trim
        Me.SubIndexName = Me.GetString("D0053F0020").Trim
        ' The output sheet takes the trimmed sub-index text as its name, not IndexName.
        Me._sheetName = Me.SubIndexName

    End Sub
#End Region

#Region "Method"

    ''' <summary>ReportSheet独自のシートを更新する</summary>
    ''' <param name="exSheet"> 設定するExシートオブジェクト </param>
    ''' <returns>True:正常 / False:異常</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Output mode is set before any cell on the sheet is written.
        Me.Mode = Modes.Output

        'サマリ（AC）詳細計　凡例詳細設定する（画面 true/false）

        Dim colorCnt As Integer = 0
        If Me.IsShowDetailsInLegend Then
            colorCnt = -3
        Else
            ' The legend detail block is cleared before the titles and InitializeSheet run, so
            ' that block starts empty when details are hidden.
            exSheet.XlBook.Cell("B40:F41").Clear()
        End If

        '-- シートタイトルを設定する
        Me.setSheetTitle(exSheet)

        '-- シート名を設定する
        Me.InitializeSheet(exSheet, 42, 5, False)

        '-- Case1000-- 建物名を設定する
        exSheet.SetValue(Ckey.ProjectName, Me._document.Properties.SubjectName.Trim)

        '-- Cetral Controls
        Me._tsList.Clear()
        Dim TS As Model.TubingSystem = Nothing
        For Each TS In Me._document.TubingSystems
            ' The match is exact and case-sensitive, and Exit For stops at the first hit. If no
            ' system matches, no image is placed but True is still returned.
            If TS.Text = "Central Controls" Then
                _tsList.Add(TS)
                SetImage(exSheet, Ckey.ImageStart,
                                  Ckey.ImageEnd,
                                  Me.OffsetRow,
                                  Me.GetImage(TS),
                                  False,
                                  0, 0,
                                  colorCnt,
                                  0)
                Exit For
            End If
        Next
        Return True
    End Function

    ''' <summary>シート数を返す</summary>
    ''' <param name="exSheet">設定するExシートオブジェクト</param>
    ''' <param name="isReacquire"> true:再取得 / false:取得済値使用</param>
    ''' <returns>シート数</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer
        Me.PrePageCnt = 1
        Return Me.PrePageCnt
    End Function

    ''' <summary>
    ''' Builds a filtered copy of the system's page and renders the bounds of all its shapes. It
    ''' then disposes the temporary page, so the caller owns only the returned bitmap.
    ''' </summary>
    Private Function GetImage(ByVal ts As Model.TubingSystem) As Bitmap
        Dim dp As Belnedex.DrawingObjects.SdoPage = Me.GetPage(ts, Nothing)
        Dim img As System.Drawing.Bitmap = Me.GetPageImage(ts, dp, Me.GetShapesRect(dp.Shapes, Nothing, 0))
        dp.Dispose()
        Return img
    End Function

    ''' <summary>
    ''' The floor argument is not used; the copy is always built from the whole system page.
    ''' </summary>
    Public Overloads Overrides Function GetPage(ByVal ts As Model.TubingSystem, ByVal floor As Model.Floor) As Belnedex.DrawingObjects.SdoPage
        Dim page As New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root)
        Dim dp As Belnedex.DrawingObjects.SdoPage = ts.SdoPage

        ' Each layer's visibility is stored by its Key before every layer is hidden, so the
        ' Finally block can put each one back.
        Dim isVisibles As New Dictionary(Of Integer, Boolean)
        For Each dl As Belnedex.DrawingObjects.SdoLayer In dp.Layers
            isVisibles.Add(dl.Key, dl.Visible)
            dl.Visible = False
        Next dl

        Try
            ts.Drawing.RefreshInformationLayer(True, False)
            ' Only these seven layers are shown. They are addressed by the same Key values that
            ' the restore loop uses.
            dp.Layers(12).Visible = True
            dp.Layers(260).Visible = True
            dp.Layers(10).Visible = True
            dp.Layers(108).Visible = True
            dp.Layers(2).Visible = True
            dp.Layers(3).Visible = True
            dp.Layers(271).Visible = True

            For Each s As Belnedex.DrawingObjects.SdoShape In dp.Shapes
                If TypeOf s Is Belnedex.DrawingObjects.SdoImageShape Then
                    Dim sis As Belnedex.DrawingObjects.SdoImageShape = TryCast(s, Belnedex.DrawingObjects.SdoImageShape)
                    ' The tag swap and new image are applied to the system's own page. The Finally
                    ' block does not undo them, so the source keeps the unselected state.
                    If sis.Tag.ToString = "ThumbnailBack_Select" Then

                        sis.Image = Me._document.ImageManager.GetImage("CentralControlsUnSelect".ToLower)
                        sis.Tag = "ThumbnailBack_UnSelect"
                    End If
                End If
            Next s

            ' Shapes are refreshed before Import so the copy picks up the new visibility and
            ' swapped images.
            dp.Shapes.RefreshAll()
            page.Import(dp)

        Finally
            ' This runs even if Import throws, so the source page's layers always return to their
            ' saved state, followed by RefreshInformationLayer(False, False).
            For Each kvp In isVisibles
                dp.Layers(kvp.Key).Visible = kvp.Value
            Next kvp
            ts.Drawing.RefreshInformationLayer(False, False)

        End Try

        ' The returned page is a separate object that the caller must dispose, as GetImage does.
        Return page

    End Function

#End Region

#Region "Private Method"
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        '-- シートタイトルを設定
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0053F0020"))
        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0101F0000"))
        exSheet.SetValue(TitleCkey.Title012, Me.GetString("D0101F0001"))
        exSheet.SetValue(TitleCkey.Title013, Me.GetString("D0101F0002"))
        exSheet.SetValue(TitleCkey.Title014, Me.GetString("D0101F0003"))
        exSheet.SetValue(TitleCkey.Title015, Me.GetString("D0101F0004"))
        ' Title key 10001 is written only when simple mode and Excel output are both in effect.
        If Model.RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))

        End If
    End Sub

#End Region

    ''' <summary>
    ''' These values are the cell keys passed to SetValue and SetImage.
    ''' </summary>
    Private Enum Ckey As Integer
        ProjectName = 1001
        ImageStart = 1002
        ImageEnd = 1003
    End Enum

    Private Enum TitleCkey As Integer
        Title001 = 1
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title015 = 15
        Title10001 = 10001
    End Enum

End Class
