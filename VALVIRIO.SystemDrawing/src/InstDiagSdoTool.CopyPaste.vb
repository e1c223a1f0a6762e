' Adjusts shapes pasted into an instrument diagram, copies and pastes shapes through the active
' page, and keeps shape lists free of duplicates. ShapePasting_System and ShapePasting_Legend each
' take a pasted batch whose last shape is the group. Each exits early unless that group is on its
' expected layer. Each lets CheckPositionAndAdjustBlockSize cancel the paste, and otherwise
' records the group as a SysItem or a LegendItem in ActiveInstrumentDiagram. DoCopyShapes strips
' disallowed shapes from the page selection before Copy. The AddUniqueCollection and
' SafelyRemoveCollection overloads all rely on IsExistShapes' reference-identity test.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

    Partial Public Class InstDiagSdoTool


#Region "Events"
        ''' <summary>
        ''' Shape Pastingイベント(System use)
        ''' </summary>
        ''' <param name="e">Shape Pastingイベントの引数</param>
        Private Function ShapePasting_System(ByVal e As SdoCancelShapesEventArgs) As Boolean

            ' Assumes the group shape is the last entry in the pasted list. Returns False, leaving
            ' the paste untouched, when it is missing, untagged or not tagged with a SysItem.
            Dim groupItem As SdoShape = e.ShapeList.Last '貼付け予定シェイプのグループシェイプ
            If groupItem Is Nothing Then Return False
            If groupItem.Tag Is Nothing Then Return False
            If Not (TypeOf groupItem.Tag Is VALVIRIO.SystemDrawing.Model.SysItem) Then Return False
            If _instDiaglam.ActiveInstrumentDiagram Is Nothing Then Return False

            '### 仮レイヤの位置を在るべき場所に移動
            If groupItem.LayerKey <> 20 Then Return False
            ' Only a group shape on layer 20 is handled here; anything else returns False before
            ' any shape is modified.
            If groupItem.ShapeType <> SdoShapeTypes.グループ Then Return False
            ' Holding Ctrl skips the snapping below. Without it, the pin moves by the offset
            ' between the first function point and the value GetBlockPinPos returns for it.
            If groupItem.FunctionPoints.Any AndAlso (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                Dim loc As SdoPoint = groupItem.FunctionPoints.First.Location
                'ブロック内で移動させる距離
                Dim moveX As Double = loc.X - GetBlockPinPos(loc.X)
                ' Worked example: for loc (125, 48) with GetBlockPinPos returning 120 and 40,
                ' moveX = 5 and moveY = 8, so a pin at (300, 200) becomes (295, 192).
                Dim moveY As Double = loc.Y - GetBlockPinPos(loc.Y)
                groupItem.Pin = New SdoPoint(groupItem.Pin.X - moveX, groupItem.Pin.Y - moveY)
            End If
            ' Refreshes after the pin may have moved, so RectRegion and the position check below
            ' see the new location.
            groupItem.Refresh()

            '### 既存のシェイプの上に重なっていないか探す
            Dim rect As New SdoRectRegion(groupItem.RectRegion)
            '一番上の場所を刺激しないよう、配置箇所を横に少しずらしてから衝突検索
            rect.X1 += 30

            ' When the position check returns True, the paste is cancelled through e.Cancel. True
            ' is still returned, so the event counts as handled and nothing is registered.
            If CheckPositionAndAdjustBlockSize(groupItem, 0, 0) = True Then
                e.Cancel = True
                Return True
            End If

            '### 再配置した場所に貼り付け（ブロック内シェイプの位置は変わらない）
            '属するレイヤーを計装品番の観点で補正
            '再配置の移動処理は SdoPageでは コンポーネントに対する位置移動 になっているが
            '本処理では、コンポーネント内の個々シェイプに対する位置移動 のイメージです。
            Dim shape As Belnedex.DrawingObjects.SdoShape
            ' Every pasted shape, the group included, is first put on layer 20. Only tags marked
            ' BalloonOnly (a view option or an RmcTagItem) are then moved to 60, and the Comment
            ' view option to 70.
            For Each shape In e.ShapeList
                shape.LayerKey = 20
                If shape.Tag Is Nothing Then Continue For
                If TypeOf shape.Tag Is GlobalModule.InstDiagramViewOption Then
                    Select Case CType(shape.Tag, GlobalModule.InstDiagramViewOption)
                        Case GlobalModule.InstDiagramViewOption.BalloonOnly
                            shape.LayerKey = 60
                        Case GlobalModule.InstDiagramViewOption.Comment
                            shape.LayerKey = 70
                    End Select
                ElseIf TypeOf shape.Tag Is VALVIRIO.SystemDrawing.Model.RmcTagItem AndAlso _
                    DirectCast(shape.Tag, VALVIRIO.SystemDrawing.Model.RmcTagItem). _
                    InstdDiagramTag = InstDiagramViewOption.BalloonOnly Then
                    shape.LayerKey = 60
                End If
            Next

            '属するレイヤーを計装品番の観点で補正 <- 強制的にSystemレイヤーへ

            '（異なるページの進行表のデータが入っている場合、それに対応している必要）
            '外枠シェイプの位置設定
            Dim pasteItem As SysItem = TryCast(groupItem.Tag, SysItem)

            '＜システム＞新規に貼り付ける場合は、作る
            If pasteItem.GroupPin.IsZero Then
                'コピー/切り取りしないで貼付の時には必要
                pasteItem.GroupPin = groupItem.Pin
                ' A SysItem with a zero GroupPin is new and is added as-is, taking the group's pin
                ' and key so it stays linked to this group shape.
                pasteItem.GroupShapeKey = groupItem.Key

                _instDiaglam.ActiveInstrumentDiagram.SysItems.Add(pasteItem)
            Else
                '切り取り情報が残っている場合、ここでINS IDを指定し追加
                Dim dst As New SysItem
                ' For an item that already has a pin, a separate SysItem is filled by Import. The
                ' instance added to the diagram is then not the one still held in the group's Tag.
                dst.Import(pasteItem)
                dst.GroupPin = groupItem.Pin
                dst.GroupShapeKey = groupItem.Key

                _instDiaglam.ActiveInstrumentDiagram.SysItems.Add(dst)

            End If

            ' Without a document there is nothing to build the label from, so the paste finishes
            ' here after the item is registered.
            If _doc Is Nothing Then Return True
            '-----------------------------------
            '情報が足りないか、手数になるため配管系統情報を付加する
            '対象システムの情報を追加
            Dim sysInfo As String = ""
            ' Label for a tubing system: its name, plus " : " and the floor name when the floor
            ' structure is StorageKey and the floor exists. For example, system "A" with floor
            ' "2F" gives "A : 2F".
            If _doc.TubingSystems.Contains(pasteItem.TubingSystemKey) Then
                Dim ts As VALVIRIO.SystemDrawing.Model.TubingSystem = _doc.TubingSystems(pasteItem.TubingSystemKey)
                sysInfo = ts.SystemName
                If ts.FloorStructure = VALVIRIO.SystemDrawing.Model.GlobalModule.FloorStructureKey.StorageKey AndAlso ts.Floors.Contains(pasteItem.FloorKey) Then
                    sysInfo &= " : " & ts.Floors(pasteItem.FloorKey).FloorName
                End If
            ElseIf pasteItem.VentilatorKey <> 0 Then
                ' Ventilators are looked up in the tubing system named exactly "Ventilators".
                ' First throws if no system has that name, so this branch requires one to exist.
                Dim systemName As String = "Ventilators"
                Dim ventSystem As VALVIRIO.SystemDrawing.Model.TubingSystem = _doc.TubingSystems.Where( _
                    Function(t As VALVIRIO.SystemDrawing.Model.TubingSystem) t.SystemName = systemName).First
                If ventSystem.Ventilators.Contains(pasteItem.VentilatorKey) Then
                    ' The label starts as a resource string, is replaced by the ventilator's
                    ' drawing number when that is not empty, and gains " : " plus the group name
                    ' when the ventilator is in Grouping mode.
                    sysInfo = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0001F0505")
                    Dim vent As VALVIRIO.SystemDrawing.Model.Ventilator = ventSystem.Ventilators(pasteItem.VentilatorKey)
                    If vent.DrawingNumber <> "" Then
                        sysInfo = vent.DrawingNumber
                    End If
                    If vent.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.Grouping Then
                        sysInfo &= " : " & vent.GroupName
                    End If
                End If
            End If

            ' An empty label, from no matching system or ventilator, adds no text shape.
            If Not String.IsNullOrEmpty(sysInfo) Then
                'システム情報シェイプ（テキスト）作成
                Dim loc As New Belnedex.DrawingObjects.SdoPoint(groupItem.RectRegion.X1, groupItem.RectRegion.Y2)
                Dim align As Belnedex.DrawingObjects.SdoShapePinTypes = SdoShapePinTypes.LeftBottom
                ' The label normally sits below the group's left edge, anchored bottom-left. When
                ' the group starts left of X 100 it is moved to X 0 and anchored top-left.
                If groupItem.RectRegion.X1 < 100 Then
                    loc.X = 0
                    align = SdoShapePinTypes.LeftTop
                End If
                Dim shp As SdoTextShape = addText(loc, sysInfo, Color.Black, align, InstDiagramConst.LayerKeys.UserShape)
                ' The label is appended after the layer loop, so it keeps the UserShape layer and
                ' is pasted together with the other shapes.
                e.ShapeList.Add(shp)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Shape Pastingイベント(Legend use)
        ''' </summary>
        ''' <param name="e">Shape Pastingイベントの引数</param>
        Private Function ShapePasting_Legend(ByVal e As SdoCancelShapesEventArgs) As Boolean

            ' Like the System handler, this relies on the group shape being last in the pasted
            ' list.
            Dim groupItem As SdoShape = e.ShapeList.Last '貼付け予定シェイプのグループシェイプが入っていることを期待
            'ルールなのか、仕様なのか: グループシェイプは最後にできる（貼付け時）
            If groupItem Is Nothing Then Return False

            '### 仮レイヤの位置
            If groupItem.LayerKey <> 80 Then Return False
            ' Only a group on layer 80 is treated as a legend; any other paste returns False
            ' untouched.
            If groupItem.ShapeType <> SdoShapeTypes.グループ Then Return False

            ' Refreshed before the position check so its region is current.
            groupItem.Refresh()

            '### 既存のシェイプの上に重なっていないか探す
            Dim rect As New SdoRectRegion(groupItem.RectRegion)

            ' A True result cancels the paste while reporting it as handled, and no LegendItem is
            ' created.
            If CheckPositionAndAdjustBlockSize(groupItem, 0, 0) = True Then
                e.Cancel = True
                Return True
            End If

            '### 再配置した場所に貼り付け（ブロック内シェイプの位置は変わらない）
            ' ・親シェイプを追加
            Dim newLegend As New LegendItem
            newLegend.GroupShape = groupItem
            newLegend.FontHeight = CType(newLegend.GroupShape.Tag, Single)
            newLegend.Shapes = New List(Of Belnedex.DrawingObjects.SdoShape)
            '---
            For Each shape As Belnedex.DrawingObjects.SdoShape In e.ShapeList
                ' Members are matched by Key, so every pasted shape except the group becomes a
                ' legend member.
                If shape.Key <> groupItem.Key Then
                    newLegend.Shapes.Add(shape)
                End If
            Next

            _instDiaglam.ActiveInstrumentDiagram.Legends.Add(newLegend)
            ' The group's Tag now points to its LegendItem, linking the shape to the entry just
            ' added to Legends.
            groupItem.Tag = newLegend
            Return True
        End Function


#End Region
#Region "Replace Image"
        ''' <summary>
        ''' Image shapes store their file path in Tag. Non-image or untagged shapes and missing
        ''' files are skipped, and _doc must be set.
        ''' </summary>
        Private Sub replaceImage(ByRef shape As Belnedex.DrawingObjects.SdoShape)
            Dim imgShape As SdoImageShape
            imgShape = TryCast(shape, SdoImageShape)
            If imgShape IsNot Nothing AndAlso imgShape.Tag IsNot Nothing Then
                Dim imgPath As String = imgShape.Tag.ToString()
                If System.IO.File.Exists(imgPath) = True Then
                    ' The directory tests are substring checks on the full path. Images under the
                    ' image manager's temp directory are copied into the diagram and reloaded.
                    If imgPath.Contains(_doc.ImageManager.ImageTempDirectory) Then
                        Dim newPath As String = _doc.InstDiaglams.CopyImage(_instDiaglam.ActiveInstrumentDiagram, imgPath, shape)
                        Dim img As Image = GetImageFromPath(newPath)
                        If img IsNot Nothing Then
                            ' The shape's image and cached path change only when the copied file
                            ' loads; otherwise the shape keeps its old image and path.
                            imgShape.Image = img
                            'cache ImagePath
                            imgShape.Tag = newPath
                        End If
                    Else
                        ' An image already under the diagrams' temporary folder is not copied
                        ' again; it is only registered with the diagram by file name.
                        If imgPath.Contains(_doc.InstDiaglams.ImageTemporary.FullPath) Then
                            Dim imgName As String = IO.Path.GetFileName(imgPath)
                            _instDiaglam.ActiveInstrumentDiagram.AddImageItem(imgShape, imgName)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns Nothing when the file is missing. Otherwise the loaded image has its source path
        ''' in Tag, and it may be a redrawn copy.
        ''' </summary>
        Public Function GetImageFromPath(ByVal imagePath As String) As Image
            If Not System.IO.File.Exists(imagePath) Then Return Nothing
            Dim sdoImageInfo As Belnedex.DrawingObjects.SdoImageInfo = Belnedex.DrawingObjects.SdoImageInfo.FromFile(imagePath)
            Dim bmp As Bitmap = Nothing
            ' The 1x1 bitmap serves only as a reference for the default pixel format and
            ' resolution. It is disposed when the Using block ends.
            Using bmpOrg As New Bitmap(1, 1)
                'fix in order to avoid Exception on Clipbard SetImage.
                '---this is quick fix because C1ImageList.Images.OpenImage & C1ImageList.Images.Add don't support PixelFormat
                If bmpOrg.PixelFormat <> sdoImageInfo.Image.PixelFormat OrElse _
                     bmpOrg.HorizontalResolution <> sdoImageInfo.Image.HorizontalResolution OrElse _
                        bmpOrg.VerticalResolution <> sdoImageInfo.Image.VerticalResolution Then

                    ' The image is redrawn at the same pixel size when its format or DPI differs
                    ' from the reference. For example, a 24bpp file is redrawn into the new
                    ' bitmap's default 32bpp ARGB format.
                    bmp = New Bitmap(sdoImageInfo.Image.Width, sdoImageInfo.Image.Height)
                    ' A new bitmap's own resolution reads 0 under Mono, which SetResolution refuses; its
                    ' Graphics gives the resolution it is drawn at (the screen's, as on Windows).
                    Using resolution As Graphics = Graphics.FromImage(bmpOrg)
                        bmp.SetResolution(resolution.DpiX, resolution.DpiY)
                    End Using
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.DrawImage(sdoImageInfo.Image, 0, 0, bmp.Width, bmp.Height)
                    End Using
                    ' The original image is disposed before being replaced, so the returned image
                    ' is the redrawn copy and nothing keeps the old one.
                    sdoImageInfo.Image.Dispose()
                    sdoImageInfo.Image = bmp
                End If
                '----------------------------------------------
            End Using
            ' The path stored in Tag matches the path replaceImage caches on the shape.
            sdoImageInfo.Image.Tag = imagePath

            Return sdoImageInfo.Image
        End Function
