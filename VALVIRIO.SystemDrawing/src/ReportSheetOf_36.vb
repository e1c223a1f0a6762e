' Builds a location-map report for one tubing system, with one page per floor and never fewer than
' one page. UpdateSheet does the following in order: check the system, write the titles, copy the
' template page block once for each floor beyond the first, initialize the sheet, then call
' updateFloors. updateFloors writes the system name, floor, elevation and floor image onto each
' page and advances OffsetRow from one page to the next. The image comes from GetPage, which
' temporarily changes layer visibility and document display properties, draws the report wiring,
' copies the shapes into a new page, and then restores every change.
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' シートクラス@OF-36@WHHA 位置図
''' </summary>
Public Class ReportSheetOf_36
    Inherits ReportSheet

#Region "定数宣言"

    ''' <summary>
    '''  キー定数
    ''' </summary>
    Private Enum Ckey

        ''' <summary>
        ''' タイトル
        ''' </summary>
        Title = 1000

        ''' <summary>
        ''' システム名
        ''' </summary>
        System = 1001

        ''' <summary>
        ''' イメージ開始位置
        ''' </summary>
        ImageStart = 1002

        ''' <summary>
        ''' イメージ終了位置
        ''' </summary>
        ImageEnd = 1003

        ''' <summary>
        ''' 階数
        ''' </summary>
        Floor = 1101

        ''' <summary>
        ''' 標高
        ''' </summary>
        Elevation = 1102

        ''' <summary>
        ''' シート名（簡易モード時）
        ''' </summary>
        Title10001 = 10001
    End Enum

    ''' <summary>
    ''' ページ行数
    ''' </summary>
    Const _PageRowCnt As Integer = 42

    ''' <summary>
    ''' ヘッダー行数
    ''' </summary>
    Const _HeadRowCnt As Integer = 5

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document">ドキュメントデータ</param>
    ''' <param name="pageNumber">文書内通し番号</param>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem,
                   ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        _tsList.Add(ts)
        _isDraw = True

        Me.Orientation = OrientationMode.Landscape

        ' The template comes from sheet index 40, while the title comes from index 36.
        Me.BaseSheetName = GetSheetName(40)

        GetTitleName(36, "")

        Me.InsertAfterSheetName = GetSheetName(14)

        Me.IndexName = TubingSystem.DisplayText.Trim
        Me.SubIndexName = TubingSystem.DisplayText.Trim & " " & TitleName.Trim

        ' The sheet name joins its parts with an underscore, whereas the sub-index joins them with
        ' a space.
        Me._sheetName = TubingSystem.DisplayText.Trim & "_" & TitleName.Trim
    End Sub

#End Region

