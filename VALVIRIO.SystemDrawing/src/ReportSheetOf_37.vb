' Builds a landscape report sheet that shows one tubing system's drawing page by page, one page
' per floor, or a single page when there are no floors. UpdateSheet copies the page template once
' per extra floor and initialises the sheet. It then calls updateFloors, which writes the system
' name, floor and elevation and places a rendered image on each page. GetPage produces those
' images by temporarily changing document display properties and layer visibility, taking a copy
' of the page, and restoring everything in a Finally block.
Imports System.Drawing
Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_37
    Inherits ReportSheet

    ''' <summary>
    ''' Keys that SetValue and SetImage use to find template cells; Title10001 is filled only in
    ''' simple mode when producing Excel output.
    ''' </summary>
    Private Enum Ckey
        Title = 1000
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102
        Title10001 = 10001
    End Enum

    ''' <summary>
    ''' Passed to AutoWiring.DrawReportWiring in GetPage, so it must be set before the sheet is
    ''' written to take effect.
    ''' </summary>
    Private isShowElectricalIsolatorsValue As Boolean

    Private isShowMcaMocpValue As Boolean

    Public Property IsShowElectricalIsolators As Boolean
        Get
            Return isShowElectricalIsolatorsValue
        End Get
        Set(ByVal value As Boolean)
            isShowElectricalIsolatorsValue = value
        End Set
    End Property

    Public Property IsShowMcaMocp As Boolean
        Get
            Return isShowMcaMocpValue
        End Get
        Set(ByVal value As Boolean)
            isShowMcaMocpValue = value
        End Set
    End Property

    ''' <summary>
    ''' Rows in sheet
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42

    ''' <summary>
    ''' Classification table rows in Tubing System
    ''' </summary>
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document">ドキュメント</param>
    ''' <param name="ts">ゾーン</param>
    ''' <param name="pageNumber">ページ番号</param>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem, ByVal pageNumber As PageNumber)
        ' The tubing system is stored in _tsList; the index and sheet names below read it through
        ' TubingSystem, e.g. display text "A" and title "B" give sheet name "A_B" and sub-index "A
        ' B".
        MyBase.New(document, pageNumber)

        _tsList.Add(ts)

        '図面
        _isDraw = True

        '印刷の向き
        Orientation = OrientationMode.Landscape
        'シート名取得
        BaseSheetName = GetSheetName(41)
        GetTitleName(37, "")
        '挿入シートの位置を設定
        InsertAfterSheetName = GetSheetName(14)
        '目次データ
        IndexName = TubingSystem.DisplayText.Trim
        SubIndexName = TubingSystem.DisplayText.Trim & " " & TitleName.Trim
        _sheetName = TubingSystem.DisplayText.Trim & "_" & TitleName.Trim
    End Sub

    ''' <summary>
    ''' シートへの書き込み
    ''' </summary>
    ''' <param name="exSheet">ExcelCreator シート オブジェクト</param>
    ''' <returns>書き込み対象外の場合はFalse、それ以外はTrue</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        ' Mode must be Output before updateFloors runs, because setOutOfSpec only places its image
        ' in that mode.
        Me.Mode = Modes.Output 'Mode==>Output/シート 書き込み処理(ExcelOutput)

        ' A sheet whose tubing system fails the check is reported as not written, and nothing is
        ' put on it.
        If checkTS(TubingSystem, True) = False Then
            Return False
        End If

        Dim pageSpan As Integer = 37
        Dim beginRow As Integer = _PageRowCnt '開始行
        Dim floorCnt As Integer = GetFloorCnt(Nothing)

        'タイトル
        exSheet.SetValue(Ckey.Title, 0, 0, TitleName)
        If (VALVIRIO.SystemDrawing.Model.RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel) Then
            exSheet.SetValue(Ckey.Title10001, GetString("D0059F0022"))
        End If
        '必要ページ分繰り返し
        If floorCnt > 1 Then
            For i As Integer = 1 To floorCnt - 1
                'ブックへページを追加
                'セルコピー
                CopyRow(exSheet, _HeadRowCnt, pageSpan, beginRow)
                '開始行の設定
                beginRow = beginRow + pageSpan
            Next
        End If
        ' Initialises the sheet after all page copies exist, so that every copied page is covered.
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        ''フロアループ
        _floorList.Clear()
        updateFloors(exSheet)

        Return True

    End Function

    ''' <summary>
    ''' ページ数の取得
    ''' </summary>
    ''' <param name="exSheet">ExcelCreator シート オブジェクト</param>
    ''' <param name="isReacquire">ページを再取得</param>
    ''' <returns>ページ数</returns>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        'TubingSystemが存在しない場合は対象外
        If checkTS(TubingSystem, True) = False Then
            PrePageCnt = -1
            Return 0
        End If
        Dim floorCnt As Integer = GetFloorCnt(Nothing)
        ' A system with zero floors still takes one page, matching the single drawing that
        ' updateFloors writes when GetFloors yields one entry; -1 above marks a skipped sheet.
        PrePageCnt = Math.Max(floorCnt, 1)
        Return PrePageCnt

    End Function

    ''' <summary>
    ''' Updates the sheet.
    ''' </summary>
    ''' <param name="exSheet">Excel sheet.</param>
    Private Sub updateFloors(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        Dim floors As List(Of Floor) = GetFloors(Nothing)
        _floorList.Add(TubingSystem.Key, floors)
        ' When the last entry is Nothing the key stays -1, and the page-advance test below is then
        ' false for every floor.
        Dim lastFloorKey As Integer = If(floors.Last IsNot Nothing, floors.Last.Key, -1)
        For Each floor As Floor In floors
            ' PDF output skips the text and image cells but still runs the out-of-spec check and
            ' the page advance.
            If ProcessingMode <> OutputMode.PDF Then
                exSheet.SetValue(Ckey.System, OffsetRow, 0, TubingSystem.DisplayText)
                ' A Nothing floor means the whole-system drawing, so it gets no floor or elevation
                ' text.
                If Not floor Is Nothing Then
                    exSheet.SetValue(Ckey.Floor, OffsetRow, 0, GetFloorString(floor))
                    exSheet.SetValue(Ckey.Elevation, OffsetRow, 0, GetElevationString(floor))
                End If


                Dim img As Bitmap = GetImage(floor)

                SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, img, False, 0, 0, 0, 0)
                ' The bitmap is disposed once SetImage has placed it.
                img.Dispose()
            End If

            '規格外画像設定
            setOutOfSpec(exSheet)

            ' Every floor except the last adds a page, and OffsetRow moves by what AddNewPage
            ' returns plus 37 rows, the same span UpdateSheet used when it copied pages.
            If lastFloorKey <> -1 AndAlso floor.Key <> lastFloorKey Then
                OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
                OffsetRow += 37
            End If
        Next floor

    End Sub

    ''' <summary>
    ''' Sets the out of spec.
    ''' </summary>
    ''' <param name="exSheet">Excel sheet.</param>
    Private Sub setOutOfSpec(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        'Outputのみ
        If Me.Mode = Modes.Output AndAlso Me.TubingSystem.ErrorCheckClass.IsReportError Then
            ' The position is relative to OffsetRow, so the mark lands on the current floor's
            ' page.
            SetOutOfSpecImage(exSheet, 5 + OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' Gets the image.
    ''' </summary>
    ''' <returns>The image.</returns>
    ''' <param name="floor">Floor.</param>
    Private Function GetImage(ByVal floor As Floor) As Bitmap

        Dim pageObject As SdoPage = GetPage(floor)
        ' Renders only the bounding rectangle of the page's shapes; the temporary page is disposed
        ' once the bitmap exists.
        Dim result As Bitmap = GetPageImage(pageObject, GetShapesRect(pageObject.Shapes, Nothing, 0))
        pageObject.Dispose()
        Return result

    End Function


    ''' <summary>
    ''' Add Dwg to the Report.
    ''' </summary>
    ''' <param name="ts">Target Tubing System.</param>
    ''' <param name="floor">Target Floor.</param>
    Public Overrides Function GetPage(ByVal ts As TubingSystem, ByVal floor As Floor) As SdoPage
        ' The result is a new page on the same root, filled by Import below, so the drawing itself
        ' is never returned.
        Dim result As SdoPage = New SdoPage(ts.SdoPage.Root)
        Dim reportPage As SdoPage = ts.SdoPage 'Layerは公開ページで操作する

        Dim originalShowRatedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRatedCapacity
        Dim originalShowRequiredCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRquiredCapacity
        Dim originalShowCorrectedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity
        Dim originalShowCapabillities As Boolean = ts.OwnerCollection.Document.Properties.ShowCapabillities
        ' Remembers every layer's visibility before hiding them all, so the Finally block can
        ' restore each layer by key.
        Dim originalInformationLayerVisible As New Dictionary(Of Integer, Boolean)
        For Each layer As SdoLayer In reportPage.Layers
            originalInformationLayerVisible.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next layer

        Try

            ' Turns off the capacity displays before the information layer is refreshed, so they
            ' stay off the report image.
            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCapabillities = False


            ts.Drawing.RefreshInformationLayer(True, False)
            SetLayerVisible(reportPage, 520, True, floor)
            SetLayerVisible(reportPage, 521, True, floor)

            ' With no floor, symbol layers 10 and 108 are shown and wiring is drawn for all floors
            ' (-1).
            If floor Is Nothing Then
                'シンボルレイヤー
                reportPage.Layers(10).Visible = True
                reportPage.Layers(108).Visible = True
                AutoWiring.DrawReportWiring(ts, False, True, -1, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            Else
                '各階初期表示レイヤー
                For Each layer As SdoLayer In reportPage.Layers
                    ' Per-floor layer keys are floor key × 1000 plus a base; for floor 2, layer
                    ' 2010 gives 2010 \ 1000 = 2 and 2010 Mod 1000 = 10, so it is shown, while
                    ' 3108 belongs to floor 3 and is skipped.
                    If layer.Key > 1000 AndAlso layer.Key \ 1000 = floor.Key Then
                        Select Case layer.Key Mod 1000
                            Case 10
                                layer.Visible = True
                            Case 108
                                layer.Visible = True
                        End Select
                    End If
                Next layer
                AutoWiring.DrawReportWiring(ts, False, True, floor.Key, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            End If

            ' The copy is taken while the temporary visibility is active; the Finally block then
            ' undoes all of it even if drawing throws.
            result.Import(reportPage)

        Finally
            ' Restores state in the reverse order of setup: wiring offsets, layers 520/521,
            ' document properties, saved layer visibility, then the information layer is removed.
            AutoWiring.ResetPowerSupplyShapeOffset(ts)
            SetLayerVisible(reportPage, 520, False, floor)
            SetLayerVisible(reportPage, 521, False, floor)

            '元に戻す
            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = originalShowRatedCapacity
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = originalShowRequiredCapacity
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = originalShowCorrectedCapacity
            ts.OwnerCollection.Document.Properties.ShowCapabillities = originalShowCapabillities
            For Each info In originalInformationLayerVisible
                reportPage.Layers(info.Key).Visible = info.Value
            Next info

            'インフォメーションレイヤー削除
            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        Return result

    End Function

End Class
