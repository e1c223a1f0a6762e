' Reads a parsed DXF stream into a page's layers and shapes, and writes a page's shapes back into
' a DXF stream. Load works in table order: line types, then layers (which need the line types),
' then text styles, then block definitions built into separate collections, then the ENTITIES
' section, where LoadObject resolves line style and colour and hands each entity by name to a
' LoadObject* reader that adds shapes. The protected dictionaries are filled at the start of Load
' and shared by every reader it calls, so those readers only work during a Load. Append goes the
' other way: it reads handle settings from the HEADER, then adds line types, layers, two text
' styles and entity items in that order, because entity writers read the DXF layer names AddLayer
' leaves in each layer's Tag and the style names AddStyle returns.
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' DirectDXFページ読み込みクラス
''' </summary>
Public Class DirectDXFforPage
    ''' <summary>
    ''' Raised with a percentage: 0 when Load starts, again each time the whole-number share of the
    ''' ENTITIES walk changes, and 100 when Load ends.
    ''' </summary>
    Public Event Progress(sender As Object, e As SdoProgressEventArgs)

    ''' <summary>
    ''' Line type name from the LTYPE table mapped to a dash style; filled at the start of Load and
    ''' read by GetLineStyle, keyed by the name exactly as the table stores it.
    ''' </summary>
    Protected _loadDataLineTypes As Dictionary(Of String, DashStyle) = Nothing
    ''' <summary>
    ''' Text style name mapped to that style's group 70 flags; LoadObjectText tests bit 4 of the
    ''' value to decide whether the text is vertical.
    ''' </summary>
    Protected _loadDataTextStyles As Dictionary(Of String, Byte) = Nothing
    ''' <summary>
    ''' Filled only for layers Load accepted, so GetLayerObj returns Nothing for an entity on any
    ''' other layer and that entity is skipped.
    ''' </summary>
    Protected _layersDic As Dictionary(Of String, SdoLayer) = Nothing '実レイヤー名をキーとした名前コレクション
    ''' <summary>
    ''' Holds the dash style and colour taken from each accepted LAYER entry. Every layer placed in
    ''' _layersDic gets an entry here under its Key, which is why the readers index this dictionary
    ''' by a found layer's Key without checking first.
    ''' </summary>
    Protected _layerExDatasDic As Dictionary(Of Integer, DirectDXFLayerDatas) = Nothing 'レイヤーキーをキーとした拡張データコレクション

    ''' <summary>
    ''' DXFの読み込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Load(page As SdoPage, _
                         undoBuffer As SdoUndoBuffer, _
                         layerGroupName As String, _
                         layerOwnerData As Integer, _
                         directDXF As DirectDXFStream, _
                         Optional isOffset As Boolean = False, _
                         Optional offsetX As Double = 0, _
                         Optional offsetY As Double = 0 _
                         ) As Integer
        ' Fresh tables on every call, so nothing from an earlier Load leaks into the style, colour
        ' and layer lookups of this stream.
        _loadDataLineTypes = New Dictionary(Of String, DashStyle)
        _loadDataTextStyles = New Dictionary(Of String, Byte)
        _layersDic = New Dictionary(Of String, SdoLayer)
        _layerExDatasDic = New Dictionary(Of Integer, DirectDXFLayerDatas)

        ' Layers created by this call; kept so those that end up with no loaded entity can be
        ' removed again, and the rest recorded for undo.
        Dim newLayers As New List(Of SdoLayer)
        ' Shapes the readers add to the page for ENTITIES items. Block members are built in
        ' separate collections with no list passed, so they never appear here; this list drives
        ' the bounding box, the offset, the undo entries and the return value.
        Dim newShapes As New List(Of SdoShape)

        RaiseEvent Progress(Me, New SdoProgressEventArgs(0))

        ' Each table is fetched as the list of items with that name. LTYPE has to be read before
        ' LAYER, because each accepted layer stores the dash style of its line type.
        Dim ltypeItems = directDXF.Items.GetItemListOfName("LTYPE")
        Dim styleItems = directDXF.Items.GetItemListOfName("STYLE")
        Dim layerItems = directDXF.Items.GetItemListOfName("LAYER")

        For Each item In ltypeItems
            '線種
            Dim lineTypeName = item.Values.GetData(2)
            If _loadDataLineTypes.ContainsKey(lineTypeName) = False Then
                ' Group 73 is the number of dash elements. With two, the first element (group 49,
                ' occurrence 0) is weighed against the second: DASHED's 0.5 and -0.25 give 0.5 >
                ' 0.25 and so Dash, while DOT's 0.0 and -0.25 give Dot. Four elements mean
                ' DashDot, more than six DashDotDot, and any other count Solid.
                Dim typeMode = Val(item.Values.GetData(73))
                If typeMode = 2 Then
                    '破線と点線の判別
                    If Math.Abs(Val(item.Values.GetData(49, 0))) > Math.Abs(Val(item.Values.GetData(49, 1))) Then
                        _loadDataLineTypes.Add(lineTypeName, DashStyle.Dash)
                    Else
                        _loadDataLineTypes.Add(lineTypeName, DashStyle.Dot)
                    End If
                ElseIf typeMode = 4 Then
                    _loadDataLineTypes.Add(lineTypeName, DashStyle.DashDot)
                ElseIf typeMode > 6 Then
                    '"点-線-点-線-点-線-点"
                    _loadDataLineTypes.Add(lineTypeName, DashStyle.DashDotDot)
                Else
                    _loadDataLineTypes.Add(lineTypeName, DashStyle.Solid)
                End If
            End If
        Next

        For Each item In layerItems
            Dim layerName = item.Values.GetData(2)
            Dim colorNo = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(item.Values.GetData(62))
            Dim flag70 = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(item.Values.GetData(70))
            ' A layer is taken only if its colour (group 62) is not negative and bit 1 of its
            ' flags (group 70) is clear; in DXF a negative colour marks a layer that is off and
            ' bit 1 a frozen one. A layer skipped here gets no _layersDic entry, so entities on it
            ' are not loaded.
            If colorNo >= 0 AndAlso (flag70 And 1) = 0 Then
                ' Group 6 names the layer's line type; a name the LTYPE table did not define falls
                ' back to Solid.
                Dim lineTypeName = item.Values.GetData(6)
                Dim layerExDatas As New DirectDXFLayerDatas
                If _loadDataLineTypes.ContainsKey(lineTypeName) Then
                    layerExDatas.LineStyle = _loadDataLineTypes(lineTypeName)
                Else
                    layerExDatas.LineStyle = DashStyle.Solid
                End If

                ' The layer's colour number is turned into a colour once here, so every BYLAYER
                ' entity on the layer can reuse it.
                layerExDatas.Color = CadColor.GetColor(CType(colorNo, CadColor.ColorIndexes))

                '★★レイヤーオブジェクトの取得★★
                Dim layerObj = page.Layers.ItemOfText(layerName, True)
                ' When no page layer matches the name, a new visible, enabled background layer is
                ' made with the caller's group name and owner data, and remembered in newLayers
                ' for cleanup and undo.
                If layerObj Is Nothing Then
                    layerObj = page.Layers.Add(layerName)
                    layerObj.GroupName = layerGroupName
                    layerObj.Visible = True
                    layerObj.Enabled = True
                    layerObj.Background = True
                    layerObj.OwnerData = layerOwnerData

                    newLayers.Add(layerObj)
                Else
                    '既存のレイヤーの場合
                    layerObj.Visible = True
                    ' An existing layer is reused: it is made visible, handed the caller's group
                    ' name and owner data, and cleared below so the import replaces its old
                    ' content.
                    layerObj.GroupName = layerGroupName
                    layerObj.OwnerData = layerOwnerData

                    'レイヤー内の最前面図形を表示
                    Dim delShapeKeys As New SdoShapeKeyList
                    ' The page's shapes are walked from last to first. Each shape on this layer
                    ' contributes the key of its TopMost shape, once, so a containing shape is
                    ' deleted as a whole. Removal waits until the walk ends, so Previous is never
                    ' asked about a shape already removed.
                    Dim shape As SdoShape
                    shape = page.Shapes.Last
                    Do Until shape Is Nothing
                        If shape.LayerKey = layerObj.Key Then
                            Dim topMost = shape.TopMost
                            If delShapeKeys.Contains(topMost.Key) = False Then
                                ' The undo entry is recorded while the shape still exists, before
                                ' Remove runs in the loop below.
                                If undoBuffer IsNot Nothing Then
                                    undoBuffer.AddShape(SdoUndoActionTypes.Delete, topMost.Key, True, False)
                                End If
                                delShapeKeys.Add(topMost.Key)
                            End If
                        End If
                        shape = page.Shapes.Previous(shape)
                    Loop

                    '★★既存のレイヤーにある図形は削除★★
                    For Each key In delShapeKeys
                        page.Shapes.Remove(key, True)
                    Next
                End If
                ' When a LAYER name repeats, the first page layer stays mapped to it, and the
                ' extra data first stored for that Key is kept.
                If _layersDic.ContainsKey(layerName) = False Then
                    _layersDic.Add(layerName, layerObj)
                End If
                If _layerExDatasDic.ContainsKey(layerObj.Key) = False Then
                    _layerExDatasDic.Add(layerObj.Key, layerExDatas)
                End If
            End If
        Next

        '文字スタイル
        For Each item In styleItems
            ' Style flags are kept by name so TEXT entities can ask whether their style is
            ' vertical; a repeated name keeps the first entry.
            Dim styleName = item.Values.GetData(2)
            If _loadDataTextStyles.ContainsKey(styleName) = False Then
                Dim flags70 = Belnedex.DrawingObjects.Utilities.ConvertValue.ToByte(item.Values.GetData(70))
                _loadDataTextStyles.Add(styleName, flags70)
            End If
        Next

        'ブロック図形の読み込み
        Dim blockShapeDic = GetBlockShapes(page, directDXF)

        '図形の読み込み
        Dim usedLayerObjects As New Dictionary(Of SdoLayer, String)
        ' Blocks are built before ENTITIES is read because INSERT entities copy from
        ' blockShapeDic. The section is found as the SECTION item whose group 2 is ENTITIES; a
        ' negative index means the stream has none, and then no shape is loaded.
        Dim sectionIndex = GetSectionItemStartIndex(directDXF.Items, "SECTION", "ENTITIES")
        If sectionIndex >= 0 Then
            ' Progress is raised only when the rounded percentage changes, so a long section
            ' raises about a hundred events rather than one per item.
            Dim beforeProgressValue = 0
            ' Items after the SECTION item are walked until ENDSEC. VERTEX and SEQEND items are
            ' reached here too, but they fall into LoadObject's Case Else, so vertices already
            ' read by LoadObjectPolyline are not loaded a second time.
            For i = sectionIndex + 1 To directDXF.Items.Count
                Dim item = directDXF.Items(i)

                '進捗状況の更新
                Dim progressValue As Integer = (i / directDXF.Items.Count) * 100
                If progressValue <> beforeProgressValue Then
                    beforeProgressValue = progressValue
                    '★★進捗状況の値変更イベント★★
                    RaiseEvent Progress(Me, New SdoProgressEventArgs(progressValue))
                End If

                If item.Name = "ENDSEC" Then
                    Exit For
                End If

                ' Only entities whose group 67 converts to 0 are loaded; any other value passes
                ' the entity over.
                Dim inVisible = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(item.Values.GetData(67))
                If inVisible = 0 Then
                    ' Group 8 is the entity's layer; an entity on a layer not accepted above gets
                    ' Nothing and is skipped.
                    Dim layerObj = GetLayerObj(item.Values.GetData(8))
                    If layerObj IsNot Nothing Then
                        Dim layerExDatas = _layerExDatasDic(layerObj.Key)
                        ' The entity's own line type, upper-cased; an absent group 6 is treated as
                        ' BYLAYER.
                        Dim lineTypeName = UCase(item.Values.GetData(6))
                        If Len(lineTypeName) = 0 Then
                            lineTypeName = "BYLAYER"
                        End If
                        ' An absent group 62 means BYLAYER; a present value is cast straight to
                        ' the colour index enumeration and left for GetColor to interpret.
                        Dim colorIndex = item.Values.GetData(62)
                        Dim colorIndexValue As CadColor.ColorIndexes = CadColor.ColorIndexes.BlackOrWhite
                        If colorIndex.Length = 0 Then
                            colorIndexValue = CadColor.ColorIndexes.BYLAYER
                        Else
                            colorIndexValue = CType(Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(colorIndex), CadColor.ColorIndexes)
                        End If

                        '★★図形読み込み処理★★
                        If LoadObject(page, layerObj, layerExDatas, _
                                      page.Shapes, newShapes, directDXF, _
                                      item, lineTypeName, colorIndexValue, blockShapeDic, Nothing) Then
                            '読み込み成功の時
                            If usedLayerObjects.ContainsKey(layerObj) = False Then
                                ' A layer counts as used once LoadObject returns True for one of
                                ' its entities; the dictionary serves as a set, only its keys
                                ' matter.
                                usedLayerObjects.Add(layerObj, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '未使用レイヤーを削除
        For i = newLayers.Count - 1 To 0 Step -1
            ' Walking backwards lets RemoveAt drop entries without skipping the next one. A layer
            ' this call created that received no entity is taken off the page again, and so gets
            ' no undo entry below.
            Dim layerObj = newLayers(i)
            If usedLayerObjects.ContainsKey(layerObj) = False Then
                page.Layers.Remove(layerObj)
                newLayers.RemoveAt(i)
            End If
        Next

        ' The line type table is released here, so GetLineStyle can only look names up while a
        ' Load is running.
        _loadDataLineTypes = Nothing

        ' picRect gathers the bounding box of the new top-level shapes (ParentShapeKey of -1),
        ' starting from the empty state InitMaxMin sets.
        Dim picRect As New SdoRectRegion
        picRect.InitMaxMin()
        For Each shape In newShapes
            If shape.ParentShapeKey = -1 Then
                picRect.AddMaxMin(shape.RectRegion)
            End If
        Next
        'オフセットを反映
        If isOffset Then
            ' With an offset, every top-level new shape is moved by the same amount so that
            ' picRect's X1, Y1 corner lands on (offsetX, offsetY): with X1 = 100, Y1 = 50 and an
            ' offset of (0, 0), each shape moves by (-100, -50).
            For Each shape In newShapes
                If shape.ParentShapeKey = -1 Then
                    shape.MoveOffset(offsetX - picRect.X1, offsetY - picRect.Y1)
                    shape.Refresh()
                End If
            Next
        End If

        '元に戻す情報
        If undoBuffer IsNot Nothing Then
            ' Undo gets the created layers first, then one Add per top-level new shape; the Delete
            ' entries for shapes cleared from reused layers were recorded earlier.
            For Each layerObj In newLayers
                undoBuffer.AddLayer(SdoUndoActionTypes.Add, layerObj)
            Next
            For Each shape In newShapes
                If shape.ParentShapeKey = -1 Then
                    undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, True, False)
                End If
            Next
        End If

        RaiseEvent Progress(Me, New SdoProgressEventArgs(100))
        ' The count covers every shape the readers put in newShapes, so a LWPOLYLINE split into
        ' lines and arcs counts each piece and an INSERT counts once.
        Return newShapes.Count
    End Function

    'ブロック図形の読み込み準備
    Protected Function GetBlockShapes(page As SdoPage, directDXF As DirectDXFStream) As Dictionary(Of String, SdoShapeCollection)
        ' Maps block name to a collection of shapes built from that block's entities. Blocks are
        ' read in stream order, so an INSERT inside a block only finds blocks whose BLOCK item
        ' came earlier; a block that yields no shape is not stored, and INSERTs naming it add
        ' nothing.
        Dim blockShapeDic As New Dictionary(Of String, SdoShapeCollection)

        For Each blockItemIndex In directDXF.Items.GetIndexListOfName("BLOCK")
            Dim blockItem = directDXF.Items.Item(blockItemIndex)
            Dim blockName = blockItem.Values.GetData(2)

            ' Block members go into a collection tied to the page but not into page.Shapes, and no
            ' added-shape list is passed, so they are neither shown nor counted until an INSERT
            ' copies them.
            Dim newShapes As New SdoShapeCollection(page)
            ' Entities between BLOCK and its ENDBLK get the same BYLAYER defaults as in ENTITIES
            ' and are filtered by layer only; group 67 is not checked here.
            For i = blockItemIndex + 1 To directDXF.Items.Count - 1
                Dim item = directDXF.Items(i)
                If item.Name = "ENDBLK" Then
                    Exit For
                End If

                Dim layerObj = GetLayerObj(item.Values.GetData(8))
                If layerObj IsNot Nothing Then
                    Dim layerExDatas = _layerExDatasDic(layerObj.Key)
                    Dim lineTypeName = UCase(item.Values.GetData(6))
                    If Len(lineTypeName) = 0 Then
                        lineTypeName = "BYLAYER"
                    End If
                    Dim colorIndex = item.Values.GetData(62)
                    Dim colorIndexValue As CadColor.ColorIndexes = CadColor.ColorIndexes.BlackOrWhite
                    If Len(colorIndex) = 0 Then
                        colorIndexValue = CadColor.ColorIndexes.BYLAYER
                    Else
                        colorIndexValue = CType(Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(colorIndex), CadColor.ColorIndexes)
                    End If
                    ' Passing the block name as parentBlockName switches GetLineStyle and GetColor
                    ' to their block-member rules.
                    LoadObject(page, layerObj, layerExDatas, newShapes, Nothing, directDXF, item, lineTypeName, colorIndexValue, blockShapeDic, blockName)
                End If
            Next

            If newShapes.Count <> 0 Then
                Dim blockPoint As New SdoPoint(Val(blockItem.Values.GetData(10)), Val(blockItem.Values.GetData(20)))
                blockShapeDic.Add(blockName, newShapes)
            End If
        Next

        Return blockShapeDic
    End Function

    '図形の読み込み
    Protected Function LoadObject(page As SdoPage, _
                                  layerObj As SdoLayer, _
                                  layerExDatas As DirectDXFLayerDatas, _
                                  shapes As SdoShapeCollection, _
                                  ByVal addedShapeList As List(Of SdoShape), _
                                  dxfStream As DirectDXFStream, _
                                  dxfItem As DirectDXFItem, _
                                  lineTypeName As String, _
                                  colorIndex As CadColor.ColorIndexes, _
                                  blockShapesDic As Dictionary(Of String, SdoShapeCollection), _
                                  parentBlockName As String _
                                  ) As Boolean
        ' Stays True for every entity name in the list below, even when the reader adds nothing,
        ' as for an INSERT of an unstored block or an empty TEXT; only other names give False,
        ' which Load uses to decide whether a layer was used.
        Dim result As Boolean = True

        '線種と色の処理
        Dim lineStyle = GetLineStyle(page, layerObj, layerExDatas, dxfStream, dxfItem, lineTypeName, parentBlockName)
        ' Both values are resolved before the entity name is looked at, so they are also worked
        ' out for INSERT, which resolves its own pair again outside the block rules.
        Dim color = GetColor(page, layerObj, layerExDatas, dxfStream, dxfItem, colorIndex, parentBlockName)

        '図形の読み込み
        Select Case dxfItem.Name
            Case "LINE"
                '線分データ()読み込み
                LoadObjectLine(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            ' POLYLINE receives the whole item list because its vertices are the separate VERTEX
            ' items that follow it.
            Case "POLYLINE"
                ' ポリラインデータ()読み込み
                LoadObjectPolyline(layerObj, shapes, addedShapeList, dxfStream.Items, dxfItem, lineStyle, color)
            Case "LWPOLYLINE"
                ' ポリラインデータ()読み込み
                LoadObjectLWPolyline(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case "SPLINE"
                ' SPLINE()読み込み
                LoadObjectSpline(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            ' INSERT receives the raw line type name and colour index instead of the resolved
            ' style, and resolves them itself after copying the block.
            Case "INSERT"
                LoadObjectInsert(page, layerObj, layerExDatas, shapes, addedShapeList, dxfStream, dxfItem, lineTypeName, colorIndex, blockShapesDic, parentBlockName)
            Case "ARC"
                '円弧データ()読み込み
                LoadObjectArc(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case "CIRCLE"
                '円データ()読み込み
                LoadObjectCircle(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case "TEXT"
                'Text データの読み込み()
                LoadObjectText(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case "MTEXT"
                'テキストデータの読み込み()
                LoadObjectMText(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case "IMAGE"
                'イメージ
                LoadObjectImage(layerObj, shapes, addedShapeList, dxfStream, dxfItem, lineStyle, color)
            Case "ELLIPSE"
                '楕円
                LoadObjectEllipse(layerObj, shapes, addedShapeList, dxfItem, lineStyle, color)
            Case Else
                result = False
        End Select

        Return result
    End Function

    '線種
    Protected Function GetLineStyle(page As SdoPage, _
                                    layerObj As SdoLayer, _
                                    layerExDatas As DirectDXFLayerDatas, _
                                    directDXF As DirectDXFStream, _
                                    directDXFItem As DirectDXFItem, _
                                    lineTypeName As String, _
                                    parentBlockName As String _
                                    ) As DashStyle

        ' Solid is the result for any line type name the LTYPE table did not define.
        Dim lineStyle As DashStyle = DashStyle.Solid

        ' Inside a block the member's own group 6 decides. BYLAYER takes the style of the layer
        ' the member names in group 8, or layerExDatas when that layer is unknown or is layer 0.
        ' BYBLOCK takes layerExDatas' style when lineTypeName is BYLAYER, and otherwise looks its
        ' own name up in the table. Any other name is looked up, falling back to Solid.
        If parentBlockName IsNot Nothing Then
            '太さなどをブロックから取得
            Dim blockLineTypeName = GetBlockLineTypeName(directDXFItem)
            Select Case blockLineTypeName
                Case "BYBLOCK"
                    If lineTypeName = "BYLAYER" Then
                        lineStyle = layerExDatas.LineStyle
                    Else
                        If _loadDataLineTypes.ContainsKey(blockLineTypeName) Then
                            lineStyle = _loadDataLineTypes(blockLineTypeName)
                        Else
                            lineStyle = DashStyle.Solid
                        End If
                    End If
                Case "BYLAYER"
                    Dim currentLayerObj = GetLayerObj(directDXFItem.Values.GetData(8))
                    If currentLayerObj Is Nothing OrElse currentLayerObj.Text = "0" Then
                        lineStyle = layerExDatas.LineStyle
                    Else
                        lineStyle = _layerExDatasDic(currentLayerObj.Key).LineStyle
                    End If
                Case Else
                    If _loadDataLineTypes.ContainsKey(blockLineTypeName) Then
                        lineStyle = _loadDataLineTypes(blockLineTypeName)
                    Else
                        lineStyle = DashStyle.Solid
                    End If
            End Select
        Else
            '太さなどをブロック外から取得

            Select Case lineTypeName
                ' Outside a block there is nothing to inherit from, so BYBLOCK is drawn solid and
                ' BYLAYER takes the entity layer's style.
                Case "BYBLOCK"
                    lineStyle = DashStyle.Solid
                Case "BYLAYER"
                    lineStyle = layerExDatas.LineStyle
                Case Else
                    If _loadDataLineTypes.ContainsKey(lineTypeName) Then
                        lineStyle = _loadDataLineTypes(lineTypeName)
                    Else
                        lineStyle = DashStyle.Solid
                    End If
            End Select
        End If

        Return lineStyle
    End Function

    '色
    Protected Function GetColor(page As SdoPage, _
                                    layerObj As SdoLayer, _
                                    layerExDatas As DirectDXFLayerDatas, _
                                    directDXF As DirectDXFStream, _
                                    directDXFItem As DirectDXFItem, _
                                    colorIndex As CadColor.ColorIndexes, _
                                    parentBlockName As String _
                                    ) As Color
        ' Color.Empty is only a starting value; every branch below assigns a colour.
        Dim color As Color = Color.Empty

        ' Same rules as GetLineStyle: inside a block the member's own group 62 decides, with layer
        ' 0 or an unknown layer falling back to the colour in layerExDatas.
        If parentBlockName IsNot Nothing Then
            '色をブロックから取得
            Dim blockColorIndex = GetBlockColorIndex(directDXFItem)
            Select Case blockColorIndex
                Case CadColor.ColorIndexes.BYBLOCK
                    If colorIndex = CadColor.ColorIndexes.BYLAYER Then
                        color = layerExDatas.Color
                    Else
                        color = CadColor.GetColor(blockColorIndex)
                    End If
                Case CadColor.ColorIndexes.BYLAYER
                    Dim currentLayerObj = GetLayerObj(directDXFItem.Values.GetData(8))
                    If currentLayerObj Is Nothing OrElse currentLayerObj.Text = "0" Then
                        color = layerExDatas.Color
                    Else
                        color = _layerExDatasDic(currentLayerObj.Key).Color
                    End If
                Case Else
                    color = CadColor.GetColor(blockColorIndex)
            End Select
        Else
            '色をブロック外から取得

            Select Case colorIndex
                ' Outside a block BYBLOCK has no block colour to inherit and is drawn black.
                Case CadColor.ColorIndexes.BYBLOCK
                    color = Color.Black
                Case CadColor.ColorIndexes.BYLAYER
                    color = layerExDatas.Color
                Case Else
                    color = CadColor.GetColor(colorIndex)
            End Select
        End If

        Return color
    End Function

    'レイヤーオブジェクト
    Protected Function GetLayerObj(layerName As String) As SdoLayer
        ' Returns Nothing for any layer that Load did not accept, which callers take as a signal
        ' to skip the entity.
        Dim layerObj As SdoLayer = Nothing

        ' Control characters in the name are replaced by the given character before the lookup in
        ' _layersDic.
        layerName = Belnedex.DrawingObjects.Utilities.TextTools.ReplaceControlChars(layerName, "□")
        If _layersDic.ContainsKey(layerName) Then
            layerObj = _layersDic.Item(layerName)
        End If

        Return layerObj
    End Function

    '線種取得(図形の場合)
    Protected Function GetBlockLineTypeName(item As DirectDXFItem) As String
        ' Same normalisation Load applies to an entity's group 6: upper-cased, with an empty value
        ' meaning BYLAYER.
        Dim lineTypeName As String = ""

        lineTypeName = UCase(item.Values.GetData(6))
        If Len(lineTypeName) = 0 Then
            lineTypeName = "BYLAYER"
        End If

        Return lineTypeName
    End Function

    '色番号を取得(図形の場合)
    Protected Function GetBlockColorIndex(item As DirectDXFItem) As CadColor.ColorIndexes
        ' The BYBLOCK start value is always replaced below: an absent group 62 gives BYLAYER, and
        ' any present text is converted and cast.
        Dim colorIndex As CadColor.ColorIndexes = CadColor.ColorIndexes.BYBLOCK

        Dim colorIndexValue = item.Values.GetData(62)
        If Len(colorIndexValue) = 0 Then
            '定義なしはＢＹＬＡＹＥＲと判断
            colorIndex = CadColor.ColorIndexes.BYLAYER
        Else
            colorIndex = CType(Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(colorIndexValue), CadColor.ColorIndexes)
        End If

        Return colorIndex
    End Function

    '線分データ読み込み
    Protected Sub LoadObjectLine(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        ' Groups 10/20 and 11/21 are the start and end points; Val turns an absent value into 0.
        Dim X1 = Val(dxfItem.Values.GetData(10))
        Dim Y1 = Val(dxfItem.Values.GetData(20))
        Dim X2 = Val(dxfItem.Values.GetData(11))
        Dim Y2 = Val(dxfItem.Values.GetData(21))
        Dim shapeObj = shapes.AddLine(X1, Y1, X2, Y2, layerObj.Key)
        shapeObj.LineStyle = lineStyle
        shapeObj.LineColor = color
        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()

        If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
    End Sub

    'ポリラインデータ読み込み
    Protected Sub LoadObjectPolyline(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItems As DirectDXFStreamItems, dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        ' Bit 1 of group 70 marks a closed polyline: flags of 1 or 129 both close it, 8 does not.
        Dim closed As Boolean = (Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(70)) And 1) <> 0

        Dim shapeObj = shapes.AddPolyline(layerObj.Key)
        shapeObj.LineStyle = lineStyle
        shapeObj.LineColor = color
        shapeObj.Closed = closed

        ' The vertices are the items that follow this POLYLINE in the stream, read until SEQEND;
        ' IndexOf finds this item's position so the search starts right after it.
        For i = dxfItems.IndexOf(dxfItem) + 1 To dxfItems.Count - 1
            Dim item = dxfItems(i)
            If item.Name = "SEQEND" Then
                Exit For
            End If

            Dim VX = Val(item.Values.GetData(10))
            Dim VY = Val(item.Values.GetData(20))
            shapeObj.Vertexes.Add(VX, VY)
        Next

        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All

        shapeObj.Refresh()
        If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
    End Sub

    'LWポリラインデータ読み込み
    Protected Sub LoadObjectLWPolyline(layerObj As SdoLayer, shapes As SdoShapeCollection, addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim verticle As Integer = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(90)) '頂点数
        Dim closed As Boolean = (Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(70)) And 1) <> 0
        ' Group 43 is the constant width; every vertex starts with it and its own groups 40 and 41
        ' override it.
        Dim constantWidth As Single = Belnedex.DrawingObjects.Utilities.ConvertValue.ToSingle(dxfItem.Values.GetData(43))

        Dim vertexes As New List(Of lwPolylineVertex)

        Dim addVertex As lwPolylineVertex = Nothing
        ' Values are read in stream order: each group 10 starts a new vertex, and the 20, 40, 41
        ' and 42 codes after it fill that vertex in. Codes before the first 10, such as the
        ' entity's own 43, are passed over because addVertex is still Nothing.
        For Each item In dxfItem.Values
            If item.GroupCode = 10 Then
                addVertex = New lwPolylineVertex
                addVertex.X = Belnedex.DrawingObjects.Utilities.ConvertValue.ToDouble(item.Data)
                addVertex.StartWidth = constantWidth
                addVertex.EndWidth = constantWidth
                vertexes.Add(addVertex)
            Else
                If addVertex IsNot Nothing Then
                    Select Case item.GroupCode
                        Case 20
                            addVertex.Y = Belnedex.DrawingObjects.Utilities.ConvertValue.ToDouble(item.Data)
                        Case 40
                            addVertex.StartWidth = Belnedex.DrawingObjects.Utilities.ConvertValue.ToSingle(item.Data)
                        Case 41
                            addVertex.EndWidth = Belnedex.DrawingObjects.Utilities.ConvertValue.ToSingle(item.Data)
                        Case 42
                            addVertex.Bulge = Belnedex.DrawingObjects.Utilities.ConvertValue.ToDouble(item.Data)
                    End Select
                End If
            End If
        Next

        ' Fewer than two vertices produce no shape at all.
        If vertexes.Count >= 2 Then
            'ポリラインに変換
            Dim polyline As Boolean = True
            For Each vertexObj In vertexes
                ' If any vertex has a bulge or a width other than the constant one, a single
                ' polyline cannot carry it, so the outline is split into separate lines and arcs
                ' below.
                If vertexObj.Bulge <> 0 OrElse vertexObj.StartWidth <> constantWidth OrElse vertexObj.EndWidth <> constantWidth Then
                    polyline = False
                    Exit For
                End If
            Next
            If polyline Then
                'ポリライン図形
                Dim lwPolylieShape = shapes.AddPolyline(layerObj.Key)
                ' A non-zero width replaces the print width setting with a new
                ' SdoPrintValueScaling before LineWidth is set; a zero width leaves both as
                ' AddPolyline made them.
                If constantWidth <> 0 Then
                    lwPolylieShape.LinePrintWidth.Import(New SdoPrintValueScaling)
                    lwPolylieShape.LineWidth = constantWidth
                End If
                lwPolylieShape.LineStyle = lineStyle
                lwPolylieShape.LineColor = color
                lwPolylieShape.Closed = closed

                For Each vertexObj In vertexes
                    lwPolylieShape.Vertexes.Add(vertexObj.X, vertexObj.Y)
                Next
                lwPolylieShape.NonSnapFlags = SdoShapeNonSnapFlags.All

                lwPolylieShape.Refresh()
                If addedShapeList IsNot Nothing Then addedShapeList.Add(lwPolylieShape)
            Else
                'ポリライン、円弧の場合
                Dim topVertex = vertexes(0)

                ' One segment per pair of neighbours, with Mod wrapping back to vertex 0 when
                ' closed. With three vertices an open shape runs i = 1 to 2 (segments 0-1 and
                ' 1-2), a closed one i = 1 to 3, where 3 Mod 3 = 0 gives the closing segment 2-0.
                ' Each segment takes its bulge and widths from its starting vertex.
                For i = 1 To vertexes.Count - If(closed, 0, 1)
                    Dim bottomVertex = vertexes(i Mod vertexes.Count)
                    If topVertex.Bulge = 0 Then
                        'ライン
                        Dim lineShape = shapes.AddLine(topVertex.X, topVertex.Y, bottomVertex.X, bottomVertex.Y, layerObj.Key)
                        ' The segment's width is the mean of its start vertex's two widths: 0.2
                        ' and 0.4 give 0.3.
                        Dim wid = (topVertex.StartWidth + topVertex.EndWidth) / 2
                        If wid <> 0 Then
                            lineShape.LinePrintWidth.Import(New SdoPrintValueScaling)
                            lineShape.LineWidth = wid
                        End If
                        lineShape.LineStyle = lineStyle
                        lineShape.LineColor = color
                        lineShape.NonSnapFlags = SdoShapeNonSnapFlags.All

                        lineShape.Refresh()

                        If addedShapeList IsNot Nothing Then addedShapeList.Add(lineShape)
                    Else
                        Dim sp As New SdoPoint '始点
                        Dim ep As New SdoPoint '終点
                        Dim currentRadians As Double '始点角度
                        ' A negative bulge runs clockwise, so the two end points are swapped and
                        ' the arc can be built in a single direction.
                        If topVertex.Bulge >= 0 Then
                            sp = New SdoPoint(topVertex.X, topVertex.Y)
                            ep = New SdoPoint(bottomVertex.X, bottomVertex.Y)
                        Else
                            '値がマイナスの時は反対から書かれる
                            sp = New SdoPoint(bottomVertex.X, bottomVertex.Y)
                            ep = New SdoPoint(topVertex.X, topVertex.Y)
                        End If
                        currentRadians = SdoTools.GetLineAngle(ep, sp)
                        Dim cp As New SdoPoint(SdoTools.GetMiddlePoint(sp, ep)) '弦中心
                        ' In DXF the bulge is tan(θ/4) of the included angle θ, which equals the
                        ' sagitta over half the chord, so r here is the sagitta, the height of the
                        ' arc's middle above the chord. A chord from (0,0) to (2,0) with bulge 1
                        ' (a half circle) gives r = 2 / 2 × 1 = 1.
                        Dim r = Math.Abs(SdoTools.GetPointDistance(sp, ep) / 2 * topVertex.Bulge) '半径
                        Dim offsetPoint As New SdoPoint(cp.X + r, cp.Y)
                        ' The point r along X from the chord centre is turned about cp to 90° past
                        ' the chord's angle, giving a point off the chord's middle by the sagitta;
                        ' together with sp and ep it gives GetCircleData three points from which
                        ' it fills p and startRadians for AddArc.
                        Dim o = SdoTools.GetRotationPoint(offsetPoint, cp, currentRadians + SdoMath.Radians(90)) '中心

                        Dim startRadians As Double = 0 '始点角度
                        Dim p As New SdoPoint
                        SdoTools.GetCircleData(sp, o, ep, p, startRadians)
                        Dim arcShape = shapes.AddArc(p, startRadians, sp, ep, layerObj.Key)
                        Dim wid = (topVertex.StartWidth + topVertex.EndWidth) / 2
                        If wid <> 0 Then
                            arcShape.LinePrintWidth.Import(New SdoPrintValueScaling)
                            arcShape.LineWidth = wid
                        End If
                        arcShape.LineStyle = lineStyle
                        arcShape.LineColor = color
                        arcShape.NonSnapFlags = SdoShapeNonSnapFlags.All

                        arcShape.Refresh()

                        If addedShapeList IsNot Nothing Then addedShapeList.Add(arcShape)
                    End If

                    ' The end vertex becomes the next segment's start, which is how each segment's
                    ' bulge and widths come from its first vertex.
                    topVertex = bottomVertex
                Next
            End If
        End If
    End Sub

    'スプラインデータ読み込み
    Protected Sub LoadObjectSpline(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim flag70 As Integer = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(70))
        ' Bit 1 of group 70 closes the spline.
        Dim closed As Boolean = (flag70 And 1) = 1
        ' Group 73 gives the number of control points read; the nth occurrences of groups 10 and
        ' 20 form the nth point.
        Dim vertexCount As Integer = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(73))

        Dim shape = shapes.AddSpline(layerObj.Key)
        shape.LineStyle = lineStyle
        shape.LineColor = color
        shape.Closed = closed

        For i = 0 To vertexCount - 1
            Dim V1 = Val(dxfItem.Values.GetData(10, i))
            Dim V2 = Val(dxfItem.Values.GetData(20, i))
            shape.Vertexes.Add(V1, V2)
        Next

        shape.NonSnapFlags = SdoShapeNonSnapFlags.All

        shape.Refresh()

        If addedShapeList IsNot Nothing Then addedShapeList.Add(shape)
    End Sub

    'ブロック図形展開
    Protected Sub LoadObjectInsert(page As SdoPage, _
                                   layerObj As SdoLayer, _
                                   layerExDatas As DirectDXFLayerDatas, _
                                   shapes As SdoShapeCollection, _
                                   ByVal addedShapeList As List(Of SdoShape), _
                                   dxfStream As DirectDXFStream, _
                                   dxfItem As DirectDXFItem, _
                                   lineTypeName As String, _
                                   colorIndex As CadColor.ColorIndexes, _
                                   blockShapesDic As Dictionary(Of String, SdoShapeCollection), _
                                   parentBlockName As String _
                                   )
        Dim name = dxfItem.Values.GetData(2) 'ブロック名
        ' Only a block that GetBlockShapes stored can be inserted; an unknown or empty block adds
        ' nothing.
        If blockShapesDic.ContainsKey(name) Then
            Dim sxText = dxfItem.Values.GetData(41) 'X倍率
            Dim syText = dxfItem.Values.GetData(42) 'Y倍率
            Dim szText = dxfItem.Values.GetData(43) 'Z倍率
            ' An absent scale group means 1; a present one is taken as written.
            Dim sx = 1.0#
            Dim sy = 1.0#
            Dim sz = 1.0#
            If sxText.Length <> 0 Then sx = Val(sxText)
            If syText.Length <> 0 Then sy = Val(syText)
            If szText.Length <> 0 Then sz = Val(szText)

            Dim x1 = Val(dxfItem.Values.GetData(10)) 'X座標
            Dim y1 = Val(dxfItem.Values.GetData(20)) 'Y座標
            ' Group 50 is the rotation in degrees, passed through RepairDegrees and then converted
            ' to radians.
            Dim r = SdoMath.Radians(SdoMath.RepairDegrees(Val(dxfItem.Values.GetData(50)))) '回転角度

            ' The block's stored shapes are handed to AddShapesCopy, which places copies in the
            ' target collection on the target layer.
            Dim addedBlockShapes = New SdoShapeList(blockShapesDic(name))
            Dim addShapes = shapes.AddShapesCopy(addedBlockShapes, layerObj, Nothing)
            Dim tmpShapes As New SdoShapeList
            For Each shapeObj In addShapes
                ' Copies that have a parent shape stay inside it; only top-level copies are
                ' collected for wrapping.
                If shapeObj.ParentShape Is Nothing Then
                    tmpShapes.Add(shapeObj)
                End If
            Next
            Dim bothShape As SdoShape = Nothing
            ' A single top-level copy is transformed directly; several are grouped so one set of
            ' transforms moves them together.
            If tmpShapes.Count = 1 Then
                bothShape = tmpShapes(0)
            Else
                bothShape = shapes.AddGroup(tmpShapes, layerObj.Key)
            End If

            ' The order is mirror, scale, rotate, then move, all about the origin, so the block's
            ' own coordinates are placed around the insertion point last. A negative X or Y scale
            ' mirrors; a negative Z scale negates the insertion X, mirrors horizontally and turns
            ' the rotation the other way. For sx = -2 and sy = 1 the copy is mirrored, stretched
            ' by 2 in X and then moved.
            If sx < 0 Then
                bothShape.ReverseHorizon(0, False)
            End If
            If sy < 0 Then
                bothShape.ReverseVertical(0, False)
            End If
            If sz < 0 Then
                x1 *= -1
                bothShape.ReverseHorizon(0, False)
            End If
            ' Scaling uses magnitudes because the signs were handled by the mirrors above; 1 or -1
            ' on both axes skips it.
            If Math.Abs(sx) <> 1 OrElse Math.Abs(sy) <> 1 Then
                bothShape.ChangeScale(New SdoPoint, Math.Abs(sx), Math.Abs(sy))
            End If
            If r <> 0 Then
                bothShape.RotationRelative(New SdoPoint, r * If(sz < 0, -1, 1))
            End If
            If x1 <> 0 OrElse y1 <> 0 Then
                bothShape.MoveOffset(x1, y1)
            End If

            ' The INSERT's own line type and colour are resolved outside the block rules and set
            ' on the outer shape and on every copied shape, replacing what the block members
            ' carried.
            Dim lineStyle = GetLineStyle(page, layerObj, layerExDatas, dxfStream, dxfItem, lineTypeName, Nothing)
            Dim color = GetColor(page, layerObj, layerExDatas, dxfStream, dxfItem, colorIndex, Nothing)

            bothShape.LayerKey = layerObj.Key
            bothShape.LineStyle = lineStyle
            bothShape.LineColor = color
            For Each shapeObj In addShapes
                shapeObj.LayerKey = layerObj.Key
                shapeObj.LineStyle = lineStyle
                shapeObj.LineColor = color
            Next

            ' Refresh(True) runs once on the outer shape after every copy has been changed.
            bothShape.Refresh(True)

            ' Only the outer shape goes into addedShapeList, so an insert counts once in Load's
            ' total.
            If addedShapeList IsNot Nothing Then addedShapeList.Add(bothShape)
        End If
    End Sub

    '円弧データ読み込み
    Protected Sub LoadObjectArc(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim X1 = Val(dxfItem.Values.GetData(10))
        Dim Y1 = Val(dxfItem.Values.GetData(20))
        Dim R1 = Val(dxfItem.Values.GetData(40))
        ' Groups 50 and 51 are the start and end angles in degrees; each goes through
        ' RepairDegrees before conversion to radians. Group 40 is the radius.
        Dim angle1 = SdoMath.Radians(SdoMath.RepairDegrees(Val(dxfItem.Values.GetData(50))))
        Dim angle2 = SdoMath.Radians(SdoMath.RepairDegrees(Val(dxfItem.Values.GetData(51))))
        Dim shapeObj = shapes.AddArc(New SdoPoint(X1, Y1), R1, angle1, angle2, layerObj.Key)
        shapeObj.LineStyle = lineStyle
        shapeObj.LineColor = color
        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()
        If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
    End Sub

    '円データ読み込み
    Protected Sub LoadObjectCircle(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim X1 = Val(dxfItem.Values.GetData(10))
        Dim Y1 = Val(dxfItem.Values.GetData(20))
        Dim R1 = Val(dxfItem.Values.GetData(40))
        Dim shapeObj = shapes.AddCircle(X1, Y1, R1, layerObj.Key)
        shapeObj.LineStyle = lineStyle
        shapeObj.LineColor = color
        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()
        If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
    End Sub

    'テキスト読み込み
    Protected Sub LoadObjectText(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        ' Group 1 is the text; an empty TEXT adds no shape, though LoadObject still reports it as
        ' loaded.
        Dim Text = dxfItem.Values.GetData(1)
        If Text.Length <> 0 Then
            ' The %% control codes are translated first: c, d and p become the diameter, degree
            ' and plus-minus signs, o and u (overscore and underline switches) are dropped, and
            ' %%% becomes a single %.
            Text = Text.Replace("%%c", "φ")
            Text = Text.Replace("%%C", "φ")
            Text = Text.Replace("%%d", "°")
            Text = Text.Replace("%%D", "°")
            Text = Text.Replace("%%p", "±")
            Text = Text.Replace("%%P", "±")
            If Text.IndexOf("%%o") >= 0 Then
                Text = Text.Replace("%%o", "") '上付き
            ElseIf Text.IndexOf("%%O") >= 0 Then
                Text = Text.Replace("%%O", "") '上付き
            End If
            Text = Text.Replace("%%u", "") '下線
            Text = Text.Replace("%%U", "") '下線
            Text = Text.Replace("%%%", "%")

            ' Any %% left is either %%nnn with three decimal digits, turned into Chr(nnn), or
            ' unknown, in which case only the two % signs are removed; both paths shorten the
            ' text, so the loop ends. '%%065' needs poss + 5 <= Length and becomes Chr(65). If Chr
            ' throws, the %% is dropped instead.
            Do
                Dim poss = Text.IndexOf("%%")
                If poss < 0 Then Exit Do

                Dim ok = False '%文探し
                If poss + 2 + 3 <= Text.Length Then
                    ok = True
                    For cn = poss + 2 To poss + 2 + 3 - 1
                        If "0123456789".IndexOf(Text.Substring(cn, 1)) < 0 Then
                            ok = False
                            Exit For
                        End If
                    Next
                End If
                If ok Then
                    Try
                        'CHR処理
                        Text = Text.Substring(0, poss) & Chr(Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(Text.Substring(poss + 2, 3))) & Text.Substring(poss + 2 + 3)
                    Catch ex As Exception
                        ok = False
                    End Try
                End If
                If ok = False Then
                    Text = Text.Substring(0, poss) & Text.Substring(poss + 2)
                End If
            Loop

            ' \U+ codes are decoded next: three common ones are mapped directly, and any other \U+
            ' takes the following four characters as a hex code point, so '\U+0041' becomes
            ' ChrW(&H41) and the rest resumes after those four characters.
            Text = Text.Replace("\U+2205", "φ")
            Text = Text.Replace("\U+00B0", "°")
            Text = Text.Replace("\U+00B1", "±")
            Do
                Dim pos = InStr(Text, "\U+")
                If pos = 0 Then
                    Exit Do
                Else
                    Try
                        Text = Left(Text, pos - 1) & ChrW(CInt("&H" & Mid(Text, pos + 3, 4))) & Mid(Text, pos + 7)
                    Catch ex As Exception
                        ' A code that does not parse empties the whole text, which also leaves no
                        ' \U+ for the loop to find.
                        Text = ""
                    End Try
                End If
            Loop

            ' The shape is first made at (0,0); its pin is placed below once the alignment is
            ' known.
            Dim angle1 = SdoMath.Radians(SdoMath.RepairDegrees(Val(dxfItem.Values.GetData(50))))
            Dim X1 = 0.0#
            Dim Y1 = 0.0#

            Dim shapeObj = shapes.AddText(X1, Y1, Text, layerObj.Key)
            ' Group 40 is the text height, used directly as the font height.
            Dim h = Val(dxfItem.Values.GetData(40))
            shapeObj.TextFontHeight = CSng(h)
            shapeObj.LineColor = Nothing
            ' Any non-zero oblique angle (group 51) is shown as italic.
            If Val(dxfItem.Values.GetData(51)) <> 0 Then
                shapeObj.TextFontItalic = True
            End If
            shapeObj.Angle = SdoMath.Degrees(angle1)
            shapeObj.TextColor = color
            ' Group 7 names the text style. Bit 4 of its flags makes the text vertical; a style
            ' not in the table leaves the orientation as AddText set it.
            Dim styleName = dxfItem.Values.GetData(7)
            If _loadDataTextStyles.ContainsKey(styleName) Then
                If (_loadDataTextStyles.Item(styleName) And 4) = 4 Then
                    shapeObj.TextOrientation = SdoTextOrientationTypes.Vertical
                Else
                    shapeObj.TextOrientation = SdoTextOrientationTypes.Horizontal
                End If
            End If

            'ピン位置、ピンタイプ、文字揃え位置
            If CByte(shapeObj.TextOrientation) = SdoTextOrientationTypes.Horizontal Then
                ' Group 72 is the horizontal and 73 the vertical justification. With 72 outside 1
                ' to 5 and 73 neither 2 nor 3, the first point (10/20) anchors the text at its
                ' left bottom; any other justification anchors it at the second point (11/21) with
                ' the matching pin type, and for 72 = 3 and 5 X is the midpoint of the two points'
                ' X values.
                Dim pinHAlignFlag = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(72))
                Dim pinVAlignFlag = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(73))
                X1 = Val(dxfItem.Values.GetData(10))
                Y1 = Val(dxfItem.Values.GetData(20))
                Dim sx1 = Val(dxfItem.Values.GetData(11))
                Dim sy1 = Val(dxfItem.Values.GetData(21))

                Dim pinType As SdoShapePinTypes = SdoShapePinTypes.LeftBottom
                Select Case pinHAlignFlag
                    Case 1 '中央
                        Select Case pinVAlignFlag
                            Case 2 '中央
                                pinType = SdoShapePinTypes.CenterMiddle
                            Case 3 '上
                                pinType = SdoShapePinTypes.CenterTop
                            Case Else
                                pinType = SdoShapePinTypes.CenterBottom
                        End Select
                        X1 = sx1
                        Y1 = sy1
                    Case 2 '右
                        Select Case pinVAlignFlag
                            Case 2 '中央
                                pinType = SdoShapePinTypes.RightMiddle
                            Case 3 '上
                                pinType = SdoShapePinTypes.RightTop
                            Case Else
                                pinType = SdoShapePinTypes.RightBottom
                        End Select
                        X1 = sx1
                        Y1 = sy1
                    Case 3 'ベースライン(X基点は中央)
                        pinType = SdoShapePinTypes.CenterBottom
                        X1 = (X1 + sx1) / 2
                        Y1 = sy1
                    Case 4 'Fit
                        pinType = SdoShapePinTypes.CenterMiddle
                        X1 = sx1
                        Y1 = sy1
                    Case 5 '中間(X,Y基点は中央)
                        pinType = SdoShapePinTypes.CenterBottom
                        X1 = (X1 + sx1) / 2
                        Y1 = sy1
                    Case Else
                        Select Case pinVAlignFlag
                            Case 2 '中央
                                pinType = SdoShapePinTypes.LeftMiddle
                                X1 = sx1
                                Y1 = sy1
                            Case 3 '上
                                pinType = SdoShapePinTypes.LeftTop
                                X1 = sx1
                                Y1 = sy1
                            Case Else
                                pinType = SdoShapePinTypes.LeftBottom
                        End Select
                End Select

                shapeObj.Pin = New SdoPoint(X1, Y1)
                shapeObj.PinType = pinType
            Else
                ' Vertical text is pinned at its first point by its top centre; group 72 picks
                ' TextVAligin: 1 gives 中央揃え, 2 gives 下詰め and anything else 上詰め.
                X1 = Val(dxfItem.Values.GetData(10))
                Y1 = Val(dxfItem.Values.GetData(20))
                shapeObj.Pin = New SdoPoint(X1, Y1)

                Dim writs72 = Val(dxfItem.Values.GetData(72))
                If writs72 = 1 Then
                    shapeObj.TextVAligin = SdoTextVAlignTypes.中央揃え
                ElseIf writs72 = 2 Then
                    shapeObj.TextVAligin = SdoTextVAlignTypes.下詰め
                Else
                    shapeObj.TextVAligin = SdoTextVAlignTypes.上詰め
                End If
                shapeObj.PinType = SdoShapePinTypes.CenterTop
            End If

            shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
            shapeObj.Refresh()
            If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
        End If
    End Sub

    'マルチテキスト読み込み
    Protected Sub LoadObjectMText(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim textList As String = ""
        ' Groups 3 hold the leading pieces of long text and group 1 the last piece. Up to 257
        ' group 3 values are joined in order, stopping at the first missing one, which matches the
        ' 250-character split AddEntitiesTextOfMText writes.
        For i = 0 To 256
            Dim cntext = dxfItem.Values.GetData(3, i)
            If cntext.Length = 0 Then Exit For
            textList &= cntext
        Next
        textList &= dxfItem.Values.GetData(1)
        ' An MTEXT with no text adds no shape.
        If textList.Length = 0 Then Exit Sub

        ' Formatting codes are stripped from textList in place; the returned flag says whether \L
        ' underlining was present.
        Dim underLine = RestoreMultiText(textList)

        Dim X1 = Val(dxfItem.Values.GetData(10))
        Dim Y1 = Val(dxfItem.Values.GetData(20))
        Dim angle1 = SdoMath.Radians(SdoMath.RepairDegrees(Val(dxfItem.Values.GetData(50))))

        Dim shapeObj = shapes.AddText(X1, Y1, textList, layerObj.Key)
        ' The height is scaled by 3/2 and rounded away from zero to a whole number: 2.5 gives
        ' 3.75, then 4.
        Dim h = CDbl(dxfItem.Values.GetData(40))
        h = Math.Round(h * 3 / 2, 0, MidpointRounding.AwayFromZero)
        shapeObj.TextFontHeight = CSng(h)
        shapeObj.Angle = SdoMath.Degrees(angle1)
        shapeObj.TextColor = color
        shapeObj.TextFontUnderLine = underLine

        '文字の向き変換
        Dim writs72 = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(72))
        ' Group 72 is the drawing direction: 1 and 2 keep the text horizontal, anything else makes
        ' it vertical and reverses its line order, mirroring what ProcessesMultiText does when
        ' writing.
        If writs72 = 1 OrElse writs72 = 2 Then
            'Left
            shapeObj.TextOrientation = SdoTextOrientationTypes.Horizontal
        Else
            shapeObj.TextOrientation = SdoTextOrientationTypes.Vertical
            shapeObj.Text = ExchangeMultiText(shapeObj.Text)
        End If

        ' Group 71 is the attachment point, numbered 1 to 9 row by row from top-left to
        ' bottom-right. For horizontal text it sets the pin and horizontal alignment, for vertical
        ' text the pin and vertical alignment; a value outside 1 to 9 keeps the pin AddText gave.
        Dim positionFlag = Belnedex.DrawingObjects.Utilities.ConvertValue.ToInt(dxfItem.Values.GetData(71))
        If CByte(shapeObj.TextOrientation) = SdoTextOrientationTypes.Horizontal Then
            Select Case positionFlag
                Case 1
                    shapeObj.PinType = SdoShapePinTypes.LeftTop
                Case 2
                    shapeObj.PinType = SdoShapePinTypes.CenterTop
                    shapeObj.TextHAligin = SdoTextHAlignTypes.中央揃え
                Case 3
                    shapeObj.PinType = SdoShapePinTypes.RightTop
                    shapeObj.TextHAligin = SdoTextHAlignTypes.右揃え
                Case 4
                    shapeObj.PinType = SdoShapePinTypes.LeftMiddle
                Case 5
                    shapeObj.PinType = SdoShapePinTypes.CenterMiddle
                    shapeObj.TextHAligin = SdoTextHAlignTypes.中央揃え
                Case 6
                    shapeObj.PinType = SdoShapePinTypes.RightMiddle
                    shapeObj.TextHAligin = SdoTextHAlignTypes.右揃え
                Case 7
                    shapeObj.PinType = SdoShapePinTypes.LeftBottom
                Case 8
                    shapeObj.PinType = SdoShapePinTypes.CenterBottom
                    shapeObj.TextHAligin = SdoTextHAlignTypes.中央揃え
                Case 9
                    shapeObj.PinType = SdoShapePinTypes.RightBottom
                    shapeObj.TextHAligin = SdoTextHAlignTypes.右揃え
            End Select
        Else
            Select Case positionFlag
                Case 1
                    shapeObj.PinType = SdoShapePinTypes.LeftTop
                Case 2
                    shapeObj.PinType = SdoShapePinTypes.CenterTop
                Case 3
                    shapeObj.PinType = SdoShapePinTypes.RightTop

                Case 4
                    shapeObj.PinType = SdoShapePinTypes.LeftMiddle
                    shapeObj.TextVAligin = SdoTextVAlignTypes.中央揃え
                Case 5
                    shapeObj.PinType = SdoShapePinTypes.CenterMiddle
                    shapeObj.TextVAligin = SdoTextVAlignTypes.中央揃え
                Case 6
                    shapeObj.PinType = SdoShapePinTypes.RightMiddle
                    shapeObj.TextVAligin = SdoTextVAlignTypes.中央揃え

                Case 7
                    shapeObj.PinType = SdoShapePinTypes.LeftBottom
                    shapeObj.TextVAligin = SdoTextVAlignTypes.下詰め
                Case 8
                    shapeObj.PinType = SdoShapePinTypes.CenterBottom
                    shapeObj.TextVAligin = SdoTextVAlignTypes.下詰め
                Case 9
                    shapeObj.PinType = SdoShapePinTypes.RightBottom
                    shapeObj.TextVAligin = SdoTextVAlignTypes.下詰め
            End Select
        End If

        shapeObj.NonSnapFlags = SdoShapeNonSnapFlags.All
        shapeObj.Refresh()
        If addedShapeList IsNot Nothing Then addedShapeList.Add(shapeObj)
    End Sub

    '文字復元
    ' \A0 ベースラインで文字を揃える（下ぞろい）
    ' \A1 行の中央のベースラインで文字を揃える
    ' \A2 行の上側のベースラインで文字を揃える（上ぞろい）
    ' \C 色を変更する
    ' \F 書体を変更する
    ' \H 文字高を指定する
    ' \T 文字間隔を指定する
    ' \Q 文字を傾ける
    ' \W 文字の幅を標準の幅に対する比率で指定する
    ' \S {^, #, or /} により分離された上付き、下付き、括弧付き
    ' \P 段落の先頭の改行
    ' \~ 改行ができない空白
    ' \\ バックスラッシュ文字
    ' \{ brace を開く
    ' \} brace を閉じる
    ' \O over brace を打つ
    ' \L 下線
    Protected Function RestoreMultiText(ByRef multiTexts As String) As Boolean
        ' Code stripping must come first: CheckSpecialCharacter has no rule for \L, so it survives
        ' RemoveSpecialCharacter and can still be detected and removed here.
        multiTexts = RemoveSpecialCharacter(multiTexts)
        ' Only the upper-case \L turns underlining on; when it is present, both \L and \l are
        ' removed.
        Dim underLine = (multiTexts.IndexOf("\L") >= 0)
        If underLine Then
            multiTexts = multiTexts.Replace("\L", "")
            multiTexts = multiTexts.Replace("\l", "")
        End If
        Return underLine
    End Function

    '特殊文字の除去
    Protected Function RemoveSpecialCharacter(multiTexts As String) As String
        ' Joins the results of CheckSpecialCharacter, which moves m past each code it reads.
        Dim result = ""
        For m As Integer = 0 To multiTexts.Length - 1
            result &= CheckSpecialCharacter(multiTexts, m)
            ' A code with no closing ; (m set to -1) takes the rest of the text.
            If m < 0 Then Exit For
        Next
        ' For '\S1^2;' the result is '12;': \S and the caret give nothing, while the digits and
        ' the semicolon have no rule and are kept.
        Return result
    End Function

    '文字列検証
    Protected Function CheckSpecialCharacter(multiTexts As String, ByRef position As Integer) As String
        ' Returns what replaces the character at position; RemoveSpecialCharacter calls this
        ' from its loop, and position is moved past the rest of a code (the letter of \P, \\
        ' or \{, up to the ; of \C...;), so those characters are not read again. Braces and
        ' carets give an empty string, and a character with no rule comes back as it is.
        Dim canUse = False
        Dim replace = ""
        If multiTexts.Substring(position, 1) = "\" Then
            canUse = True

            Select Case multiTexts.Substring(position + 1, 1)
                ' \O, \o, \~, \S and \s are dropped as two characters with no replacement, so '\~'
                ' leaves no space behind.
                Case "O"
                    position += 1
                Case "o"
                    position += 1
                Case "~"
                    position += 1
                Case "S"
                    position += 1
                Case "s"
                    position += 1

                ' Escaped \\, \{ and \} give back the literal character, undoing the escaping
                ' ProcessesMultiText adds.
                Case "\" 'バックスラッシュ文字
                    replace = "\"
                    position += 1
                Case "{" 'ブレイス文字
                    replace = "{"
                    position += 1
                Case "}" 'ブレイス文字
                    replace = "}"
                    position += 1
                ' A code with a value runs to the next ';'. If another backslash comes before that
                ' ';', the ';' belongs to a later code and this backslash is kept as a plain
                ' character; otherwise position jumps to the ';' and the whole code, such as
                ' '\C1;', is dropped.
                Case "C"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "c"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                ' F, H, T, Q, W and A, in either case, follow the same rule as C: '\H2.5x;' is
                ' removed whole, while in '\Hx\P;' the \H is kept because \P comes before the ';'.
                Case "F"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "f"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                Case "H"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "h"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                Case "T"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "t"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                Case "Q"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "q"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                Case "W"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "w"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                Case "A"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If
                Case "a"
                    Dim endPos = multiTexts.IndexOf(";", position)
                    Dim nextStart = multiTexts.IndexOf("\", position + 1)
                    If nextStart >= 0 AndAlso endPos > nextStart Then
                        canUse = False
                    Else
                        position = endPos
                    End If

                ' \P and \p become CR LF, the separator ExchangeMultiText splits lines on.
                Case "P"
                    replace = vbCrLf
                    position += 1
                Case "p"
                    replace = vbCrLf
                    position += 1
                Case Else
                    canUse = False
            End Select
        ElseIf multiTexts.Substring(position, 1) = "{" OrElse multiTexts.Substring(position, 1) = "}" Then
            ' Braces lose their brace characters and carets from stacked text are dropped; the
            ' escaped forms were handled above.
            canUse = True
        ElseIf multiTexts.Substring(position, 1) = "^" Then
            canUse = True
        End If

        ' A backslash that ended with canUse = False is returned on its own; the letter after it
        ' is read on the next call as ordinary text.
        If canUse = False Then
            replace = multiTexts.Substring(position, 1)
        End If
        Return replace
    End Function

    'Not Use 未使用
    '文字正規表現をもとに置換
    Protected Function ReplaceBrankMultiTextValue(multiTexts As String, formatString As String, Optional formatStringHeightMagnification As String = "") As String
        ' Twelve passes remove one code letter's sequences, upper case then lower: with or without
        ' a leading '{', with or without a closing ';', and with digits alone or digits followed
        ' by anything. Singleline lets '.' cross line breaks and '.*' is greedy, so with 'H' and
        ' no suffix '\H2.5x;abc' becomes 'abc', while a later ';' in the text would be swallowed
        ' as well.
        Dim pt = System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace(multiTexts, "{\\" & formatString.ToUpper & "\d*.*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "{\\" & formatString.ToUpper & "\d*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\d*.*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\d*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\d*.*" & formatStringHeightMagnification, "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\d*" & formatStringHeightMagnification, "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "{\\" & formatString.ToLower & "\d*.*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "{\\" & formatString.ToLower & "\d*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\d*.*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\d*" & formatStringHeightMagnification & ";", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\d*.*" & formatStringHeightMagnification, "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\d*" & formatStringHeightMagnification, "", System.Text.RegularExpressions.RegexOptions.Singleline)

        Return pt
    End Function

    '文字正規表現をもとに置換
    Protected Function ReplaceBrankMultiTextString(multiTexts As String, formatString As String) As String
        ' Six passes, upper case then lower, remove the code letter followed by non-digits: with a
        ' leading '{' and a closing ';', with only the ';', or with neither. With 'F', '\Farial;x'
        ' becomes 'x'.
        Dim pt = System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace( _
            System.Text.RegularExpressions.Regex.Replace(multiTexts, "{\\" & formatString.ToUpper & "\D*;", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\D*;", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToUpper & "\D*", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "{\\" & formatString.ToLower & "\D*;", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\D*;", "", System.Text.RegularExpressions.RegexOptions.Singleline), _
            "\\" & formatString.ToLower & "\D*", "", System.Text.RegularExpressions.RegexOptions.Singleline)

        Return pt
    End Function

    '改行文字置換
    Protected Function ExchangeMultiText(multiTexts As String) As String
        ' Reverses the order of CR LF separated lines: 'a', 'b', 'c' become 'c', 'b', 'a'. Text
        ' with no line break comes back unchanged, since Split then gives one element.
        Dim result = multiTexts
        Dim distinctText = Split(result, vbCrLf)
        result = distinctText(distinctText.Length - 1)
        For i = distinctText.Length - 2 To 0 Step -1
            result &= vbCrLf & distinctText(i)
        Next
        Return result
    End Function

    ''' <summary>
    ''' One LWPOLYLINE vertex as LoadObjectLWPolyline collects it; widths start at the entity's
    ''' constant width and a Bulge of 0 means a straight segment to the next vertex.
    ''' </summary>
    Protected Class lwPolylineVertex
        Public X As Double = 0
        Public Y As Double = 0
        Public StartWidth As Single = 0
        Public EndWidth As Single = 0
        Public Bulge As Double = 0
    End Class

    'イメージ
    Protected Sub LoadObjectImage(layerObj As SdoLayer, shapes As SdoShapeCollection, addedShapeList As List(Of SdoShape), dxfStream As DirectDXFStream, dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim items = dxfStream.Items

        '位置
        Dim prX = Val(dxfItem.Values.GetData(10))
        ' Group 10/20 is the image's insertion corner.
        Dim prY = Val(dxfItem.Values.GetData(20))
        Dim p1 = New SdoPoint(prX, prY)
        'サイズ
        Dim srX = Val(dxfItem.Values.GetData(13))
        ' Groups 13/23 are the image size in pixels; 11/21 and 12/22 are the vectors of one pixel
        ' along its width and its height.
        Dim srY = Val(dxfItem.Values.GetData(23))

        Dim sbX = Val(dxfItem.Values.GetData(11))
        Dim sbY = Val(dxfItem.Values.GetData(21))
        ' The width is the pixel vector's length times the pixel count: (0.1, 0) with 1000 pixels
        ' gives 100, the same numbers AddEntitiesImage writes for a 100-wide image of 1000 pixels.
        Dim pWidth = Math.Sqrt(sbX * sbX + sbY * sbY) * srX

        Dim shX = Val(dxfItem.Values.GetData(12))
        Dim shY = Val(dxfItem.Values.GetData(22))
        Dim pHeight = Math.Sqrt(shX * shX + shY * shY) * srY

        Dim size As New SdoSize(pWidth, pHeight)

        ' The rotation is the direction of the width vector, in degrees and passed through
        ' RepairDegrees.
        Dim angle = SdoMath.RepairDegrees(SdoMath.Degrees(Math.Atan2(sbY, sbX)))

        'イメージ名検索イメージ名
        Dim imageDefNoText340 = dxfItem.Values.GetData(340)
        ' Group 340 is the hex handle of the image's IMAGEDEF. Only the run of consecutive
        ' IMAGEDEF items starting at the first one is searched, and the first non-IMAGEDEF
        ' item ends it. An IMAGE without group 340, as Append writes with handles off, names
        ' no IMAGEDEF, so nothing is searched and its name stays empty.
        Dim subno = If(imageDefNoText340 = "", items.Count, items.FindName("IMAGEDEF", 0))
        Dim imageName As String = ""
        For i = subno To items.Count - 1
            If items(i).Name <> "IMAGEDEF" Then Exit For
            Dim imageDefNoText = items(i).Values.GetData(5)
            ' Handles are compared as hex numbers rather than text, so '01C' and '1C' match.
            If CInt("&H" & imageDefNoText) = CInt("&H" & imageDefNoText340) Then
                imageName = items(i).Values.GetData(1)
                Exit For
            End If
        Next
        ' The stored path is tried as written and then beside the DXF file. When FromFile throws,
        ' the exception is swallowed, imageInfo stays Nothing and no shape is added.
        Dim afilePath = GetImagePath(dxfStream.LoadFileName, imageName)
        Dim imageInfo As SdoImageInfo = Nothing
        Try
            imageInfo = SdoImageInfo.FromFile(afilePath)
        Catch ex As Exception
        End Try
        If imageInfo IsNot Nothing Then
            Dim divideImageObj = SdoDivideImage.FromImageInfo(imageInfo)
            If divideImageObj IsNot Nothing Then
                Dim sdoImageShape = shapes.AddImage(p1, size, divideImageObj, layerObj.Key)
                ' imageInfo is disposed once the divided image has been handed to AddImage.
                imageInfo.Dispose()
                sdoImageShape.Angle = angle
                sdoImageShape.NonSnapFlags = SdoShapeNonSnapFlags.All
                sdoImageShape.Refresh()
                If addedShapeList IsNot Nothing Then addedShapeList.Add(sdoImageShape)
            End If
        End If
    End Sub

    '画像ファイルパスを取得
    Protected Function GetImagePath(dxfFilePath As String, filePath As String) As String
        ' An empty name comes back empty and an existing path unchanged. Otherwise the name is
        ' combined with the DXF file's folder, so a relative 'plan.files\Image12.png' written by
        ' Append resolves next to the DXF; if that file is missing too, the result is empty.
        Dim result As String = filePath
        If filePath.Length > 0 AndAlso IO.File.Exists(result) = False Then
            '再度検索
            result = IO.Path.Combine(IO.Path.GetDirectoryName(dxfFilePath), filePath)
            If IO.File.Exists(result) = False Then
                result = ""
            End If
        End If
        Return result
    End Function

    '楕円
    Protected Sub LoadObjectEllipse(layerObj As SdoLayer, shapes As SdoShapeCollection, ByVal addedShapeList As List(Of SdoShape), dxfItem As DirectDXFItem, lineStyle As DashStyle, color As Color)
        Dim cX = Val(dxfItem.Values.GetData(10))
        Dim cY = Val(dxfItem.Values.GetData(20))
        Dim majorX = Val(dxfItem.Values.GetData(11))
        Dim majorY = Val(dxfItem.Values.GetData(21))
        ' Groups 11/21 are the major axis end relative to the centre, group 40 the minor-to-major
        ' ratio, and 41/42 the start and end parameters in radians.
        Dim pRadio = Val(dxfItem.Values.GetData(40))

        Dim startRadiance = SdoMath.RepairRadians(SdoTools.RoundAngle(Val(dxfItem.Values.GetData(41)))) '開始
        Dim endRadiance = SdoMath.RepairRadians(SdoTools.RoundAngle(Val(dxfItem.Values.GetData(42)))) '終点
        Dim p = New SdoPoint(cX, cY)
        Dim shortPot = p.ToOffset(majorX, majorY)
        Dim id2 = SdoTools.GetPointDistance(p, shortPot) 'c1からc2までの大きい半径
        ' The major radius is the length of that vector and the minor radius the ratio times it:
        ' (10, 0) with 0.5 gives 10 and 5, so the box spans (-10, -5) to (10, 5) around the centre
        ' before rotation.
        Dim id1 = id2 * pRadio
        ' The major axis angle becomes the rotation; the box itself is built axis-aligned.
        Dim radiance = SdoTools.GetLineAngle(p, shortPot) '縦横比の仰角の場所
        Dim minPoint = p.ToOffset(-id2, -id1)
        Dim maxPoint = p.ToOffset(id2, id1)

        Dim shape As SdoShape = Nothing
        ' A parameter span of a full turn or more gives a closed ellipse shape; a shorter span is
        ' drawn as a polyline of points along the arc.
        If SdoTools.RoundAngle(endRadiance - startRadiance) >= SdoTools.RoundAngle(Math.PI * 2) Then
            shape = shapes.AddEllipse(minPoint, maxPoint, layerObj.Key)
            shape.LineStyle = lineStyle
            shape.LineColor = color
            shape.NonSnapFlags = SdoShapeNonSnapFlags.All
            If radiance <> 0 Then
                shape.Angle = SdoMath.Degrees(radiance)
            End If
            shape.Refresh()
            If addedShapeList IsNot Nothing Then addedShapeList.Add(shape)
        Else
            Dim radiusX As Double = (maxPoint.X - minPoint.X) / 2
            Dim radiusY As Double = (maxPoint.Y - minPoint.Y) / 2
            ' Points come from CreateEllipseArcPoints using the root collection's division
            ' settings, then each is rotated about the centre by the axis angle; the full ellipse
            ' uses Angle instead.
            Dim ep = SdoTools.CreateEllipseArcPoints(p, radiusX, radiusY, startRadiance, endRadiance, shapes.Root.CircleDivMinCount, shapes.Root.CircleDivMaxLineLength)
            '回転図形の範囲を調整
            If radiance <> 0 Then
                For j = 0 To ep.Count - 1
                    Dim pObj = ep.Item(j)
                    pObj.Rotation(p, radiance)
                    ep.Item(j) = pObj
                Next
            End If
            shape = shapes.AddPolyline(layerObj.Key)
            shape.Vertexes.AddRange(ep)
            shape.LineStyle = lineStyle
            shape.LineColor = color
            shape.NonSnapFlags = SdoShapeNonSnapFlags.All
            shape.Refresh()
            If addedShapeList IsNot Nothing Then addedShapeList.Add(shape)
        End If
    End Sub

#Region "Append DXF"
    ''' <summary>
    ''' 現在のページにDXF図形を追加
    ''' </summary>
    ''' <param name="page">図形追加するページ</param>
    ''' <param name="directDXF">DirectDXF情報</param>
    ''' <remarks></remarks>
    Public Sub Append(page As SdoPage, directDXF As DirectDXFStream, filePath As String)
        ' Both stay -1 unless the HEADER section and its $HANDSEED entry are found; the final
        ' handle seed is written back through them.
        Dim handleHeaderItemIndex = -1
        Dim handleHeaderValueIndex = -1

        Dim addDatas = New DirectDXFAddDatas(directDXF)

        Dim headerItemIndex = GetSectionItemStartIndex(directDXF.Items, "SECTION", "HEADER")
        If headerItemIndex >= 0 Then
            Dim headerItem = directDXF.Items.Item(headerItemIndex)

            handleHeaderItemIndex = headerItemIndex
            ' Header values come in pairs: an entry whose data is a variable name such as $ACADVER
            ' is followed, at j + 1, by the entry holding its value.
            For j = 0 To headerItem.Values.Count - 1
                Select Case headerItem.Values.Item(0 + j).Data
                    ' Version strings compare as text: 'AC1015' >= 'AC1012' is True, 'AC1009' is
                    ' not. A version from AC1012 on turns on both the subclass markers (the 100
                    ' groups) and handles.
                    Case "$ACADVER"
                        '1012以降はAutoCADIIGに対応
                        If UCase(headerItem.Values.Item(1 + j).Data) >= "AC1012" Then
                            addDatas.AutoCADR13J = True
                            addDatas.HandleEnable = True
                        End If
                    Case "$HANDLING"
                        ' A non-zero $HANDLING turns handles on even when the version is older.
                        If Val(headerItem.Values.Item(1 + j).Data) <> 0 Then
                            addDatas.HandleEnable = True
                        End If
                    Case "$HANDSEED"
                        Try
                            ' $HANDSEED is the next free handle in hex: '1A0' gives 416, so three
                            ' new items get 1A0, 1A1 and 1A2 and the seed written back afterwards
                            ' is '1A3'. An unreadable seed starts from 0.
                            addDatas.HandleNumber = CInt("&H" & headerItem.Values.Item(1 + j).Data)
                        Catch ex As Exception
                            addDatas.HandleNumber = 0
                        End Try
                        handleHeaderValueIndex = j + 1
                End Select
            Next
        End If

        ' The order matters: line types exist before layers that name CONTINUOUS, layers carry
        ' their DXF names in Tag before entities read them, and the style names are passed to the
        ' entity writers.
        AddLtype(addDatas)
        AddLayer(page, addDatas)
        Dim styleType = AddStyle(addDatas)
        AddEntities(page, addDatas, styleType, filePath)


        If addDatas.HandleEnable Then
            ' Writes the advanced seed back so handles added later do not repeat those used here;
            ' this relies on the $HANDSEED entry having been found.
            directDXF.Items(handleHeaderItemIndex).Values(handleHeaderValueIndex).Data = Hex(addDatas.HandleNumber)
        End If

        ' Tag is cleared so the next Append works out afresh which layers have shapes and what
        ' their DXF names are.
        For Each layerObj In page.Layers
            layerObj.Tag = Nothing
        Next
    End Sub

    '線種設定処理
    Protected Sub AddLtype(directDXFAddDatas As DirectDXFAddDatas)
        With directDXFAddDatas
            ' LtypeIndex first points at the TABLE item, then at its ENDTAB; new LTYPE items are
            ' added there, after every existing entry, so the indices recorded in nameDic stay
            ' valid.
            .LtypeIndex = GetSectionItemStartIndex(.DirectDXF.Items, "TABLE", "LTYPE")
            If .LtypeIndex >= 0 Then
                Dim lineTypeName As String = ""
                Dim cnLtype = .LtypeIndex
                '線種最後項目を検出
                Dim nameDic As New Dictionary(Of String, Integer)
                For i = .LtypeIndex + 1 To .DirectDXF.Items.Count - 1
                    Dim item = .DirectDXF.Items(i)
                    Select Case item.Name
                        Case "ENDTAB"
                            .LtypeIndex = i
                            Exit For
                        Case "LTYPE"
                            ' Names are compared upper-cased; the first entry of a name keeps its
                            ' index.
                            lineTypeName = UCase(item.Values.GetData(2))
                            If nameDic.ContainsKey(lineTypeName) = False Then
                                nameDic.Add(lineTypeName, i)
                            End If
                    End Select
                Next

                '線種設定
                AddLtypeContinuous(directDXFAddDatas, nameDic)
                ' CONTINUOUS is handled first because DOT, DASHED, DASHDOT and DIVIDE copy values
                ' from its entry through its index in nameDic.
                AddLtypeDot(directDXFAddDatas, nameDic)
                AddLtypeDashed(directDXFAddDatas, nameDic)
                AddLtypeDashDot(directDXFAddDatas, nameDic)
                AddLtypeDivide(directDXFAddDatas, nameDic)

                ' Group 70 of the TABLE item is the entry count, right-aligned in six characters:
                ' 7 entries give '     7'. nameDic.Count covers existing and added names, counting
                ' a repeated name once.
                .DirectDXF.Items.Item(cnLtype).Values.SetData(70, 0, Right(Space(5) & nameDic.Count, 6))
            End If
        End With
    End Sub

    '線種連続線設定処理
    '    0
    'LTYPE
    '  5
    '1
    '100
    'AcDbSymbolTableRecord
    '100
    'AcDbLinetypeTableRecord
    '  2
    'CONTINUOUS
    ' 70
    '     0
    '  3
    'Solid line
    ' 72
    '    65
    ' 73
    '     0
    ' 40
    '0.0
    '
    Protected Sub AddLtypeContinuous(directDXFAddDatas As DirectDXFAddDatas, tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            ' A line type already in the table is left alone; otherwise the new one is registered
            ' in tmpDic at the index it is added at.
            If tmpDic.ContainsKey("CONTINUOUS") = False Then
                tmpDic.Add("CONTINUOUS", .LtypeIndex)
                Dim item = .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                ' Each added table entry gets the next handle when handles are on, and the
                ' subclass markers only when the $ACADVER check passed.
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbLinetypeTableRecord")
                End If

                item.Values.Add(2, "CONTINUOUS")
                item.Values.Add(70, "     0")
                item.Values.Add(3, "Solid line")
                item.Values.Add(72, "    65")
                ' Zero dash elements and a pattern length of 0.0 make this a solid line.
                item.Values.Add(73, "     0")
                item.Values.Add(40, "0.0")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If

                .LtypeIndex += 1
            End If
        End With
    End Sub

    '線種点線設定処理
    '  0
    'LTYPE
    '  5
    '33
    'AcDbSymbolTableRecord
    '100
    'AcDbLinetypeTableRecord
    '  2
    'DOT
    ' 70
    '     0
    '  3
    'Dot . . . . . . . . . . . . . . . . . . . . . .
    ' 72
    '    65
    ' 73
    '     2
    ' 40
    '0.25
    ' 49
    '0.0
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    '
    Protected Sub AddLtypeDot(directDXFAddDatas As DirectDXFAddDatas, tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If tmpDic.ContainsKey("DOT") = False Then
                tmpDic.Add("DOT", .LtypeIndex)
                Dim item = .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbLinetypeTableRecord")
                End If

                item.Values.Add(2, "DOT")
                item.Values.Add(70, "     0")
                item.Values.Add(3, "Dot . . . . . . . . . . . . . . . . . . . . . .")
                item.Values.Add(72, "    65")
                ' Two elements, a 0.0 dot and a -0.25 gap over a 0.25 pattern; Load reads a
                ' two-element type whose first element is not longer than the second as Dot.
                item.Values.Add(73, "     2")
                item.Values.Add(40, "0.25")
                item.Values.Add(49, "0.0")
                ' Group 74 follows each dash element only when the $ACADVER check passed.
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                ' The values that are not group codes are copied from the CONTINUOUS entry, which
                ' AddLtypeContinuous made sure exists.
                item.Values.AddOfNonGroupCode(.DirectDXF.Items.Item(tmpDic("CONTINUOUS")).Values)

                .LtypeIndex += 1
            End If
        End With
    End Sub

    '線種破線設定処理
    '  0
    'LTYPE
    '  5
    '35
    'AcDbSymbolTableRecord
    '100
    'AcDbLinetypeTableRecord
    '  2
    'DASHED
    ' 70
    '     0
    '  3
    'Dashed __ __ __ __ __ __ __ __ __ __ __ __ __ _
    ' 72
    '    65
    ' 73
    '     2
    ' 40
    '0.75
    ' 49
    '0.5
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    '
    Protected Sub AddLtypeDashed(directDXFAddDatas As DirectDXFAddDatas, tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If tmpDic.ContainsKey("DASHED") = False Then
                tmpDic.Add("DASHED", .LtypeIndex)
                Dim item = .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbLinetypeTableRecord")
                End If

                item.Values.Add(2, "DASHED")
                item.Values.Add(70, "     0")
                item.Values.Add(3, "Dashed __ __ __ __ __ __ __ __ __ __ __ __ __ _")
                item.Values.Add(72, "    65")
                ' A 0.5 dash and a 0.25 gap; Load reads 0.5 > 0.25 as Dash.
                item.Values.Add(73, "     2")
                item.Values.Add(40, "0.75")
                item.Values.Add(49, "0.5")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.AddOfNonGroupCode(.DirectDXF.Items.Item(tmpDic("CONTINUOUS")).Values)

                .LtypeIndex += 1
            End If
        End With
    End Sub

    '線種一点鎖線設定処理
    '  0
    'LTYPE
    '  5
    '41
    'AcDbSymbolTableRecord
    '100
    'AcDbLinetypeTableRecord
    '  2
    'DASHDOT
    ' 70
    '     0
    '  3
    'Dash dot __ . __ . __ . __ . __ . __ . __ . __
    ' 72
    '    65
    ' 73
    '     4
    ' 40
    '1.0
    ' 49
    '0.5
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    ' 49
    '0.0
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    '
    Protected Sub AddLtypeDashDot(directDXFAddDatas As DirectDXFAddDatas, tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If tmpDic.ContainsKey("DASHDOT") = False Then
                tmpDic.Add("DASHDOT", .LtypeIndex)
                Dim item = .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbLinetypeTableRecord")
                End If

                item.Values.Add(2, "DASHDOT")
                item.Values.Add(70, "     0")
                item.Values.Add(3, "Dash dot __ . __ . __ . __ . __ . __ . __ . __")
                item.Values.Add(72, "    65")
                ' Four elements (dash, gap, dot, gap) over a 1.0 pattern; Load maps a count of 4
                ' to DashDot.
                item.Values.Add(73, "     4")
                item.Values.Add(40, "1.0")
                item.Values.Add(49, "0.5")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "0.0")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.AddOfNonGroupCode(.DirectDXF.Items.Item(tmpDic("CONTINUOUS")).Values)

                .LtypeIndex += 1
            End If
        End With
    End Sub

    '線種二点鎖線設定処理
    '  0
    'LTYPE
    '  5
    '37
    'AcDbSymbolTableRecord
    '100
    'AcDbLinetypeTableRecord
    '  2
    'DIVIDE
    ' 70
    '     0
    '  3
    'Divide ____ . . ____ . . ____ . . ____ . . ____
    ' 72
    '    65
    ' 73
    '     6
    ' 40
    '1.25
    ' 49
    '0.5
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    ' 49
    '0.0
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    ' 49
    '0.0
    ' 74
    '     0
    ' 49
    '-0.25
    ' 74
    '     0
    '
    Protected Sub AddLtypeDivide(directDXFAddDatas As DirectDXFAddDatas, tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If tmpDic.ContainsKey("DIVIDE") = False Then
                tmpDic.Add("DIVIDE", .LtypeIndex)
                Dim item = .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbLinetypeTableRecord")
                End If

                item.Values.Add(2, "DIVIDE")
                item.Values.Add(70, "     0")
                item.Values.Add(3, "Divide ____ . . ____ . . ____ . . ____ . . ____")
                item.Values.Add(72, "    65")
                ' Six elements over a 1.25 pattern: a 0.5 dash followed by three gaps separated by
                ' two dots.
                item.Values.Add(73, "     6")
                item.Values.Add(40, "1.25")
                item.Values.Add(49, "0.5")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "0.0")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "0.0")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.Add(49, "-0.25")
                If .AutoCADR13J Then
                    item.Values.Add(74, "     0")
                End If
                item.Values.AddOfNonGroupCode(.DirectDXF.Items.Item(tmpDic("CONTINUOUS")).Values)

                .LtypeIndex += 1
            End If
        End With
    End Sub


    'レイヤー設定処理
    Protected Sub AddLayer(page As SdoPage, directDXFAddDatas As DirectDXFAddDatas)
        With directDXFAddDatas
            ' Finds the LAYER table, records its names upper-cased, then adds one LAYER entry per
            ' page layer that holds shapes.
            Dim layerIndex = GetSectionItemStartIndex(.DirectDXF.Items, "TABLE", "LAYER")
            Dim subIndex As Integer = 0
            If layerIndex >= 0 Then
                Dim layerName = ""
                Dim cnLayer = layerIndex
                'レイヤーの最後を検出
                Dim nameDic As New Dictionary(Of String, Integer)
                For subIndex = layerIndex + 1 To .DirectDXF.Items.Count - 1
                    Dim item = .DirectDXF.Items(subIndex)
                    Select Case item.Name
                        Case "ENDTAB"
                            ' layerIndex now points at ENDTAB, where the new entries are added.
                            layerIndex = subIndex
                            Exit For
                        Case "LAYER"
                            layerName = UCase(item.Values.GetData(2))
                            If nameDic.ContainsKey(layerName) = False Then
                                nameDic.Add(layerName, subIndex)
                            End If
                    End Select
                Next

                '図形があるレイヤーのみ設定
                For Each shapeObj In page.Shapes
                    ' A layer counts as having shapes when a page shape whose LayerKey is in
                    ' page.Layers uses it; the flag is kept in a DirectDXFLayerDatas stored in the
                    ' layer's Tag.
                    If page.Layers.Contains(shapeObj.LayerKey) Then
                        If shapeObj.Layer.Tag Is Nothing Then _
                                   shapeObj.Layer.Tag = New DirectDXFLayerDatas
                        If CType(shapeObj.Layer.Tag, DirectDXFLayerDatas).ShapeStatus = False Then
                            CType(shapeObj.Layer.Tag, DirectDXFLayerDatas).ShapeStatus = True
                        End If
                    End If
                Next

                'レイヤー設定
                For Each layerObj In page.Layers
                    Dim dxfLayerName As String = ""
                    ' Every page layer gets a Tag here, so entity writers can cast Tag for any
                    ' shape's layer; only layers with shapes get a DXFName.
                    If layerObj.Tag Is Nothing Then layerObj.Tag = New DirectDXFLayerDatas
                    If CType(layerObj.Tag, DirectDXFLayerDatas).ShapeStatus Then
                        ' The name is made DXF-ready and then numbered from 2 until unique: with
                        ' WALL already in the table, the first page layer converting to WALL
                        ' becomes WALL2 and the next becomes WALL3.
                        layerName = ConvLayerName(layerObj.Text)

                        dxfLayerName = layerName
                        subIndex = 2
                        Do While nameDic.ContainsKey(dxfLayerName)
                            dxfLayerName = layerName & subIndex
                            subIndex += 1
                        Loop
                        ' The new name is reserved at once so a later page layer cannot take it.
                        nameDic.Add(dxfLayerName, 0)

                        CType(layerObj.Tag, DirectDXFLayerDatas).DXFName = dxfLayerName

                        Dim item = .DirectDXF.Items.Add("LAYER", layerIndex)
                        If .HandleEnable Then
                            item.Values.Add(5, Hex(.HandleNumber))
                            .HandleNumber += 1
                        End If
                        If .AutoCADR13J Then
                            item.Values.Add(100, "AcDbSymbolTableRecord")
                            item.Values.Add(100, "AcDbLayerTableRecord")
                        End If

                        item.Values.Add(2, dxfLayerName)
                        item.Values.Add(70, "     0")
                        ' New layers are written with colour 7 and CONTINUOUS; each entity carries
                        ' its own colour and line type.
                        item.Values.Add(62, "     7")
                        item.Values.Add(6, "CONTINUOUS")
                        ' The remaining values are copied from layer 0, so the table needs a layer
                        ' named 0.
                        item.Values.AddOfNonGroupCode(.DirectDXF.Items.Item(nameDic("0")).Values)

                        layerIndex += 1
                    End If
                Next
                ' The TABLE item's count is rewritten in the same six-character form as for line
                ' types.
                .DirectDXF.Items.Item(cnLayer).Values.SetData(70, 0, Right(Space(5) & nameDic.Count, 6))
            End If
        End With
    End Sub

    'テキストスタイル設定
    Protected Function AddStyle(directDXFAddDatas As DirectDXFAddDatas) As DirextDXFTextStyleName
        Dim dxfStyleName As DirextDXFTextStyleName
        ' Two styles are added, one horizontal and one vertical; AddStyleOfText may append a
        ' number, so the names it returns are the ones kept.
        dxfStyleName.HorizontalName = "APPEND_STYLE_HORIZONTAL"
        dxfStyleName.HorizontalName = AddStyleOfText(directDXFAddDatas, dxfStyleName.HorizontalName, DirectDXFConstants.DirextDXFTextStyleType.None)
        dxfStyleName.VerticalName = "APPEND_STYLE_VERTICAL"
        dxfStyleName.VerticalName = AddStyleOfText(directDXFAddDatas, dxfStyleName.VerticalName, DirectDXFConstants.DirextDXFTextStyleType.VerticalText)
        Return dxfStyleName
    End Function

    ''' <summary>
    ''' Adds one STYLE entry named appendStyleName, numbered from 2 if that name is taken, and
    ''' returns the name written. The table is rescanned on each call, so the second call sees the
    ''' entry the first one added.
    ''' </summary>
    Protected Function AddStyleOfText(directDXFAddDatas As DirectDXFAddDatas, appendStyleName As String, standardFlagValue As DirectDXFConstants.DirextDXFTextStyleType) As String
        Dim newName = ""

        With directDXFAddDatas
            Dim styleIndex = GetSectionItemStartIndex(.DirectDXF.Items, "TABLE", "STYLE")
            Dim subIndex As Integer = 0
            If styleIndex >= 0 Then
                Dim styleName = ""
                Dim cnStyle = styleIndex
                'レイヤースタイル、最後を検出
                Dim nameDic As New Dictionary(Of String, Integer)
                For subIndex = styleIndex + 1 To .DirectDXF.Items.Count - 1
                    Dim styleItem = .DirectDXF.Items(subIndex)
                    Select Case styleItem.Name
                        Case "ENDTAB"
                            styleIndex = subIndex
                            Exit For
                        Case "STYLE"
                            styleName = UCase(styleItem.Values.GetData(2))
                            If nameDic.ContainsKey(styleName) = False Then
                                nameDic.Add(styleName, subIndex)
                            End If
                    End Select
                Next

                styleName = appendStyleName
                newName = styleName
                subIndex = 2
                ' 'APPEND_STYLE_HORIZONTAL' already present gives 'APPEND_STYLE_HORIZONTAL2', then
                ' 3 and so on.
                Do While nameDic.ContainsKey(newName)
                    newName = styleName & subIndex
                    subIndex += 1
                Loop
                nameDic.Add(newName, 0)

                'STYLE  Standdard 追加部分
                Dim item = .DirectDXF.Items.Add("STYLE", styleIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbSymbolTableRecord")
                    item.Values.Add(100, "AcDbTextStyleTableRecord")
                End If

                item.Values.Add(2, newName)
                ' Group 70 carries the style type flags; Load reads bit 4 of this value to choose
                ' vertical text.
                item.Values.Add(70, CByte(standardFlagValue))
                item.Values.Add(40, "0.0")
                item.Values.Add(41, "1.0")
                item.Values.Add(50, "0.0")
                item.Values.Add(71, "     0")
                item.Values.Add(42, "0.0")
                item.Values.Add(3, "TXT")
                item.Values.Add(4, "BIGFONT")

                .DirectDXF.Items.Item(cnStyle).Values.SetData(70, 0, Right(Space(5) & nameDic.Count, 6))
            End If
        End With

        Return newName
    End Function

    '図形追加をDXFに追加する
    Protected Sub AddEntities(page As SdoPage, directDXFAddDatas As DirectDXFAddDatas, dirextDXFStyleType As DirextDXFTextStyleName, filePath As String)
        With directDXFAddDatas
            ' EntitiesIndex moves from the ENTITIES SECTION item to its ENDSEC, where new entities
            ' are inserted in page order.
            .EntitiesIndex = GetSectionItemStartIndex(.DirectDXF.Items, "SECTION", "ENTITIES")
            If .EntitiesIndex >= 0 Then
                For i = .EntitiesIndex + 1 To .DirectDXF.Items.Count - 1
                    If .DirectDXF.Items(i).Name = "ENDSEC" Then
                        .EntitiesIndex = i
                        Exit For
                    End If
                Next

                'イメージ追加の場合の処理用
                Dim classesRasterVariablesDic = New Dictionary(Of String, Boolean)
                ' These two dictionaries act as flags shared across all images, so the CLASS and
                ' RASTERVARIABLES entries are added once per Append.
                Dim objectRasterVariablesDic = New Dictionary(Of String, Boolean)

                ' Ellipses and rectangles go through the closed-polyline writer and splines and
                ' both polyline types through the one that follows Closed; each writes the shape's
                ' WorkDatas points. Shape types not listed are not written.
                For Each shape In page.Shapes
                    Select Case shape.ShapeType
                        Case SdoShapeTypes.線分
                            AddEntitiesLine(directDXFAddDatas, CType(shape, SdoLineShape))
                        Case SdoShapeTypes.円弧
                            AddEntitiesArc(directDXFAddDatas, CType(shape, SdoArcShape))
                        Case SdoShapeTypes.円
                            AddEntitiesCircle(directDXFAddDatas, CType(shape, SdoCircleShape))
                        Case SdoShapeTypes.楕円
                            AddEntitiesRectangle(directDXFAddDatas, shape)
                        Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                            AddEntitiesPolyline(directDXFAddDatas, shape)
                        Case SdoShapeTypes.スプライン
                            AddEntitiesPolyline(directDXFAddDatas, shape)
                        Case SdoShapeTypes.領域
                            AddEntitiesRegion(directDXFAddDatas, CType(shape, SdoRegionShape))
                        Case SdoShapeTypes.長方形
                            AddEntitiesRectangle(directDXFAddDatas, shape)
                        Case SdoShapeTypes.テキスト
                            AddEntitiesText(directDXFAddDatas, CType(shape, SdoTextShape), dirextDXFStyleType)
                        Case SdoShapeTypes.イメージ
                            AddEntitiesImage(directDXFAddDatas, CType(shape, SdoImageShape), classesRasterVariablesDic, objectRasterVariablesDic, filePath)
                    End Select
                Next
            End If
        End With
    End Sub

    '線分　            0
    'LINE
    ' 5
    '53
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     4
    '100
    'AcDbLine
    ' 10
    '11717.1326325867
    ' 20
    '3753.58362613596
    ' 30
    '0.0
    ' 11
    '9199.34004778997
    ' 21
    '4234.97184167085
    ' 31
    '0.0
    Protected Sub AddEntitiesLine(directDXFAddDatas As DirectDXFAddDatas, shape As SdoLineShape)
        With directDXFAddDatas
            ' Every entity writer follows the same frame: handle (5) when enabled, subclass
            ' markers (100) when the $ACADVER check passed, layer name from Tag (8), line type
            ' (6), colour (62), then geometry, with EntitiesIndex advanced by one per item.
            Dim item = .DirectDXF.Items.Add("LINE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(shape.LineStyle))
            ' The colour index from GetNearColorIndex is right-aligned in six characters: 4
            ' becomes '     4'.
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shape.LineColor), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbLine")
            End If
            ' WorkDatas items 0 and 1 are the line's two ends.
            item.Values.Add(10, shape.WorkDatas.Item(0).X)
            item.Values.Add(20, shape.WorkDatas.Item(0).Y)
            item.Values.Add(30, "0.0")
            item.Values.Add(11, shape.WorkDatas.Item(1).X)
            item.Values.Add(21, shape.WorkDatas.Item(1).Y)
            item.Values.Add(31, "0.0")

            .EntitiesIndex += 1
        End With
    End Sub

    '円弧              0
    'ARC
    ' 5
    '54
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     2
    '100
    'AcDbCircle
    ' 10
    '9199.34004778997
    ' 20
    '4234.97184167085
    ' 30
    '0.0
    ' 40
    '23.6380034874106
    '100
    'AcDbArc
    ' 50
    '69.5106867805559
    ' 51
    '295.147059323976
    Protected Sub AddEntitiesArc(directDXFAddDatas As DirectDXFAddDatas, shape As SdoArcShape)
        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("ARC", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(shape.LineStyle))
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shape.LineColor), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbCircle")
            End If
            item.Values.Add(10, shape.Center.X)
            item.Values.Add(20, shape.Center.Y)
            item.Values.Add(30, "0.0")
            item.Values.Add(40, shape.Radius)
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbArc")
            End If
            ' The shape's angles are in radians and are written in degrees, as DXF expects.
            item.Values.Add(50, SdoMath.Degrees(shape.StartAngle))
            item.Values.Add(51, SdoMath.Degrees(shape.EndAngle))

            .EntitiesIndex += 1
        End With
    End Sub

    '長方形            0
    'POLYLINE
    ' 5
    '55
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     9
    '100
    'AcDbPolyline
    ' 90
    '     2
    ' 70
    '     1
    ' 43
    '0.1
    ' 10
    '8339.47203244054
    ' 20
    '3025.37237966018
    ' 42
    '0.0
    ' 10
    '8705.21160006332
    ' 20
    '3026.19893285506
    ' 42
    '0.0
    '  0
    'ENDSEC
    Protected Sub AddEntitiesRectangle(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape)
        ' Writes the shape's WorkDatas points as a closed old-style POLYLINE: a header item, one
        ' VERTEX per point, then SEQEND.
        Dim dashStyle = shape.LineStyle
        Dim color = shape.LineColor
        Const closed = True

        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(dashStyle))
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDb2dPolyline")
            End If
            ' Group 66 set to 1 says vertices follow; the header's own 10/20/30 is a zero
            ' placeholder.
            item.Values.Add(66, "1")
            item.Values.Add(10, "0.0")
            item.Values.Add(20, "0.0")
            item.Values.Add(30, "0.0")
            ' Bit 1 of group 70 closes the outline, which is how LoadObjectPolyline reads it back.
            item.Values.Add(CShort(70), If(closed, 1, 0))

            .EntitiesIndex += 1

            ' VERTEX and SEQEND items repeat the layer, line type and colour, and each takes its
            ' own handle.
            For i = 0 To shape.WorkDatas.Count - 1
                Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                If .HandleEnable Then
                    itemV.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbEntity")
                End If
                itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                itemV.Values.Add(6, ConvLineType(dashStyle))
                itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbVertex")
                    itemV.Values.Add(100, "AcDb2dVertex")
                End If
                itemV.Values.Add(10, shape.WorkDatas.Item(i).X)
                itemV.Values.Add(20, shape.WorkDatas.Item(i).Y)
                itemV.Values.Add(30, "0.0")

                .EntitiesIndex += 1
            Next
            Dim itemSEQEND = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)

            If .HandleEnable Then
                itemSEQEND.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                itemSEQEND.Values.Add(100, "AcDbEntity")
            End If
            itemSEQEND.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            itemSEQEND.Values.Add(6, ConvLineType(dashStyle))
            itemSEQEND.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

            .EntitiesIndex += 1
        End With
    End Sub

    '円　              0
    'CIRCLE
    ' 5
    '68
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     4
    '100
    'AcDbCircle
    ' 10
    '9199.34004778997
    ' 20
    '4234.97184167085
    ' 30
    '0.0
    ' 40
    '23.6380034874106
    '  0
    'ENDSEC
    Protected Sub AddEntitiesCircle(directDXFAddDatas As DirectDXFAddDatas, shape As SdoCircleShape)
        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("CIRCLE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(shape.LineStyle))
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shape.LineColor), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbCircle")
            End If
            item.Values.Add(10, shape.Center.X)
            item.Values.Add(20, shape.Center.Y)
            item.Values.Add(30, "0.0")
            item.Values.Add(40, shape.Radius)

            .EntitiesIndex += 1
        End With
    End Sub

    'ポリライン (楕円)　    0
    'POLYLINE
    ' 5
    '57
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     2
    '100
    'AcDbPolyline
    ' 90
    '     2
    ' 70
    '     1
    ' 43
    '0.1
    ' 10
    '7460.5270341189
    ' 20
    '3357.82236575656
    ' 42
    '0.0
    ' 10
    '7523.90198429013
    ' 20
    '3244.13812475945
    ' 42
    '0.0
    '  0
    'ENDSEC
    Protected Sub AddEntitiesPolyline(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape)
        Dim dashStyle = shape.LineStyle
        Dim color = shape.LineColor
        ' The difference from AddEntitiesRectangle is that closure follows the shape's own Closed
        ' flag.
        Dim closed = shape.Closed

        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(dashStyle))
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDb2dPolyline")
            End If
            item.Values.Add(66, "1")
            item.Values.Add(10, "0.0")
            item.Values.Add(20, "0.0")
            item.Values.Add(30, "0.0")
            item.Values.Add(CShort(70), If(closed, 1, 0))

            .EntitiesIndex += 1

            For i = 0 To shape.WorkDatas.Count - 1
                Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                If .HandleEnable Then
                    itemV.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbEntity")
                End If
                itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                itemV.Values.Add(6, ConvLineType(dashStyle))
                itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbVertex")
                    itemV.Values.Add(100, "AcDb2dVertex")
                End If
                itemV.Values.Add(10, shape.WorkDatas.Item(i).X)
                itemV.Values.Add(20, shape.WorkDatas.Item(i).Y)
                itemV.Values.Add(30, "0.0")

                .EntitiesIndex += 1
            Next
            Dim itemSEQEND = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
            If .HandleEnable Then
                itemSEQEND.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                itemSEQEND.Values.Add(100, "AcDbEntity")
            End If
            itemSEQEND.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            itemSEQEND.Values.Add(6, ConvLineType(dashStyle))
            itemSEQEND.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

            .EntitiesIndex += 1
        End With
    End Sub

    '領域　           0
    'POLYLINE
    ' 5
    '64
    '100
    'AcDbEntity
    '  8
    '0
    ' 62
    '     4
    '100
    'AcDbPolyline
    ' 90
    '     2
    ' 70
    '     1
    ' 43
    '0.1
    ' 10
    '11079.494440518
    ' 20
    '3725.50212021577
    ' 42
    '0.0
    ' 10
    '11558.1303811713
    ' 20
    '3725.50212021577
    ' 42
    '0.0
    ' 10
    '11558.1303811713
    ' 20
    '4315.39724431369
    ' 42
    '0.0
    '  0
    'ENDSEC
    Protected Sub AddEntitiesRegion(directDXFAddDatas As DirectDXFAddDatas, shape As SdoRegionShape)
        Dim dashStyle = shape.LineStyle
        Dim color = shape.LineColor
        ' Region outlines are written closed.
        Const closed = True

        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(6, ConvLineType(dashStyle))
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDb2dPolyline")
            End If
            item.Values.Add(66, "1")
            item.Values.Add(10, "0.0")
            item.Values.Add(20, "0.0")
            item.Values.Add(30, "0.0")
            item.Values.Add(CShort(70), If(closed, 1, 0))

            .EntitiesIndex += 1

            For i = 0 To shape.WorkDatas.Count - 1
                Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                If .HandleEnable Then
                    itemV.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbEntity")
                End If
                itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                itemV.Values.Add(6, ConvLineType(dashStyle))
                itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                If .AutoCADR13J Then
                    itemV.Values.Add(100, "AcDbVertex")
                    itemV.Values.Add(100, "AcDb2dVertex")
                End If
                itemV.Values.Add(10, shape.WorkDatas.Item(i).X)
                itemV.Values.Add(20, shape.WorkDatas.Item(i).Y)
                itemV.Values.Add(30, "0.0")

                .EntitiesIndex += 1
            Next
            Dim itemSEQEND = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
            If .HandleEnable Then
                itemSEQEND.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                itemSEQEND.Values.Add(100, "AcDbEntity")
            End If
            itemSEQEND.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            itemSEQEND.Values.Add(6, ConvLineType(dashStyle))
            itemSEQEND.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

            .EntitiesIndex += 1
        End With
    End Sub

    ''' <summary>
    ''' Text holding a line break is written as one MTEXT, any other as TEXT; the frame and the
    ''' leader, when drawn, follow as separate entities.
    ''' </summary>
    Protected Sub AddEntitiesText(directDXFAddDatas As DirectDXFAddDatas, shape As SdoTextShape, dirextDXFStyleType As DirextDXFTextStyleName)
        'マルチテキストの処理
        If shape.Text.IndexOf(vbCrLf) >= 0 Then
            AddEntitiesTextOfMText(directDXFAddDatas, shape, dirextDXFStyleType)
        Else
            AddEntitiesTextOfText(directDXFAddDatas, shape, dirextDXFStyleType)
        End If

        AddEntitiesTextOfOutFrame(directDXFAddDatas, shape)
        '引き出し線用図形が必要な時作成
        AddEntitiesTextOfTextDrawerLine(directDXFAddDatas, shape)
    End Sub

    'MText(マルチテキスト)
    Protected Sub AddEntitiesTextOfMText(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape, dirextDXFStyleType As DirextDXFTextStyleName)
        Dim shapeTextObj = CType(shape, SdoTextShape)

        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("MTEXT", .EntitiesIndex)

            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
            End If
            item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shapeTextObj.TextColor), 6))
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbMText")
            End If

            '座標設定
            Dim mextPoint As SdoPoint = Nothing
            Dim textAlign As Integer
            If CByte(shapeTextObj.TextOrientation) = SdoTextOrientationTypes.Horizontal Then
                ' The attachment point starts at the box's left-bottom and is moved by the
                ' horizontal alignment and the pin's row: centre alignment with a middle pin adds
                ' half the width and half the height and writes 5. The point is then rotated about
                ' the pin by the shape's angle.
                mextPoint = shape.GetLeftBottomPoint
                textAlign = 1 'マルチテキストのデフォルトは左上詰め

                Select Case shapeTextObj.TextHAligin
                    Case SdoTextHAlignTypes.左揃え
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                                mextPoint.Y += shapeTextObj.Height
                                textAlign = 1
                            Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                                mextPoint.Y += shapeTextObj.Height / 2
                                textAlign = 4
                            Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                                textAlign = 7
                        End Select
                    Case SdoTextHAlignTypes.中央揃え
                        mextPoint.X += shapeTextObj.Width / 2
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                                mextPoint.Y += shapeTextObj.Height
                                textAlign = 2
                            Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                                mextPoint.Y += shapeTextObj.Height / 2
                                textAlign = 5
                            Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                                textAlign = 8
                        End Select
                    Case SdoTextHAlignTypes.右揃え
                        mextPoint.X += +shapeTextObj.Width
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                                mextPoint.Y += shapeTextObj.Height
                                textAlign = 3
                            Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                                mextPoint.Y += shapeTextObj.Height / 2
                                textAlign = 6
                            Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                                textAlign = 9
                        End Select
                End Select

                mextPoint = SdoTools.GetRotationPoint(mextPoint, shape.Pin, SdoMath.Radians(shape.Angle))
                item.Values.Add(10, mextPoint.X)
                item.Values.Add(20, mextPoint.Y)
                item.Values.Add(30, "0.0")
                item.Values.Add(71, textAlign.ToString)
                ' Direction 1 marks horizontal text; Load keeps 1 and 2 horizontal.
                Dim writs72 = 1
                item.Values.Add(72, writs72.ToString)
            Else
                ' For vertical text the vertical alignment picks the row and the pin's column the
                ' column, giving the same 1 to 9 numbering.
                mextPoint = shape.GetLeftBottomPoint
                textAlign = 1 'マルチテキストのデフォルトは左上詰め

                Select Case shapeTextObj.TextVAligin
                    Case SdoTextVAlignTypes.上詰め
                        mextPoint.Y += shapeTextObj.Height
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                                textAlign = 1
                            Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                                mextPoint.X += shapeTextObj.Width / 2
                                textAlign = 2
                            Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                                mextPoint.X += shapeTextObj.Width
                                textAlign = 3
                        End Select
                    Case SdoTextVAlignTypes.中央揃え
                        mextPoint.Y += shapeTextObj.Height / 2
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                                textAlign = 4
                            Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                                mextPoint.X += shapeTextObj.Width / 2
                                textAlign = 5
                            Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                                mextPoint.X += shapeTextObj.Width
                                textAlign = 6
                        End Select
                    Case SdoTextVAlignTypes.下詰め
                        Select Case shapeTextObj.PinType
                            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                                textAlign = 7
                            Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                                mextPoint.X += shapeTextObj.Width / 2
                                textAlign = 8
                            Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                                mextPoint.X += shapeTextObj.Width
                                textAlign = 9
                        End Select
                End Select

                mextPoint = SdoTools.GetRotationPoint(mextPoint, shape.Pin, SdoMath.Radians(shape.Angle))
                item.Values.Add(10, mextPoint.X)
                item.Values.Add(20, mextPoint.Y)
                item.Values.Add(30, "0.0")
                item.Values.Add(71, textAlign.ToString)
                ' Direction 3 marks vertical text; Load makes anything but 1 and 2 vertical and
                ' reverses the lines again.
                Dim writs72 = 3
                item.Values.Add(72, writs72.ToString)
            End If

            '文字設定
            Dim h As Double = shapeTextObj.TextFontHeight
            item.Values.Add(40, h.ToString)
            item.Values.Add(41, "0")

            Dim something = ProcessesMultiText(shapeTextObj)
            ' Text over 250 characters is cut into group 3 pieces of exactly 250 with the rest in
            ' group 1: 600 characters give two group 3 values and a 100-character group 1.
            Do Until something.Length <= 250
                item.Values.Add(3, something.Substring(0, 250))
                something = something.Substring(250)
            Loop
            item.Values.Add(1, something)

            item.Values.Add(7, dirextDXFStyleType.VerticalName)
            item.Values.Add(50, CStr(shape.Angle))
            item.Values.Add(44, "0.9") '行間倍率(この場合１行)
        End With
    End Sub

    Protected Function ProcessesMultiText(textshapeObj As SdoTextShape) As String
        ' Backslashes are doubled first so the escapes added next are not doubled again: 'a{b}'
        ' becomes 'a\{b\}', which CheckSpecialCharacter turns back on load.
        Dim something = textshapeObj.Text.Replace("\", "\\")
        something = something.Replace("{", "\{")
        something = something.Replace("}", "\}")
        If textshapeObj.TextOrientation = SdoTextOrientationTypes.Vertical Then
            '垂直の場合右上詰め固定になりテキストを縦使いするため1文字目が右端で1文字毎に左下方向へ下がる
            something = ExchangeMultiText(something)
        End If
        ' Line breaks become \P after the vertical reorder, because ExchangeMultiText splits on CR
        ' LF.
        something = something.Replace(vbCrLf, "\P")
        If textshapeObj.TextFontUnderLine Then
            ' Underlining is a single \L at the start, which RestoreMultiText detects on load.
            something = "\L" & something
        End If
        Return something
    End Function

    '文字
    Protected Sub AddEntitiesTextOfText(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape, dirextDXFStyleType As DirextDXFTextStyleName)
        Dim s() As String = Nothing
        Dim s2 As New SdoPoint
        Dim shapeTextObj = CType(shape, SdoTextShape)
        ' An empty text is written as one line holding a space, so a TEXT entity still appears.
        If Len(shapeTextObj.Text) <> 0 Then
            s = Split(shapeTextObj.Text, vbCrLf)
        Else
            s = Split(" ", vbCrLf)
        End If

        With directDXFAddDatas
            If CByte(shapeTextObj.TextOrientation) = SdoTextOrientationTypes.Horizontal Then
                '上ベースポイントを求める
                Dim k As SdoPoint = shape.Pin
                ' k starts at the pin; a top pin lowers it by (line count - 1) × font height, a
                ' middle pin by half that, and a bottom pin leaves it. With three lines of height
                ' 10 a top pin drops by 20.
                Select Case shape.PinType
                    Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                        k.Y -= UBound(s) * shapeTextObj.TextFontHeight
                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                        k.Y -= UBound(s) * shapeTextObj.TextFontHeight / 2
                    Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                End Select

                For i As Integer = LBound(s) To UBound(s)
                    Dim item = .DirectDXF.Items.Add("TEXT", .EntitiesIndex)
                    If .HandleEnable Then
                        item.Values.Add(5, Hex(.HandleNumber))
                        .HandleNumber += 1
                    End If
                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbEntity")
                    End If
                    item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                    item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shapeTextObj.TextColor), 6))
                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbText")
                    End If

                    Dim d1 As Double = shapeTextObj.TextFontHeight * (UBound(s) - i) '空白行を加算
                    s2 = shape.GetLeftBottomPoint
                    s2.Y += d1
                    '回転を考慮
                    s2 = SdoTools.GetRotationPoint(s2, shape.Pin, SdoMath.Radians(shape.Angle))
                    item.Values.Add(10, s2.X)
                    item.Values.Add(20, s2.Y)
                    item.Values.Add(30, "0.0")
                    item.Values.Add(40, shapeTextObj.TextFontHeight)
                    item.Values.Add(1, s(i))
                    item.Values.Add(50, CStr(shape.Angle))

                    item.Values.Add(7, dirextDXFStyleType.HorizontalName)

                    '第二ポイント/左下
                    s2 = shape.GetLeftBottomPoint
                    ' Group 72 and the second point follow TextHAligin: centre adds half the width
                    ' and right the whole width. The second point's Y is k.Y plus the same line
                    ' offset, and the point is then rotated about the pin.
                    Select Case shapeTextObj.TextHAligin
                        Case SdoTextHAlignTypes.左揃え
                            item.Values.Add(72, "0")
                        Case SdoTextHAlignTypes.中央揃え
                            item.Values.Add(72, "1")
                            s2.X += shapeTextObj.Width / 2
                        Case SdoTextHAlignTypes.右揃え
                            item.Values.Add(72, "2")
                            s2.X += shapeTextObj.Width
                    End Select

                    s2.Y = k.Y + d1 '空白行を加算

                    '回転を考慮
                    s2 = SdoTools.GetRotationPoint(s2, shape.Pin, SdoMath.Radians(shape.Angle))
                    item.Values.Add(11, s2.X)
                    item.Values.Add(21, s2.Y)
                    item.Values.Add(31, "0.0")

                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbText")
                    End If
                    ' Group 73 of 0 keeps the vertical justification at the baseline.
                    item.Values.Add(73, "0")

                    .EntitiesIndex += 1
                Next
            Else
                For i As Integer = LBound(s) To UBound(s)
                    Dim item = .DirectDXF.Items.Add("TEXT", .EntitiesIndex)
                    If .HandleEnable Then
                        item.Values.Add(5, Hex(.HandleNumber))
                        .HandleNumber += 1
                    End If
                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbEntity")
                    End If
                    item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                    item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(shapeTextObj.TextColor), 6))
                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbText")
                    End If

                    Dim d1 As Double = shapeTextObj.TextFontHeight * (UBound(s) - i) + shapeTextObj.TextFontHeight / 2
                    s2 = shape.GetLeftBottomPoint
                    s2.X += d1
                    s2.Y += shapeTextObj.Height

                    '回転を考慮
                    s2 = SdoTools.GetRotationPoint(s2, shape.Pin, SdoMath.Radians(shape.Angle))

                    item.Values.Add(10, s2.X)
                    item.Values.Add(20, s2.Y)
                    item.Values.Add(30, "0.0")
                    item.Values.Add(40, shapeTextObj.TextFontHeight)
                    item.Values.Add(1, s(i))
                    item.Values.Add(50, CStr(shape.Angle))

                    item.Values.Add(7, dirextDXFStyleType.VerticalName)

                    '第二ポイント/左下
                    s2 = shape.GetLeftBottomPoint
                    s2.X += d1
                    ' Group 72 and the second point's height follow TextVAligin: 上詰め writes 0 at
                    ' the box top, 中央揃え writes 1 halfway up, and 下詰め writes 2 at the box bottom.
                    Select Case shapeTextObj.TextVAligin
                        Case SdoTextVAlignTypes.上詰め
                            item.Values.Add(72, "0")
                            s2.Y = s2.Y + shapeTextObj.Height
                        Case SdoTextVAlignTypes.中央揃え
                            item.Values.Add(72, "1")
                            s2.Y = s2.Y + shapeTextObj.Height / 2
                        Case SdoTextVAlignTypes.下詰め
                            item.Values.Add(72, "2")
                    End Select

                    '回転を考慮
                    s2 = SdoTools.GetRotationPoint(s2, shape.Pin, SdoMath.Radians(shape.Angle))

                    item.Values.Add(11, s2.X)
                    item.Values.Add(21, s2.Y)
                    item.Values.Add(31, "0.0")

                    If .AutoCADR13J Then
                        item.Values.Add(100, "AcDbText")
                    End If

                    .EntitiesIndex += 1
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' When the frame is drawn, writes the text box's WorkDatas points as a closed polyline with
    ''' the shape's line style and colour.
    ''' </summary>
    Protected Sub AddEntitiesTextOfOutFrame(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape)
        '枠線を追加
        If shape.LineDraw Then
            Dim dashStyle = shape.LineStyle
            Dim color = shape.LineColor
            Const closed = True

            With directDXFAddDatas
                Dim item = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbEntity")
                End If
                item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                item.Values.Add(6, ConvLineType(dashStyle))
                item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDb2dPolyline")
                End If
                item.Values.Add(66, "1")
                item.Values.Add(10, "0.0")
                item.Values.Add(20, "0.0")
                item.Values.Add(30, "0.0")
                item.Values.Add(CShort(70), If(closed, 1, 0))

                .EntitiesIndex += 1

                For i = 0 To shape.WorkDatas.Count - 1
                    Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                    If .HandleEnable Then
                        itemV.Values.Add(5, Hex(.HandleNumber))
                        .HandleNumber += 1
                    End If
                    If .AutoCADR13J Then
                        itemV.Values.Add(100, "AcDbEntity")
                    End If
                    itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                    itemV.Values.Add(6, ConvLineType(dashStyle))
                    itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                    If .AutoCADR13J Then
                        itemV.Values.Add(100, "AcDbVertex")
                        itemV.Values.Add(100, "AcDb2dVertex")
                    End If
                    itemV.Values.Add(10, shape.WorkDatas.Item(i).X)
                    itemV.Values.Add(20, shape.WorkDatas.Item(i).Y)
                    itemV.Values.Add(30, "0.0")

                    .EntitiesIndex += 1
                Next
                Dim itemSEQEND = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
                If .HandleEnable Then
                    itemSEQEND.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    itemSEQEND.Values.Add(100, "AcDbEntity")
                End If
                itemSEQEND.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                itemSEQEND.Values.Add(6, ConvLineType(dashStyle))
                itemSEQEND.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

                .EntitiesIndex += 1
            End With
        End If
    End Sub

    '引出し線の三角平行線設定処理
    Protected Sub AddEntitiesTextOfTextDrawerLine(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape)
        ' The leader is written as an open polyline through TextDrawerLinePoints, then its tip: an
        ' open arrow as separate lines from the first arrow point to each other one, a filled
        ' arrow as one closed polyline through the arrow points.
        Dim shapeTextObj = CType(shape, SdoTextShape)

        If shapeTextObj.TextDrawerLineDraw Then
            Dim dashStyle = shapeTextObj.TextDrawerLineStyle
            Dim color = shapeTextObj.TextDrawerLineColor
            Dim closed = False
            Dim isAllArrow As Boolean = False

            With directDXFAddDatas
                '本線
                Dim item = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
                If .HandleEnable Then
                    item.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDbEntity")
                End If
                item.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                item.Values.Add(6, ConvLineType(dashStyle))
                item.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                If .AutoCADR13J Then
                    item.Values.Add(100, "AcDb2dPolyline")
                End If
                item.Values.Add(66, "1")
                item.Values.Add(10, "0.0")
                item.Values.Add(20, "0.0")
                item.Values.Add(30, "0.0")
                item.Values.Add(CShort(70), If(closed, 1, 0))

                .EntitiesIndex += 1

                For i = 0 To shapeTextObj.TextDrawerLinePoints.Count - 1
                    Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                    If .HandleEnable Then
                        itemV.Values.Add(5, Hex(.HandleNumber))
                        .HandleNumber += 1
                    End If
                    If .AutoCADR13J Then
                        itemV.Values.Add(100, "AcDbEntity")
                    End If
                    itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                    itemV.Values.Add(6, ConvLineType(dashStyle))
                    itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                    If .AutoCADR13J Then
                        itemV.Values.Add(100, "AcDbVertex")
                        itemV.Values.Add(100, "AcDb2dVertex")
                    End If
                    itemV.Values.Add(10, shapeTextObj.TextDrawerLinePoints.Item(i).X)
                    itemV.Values.Add(20, shapeTextObj.TextDrawerLinePoints.Item(i).Y)
                    itemV.Values.Add(30, "0.0")

                    .EntitiesIndex += 1
                Next
                Dim itemSEQEND = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
                If .HandleEnable Then
                    itemSEQEND.Values.Add(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    itemSEQEND.Values.Add(100, "AcDbEntity")
                End If
                itemSEQEND.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                itemSEQEND.Values.Add(6, ConvLineType(dashStyle))
                itemSEQEND.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

                .EntitiesIndex += 1

                '三角矢印線
                '★三角矢印作成部分(始点/終点の矢印)★
                Select Case shapeTextObj.TextDrawerLineTipType
                    Case SdoTextDrawerLineTipTypes.OpenArrow
                        Dim arrowPointCollecton As SdoPointCollection = shapeTextObj.GetTextDrawerLineArrowPoints(shapeTextObj.TextDrawerLinePoints, shapeTextObj.TextDrawerLineSize, shapeTextObj.TextDrawerLineAngle)
                        'パス1(0から1,2,3に向けて線を作る)
                        For p As Integer = 1 To arrowPointCollecton.Count - 1
                            ' Line p runs from arrow point 0 to point p, so three arrow points
                            ' give two lines.
                            Dim itemL = .DirectDXF.Items.Add("LINE", .EntitiesIndex)
                            If .HandleEnable Then
                                itemL.Values.Add(5, Hex(.HandleNumber))
                                .HandleNumber += 1
                            End If
                            If .AutoCADR13J Then
                                itemL.Values.Add(100, "AcDbEntity")
                            End If
                            itemL.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                            itemL.Values.Add(6, ConvLineType(dashStyle))
                            itemL.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                            If .AutoCADR13J Then
                                itemL.Values.Add(100, "AcDbLine")
                            End If
                            itemL.Values.Add(10, arrowPointCollecton.Item(0).X)
                            itemL.Values.Add(20, arrowPointCollecton.Item(0).Y)
                            itemL.Values.Add(30, "0.0")

                            itemL.Values.Add(11, arrowPointCollecton.Item(p).X)
                            itemL.Values.Add(21, arrowPointCollecton.Item(p).Y)
                            itemL.Values.Add(31, "0.0")

                            .EntitiesIndex += 1
                        Next

                    Case SdoTextDrawerLineTipTypes.FillArrow
                        Dim item2 = .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)
                        If .HandleEnable Then
                            item2.Values.Add(5, Hex(.HandleNumber))
                            .HandleNumber += 1
                        End If
                        If .AutoCADR13J Then
                            item2.Values.Add(100, "AcDbEntity")
                        End If
                        item2.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                        item2.Values.Add(6, ConvLineType(dashStyle))
                        item2.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                        If .AutoCADR13J Then
                            item2.Values.Add(100, "AcDb2dPolyline")
                        End If
                        item2.Values.Add(66, "1")
                        item2.Values.Add(10, "0.0")
                        item2.Values.Add(20, "0.0")
                        item2.Values.Add(30, "0.0")
                        ' Inside this branch the tip type is FillArrow, so the arrow polyline is
                        ' written closed.
                        isAllArrow = (shapeTextObj.TextDrawerLineTipType = SdoTextDrawerLineTipTypes.FillArrow)
                        item2.Values.Add(CShort(70), If(isAllArrow, 1, 0))

                        .EntitiesIndex += 1

                        Dim tmpPointC As SdoPointCollection = shapeTextObj.GetTextDrawerLineArrowPoints(shapeTextObj.TextDrawerLinePoints, shapeTextObj.TextDrawerLineSize, shapeTextObj.TextDrawerLineAngle)
                        For i = 0 To tmpPointC.Count - 1
                            Dim itemV = .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)
                            If .HandleEnable Then
                                itemV.Values.Add(5, Hex(.HandleNumber))
                                .HandleNumber += 1
                            End If
                            If .AutoCADR13J Then
                                itemV.Values.Add(100, "AcDbEntity")
                            End If
                            itemV.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                            itemV.Values.Add(6, ConvLineType(dashStyle))
                            itemV.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))
                            If .AutoCADR13J Then
                                itemV.Values.Add(100, "AcDbVertex")
                                itemV.Values.Add(100, "AcDb2dVertex")
                            End If
                            itemV.Values.Add(10, tmpPointC.Item(i).X)
                            itemV.Values.Add(20, tmpPointC.Item(i).Y)
                            itemV.Values.Add(30, "0.0")

                            .EntitiesIndex += 1
                        Next
                        Dim itemSEQEN2D = .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
                        If .HandleEnable Then
                            itemSEQEN2D.Values.Add(5, Hex(.HandleNumber))
                            .HandleNumber += 1
                        End If
                        If .AutoCADR13J Then
                            itemSEQEN2D.Values.Add(100, "AcDbEntity")
                        End If
                        itemSEQEN2D.Values.Add(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                        itemSEQEN2D.Values.Add(6, ConvLineType(dashStyle))
                        itemSEQEN2D.Values.Add(62, Right(Space(6) & CadColor.GetNearColorIndex(color), 6))

                        .EntitiesIndex += 1
                End Select
            End With
        End If
    End Sub

    'イメージ追加
    Protected Sub AddEntitiesImage(directDXFAddDatas As DirectDXFAddDatas, imageShape As SdoImageShape, classesRasterVariablesDic As Dictionary(Of String, Boolean), objectRasterVariablesDic As Dictionary(Of String, Boolean), filePath As String)
        With directDXFAddDatas
            '表示用イメージの保存
            Dim saveImageName = SaveImageFile(imageShape, filePath)

            'イメージデータ
            Dim bairitsux11 As Double = imageShape.Width / imageShape.ImageWidth
            ' The width vector is one pixel's step along the image's width: the scale Width /
            ' ImageWidth turned by Angle. A 100-wide image of 1000 pixels gives (0.1, 0) at 0° and
            ' (0, 0.1) at 90°. The height vector is built the same way from Height / ImageHeight
            ' at Angle + 90°.
            Dim bairitsux = Math.Cos(SdoMath.Radians(imageShape.Angle)) * bairitsux11
            Dim bairitsuy11 As Double = Math.Sin(SdoMath.Radians(imageShape.Angle))
            Dim bairitsuy = bairitsuy11 * bairitsux11
            Dim bairitsuy12 As Double = imageShape.Height / imageShape.ImageHeight
            Dim bairitsux12 = Math.Cos(SdoMath.Radians(imageShape.Angle + 90)) * bairitsuy12
            Dim bairitsuy13 = Math.Sin(SdoMath.Radians(imageShape.Angle + 90)) * bairitsuy12

            '-------------------------------------------------------------------------------------------
            '■    0 コードブロック
            'IMAGE コード エンティティ
            '·         エンティティではじまります。
            '·         0
            '·         IMAGE

            '■    5 コードブロック
            '·         ハンドルです。
            '·         5
            '·         1C
            '·（16 進数）

            '■    330 コードブロック
            '·         所有者ハンドル
            '·         330
            '·         1F
            '·（省略可能。データはハンドル。）

            '■    100 コードブロック
            '·         固定です。
            '·         100
            '·         AcDbEntity
            '·
            '■    8 コードブロック
            '·         レイヤー名です。
            '·         8
            '·         0

            '■    100 コードブロック
            '·         固定です。
            '·         100
            '·         AcDbRasterImage

            '■    90 コードブロック
            '·         現在固定です。
            '·         90
            '·         0

            '■    10、20、30 コードブロック
            '·         左下座標(0, 0)
            '·         ベクトル(11, 21, 31)はX方向で座標(0.1472549, 0, 0)がImageWidth倍(1732)
            '·         ベクトル(12, 22, 32)はY方向で座標(0, 0.1531434, 0)がImageHeight倍(1800)
            '·         10
            '·         0.0
            '·         20
            '·         0.0
            '·         30
            '·         0.0
            '·         11
            '·         0.1472549
            '·         21
            '·         0.0
            '·         31
            '·         0.0
            '·         12
            '·         0.0
            '·         22
            '·         0.1531434
            '·         32
            '·         0.0

            '■    13, 23 コードブロック
            '·         画像の大きさを設定します。
            '·         13
            '·         1732
            '·         23
            '·         1800

            '■    340 コードブロック
            '·         IMAGEDEF オブジェクトへのハンドルを指定します。
            '·         340
            '·         107

            '■    70 コードブロック
            '·         現在使用されていません。
            '·         70
            '·         15

            '■    280 コードブロック
            '·         消去フラグです。
            '·         280
            '·         0

            '■    281 コードブロック
            '·         明度です。
            '·         281
            '·         50

            '■    282 コードブロック
            '·         コントラストです。
            '·         282
            '·         50

            '■    283 コードブロック
            '·         フェードです。
            '·         283
            '·         0

            '■    360 コードブロック
            '·         IMAGEDEFREACTOR オブジェクトへのハンドルを指定します。
            '·         360
            '·         108

            '■    71 コードブロック
            '·         クリッピング境界タイプです。
            '·         71
            '·         1

            '■    91 コードブロック
            '·         クリッピング境界の頂点数です。
            '·         91
            '·         2

            '■    14 コードブロック
            '·         クリッピングステップで設定できる座標の数を指定します。
            '·         14
            '·         -0.5
            '·         24
            '·         -0.5
            '·         これは左下の座標で、余白が必要な時は-0.5にします。
            '·         14
            '·         1731.5
            '·         24
            '·         1799.5
            '·         これは右上の座標で、ImageWidth-0.5、ImageHeight-0.5にします。
            '·         画像サイズに応じて数値は変わります。

            '-------------------------------------------------------------------------------------------
            'IMAGEオブジェクト
            Dim item = .DirectDXF.Items.Add("IMAGE", .EntitiesIndex)
            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbEntity")
                item.Values.Add(8, CType(imageShape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                item.Values.Add(92, "0")
            End If
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbRasterImage")
                item.Values.Add(90, "0")
            End If
            ' WorkDatas item 0 is written as the image's insertion corner.
            item.Values.Add(10, imageShape.WorkDatas.Item(0).X)
            item.Values.Add(20, imageShape.WorkDatas.Item(0).Y)
            item.Values.Add(30, "0.0")
            item.Values.Add(11, bairitsux.ToString)
            item.Values.Add(21, bairitsuy.ToString)
            item.Values.Add(31, "0.0")
            item.Values.Add(12, bairitsux12.ToString)
            item.Values.Add(22, bairitsuy13.ToString)
            item.Values.Add(32, "0.0")
            ' Pixel counts go in 13/23; LoadObjectImage multiplies them by the vector lengths to
            ' get the size back.
            item.Values.Add(13, imageShape.ImageWidth)
            item.Values.Add(23, imageShape.ImageHeight)

            'IMAGEDEFオブジェクトへのハンドル
            Dim imageDefItemIndex = "&HFF"
            ' Two handles are reserved in a row: the next one for the IMAGEDEF, which
            ' AddObjectsImageDef writes with this value, and the one after for the reactor
            ' reference in 360.
            If .HandleEnable Then
                imageDefItemIndex = Hex(.HandleNumber)
                item.Values.Add(340, imageDefItemIndex)

                .HandleNumber += 1
            End If
            item.Values.Add(70, "15")
            item.Values.Add(280, "0")
            item.Values.Add(281, "50")
            item.Values.Add(282, "50")
            item.Values.Add(283, "0")

            Dim imageDefReactorsItemIndex = "&HFF"
            If .HandleEnable Then
                imageDefReactorsItemIndex = Hex(.HandleNumber)
                item.Values.Add(360, imageDefReactorsItemIndex)

                .HandleNumber += 1
            End If
            ' A rectangular clip (71 = 1) given by two corners (91 = 2), from (-0.5, -0.5) to
            ' (ImageWidth - 0.5, ImageHeight - 0.5), shows the whole image: an image 1732 pixels
            ' wide ends at 1731.5.
            item.Values.Add(71, "1")
            item.Values.Add(91, "2")
            item.Values.Add(14, "-0.5")
            item.Values.Add(24, "-0.5")
            item.Values.Add(14, imageShape.ImageWidth - 0.5)
            item.Values.Add(24, imageShape.ImageHeight - 0.5)

            .EntitiesIndex += 1

            'CLASSES   Classes
            If classesRasterVariablesDic.ContainsKey("RASTERVARIABLES") = False Then
                '初回のみ追加
                AddClasses(directDXFAddDatas.DirectDXF)
                classesRasterVariablesDic.Add("RASTERVARIABLES", True)
            End If

            'OBJECTS   Object
            AddObjects(directDXFAddDatas, imageShape, saveImageName, imageDefItemIndex, imageDefReactorsItemIndex, objectRasterVariablesDic)

        End With
    End Sub

    'CLASSES   Classes
    '·         名前がAcDbVariablesのステートメントが、このオブジェクトにより初期化されます。
    '     0
    'CLASS
    ' 1
    'RASTERVARIABLES
    ' 2
    'AcDbRasterVariables
    ' 3
    'ISM
    '90
    '     0
    '91
    '     2
    '280
    '     0
    '281
    '     0
    Protected Sub AddClasses(directDXFStream As DirectDXFStream)
        With directDXFStream
            ' CLASS entries go before the CLASSES section's ENDSEC; a stream without that section
            ' gets none.
            Dim classesIndex = GetSectionItemStartIndex(.Items, "SECTION", "CLASSES")
            If classesIndex > 0 Then

                For i = classesIndex + 1 To .Items.Count - 1
                    If .Items(i).Name = "ENDSEC" Then : classesIndex = i : Exit For : End If
                Next

                'イメージ関連
                AddClassesRasterVariables(directDXFStream, classesIndex)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Inserts the RASTERVARIABLES class at classesIndex and advances the index by one.
    ''' </summary>
    Protected Sub AddClassesRasterVariables(directDXFStream As DirectDXFStream, ByRef classesIndex As Integer)
        Dim item = directDXFStream.Items.Add("CLASS", classesIndex)
        item.Values.Add(1, "RASTERVARIABLES")
        item.Values.Add(2, "AcDbRasterVariables")
        item.Values.Add(3, "ISM")
        item.Values.Add(90, "255")
        item.Values.Add(91, "2")
        item.Values.Add(280, "0")
        item.Values.Add(281, "0")

        classesIndex += 1
    End Sub

    'OBJECTS   Object
    Protected Sub AddObjects(directDXFAddDatas As DirectDXFAddDatas, shape As SdoShape, _
                             saveImageName As String, imageDefNo As String, imageDefReactorNo As String, objectRasterVariablesDic As Dictionary(Of String, Boolean))
        With directDXFAddDatas
            ' The end of OBJECTS is searched again on each call because earlier inserts have moved
            ' it; RASTERVARIABLES is added ahead of the first IMAGEDEF only.
            Dim objectsIndex = GetSectionItemStartIndex(.DirectDXF.Items, "SECTION", "OBJECTS")
            If objectsIndex >= 0 Then

                For i = objectsIndex + 1 To .DirectDXF.Items.Count - 1
                    If .DirectDXF.Items(i).Name = "ENDSEC" Then : objectsIndex = i : Exit For : End If
                Next

                'イメージ関連
                If objectRasterVariablesDic.ContainsKey("RASTERVARIABLES") = False Then
                    AddObjectsRasterVariables(directDXFAddDatas, objectsIndex)
                    objectRasterVariablesDic.Add("RASTERVARIABLES", True)
                End If

                AddObjectsImageDef(directDXFAddDatas, objectsIndex, shape, saveImageName, imageDefNo)
            End If
        End With
    End Sub

    '       0
    'RASTERVARIABLES
    ' 5
    '108
    '102
    '{ACAD_REACTORS
    '330
    '107
    '102
    '}
    '100
    'AcDbRasterVariables
    '90
    '     0
    '70
    '     1
    '71
    '     1
    '72
    '     1
    Protected Sub AddObjectsRasterVariables(directDXFAddDatas As DirectDXFAddDatas, ByRef objectsIndex As Integer)
        With directDXFAddDatas
            Dim item = .DirectDXF.Items.Add("RASTERVARIABLES", objectsIndex)

            If .HandleEnable Then
                item.Values.Add(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            ' An empty reactor list is written as its opening and closing 102 groups.
            item.Values.Add(102, "{ACAD_REACTORS")
            item.Values.Add(102, "}")
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbRasterVariables")
            End If

            item.Values.Add(90, "0")
            item.Values.Add(70, "1")

            item.Values.Add(71, "1")
            item.Values.Add(72, "1")

            objectsIndex += 1
        End With
    End Sub

    '       0
    'IMAGEDEF
    ' 5
    '1D
    '102
    '{ACAD_REACTORS
    '330
    '18
    '102
    '}
    '100
    'AcDbRasterImageDef
    '     90
    '      0
    '      1
    'path
    ' 10
    '4.41764705882353E-01
    ' 20
    '4.5989304812834E-01
    '280
    '     1
    '281
    '     0
    Protected Sub AddObjectsImageDef(directDXFAddDatas As DirectDXFAddDatas, ByRef objectsIndex As Integer, shape As SdoShape, saveImageName As String, imageDefNo As String)
        With directDXFAddDatas
            Dim shapeImage = CType(shape, SdoImageShape)

            Dim item = .DirectDXF.Items.Add("IMAGEDEF", objectsIndex)
            ' The handle reserved in AddEntitiesImage becomes this item's group 5, tying it to the
            ' IMAGE's group 340.
            If .HandleEnable Then item.Values.Add(5, imageDefNo)
            item.Values.Add(102, "{ACAD_REACTORS")
            item.Values.Add(102, "}")
            If .AutoCADR13J Then
                item.Values.Add(100, "AcDbRasterImageDef")
            End If

            item.Values.Add(90, "0")
            ' Group 1 is the image path relative to the DXF, as SaveImageFile returns it; 10/20
            ' are the image size in pixels.
            item.Values.Add(1, saveImageName)
            item.Values.Add(10, shapeImage.ImageWidth)
            item.Values.Add(20, shapeImage.ImageHeight)
            item.Values.Add(280, "1")
            item.Values.Add(281, "5")

            objectsIndex += 1
        End With
    End Sub

    ''' <summary>
    ''' Saves the shape's picture into a '&lt;name&gt;.files' folder beside filePath and returns its
    ''' relative path: for a filePath ending in 'plan.dxf' and a shape key of 12, the result is
    ''' 'plan.files\Image12.png'.
    ''' </summary>
    Protected Function SaveImageFile(imageShape As SdoImageShape, filePath As String) As String
        Dim saveName As String = ""
        Try
            Dim fileName = System.IO.Path.GetFileName(filePath)     'ファイル名
            Dim fileExtension = System.IO.Path.GetExtension(fileName) '拡張子取得
            Dim saveFolderName = fileName.Substring(0, fileName.Length - fileExtension.Length) & ".files"
            Dim savePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(filePath), saveFolderName)
            If System.IO.Directory.Exists(savePath) = False Then
                System.IO.Directory.CreateDirectory(savePath)
            End If
            saveName = "Image" & imageShape.Key.ToString
            ' A plain Image is saved as PNG; otherwise the divided image is written as its
            ' combined bytes, named .emf for a metafile and .png for the rest. Failures while
            ' writing are swallowed, so the name is still returned.
            If imageShape.Image IsNot Nothing Then
                saveName &= ".png"
                Dim saveImagePath = System.IO.Path.Combine(savePath, saveName)
                Try
                    imageShape.Image.Save(saveImagePath, System.Drawing.Imaging.ImageFormat.Png)
                Catch ex As Exception
                End Try
            ElseIf imageShape.DivideImage IsNot Nothing Then
                If imageShape.DivideImage.IsMetaFile Then
                    saveName &= ".emf"
                Else
                    saveName &= ".png"
                End If
                Dim saveImagePath = System.IO.Path.Combine(savePath, saveName)
                Try
                    System.IO.File.WriteAllBytes(saveImagePath, imageShape.DivideImage.ToOneImageBytes)
                Catch ex As Exception
                End Try
            End If
            saveName = System.IO.Path.Combine(saveFolderName, saveName)

        Catch ex As Exception
            ' A failure while building the folder or name shows a message box and returns the name
            ' as far as it got, without the folder prefix.
            System.Windows.Forms.MessageBox.Show("イメージファイルの保存に失敗しました。" & vbCrLf & vbCrLf & ex.Message)
        End Try
        Return saveName
    End Function

    ''' <summary>
    ''' Returns the index of the first item named sectionName whose group 2 equals typeName, or the
    ''' negative value FindName gives once it runs out. Each miss resumes one past the last hit, so
    ''' ('SECTION', 'ENTITIES') steps over the HEADER and TABLES sections.
    ''' </summary>
    Protected Function GetSectionItemStartIndex(items As DirectDXFStreamItems, sectionName As String, typeName As String) As Integer
        Dim pos = -1
        Do
            pos = items.FindName(sectionName, pos + 1)
        Loop Until pos < 0 OrElse items.Item(pos).Values.GetData(2) = typeName
        Return pos
    End Function

    '線種変換
    Protected Function ConvLineType(lineStyle As DashStyle) As String
        ' Maps a dash style to one of the five line type names AddLtype makes sure exist; Custom
        ' and any other style fall back to CONTINUOUS.
        Dim typeName As String = ""
        Select Case lineStyle
            Case DashStyle.Solid
                typeName = "CONTINUOUS"
            Case DashStyle.Dash
                typeName = "DASHED"
            Case DashStyle.Dot
                typeName = "DOT"
            Case DashStyle.DashDot
                typeName = "DASHDOT"
            Case DashStyle.DashDotDot
                typeName = "DIVIDE"
            Case Else
                typeName = "CONTINUOUS"
        End Select
        Return typeName
    End Function

    ''' <summary>
    ''' Upper-cases the name and replaces each character outside the kept set with '_': ASCII
    ''' letters, digits, $, - and _ stay, so 'Wall 1' becomes 'WALL_1'.
    ''' </summary>
    Protected Function ConvLayerName(name As String) As String
        name = UCase(name)
        Dim newName = ""
        Dim mojiC As String = ""
        For j = 1 To Len(name)
            mojiC = Mid(name, j, 1)
            ' Asc gives a value beyond ±255 for a character that takes two bytes in the system's
            ' ANSI code page; such a character is kept when it sorts at or after the full-width
            ' zero and replaced otherwise.
            If Math.Abs(Asc(mojiC)) > 255 Then
                '全角文字
                If String.Compare(mojiC, "０") >= 0 Then
                    newName = newName & mojiC
                Else
                    newName &= "_"
                End If
            Else
                Select Case mojiC
                    Case "$", "-", "_", "0" To "9", "A" To "Z"
                        newName = newName & mojiC
                    Case Else
                        newName &= "_"
                End Select
            End If
        Next

        Return newName
    End Function

#End Region
End Class