#End Region
#Region "Copy/Paste shapes"
        ''' <summary>
        ''' コピー処理
        ''' </summary>
        ''' <returns>成否</returns>
        Public Function DoCopyShapes() As Boolean
            ' The cursor is saved before the Try, so Finally restores it on every exit, including
            ' the early returns.
            Dim stateCursor As Cursor = Cursor.Current
            Try
                If _sdoActivePage Is Nothing Then Return False
                If _sdoActivePage.Shapes Is Nothing Then Return False
                If _sdoActivePage.Shapes.Selection Is Nothing Then Return False
                If _sdoActivePage.Shapes.Selection.Any = False Then Return False
                ' The clipboard is cleared before filtering, so a selection filtered down to
                ' nothing leaves no earlier content to paste.
                Clipboard.Clear()
                Cursor.Current = Cursors.WaitCursor

                'excludeObjects（貼付け不可オブジェクトリスト（錆・傷、流れ、圧力・温度等））
                '貼付け不可オブジェクトの異物などを処理する(プロセス種類が異なる場合はPasteしない)
                '選択範囲内に許可されていないオブジェクトが存在していたら右クリックメニューの有効を無効にする
                Dim excludeObjects As New List(Of Belnedex.DrawingObjects.SdoShape)
                ' Kept: lines, polylines, arcs, splines, ellipses, rectangles, circles and groups
                ' whose tag type is not Scale. Every other type, text included, is excluded. An
                ' image is dropped when a selected text shape yields the same key, and
                ' Object.Equals counts two Nothing keys as equal.
                For Each shape As Belnedex.DrawingObjects.SdoShape In _sdoActivePage.Shapes.Selection
                    Select Case shape.ShapeType
                        Case SdoShapeTypes.イメージ
                            Dim imgKey = GetImgKeyFromTxShpTag(shape, Nothing)
                            If _sdoActivePage.Shapes.Selection.Where( _
                               Function(s As SdoShape) s.ShapeType = SdoShapeTypes.テキスト AndAlso _
                               Object.Equals(GetImgKeyFromTxShpTag(s, Nothing), imgKey)).Any Then
                                excludeObjects.Add(shape)
                            End If
                        Case SdoShapeTypes.グループ
                            If shape.Tag IsNot Nothing AndAlso _
                                GetObjectType(shape.Tag) = ObjectTypeKeys.Scale Then
                                excludeObjects.Add(shape)
                            End If
                        Case SdoShapeTypes.線分 _
                                , SdoShapeTypes.ポリライン _
                                , SdoShapeTypes.円弧 _
                                , SdoShapeTypes.スプライン _
                                , SdoShapeTypes.楕円 _
                                , SdoShapeTypes.長方形 _
                                , SdoShapeTypes.円

                        Case Else
                            excludeObjects.Add(shape)
                    End Select
                Next
                '選択範囲からすべての不許可オブジェクトを外す
                For Each exShape As Belnedex.DrawingObjects.SdoShape In excludeObjects
                    ' Exclusions are gathered first and removed afterwards, because removing from
                    ' Selection inside the For Each over it would break the enumeration. The
                    ' user's selection itself shrinks as a result.
                    _sdoActivePage.Shapes.Selection.Remove(exShape)
                Next

                If _sdoActivePage.Shapes.Selection.Any Then
                    ' Copy runs only when an allowed shape remains; otherwise False is returned
                    ' with the clipboard already empty.
                    _sdoActivePage.Copy()
                    Return True
                End If
                Return False
            Finally
                Cursor.Current = stateCursor
                If _sdoActivePage IsNot Nothing Then
                    ' Redrawing shows the reduced selection, and the paste button follows CanPaste
                    ' after every attempt, successful or not.
                    Me._sdoActivePage.Draw()
                    _pasteBtn.Enabled = _sdoActivePage.CanPaste()
                End If
            End Try
        End Function
        ''' <summary>
        ''' 貼付け処理
        ''' </summary>
        ''' <returns>成否</returns>
        Public Function DoPasteShapes() As Boolean
            ' The paste is refused when the page reports nothing pasteable. Otherwise the wait
            ' cursor is shown and restored in Finally even if Paste throws.
            If _sdoActivePage.CanPaste = False Then Return False

            Dim stateCursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Try
                _sdoActivePage.Paste()

                Return True
            Finally
                Cursor.Current = stateCursor
            End Try
        End Function