#Region "シートを更新する"

    ''' <summary>
    ''' シートを更新する
    ''' </summary>
    ''' <param name="exSheet">対象のシートクラス</param>
    ''' <returns>True:成功 / False:失敗</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        Mode = Modes.Output

        If Not checkTS(TubingSystem, True) Then
            Return False
        End If

        '初期化
        Dim scanRow As Integer = 37
        ' scanRow (37) equals _PageRowCnt minus _HeadRowCnt. That is the number of body rows in
        ' each page block.
        Dim lastRow As Integer = _PageRowCnt
        Dim floorCnt As Integer = GetFloorCnt(Nothing)
        exSheet.SetValue(Ckey.Title, 0, 0, TitleName)
        If RootConstants.IsSimpleMode AndAlso ProcessingMode = ReportSheet.OutputMode.Excel Then 'Excel出力の際に簡易モードの場合、「D0059F0022」を１シート目のC11セルに出力する。
            exSheet.SetValue(Ckey.Title10001, GetString("D0059F0022"))
        End If

        ' Example with floorCnt 3: CopyRow runs twice and lastRow goes from 42 to 79 and then to
        ' 116. With one floor or none, nothing is copied.
        If floorCnt > 1 Then
            For i As Integer = 1 To floorCnt - 1
                CopyRow(exSheet, _HeadRowCnt, scanRow, lastRow)
                lastRow += scanRow
            Next
        End If
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        ' Cleared so that the Add in updateFloors does not collide with an entry left by an
        ' earlier update of the same system.
        _floorList.Clear()

        'マップ出力 
        updateFloors(exSheet)

        Return True

    End Function

    ''' <summary>
    ''' ページ数を返す
    ''' </summary>
    ''' <param name="exSheet">対象のシートクラス</param>
    ''' <param name="isReacquire">再取得の有無</param>
    ''' <returns>ページ数</returns>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        If Not checkTS(TubingSystem, True) Then
            PrePageCnt = -1
            Return 0
        End If

        Dim floorCnt As Integer = GetFloorCnt(Nothing)
        ' With no floors the count is raised to 1, so the sheet still produces one page.
        PrePageCnt = Math.Max(floorCnt, 1)
        Return PrePageCnt

    End Function

    Private Sub updateFloors(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        Dim floorList As List(Of Floor) = GetFloors(Nothing)
        _floorList.Add(Me.TubingSystem.Key, floorList)
        ' Pages are added after every floor except the one matching the last floor's key, so N
        ' floors lead to N-1 new pages. If the last entry is Nothing, the key is -1 and no pages
        ' are added.
        Dim mainFloorKey As Integer = If(floorList.Last IsNot Nothing, floorList.Last.Key, -1)

        For Each floor As Floor In floorList
            ' In PDF mode the cell values and images are skipped, but out-of-spec markers are
            ' still placed.
            If ProcessingMode <> ReportSheet.OutputMode.PDF Then
                exSheet.SetValue(Ckey.System, OffsetRow, 0, TubingSystem.DisplayText)
                If floor IsNot Nothing Then
                    exSheet.SetValue(Ckey.Floor, OffsetRow, 0, GetFloorString(floor))
                    exSheet.SetValue(Ckey.Elevation, OffsetRow, 0, GetElevationString(floor))
                End If
                Dim img As Bitmap = GetImage(floor)
                SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, OffsetRow, img, False, 0, 0, 0, 0)
                img.Dispose()
            End If
            setOutOfSpec(exSheet)
            If mainFloorKey <> -1 AndAlso floor.Key <> mainFloorKey Then
                ' A new page is appended below the current block. OffsetRow then moves past that
                ' page's 37 body rows, so the next floor writes into the new page.
                OffsetRow += AddNewPage(exSheet, exSheet.PageRows + OffsetRow, False)
                OffsetRow += _PageRowCnt - _HeadRowCnt
            End If
        Next

    End Sub

#End Region

#Region "箇所不良の出力"
    Private Sub setOutOfSpec(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)
        If Mode <> Modes.Output Then
            Return
        End If

        If TubingSystem.ErrorCheckClass.IsReportError Then

            ' The row is offset by OffsetRow, so each floor page gets its markers on its own page.
            SetOutOfSpecImage(exSheet, _HeadRowCnt + OffsetRow, 4, 610, -1)
        End If
    End Sub
#End Region

#Region "イメージを取得する"
    ''' <summary>
    ''' Builds the drawing page for one floor and captures it within the bounding rectangle of its
    ''' shapes. The temporary page is disposed after the capture.
    ''' </summary>
    Private Function GetImage(ByVal floor As Floor) As Bitmap

        Dim pg As Belnedex.DrawingObjects.SdoPage = GetPage(floor)
        Dim img As Bitmap = GetPageImage(pg, GetShapesRect(pg.Shapes, Nothing, 0))
        pg.Dispose()
        Return img

    End Function
#End Region

#Region "描画対象データを返す"

    ''' <summary>
    ''' 描画対象データを返す
    ''' </summary>
    ''' <returns>SdoPageオブジェクト</returns>
    Public Overrides Function GetPage(ByVal ts As TubingSystem, ByVal floor As Floor) As Belnedex.DrawingObjects.SdoPage

        ' The new page shares the source page's Root and receives the shapes through Import below.
        Dim page As New Belnedex.DrawingObjects.SdoPage(ts.SdoPage.Root)
        Dim pageSource As Belnedex.DrawingObjects.SdoPage = ts.SdoPage

        '84:容量図入力欄をＯＦＦとする
        Dim showRatedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRatedCapacity
        ' The current capacity display settings are saved here so that Finally can restore them.
        Dim showRquiredCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowRquiredCapacity
        Dim showCorrectedCapacity As Boolean = ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity
        Dim showCapabillities As Boolean = ts.OwnerCollection.Document.Properties.ShowCapabillities

        '全レイヤ非表示とする
        Dim lv As New Dictionary(Of Integer, Boolean)

        ' Each layer's visibility is recorded by key before every layer is hidden. The loop near
        ' the end restores these values.
        For Each itLayer In pageSource.Layers
            lv.Add(itLayer.Key, itLayer.Visible)
            itLayer.Visible = False
        Next

        ' Everything changed inside this Try is undone in Finally, even if wiring or import
        ' throws.
        Try
            '容量図入力欄をＯＦＦにする
            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCapabillities = False

            ' The information layer is refreshed after the capacity fields are switched off, so
            ' the copied shapes exclude them. The reverse refresh happens at the end of Finally.
            ts.Drawing.RefreshInformationLayer(True, False)

            SetLayerVisible(pageSource, 520, True, floor)
            SetLayerVisible(pageSource, 521, True, floor)

            ' Without a floor, base layers 10 and 108 are shown and wiring is drawn with floor key
            ' -1.
            If floor Is Nothing Then
                pageSource.Layers(10).Visible = True
                pageSource.Layers(108).Visible = True

                AutoWiring.DrawReportWiring(ts, True, False, -1, False, False)
            Else
                For Each itLayer In pageSource.Layers
                    If itLayer.Key > 1000 Then
                        ' Floor-specific layer keys combine the floor and a base key as floor *
                        ' 1000 + base. For example, with floor 3, key 3108 gives 3108 \ 1000 = 3
                        ' and 3108 Mod 1000 = 108, so that layer is made visible.
                        If (itLayer.Key \ 1000) = floor.Key Then
                            Dim tmpLayerKey As Integer = itLayer.Key Mod 1000
                            If tmpLayerKey = 10 Then
                                itLayer.Visible = True
                            End If

                            If tmpLayerKey = 108 Then
                                itLayer.Visible = True
                            End If
                        End If
                    End If
                Next

                AutoWiring.DrawReportWiring(ts, True, False, floor.Key, False, False)
            End If

            '各SHAPEをコピー
            page.Import(pageSource)
        Finally
            'Shapeの座標をオフセットした場合に位置を戻す
            AutoWiring.ResetPowerSupplyShapeOffset(ts)
            'ハイグレードレイヤ解除
            SetLayerVisible(pageSource, 520, False, floor)
            SetLayerVisible(pageSource, 521, False, floor)

            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = showRatedCapacity
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = showRquiredCapacity
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = showCorrectedCapacity
            ts.OwnerCollection.Document.Properties.ShowCapabillities = showCapabillities

            ' Restores each layer's original visibility, including layers that were shown above.
            For Each kvP As KeyValuePair(Of Integer, Boolean) In lv
                pageSource.Layers(kvP.Key).Visible = kvP.Value
            Next

            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        ' The returned page is owned by the caller. GetImage disposes it after capture.
        Return page

    End Function

#End Region


End Class
