' Manages the background images of instrument diagrams on this form. It snapshots and restores the
' document's background objects and their image files around an editing session, and deletes
' temporary image files that no diagram still references. It also loads a raster or DWG/DXF file,
' cuts it into overlapping tiles and places it as an image shape on background layer 500.
' UpdateBackgroundFile drives the load: LoadImageInfo, then DeleteBackgroundLayerAndShape, then
' InsertImageData, which calls FromImageInfo. SaveTempNowBackGroundData must run before
' RollbackBackGroundData, because rollback matches items by position and copies files back from
' the tempInstBG folder, which ReleaseBackGround deletes.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class InstDiaglam
    Inherits Form

#Region " 定数 "
#End Region

#Region " 変数 "

#End Region

#Region "子画面修正時に操作中情報をリセットする"
    ''' <summary>
    ''' 同じ番号の背景オブジェクトを取得する
    ''' </summary>
    Private Function GetInstBackGroundObject(Optional instKey As Integer = -1) As BackGroundObject

        ' A negative key, including the default -1, means the active diagram's key is used, so
        ' callers can omit the argument.
        If instKey < 0 Then
            instKey = ActiveInstrumentDiagram.Key
        End If

        ' Both the system key and the instrument-diagram tool mode must match; only the first
        ' match is examined and returned, and any later match with the same key is ignored.
        Dim backGroundObjects As IEnumerable(Of BackGroundObject) = _doc.BackGroundCollection.Where(Function(itm) itm.SystemKey = instKey AndAlso itm.ToolMode = GlobalModule.ToolMode.InstrumentDiag)

        If backGroundObjects.Any Then

            ' A matching object that has no shape counts as no background at all.
            If backGroundObjects(0).Shape Is Nothing Then Return Nothing

            ' The object's image file must also exist in the collection's temporary folder; for
            ' OriginImageFileName "a.png" the path checked is the temporary folder path followed
            ' by "\a.png".
            If System.IO.File.Exists(_doc.BackGroundCollection.TemporaryFolderPath.FullPath _
                     & "\" & backGroundObjects(0).OriginImageFileName) = False Then
                Return Nothing
            End If

            Return backGroundObjects(0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies every background object into _tempSaveBGList and copies instrument-diagram image
    ''' files into the tempInstBG subfolder, so RollbackBackGroundData can restore both later.
    ''' </summary>
    Private Sub SaveTempNowBackGroundData()

        Dim FolderPath As String = _doc.BackGroundCollection.TemporaryFolderPath.FullPath & "\tempInstBG"

        If System.IO.Directory.Exists(FolderPath) = False Then
            System.IO.Directory.CreateDirectory(FolderPath)
        End If

        ' Clearing first keeps only the latest snapshot. Positions in this list line up one to one
        ' with positions in the collection, and rollback relies on that.
        _tempSaveBGList.Clear()

        For Each srcBG In _doc.BackGroundCollection

            ' Each snapshot entry is a separate BackGroundObject created with the source key and
            ' filled by Import.
            Dim saveBG As New BackGroundObject(_doc.BackGroundCollection, srcBG.Key)
            saveBG.Import(srcBG)
            _tempSaveBGList.Add(saveBG)

            ' Only instrument-diagram backgrounds get their files saved; items in other tool modes
            ' keep only the object snapshot.
            If saveBG.ToolMode = GlobalModule.ToolMode.InstrumentDiag Then
                Dim srcFiliePath As String = System.IO.Path.Combine(_doc.BackGroundCollection.TemporaryFolderPath.FullPath, saveBG.OriginImageFileName)
                Dim dstFiliePath As String = FolderPath & "\" & saveBG.OriginImageFileName
                ' A missing source file is skipped instead of raising an error, so the object
                ' snapshot is still taken.
                If System.IO.File.Exists(srcFiliePath) = True Then
                    System.IO.File.Copy(srcFiliePath, dstFiliePath, True)
                End If
            End If
        Next

        ' The background counts as unedited immediately after a snapshot.
        _editBackGroundData = False


    End Sub

    ''' <summary>
    ''' Restores instrument-diagram backgrounds by position: the item at index n imports saved item
    ''' n. Items at an index beyond the snapshot were added afterwards, so they are removed together
    ''' with their files. For example, with 3 saved items and 5 current items, instrument items at
    ''' index 3 and 4 are removed.
    ''' </summary>
    Private Sub RollbackBackGroundData()

        Dim FolderPath As String = _doc.BackGroundCollection.TemporaryFolderPath.FullPath & "\tempInstBG"
        Dim removeList As New List(Of BackGroundObject)

        Dim index As Integer = -1
        For Each srcBG In _doc.BackGroundCollection

            ' index counts every item, whatever its tool mode, so it stays aligned with
            ' _tempSaveBGList, which also holds every item.
            index = index + 1
            If srcBG.ToolMode = GlobalModule.ToolMode.InstrumentDiag Then
                If index >= _tempSaveBGList.Count Then
                    removeList.Add(srcBG)
                Else
                    srcBG.Import(_tempSaveBGList(index))

                    ' Objects that name no file get no file copy.
                    If srcBG.OriginImageFileName <> "" Then
                        Dim srcFiliePath As String = FolderPath & "\" & srcBG.OriginImageFileName
                        Dim dstFiliePath As String = System.IO.Path.Combine(_doc.BackGroundCollection.TemporaryFolderPath.FullPath, srcBG.OriginImageFileName)
                        ' The saved copy overwrites the current temporary file of the same name,
                        ' which undoes any file replacement made while editing.
                        If System.IO.File.Exists(srcFiliePath) = True Then
                            System.IO.File.Copy(srcFiliePath, dstFiliePath, True)
                        End If
                    End If
                End If
            End If
        Next

        ' Removal is deferred to this second loop so the collection is not modified while the
        ' first loop is enumerating it.
        For Each itm As BackGroundObject In removeList
            Dim deletePath As String = System.IO.Path.Combine(_doc.BackGroundCollection.TemporaryFolderPath.FullPath, itm.OriginImageFileName)
            If System.IO.File.Exists(deletePath) = True Then
                System.IO.File.Delete(deletePath)
            End If
            _doc.BackGroundCollection.Remove(itm)
        Next

    End Sub

    ''' <summary>
    ''' Frees the data of instrument-diagram backgrounds and the current tile image, then deletes
    ''' the snapshot folder; after this call, RollbackBackGroundData finds no files to copy back.
    ''' </summary>
    Private Sub ReleaseBackGround()

        For Each srcBG In _doc.BackGroundCollection
            If srcBG.ToolMode = GlobalModule.ToolMode.InstrumentDiag Then
                srcBG.ReleaseData(False)
            End If
        Next

        If _divideImage IsNot Nothing Then
            _divideImage.Dispose()
            _divideImage = Nothing
        End If

        Dim FolderPath As String = _doc.BackGroundCollection.TemporaryFolderPath.FullPath & "\tempInstBG"
        If System.IO.Directory.Exists(FolderPath) = True Then
            ' The recursive delete removes the saved copies together with the folder.
            System.IO.Directory.Delete(FolderPath, True)
        End If

        ' Forces a collection right after releasing image data so the bitmap memory is reclaimed
        ' promptly.
        GC.Collect()

    End Sub

#End Region

#Region " テンポラリ画像削除 "
    ''' <summary>
    ''' Disposes the bitmaps held by image shapes and deletes every file in the image temporary
    ''' folder whose name no diagram of the document uses.
    ''' </summary>
    Private Sub ReleaseImages()

        ' 現在開かれている計装線図で使用中の画像ファイル名のリストを作成する
        Dim usedFileNames As New List(Of String)

        For Each instDiag In _doc.InstDiaglams
            For Each imgItm In instDiag.ImageItems
                ' The name is recorded before the bitmap is disposed; disposing frees only memory,
                ' so the recorded name still keeps the file from being deleted below.
                usedFileNames.Add(imgItm.ImageName)

                For Each shp In imgItm.Shapes
                    If shp IsNot Nothing AndAlso shp.Image IsNot Nothing Then
                        shp.Image.Dispose()
                        shp.Image = Nothing
                    End If
                Next
            Next
        Next

        ' フォルダ内に存在する画像ファイルのリストから使用中の画像を除いたリストを作成し、削除する
        For Each fi In System.IO.Directory.GetFiles(_doc.InstDiaglams.ImageTemporary.FullPath)
            ' Matching uses the file name alone, with case-sensitive ordinal equality as
            ' List.Contains applies to strings.
            If usedFileNames.Contains(System.IO.Path.GetFileName(fi)) = False Then
                System.IO.File.Delete(fi)
            End If
        Next

        '子画面が開かれている場合
        For Each p In _sdoTab.TabPages
            ' TryCast skips any tab whose Tag is not an InstrumentDiagram.
            Dim selectedInstDiag As InstrumentDiagram = TryCast(CType(p, TabPage).Tag, InstrumentDiagram)

            If selectedInstDiag IsNot Nothing Then
                For Each imgItm In selectedInstDiag.ImageItems
                    For Each shp In imgItm.Shapes
                        If shp IsNot Nothing AndAlso shp.Image IsNot Nothing Then
                            shp.Image.Dispose()
                            shp.Image = Nothing
                        End If
                    Next
                Next
            End If
        Next

    End Sub

#End Region

#Region " 計装線図 - 背景画像設定 "
    ''' <summary>
    ''' 背景画像更新
    ''' </summary>
    ''' <param name="page">初期計装図用Page</param>
    ''' <param name="filePath">背景画像ファイルパス</param>
    ''' <param name="pin">配置位置</param>
    ''' <param name="imageSize">サイズ</param>
    ''' <returns>操作成功可否</returns>
    Private Function UpdateBackgroundFile(ByVal page As SdoPage, ByVal filePath As String, ByVal pin As SdoPoint, ByVal imageSize As SdoSize) As SdoImageShape

        ' Replaces the page's background with the image at filePath, placed at pin with imageSize,
        ' and returns the new shape or Nothing. On failure it shows a localized warning, with the
        ' exception text added when tiling threw.
        Dim targetImageShape As SdoImageShape = Nothing
        Dim exRetDivid As Exception = Nothing

        ' The original cursor is kept so it can be restored on both the success path and the
        ' failure path.
        Dim cur As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        'イメージファイル読み込み
        Dim imageInfo As SdoImageInfo = Me.LoadImageInfo(filePath)
        If imageInfo IsNot Nothing AndAlso imageInfo.Image IsNot Nothing Then

            Me.Cursor = Cursors.WaitCursor

            Call page.Selection.Clear()
            ' The old background shapes are removed before the insert, so the page holds at most
            ' one background from this layer.
            Call DeleteBackgroundLayerAndShape(page, LayerOwnerDatas.BackgroundPicture)

            '背景イメージのリサイズ実行
            targetImageShape = Me.InsertImageData(page, imageInfo, exRetDivid, pin, imageSize)

            Call page.Draw()

            Me.Cursor = cur

            ' The loaded image is no longer needed once the tiles and the shape exist; it is
            ' disposed and memory is collected straight away.
            imageInfo.Dispose()
            imageInfo = Nothing
            System.GC.Collect()

        End If
        ' The warning appears when no shape was created, which includes a failed file load, or
        ' when tiling recorded an exception; the caller receives targetImageShape in either case.
        If targetImageShape Is Nothing OrElse exRetDivid IsNot Nothing Then

            Me.Cursor = cur

            Dim msg As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0070M0002")
            If exRetDivid IsNot Nothing Then
                msg = msg & vbCrLf
                msg = msg & vbCrLf
                msg = msg & exRetDivid.Message
            End If
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End If

        Return targetImageShape

    End Function

    ''' <summary>
    ''' 背景イメージのインポート時、イメージオブジェクトリサイズ実行
    ''' </summary>
    Private Function UpdateBackgroundFile(ByVal page As SdoPage, ByVal filePath As String) As Boolean

        ' This overload lets InsertImageData compute position and scale, and returns True only
        ' when loading and insertion both succeed.
        Dim retSuccess As Boolean = False
        Dim exRetDivid As Exception = Nothing
        Dim isDivideError As Boolean = False

        Dim cur As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        'イメージファイル読み込み
        Dim imageInfo As SdoImageInfo = Me.LoadImageInfo(filePath)
        If imageInfo IsNot Nothing AndAlso imageInfo.Image IsNot Nothing Then

            Me.Cursor = Cursors.WaitCursor

            Call page.Selection.Clear()
            Call DeleteBackgroundLayerAndShape(page, LayerOwnerDatas.BackgroundPicture)

            isDivideError = Not Me.InsertImageData(page, imageInfo, exRetDivid)

            Call page.Draw()

            Me.Cursor = cur

            If isDivideError = False Then retSuccess = True

            imageInfo.Dispose()
            imageInfo = Nothing
            System.GC.Collect()

        Else

            ' A failed load is treated as a tiling error, so the same warning path runs.
            isDivideError = True

        End If
        If isDivideError OrElse exRetDivid IsNot Nothing Then

            Me.Cursor = cur

            Dim msg As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0070M0002")
            If exRetDivid IsNot Nothing Then
                msg = msg & vbCrLf
                msg = msg & vbCrLf
                msg = msg & exRetDivid.Message
            End If
            MessageBox.Show(msg, Application.ProductName _
                    , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End If

        Return retSuccess

    End Function

    ''' <summary>
    ''' 背景イメージのインポート時、Image情報を取得する
    ''' </summary>
    ''' <remarks>
    ''' 背景イメージのインポート時、Image情報を取得する
    ''' </remarks>
    Private Function LoadImageInfo(ByVal filePath As String) As SdoImageInfo

        ' Loads an image. DWG/DXF files are rendered through a hidden DrawingPage into a 2500 by
        ' 2000 bitmap; all other files are read directly. The result is redrawn into a fresh
        ' bitmap when its pixel format or DPI differs from a new default Bitmap.
        Dim isDwgDxf As Boolean = False

        Dim retExt As String = IO.Path.GetExtension(filePath)
        ' The extension check ignores case, so ".DWG" or ".DXF" also goes through the CAD
        ' renderer.
        If String.Equals(retExt, ".dwg", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(retExt, ".dxf", StringComparison.OrdinalIgnoreCase) Then
            isDwgDxf = True
        End If

        Dim retImageInfo As SdoImageInfo = Nothing
        Dim bmp As Bitmap = Nothing
        Try
            If isDwgDxf = True Then
                'DrawingPageは実行の度にメモリーが増えていく
                'ここで一回開放しないとインストール側でインストールモジュールが汚染され
                '複数回実行するとメモリが指定されている領域を超え実行がエラーなる
                '処理全体がたいした量を使用しないのでメモリーの量を増やすより
                '必要ないときに開放してしまうように処理を追加した
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
                System.Threading.Thread.Sleep(500)
                'Windows.Formsを参照するプロジェクトでのみ使用可能です。 
                Using dp As New Belnedex.Win.Drawing.DrawingPage()
                    dp.Width = 2500
                    dp.Height = 2000
                    dp.BackGroundColor = Color.White
                    dp.Visible = False
                    dp.FileOpen(filePath, False)
                    dp.ZoomFitPage(1.0)
                    Using bmpBmp1 As Bitmap = dp.GetImage()
                        retImageInfo = SdoImageInfo.FromImage(bmpBmp1)
                    End Using
                    dp.Close()
                End Using
            Else
                retImageInfo = SdoImageInfo.FromFile(filePath)
            End If

            ' The 1x1 Bitmap acts as the reference for the default pixel format (32bpp ARGB) and
            ' resolution. Images that differ are redrawn so that tiling always works on that one
            ' format.
            Using bmpTmp As New Bitmap(1, 1)
                If bmpTmp.PixelFormat <> retImageInfo.Image.PixelFormat OrElse bmpTmp.HorizontalResolution <> retImageInfo.Image.HorizontalResolution OrElse bmpTmp.VerticalResolution <> retImageInfo.Image.VerticalResolution Then
                    'イメージの仕様策確認
                    'pixel形式自動取得して、解像度復元

                    bmp = New Bitmap(retImageInfo.Image.Width, retImageInfo.Image.Height)
                    ' A new bitmap's own resolution reads 0 under Mono, which SetResolution refuses; its
                    ' Graphics gives the resolution it is drawn at (the screen's, as on Windows).
                    Using resolution As Graphics = Graphics.FromImage(bmpTmp)
                        bmp.SetResolution(resolution.DpiX, resolution.DpiY)
                    End Using

                    Using g As Graphics = Graphics.FromImage(bmp)
                        ' Drawing at the bitmap's full width and height keeps the pixel dimensions
                        ' unchanged while converting the format and DPI.
                        g.DrawImage(retImageInfo.Image, 0, 0, bmp.Width, bmp.Height)
                    End Using

                    ' The original image is released once its converted copy replaces it.
                    retImageInfo.Image.Dispose()
                    retImageInfo.Image = bmp
                End If
            End Using
        Catch ex As Exception
            ' On failure the image is freed and cleared, but retImageInfo is still returned when
            ' it exists. Callers must therefore test Image for Nothing, as both
            ' UpdateBackgroundFile overloads do.
            If retImageInfo IsNot Nothing AndAlso retImageInfo.Image IsNot Nothing Then
                retImageInfo.Image.Dispose()
                retImageInfo.Image = Nothing
            End If
            If bmp IsNot Nothing Then bmp.Dispose()
        Finally
            GC.Collect()
        End Try

        Return retImageInfo

    End Function

    ''' <param name="page">対象のPage</param>
    Private Sub DeleteBackgroundLayerAndShape(ByVal page As SdoPage, ByVal layerOwnerData As LayerOwnerDatas)

        ' Walks the layers from last to first and acts only on background layers with matching
        ' owner data and the text "BackGroundImage".
        For index As Integer = page.Layers.Count - 1 To 0 Step -1
            Dim sdl As SdoLayer = page.Layers.ItemAt(index)
            If sdl.Background = True AndAlso sdl.OwnerData = layerOwnerData AndAlso sdl.Text = "BackGroundImage" Then
                Dim shapeKeyList As New SdoShapeKeyList
                ' Shapes are walked backwards through Previous. Their keys are collected first and
                ' removed afterwards, so removing shapes does not disturb the traversal.
                Dim sds As SdoShape = page.Shapes.Last()
                While sds IsNot Nothing
                    If sds.LayerKey = sdl.Key Then
                        ' The top-most ancestor is removed rather than the shape itself; the
                        ' Contains check stops a group from being queued twice when several of its
                        ' children sit on the layer.
                        Dim sdsAnchor As SdoShape = sds.TopMost()
                        If shapeKeyList.Contains(sdsAnchor.Key) = False Then
                            shapeKeyList.Add(sdsAnchor.Key)
                        End If
                    End If
                    sds = page.Shapes.Previous(sds)
                End While
                For Each shapeKey As Integer In shapeKeyList
                    page.Shapes.Remove(shapeKey, True)
                Next
            End If
        Next

        ' The previous tile image goes with the old shapes, so the next insert starts from a fresh
        ' _divideImage.
        If _divideImage IsNot Nothing Then
            _divideImage.Dispose()
            _divideImage = Nothing
        End If

        GC.Collect()

    End Sub

    ''' <summary>
    ''' ファイル、クリップボードなどから得られたSdoImageInfoオブジェクトを分割します。
    ''' </summary>
    ''' <param name="page">対象ページ</param>
    ''' <param name="imageInfo">元となるSdoImageInfoオブジェクト</param>
    ''' <param name="retException">分割中に発生した例外オブジェクトを返却します。</param>
    Private Function InsertImageData(ByVal page As SdoPage, ByVal imageInfo As SdoImageInfo, ByRef retException As Exception, ByVal pin As SdoPoint, ByVal imageSize As SdoSize) As SdoImageShape

        ' Builds the tiles into _divideImage, makes sure layer 500 exists on the active page, and
        ' adds an aspect-locked shape at pin with imageSize. It returns Nothing when tiling fails,
        ' and retException then holds the cause.
        Dim targetImageShape As SdoImageShape = Nothing

        'Image情報を元に分割Imageデータ作成
        _divideImage = Me.FromImageInfo(imageInfo, retException)

        If _divideImage IsNot Nothing Then

            'Layer追加
            _layerKey = 500
            ' The layer key is fixed at 500 and the layer is created only once, so repeated
            ' imports reuse it.
            If _sdoActivePage.Layers.Contains(Me._layerKey) = False Then
                Dim layer As SdoLayer = _
                    _sdoActivePage.Layers.Add(Me._layerKey, "BackGroundImage")

                layer.Background = True
                layer.GroupName = Me._layerGroupNameOfBackground
                layer.Visible = True
                layer.Enabled = True
                layer.OwnerData = 0
            End If

            'Image新規登録
            targetImageShape = page.Shapes.AddImage(pin, imageSize, Me.FromImageInfo(imageInfo, retException), Me._layerKey)
            'Imageサイズ変更しない
            targetImageShape.AspectLocked = True
            ' PinType is switched to LeftTop before Pin is assigned, so the given point becomes
            ' the shape's top-left corner.
            targetImageShape.PinType = SdoShapePinTypes.LeftTop
            targetImageShape.Pin = pin
            targetImageShape.ZOrder(1)
            targetImageShape.Refresh()
            Call targetImageShape.Select()

            ' Records the source image's pixel size in the form's fields.
            _imageWidth = CType(imageInfo.Width, Decimal)
            _imageHeight = CType(imageInfo.Height, Decimal)
        End If

        Return targetImageShape

    End Function

    ''' <summary>
    ''' Overload that takes its display size and starting pin from ImageScaleAdjustParam. A preset
    ''' in _initializeInsertImageData can override position and scale, and the result is written
    ''' into the numeric controls.
    ''' </summary>
    Private Function InsertImageData(ByVal page As SdoPage, ByVal imageInfo As SdoImageInfo, ByRef retException As Exception) As Boolean

        Dim retSuccess As Boolean = True

        'Image情報を元に分割Imageデータ作成
        _divideImage = Me.FromImageInfo(imageInfo, retException)

        If _divideImage IsNot Nothing Then

            Dim adjustParam As New ImageScaleAdjustParam(page, imageInfo.Width, imageInfo.Height)
            ' Example: with a display size of 400x300 and a work-area height of 1000, the computed
            ' pin is (200, 850).
            Dim pin As New SdoPoint(adjustParam.DispSize.Width / 2, adjustParam.WorkAreaSize.Height - adjustParam.DispSize.Height / 2)

            'Layer追加
            _layerKey = 500
            If _sdoActivePage.Layers.Contains(Me._layerKey) = False Then
                Dim layer As SdoLayer = _
                    _sdoActivePage.Layers.Add(Me._layerKey, "BackGroundImage")

                layer.Background = True
                layer.GroupName = Me._layerGroupNameOfBackground

                layer.Visible = True
                layer.Enabled = True
                layer.OwnerData = 0
            End If

            'Image新規登録
            Dim targetImageShape As SdoImageShape = page.Shapes.AddImage(pin, adjustParam.DispSize, Me.FromImageInfo(imageInfo, retException), Me._layerKey)
            'Imageサイズ変更しない
            targetImageShape.AspectLocked = True

            '初期値が設定されていた場合その値を使用する
            If _initializeInsertImageData.IsUse Then
                ' The preset position replaces only the final placement; the shape was already
                ' added at the computed pin.
                pin = New SdoPoint(_initializeInsertImageData.Pin.X, _initializeInsertImageData.Pin.Y)
            End If

            targetImageShape.PinType = SdoShapePinTypes.LeftTop
            targetImageShape.Pin = pin

            targetImageShape.ZOrder(1)
            targetImageShape.Refresh()
            Call targetImageShape.Select()

            'テキストボックスにデータセット
            RemoveHandler NumericUpDown_BGScale.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged
            RemoveHandler NumericUpDown_BGPosX.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged
            RemoveHandler NumericUpDown_BGPosY.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged
            ' NumericUpDown raises ArgumentOutOfRangeException when a value falls outside its
            ' Minimum or Maximum.
            NumericUpDown_BGPosX.Value = CType(targetImageShape.Pin.X, Decimal)
            NumericUpDown_BGPosY.Value = CType(targetImageShape.Pin.Y, Decimal)
            _imageWidth = CType(imageInfo.Width, Decimal)
            _imageHeight = CType(imageInfo.Height, Decimal)

            If _initializeInsertImageData.IsUse Then
                ' The target size is 10 × preset scale × aspect divisor. Example: scale 2 and
                ' ImageAspectDivWidth 50 give scaleWidth 1000; against a shape width of 500 that
                ' makes hr 2.
                Dim scaleWidth As Double = 10 * (_initializeInsertImageData.Scale * adjustParam.ImageAspectDivWidth)
                Dim scaley As Double = 10 * (_initializeInsertImageData.Scale * adjustParam.ImageAspectDivHeight)

                Dim hr As Double = scaleWidth / targetImageShape.Width
                Dim vr As Double = scaley / targetImageShape.Height

                NumericUpDown_BGScale.Value = CType(_initializeInsertImageData.Scale, Decimal)
                ' Scaling happens around the pin, which is the top-left corner, so that corner
                ' stays fixed.
                targetImageShape.ChangeScale(targetImageShape.Pin, hr, vr)
            Else
                NumericUpDown_BGScale.Value = CType(adjustParam.DispScale, Decimal)
            End If

            AddHandler NumericUpDown_BGScale.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged
            AddHandler NumericUpDown_BGPosX.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged
            AddHandler NumericUpDown_BGPosY.ValueChanged, AddressOf NumericUpDown_BackGroundScale_ValueChanged

        Else

            ' False means tiling failed, and retException holds the exception if one occurred.
            retSuccess = False

        End If

        Return retSuccess

    End Function

    ''' <summary>
    ''' Thumbnailsの背景のイメージ用
    ''' </summary>
    Private Function FromImageInfo(ByVal sourceImageInfo As SdoImageInfo, ByRef retException As Exception) As SdoDivideImage

        'マーカー分割最大サイズを設定
        Dim divideWidth As Integer = 1024
        Dim divideHeight As Integer = 1024
        Dim eqaulWidth As Integer = 8
        ' Reset here so callers see Nothing unless this call itself fails.
        retException = Nothing

        Dim retImage As New SdoDivideImage(sourceImageInfo.Width, sourceImageInfo.Height)
        Dim isDispose As Boolean = False
        Dim bmp As Bitmap = Nothing
        Try
            If sourceImageInfo.Image IsNot Nothing Then
                'イメージの仕様策確認
                'pixel形式自動取得して、解像度復元
                Using bmpTmp As New Bitmap(1, 1)
                    If bmpTmp.PixelFormat <> sourceImageInfo.Image.PixelFormat OrElse bmpTmp.HorizontalResolution <> sourceImageInfo.Image.HorizontalResolution OrElse bmpTmp.VerticalResolution <> sourceImageInfo.Image.VerticalResolution Then
                        ' isDispose marks bmp as a converted copy owned by this method; otherwise
                        ' bmp is the caller's image and must not be disposed here.
                        isDispose = True

                        '元Imageの仕様を違う場合
                        bmp = New Bitmap(sourceImageInfo.Image.Width, sourceImageInfo.Image.Height)
                        ' A new bitmap's own resolution reads 0 under Mono, which SetResolution refuses; its
                        ' Graphics gives the resolution it is drawn at (the screen's, as on Windows).
                        Using resolution As Graphics = Graphics.FromImage(bmpTmp)
                            bmp.SetResolution(resolution.DpiX, resolution.DpiY)
                        End Using

                        Using g As Graphics = Graphics.FromImage(bmp)
                            g.DrawImage(sourceImageInfo.Image, 0, 0, bmp.Width, bmp.Height)
                        End Using
                    Else
                        '元Imageの仕様と同じの場合
                        bmp = TryCast(sourceImageInfo.Image, Bitmap)
                    End If
                End Using

                'Heightで Divide
                For topPos As Integer = 0 To retImage.Height - 1 Step divideHeight

                    '分割Heightチェック
                    Dim divideHeightNow As Integer = divideHeight
                    If retImage.Height - topPos < divideHeightNow Then
                        divideHeightNow = retImage.Height - topPos
                    End If

                    'Widthで Divide
                    For leftPos As Integer = 0 To retImage.Width - 1 Step divideWidth

                        '分割Widthチェック
                        Dim divideWidthNow As Integer = divideWidth
                        If retImage.Width - leftPos < divideWidthNow Then
                            divideWidthNow = retImage.Width - leftPos
                        End If

                        'イメージ分割
                        Dim srcDivideImageRect As New Rectangle(eqaulWidth, eqaulWidth, divideWidthNow, divideHeightNow)
                        Dim srcDivideExImageRect As New Rectangle(leftPos - eqaulWidth, topPos - eqaulWidth, divideWidthNow + (eqaulWidth * 2), divideHeightNow + (eqaulWidth * 2))
                        ' At the left edge there is no margin to take. For leftPos 0, X is -8, so
                        ' the width shrinks by 8, the inner X becomes 0 and the source X becomes
                        ' 0.
                        If srcDivideExImageRect.X < 0 Then
                            srcDivideExImageRect.Width = srcDivideExImageRect.Width + srcDivideExImageRect.X
                            srcDivideImageRect.X = srcDivideImageRect.X + srcDivideExImageRect.X
                            srcDivideExImageRect.X = 0
                        End If
                        If srcDivideExImageRect.Y < 0 Then
                            srcDivideExImageRect.Height = srcDivideExImageRect.Height + srcDivideExImageRect.Y
                            srcDivideImageRect.Y = srcDivideImageRect.Y + srcDivideExImageRect.Y
                            srcDivideExImageRect.Y = 0
                        End If
                        ' Overhang past the right edge is trimmed. Example: width 2500, leftPos
                        ' 2048, tile width 452 gives padded X 2040 and width 468; since 2040 + 468
                        ' = 2508, the width becomes 460.
                        If srcDivideExImageRect.X + srcDivideExImageRect.Width > retImage.Width Then
                            srcDivideExImageRect.Width = srcDivideExImageRect.Width + (retImage.Width - (srcDivideExImageRect.X + srcDivideExImageRect.Width))
                        End If
                        If srcDivideExImageRect.Y + srcDivideExImageRect.Height > retImage.Height Then
                            srcDivideExImageRect.Height = srcDivideExImageRect.Height + (retImage.Height - (srcDivideExImageRect.Y + srcDivideExImageRect.Height))
                        End If
                        Dim targetBmpSrc As New Bitmap(srcDivideExImageRect.Width, srcDivideExImageRect.Height)
                        Using gSrc As Graphics = Graphics.FromImage(targetBmpSrc)
                            ' The padded source region is copied in pixel units to the origin of
                            ' the tile bitmap.
                            gSrc.DrawImage(bmp, 0, 0, srcDivideExImageRect, GraphicsUnit.Pixel)
                        End Using

                        ' Each tile stores its offset in the full image and the inner rectangle
                        ' that excludes the margin.
                        retImage.Items.Add(New SdoDivideImageItem(leftPos, topPos, New SdoImageInfo(targetBmpSrc, Nothing), srcDivideImageRect))
                    Next
                Next

                If isDispose Then bmp.Dispose()

            Else
                ' Without a decoded image, a single untiled item is built at 0,0 from the raw file
                ' bytes.
                Dim eventImageInfo As New SdoImageInfo(SdoImageInfo.CreateImage(sourceImageInfo.FileBytes), sourceImageInfo.FileBytes)
                retImage.Items.Add(New SdoDivideImageItem(0, 0, eventImageInfo))
            End If

        Catch ex As Exception
            ' The converted copy and every tile built so far are disposed, and Nothing is
            ' returned.
            If isDispose Then bmp.Dispose()
            retException = ex

            If retImage IsNot Nothing Then
                For Each itm As SdoDivideImageItem In retImage.Items
                    itm.ImageInfo.Image.Dispose()
                Next
                retImage.Dispose()
            End If

            retImage = Nothing
        Finally
            GC.Collect()
        End Try

        Return retImage

    End Function

    ''' <summary>
    ''' Lists the page's background layers, in layer order, that pass the same owner-data and
    ''' "BackGroundImage" test used by DeleteBackgroundLayerAndShape.
    ''' </summary>
    Private Function GetBackgroundLayerList(ByVal page As SdoPage, ByVal layerOwnerData As LayerOwnerDatas) As List(Of SdoLayer)

        Dim layerList As New List(Of SdoLayer)

        For index As Integer = 0 To page.Layers.Count - 1
            Dim sdl As SdoLayer = page.Layers.ItemAt(index)
            If sdl.Background = True AndAlso sdl.OwnerData = layerOwnerData AndAlso sdl.Text = "BackGroundImage" Then
                layerList.Add(sdl)
            End If
        Next

        Return layerList

    End Function

#End Region

End Class