#End Region

#Region "Safety Collection"
        ''' <summary>
        ''' All AddUniqueCollection overloads test membership by reference through IsExistShapes,
        ''' not by value. They return True only when the item was added, and False for a wrong type,
        ''' Nothing or an item already listed.
        ''' </summary>
        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoLineShape), ByVal obj As Object) As Boolean
            Dim ln As SdoLineShape = TryCast(obj, SdoLineShape)
            If ln Is Nothing Then Return False
            If IsExistShapes(shapes, ln) = False Then
                shapes.Add(ln)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' This overload takes a shape directly, so only Nothing is rejected before the identity
        ''' test.
        ''' </summary>
        Function AddUniqueCollection(ByVal shapes As Belnedex.DrawingObjects.SdoShapeList, ByVal shape As Belnedex.DrawingObjects.SdoShape) As Boolean
            If shape Is Nothing Then Return False
            If IsExistShapes(shapes, shape) = False Then
                shapes.Add(shape)
                Return True
            End If
            Return False
        End Function

        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoArcShape), ByVal obj As Object) As Boolean
            Dim item As SdoArcShape = TryCast(obj, SdoArcShape)
            If item Is Nothing Then Return False
            If IsExistShapes(shapes, item) = False Then
                shapes.Add(item)
                Return True
            End If
            Return False
        End Function

        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoTextShape), ByVal obj As Object) As Boolean
            Dim txShp As SdoTextShape = TryCast(obj, SdoTextShape)
            If txShp Is Nothing Then Return False
            If IsExistShapes(shapes, txShp) = False Then
                shapes.Add(txShp)
                Return True
            End If
            Return False
        End Function
        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoEllipseShape), ByVal obj As Object) As Boolean
            Dim e As SdoEllipseShape = TryCast(obj, SdoEllipseShape)
            If e Is Nothing Then Return False
            If IsExistShapes(shapes, e) = False Then
                shapes.Add(e)
                Return True
            End If
            Return False
        End Function

        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoCircleShape), ByVal obj As Object) As Boolean
            Dim e As SdoCircleShape = TryCast(obj, SdoCircleShape)
            If e Is Nothing Then Return False
            If IsExistShapes(shapes, e) = False Then
                shapes.Add(e)
                Return True
            End If
            Return False
        End Function

        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoRectangleShape), ByVal obj As Object) As Boolean
            Dim e As SdoRectangleShape = TryCast(obj, SdoRectangleShape)
            If e Is Nothing Then Return False
            If IsExistShapes(shapes, e) = False Then
                shapes.Add(e)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns the item now in the list: the existing instance if this exact object is already
        ''' there, otherwise the argument after adding it. Returns Nothing when either argument is
        ''' Nothing.
        ''' </summary>
        Function AddUniqueCollection(ByVal idComments As List(Of InstDiagComment), _
                                     ByVal idComment As InstDiagComment) As InstDiagComment
            If idComments Is Nothing Then Return Nothing
            If idComment Is Nothing Then Return Nothing
            Dim item As VALVIRIO.SystemDrawing.Model.InstDiagComment = idComments.Where( _
                Function(row As VALVIRIO.SystemDrawing.Model.InstDiagComment) row Is idComment).FirstOrDefault

            If item IsNot Nothing Then Return item
            idComments.Add(idComment)
            Return idComment
        End Function

        Function AddUniqueCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoImageShape), ByVal obj As Object) As Boolean
            Dim e As SdoImageShape = TryCast(obj, SdoImageShape)
            If e Is Nothing Then Return False
            If IsExistShapes(shapes, e) = False Then
                shapes.Add(e)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' All SafelyRemoveCollection overloads remove only an item found by reference. They return
        ''' False for a wrong type, Nothing or an item not in the list, so callers can pass any
        ''' object without checking first.
        ''' </summary>
        Function SafelyRemoveCollection(ByVal shapes As List(Of Belnedex.DrawingObjects.SdoShape), ByVal obj As Object) As Boolean
            Dim sh As SdoShape = TryCast(obj, SdoShape)
            If sh Is Nothing Then Return False
            If IsExistShapes(shapes, sh) Then
                shapes.Remove(sh)
                Return True
            End If
            Return False
        End Function

        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoPolylineShape), ByVal obj As Object) As Boolean
            Dim ln As SdoPolylineShape = TryCast(obj, SdoPolylineShape)
            If ln Is Nothing Then Return False
            If IsExistShapes(shapes, ln) Then
                shapes.Remove(ln)
                Return True
            End If
            Return False
        End Function

        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoLineShape), ByVal obj As Object) As Boolean
            Dim ln As SdoLineShape = TryCast(obj, SdoLineShape)
            If ln Is Nothing Then Return False
            If IsExistShapes(shapes, ln) Then
                shapes.Remove(ln)
                Return True
            End If
            Return False
        End Function
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoArcShape), ByVal obj As Object) As Boolean
            Dim item As SdoArcShape = TryCast(obj, SdoArcShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoRectangleShape), ByVal obj As Object) As Boolean
            Dim item As SdoRectangleShape = TryCast(obj, SdoRectangleShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoCircleShape), ByVal obj As Object) As Boolean
            Dim item As SdoCircleShape = TryCast(obj, SdoCircleShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoEllipseShape), ByVal obj As Object) As Boolean
            Dim item As SdoEllipseShape = TryCast(obj, SdoEllipseShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function

        Function SafelyRemoveCollection(ByVal shapes As SdoShapeCollection, ByVal obj As Object) As Boolean
            Dim sh As SdoShape = TryCast(obj, SdoShape)
            If sh Is Nothing Then Return False
            If IsExistShapes(shapes, sh) Then
                ' For the page's shape collection, removal goes through its two-argument Remove
                ' rather than a plain list removal.
                shapes.Remove(sh, True)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' SafelyRemoveCollection
        ''' </summary>
        ''' <param name="shapes"></param>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoTextShape), ByVal obj As Object) As Boolean
            Dim item As SdoTextShape = TryCast(obj, SdoTextShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' SafelyRemoveCollection
        ''' </summary>
        ''' <param name="shapes"></param>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        Function SafelyRemoveCollection(ByVal shapes As List(Of SdoImageShape), ByVal obj As Object) As Boolean
            Dim item As SdoImageShape = TryCast(obj, SdoImageShape)
            If item Is Nothing Then Return False
            '---
            If IsExistShapes(shapes, item) Then
                shapes.Remove(item)
                Return True
            End If
            Return False
        End Function


        ''' <summary>
        ''' Typed lists such as List(Of SdoLineShape) are accepted here through IEnumerable
        ''' covariance. The scan is linear and matches the same instance only.
        ''' </summary>
        Function IsExistShapes(ByVal shapes As IEnumerable(Of Belnedex.DrawingObjects.SdoShape), ByVal shape As Belnedex.DrawingObjects.SdoShape) As Boolean
            Return shapes.Where(Function(s As SdoShape) s Is shape).Any
        End Function

#End Region

        ''' <summary>
        ''' Drops comment text shapes whose Tag is Nothing. They are collected first and then
        ''' removed, because removing from CommentShapes while iterating its Where query would
        ''' invalidate the enumeration.
        ''' </summary>
        Private Sub TreatInstDiagComment(ByVal idComment As InstDiagComment)

            If idComment.CommentShapes IsNot Nothing Then
                Dim cmts As New List(Of SdoTextShape)
                For Each txShape As SdoTextShape In idComment.CommentShapes. _
                    Where(Function(row As SdoTextShape) row.Tag Is Nothing)
                    cmts.Add(txShape)
                Next
                For Each cmt As SdoTextShape In cmts
                    SafelyRemoveCollection(idComment.CommentShapes, cmt)
                Next
            End If
        End Sub

    End Class
