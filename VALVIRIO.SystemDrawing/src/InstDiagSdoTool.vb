' Drives a drawing page for an instrument diagram whose area is measured in 200-unit blocks: it
' configures pages and snaps, draws a background grid sized from the block counts, and checks
' shape positions against those bounds. When a shape spills over the right edge or below Y 0, the
' block counts grow, shapes shift, and the grid is redrawn; overflow on the other two sides is
' rejected with a message. Pasting a multi-controller snaps it, validates its position, then adds
' its model-number text and records a comment entry. The undo/redo manager is built in the
' constructor and reset on every page change, so ActivePage must be set before the action mode is
' changed.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

#Region "InstDiagSdoTool"
Partial Public Class InstDiagSdoTool
    ''' <summary>
    ''' Only the Normal value triggers work in the SdoWrapperActionMode setter; other values are
    ''' just stored.
    ''' </summary>
    Private _sdoWrapperActionMode As InstDiagramConst.SdoWrapperActionModeKeys = InstDiagramConst.SdoWrapperActionModeKeys.Normal
    Private _outdoorUnitZoom As Integer = 0
    Private _indoorUnitZoom As Integer = 0

    Private _guideShape As SdoShape = Nothing

    Public Property doc As Document = Nothing

    ''' <summary>
    ''' ShapePasting_CCtrlr adds each new controller caption to this collection, so it must be
    ''' assigned before a controller paste reaches that step.
    ''' </summary>
    Private _activeDragShapes As SdoShapeCollection = Nothing
#Region "ActivePage Stuff"
    Protected WithEvents _windowClientForDrop As PictureBox = Nothing
    Public Event RefreshStatusMessage As RefreshStatusMessageEventHandler
    Protected WithEvents _sdoActivePage As SdoPage
    Protected _instDiaglam As InstDiaglam
    Private _undoRedoManager As UndoRedoManage = Nothing
    Private _undoBtn As ToolStripButton = Nothing
    Private _redoBtn As ToolStripButton = Nothing
    Private _pasteBtn As ToolStripButton = Nothing
    ''' <summary>
    ''' Setting a page reinitializes undo/redo, so history recorded on one page is never replayed on
    ''' another.
    ''' </summary>
    Public Property ActivePage() As SdoPage
        Get
            Return _sdoActivePage
        End Get
        Set(ByVal value As SdoPage)
            _sdoActivePage = value
            _undoRedoManager.Initialize()
        End Set
    End Property
#End Region
    Public Property SdoWrapperActionMode() As InstDiagramConst.SdoWrapperActionModeKeys
        Get
            Return Me._sdoWrapperActionMode
        End Get
        Set(ByVal value As InstDiagramConst.SdoWrapperActionModeKeys)
            Me._sdoWrapperActionMode = value

            ' This dereferences _sdoActivePage, so ActivePage must already be set; Normal switches
            ' the page to selection, restores the default cursor and clears the status text.
            Select Case Me._sdoWrapperActionMode
                Case InstDiagramConst.SdoWrapperActionModeKeys.Normal
                    Me._sdoActivePage.ActionMode = SdoActionModes.選択
                    Me._sdoActivePage.WindowEnterFocus = True
                    SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage("")

            End Select
        End Set
    End Property
    Public ReadOnly Property UndoRedoManager() As UndoRedoManage
        Get
            Return _undoRedoManager
        End Get
    End Property
    ''' <summary>
    ''' The system clipboard is cleared so anything copied before this tool existed cannot be
    ''' pasted; the undo manager receives this instance and the undo/redo buttons.
    ''' </summary>
    Public Sub New(ByVal instDiag As InstDiaglam, undoBtn As ToolStripButton, redoBtn As ToolStripButton, pasteBtn As ToolStripButton)
        Clipboard.Clear()
        _instDiaglam = instDiag
        _undoBtn = undoBtn
        _redoBtn = redoBtn
        _pasteBtn = pasteBtn
        _undoRedoManager = New InstDiagSdoTool.UndoRedoManage(Me, _instDiaglam, _undoBtn, _redoBtn)
    End Sub
    ''' <summary>
    ''' Only connection, pole and right-angle-away connection snaps stay on; geometric and grid
    ''' snaps are switched off.
    ''' </summary>
    Public Sub RefresAllowSnaps(ByVal sdo As SdoRoot)
        sdo.AllowSnaps.IntersectionPoint = False
        sdo.AllowSnaps.CornerPoint = False
        sdo.AllowSnaps.MiddlePoint = False
        sdo.AllowSnaps.CenterPoint = False
        sdo.AllowSnaps.OnLinePoint = False
        sdo.AllowSnaps.ConnectionPoint = True
        sdo.AllowSnaps.GridIntersectionPoint = False
        sdo.AllowSnaps.GridOnLinePoint = False
        sdo.AllowSnaps.PolePoint = True
        sdo.AllowSnaps.RightAngleAwayConnectionPoint = True
    End Sub
    ''' <summary>
    ''' ZoomAll runs last so the view fits the paper after the size, scale and anchor settings are
    ''' applied.
    ''' </summary>
    Public Sub InitializeSdoPage(ByVal sdoPage As SdoPage, Optional ByVal initializeBackground As Boolean = True)
        sdoPage.PaperKey = SdoPaperKeys.Original
        sdoPage.PaperScale = 1.0
        sdoPage.PaperAnchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Left
        sdoPage.IsRAPolylineMoveEndpointsAddVertexesMode = True
        sdoPage.IsPinHandleHidden = True
        sdoPage.IsResizeHandleHidden = True
        sdoPage.AllowShapeControlCopy = False
        sdoPage.ZoomAll()
    End Sub
    ''' <summary>
    ''' Paper size is 200 units per block on each axis; for countX=3, countY=2 the paper is 600x400,
    ''' with vertical lines at X 0, 200, 400, 600 and horizontal lines at Y 0, 200, 400, so 7 lines.
    ''' </summary>
    Public Sub RefreshSdoGrid(ByVal page As SdoPage, ByVal countX As Integer, ByVal countY As Integer)
        Const LAYER_KEY As Integer = 10

        Dim posX As Integer = countX
        Dim posY As Integer = countY

        Dim minx As Double = 200 * posX
        Dim miny As Double = 200 * posY

        page.PaperMarginPixel = New System.Drawing.Point(10, 10)
        page.PaperOriginalSize = New System.Drawing.Size(CInt(minx), CInt(miny))

        ' Old grid lines on layer 10 are removed first so repeated calls replace the grid instead
        ' of stacking lines.
        page.Shapes.RemoveAll(LAYER_KEY)
        ' Each grid line gets its own key, counting up from Int32.MinValue.
        Dim key As Integer = Int32.MinValue
        Dim interval As Integer = 200

        For i As Integer = 0 To 1
            Dim limit As Double = If((i = 0), minx, miny)
            Dim stepSize As Double = interval
            ' The Double loop includes the limit itself, so a line is drawn on the far edge as
            ' well as at 0.
            For j As Double = 0.0 To limit Step stepSize
                Dim s As SdoLineShape = DirectCast(page.Shapes.Add(SdoShapeTypes.線分, key, -1), SdoLineShape)
                s.LayerKey = LAYER_KEY
                s.Closed = False
                s.LineColor = GlobalModule.SpgDrawingConfig.GridColor
                s.Vertexes.Clear()

                If (i = 0) Then
                    s.Vertexes.Add(New SdoPoint(j, 0.0))
                    s.Vertexes.Add(New SdoPoint(j, miny))
                Else
                    s.Vertexes.Add(New SdoPoint(0.0, j))
                    s.Vertexes.Add(New SdoPoint(minx, j))
                End If

                s.MoveLocked = True
                s.ZOrder(1)
                s.Refresh()
                s = Nothing
                key += 1
            Next j
        Next i

        '要正確設定背景色才有作用
        page.Layers.Item(LAYER_KEY).Background = True
        page.Layers.Item(LAYER_KEY).Enabled = False
    End Sub
    ''' <summary>
    ''' A Nothing page is ignored; otherwise every layer's shapes and the layer itself are removed
    ''' and the page is disposed, so it must not be used afterwards.
    ''' </summary>
    Public Sub RemoveAll(ByVal sdoPage As SdoPage)
        If sdoPage Is Nothing Then Return

        ' Walking backwards keeps indices valid while RemoveAt shrinks the collection.
        For i As Integer = sdoPage.Layers.Count - 1 To 0 Step -1
            Dim layer As SdoLayer = sdoPage.Layers.ItemAt(i)
            sdoPage.Shapes.RemoveAll(layer.Key)
            sdoPage.Layers.RemoveAt(i)
        Next i
        sdoPage.Dispose()
    End Sub
    ''' <summary>
    ''' Returns True and shows a warning when the region leaves X -10 to BlockCountX*200+10 or Y 0
    ''' to BlockCountY*200; with BlockCountX=3 the right limit is 610.
    ''' </summary>
    Private Function CheckPosition(rect As SdoRectRegion) As Boolean
        Dim x1 As Double = -10
        Dim x2 As Double = 0
        Dim y1 As Double = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountX * 200
        y1 += 10
        Dim y2 As Double = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountY * 200
        Dim isError = False

        ' Select Case True stops at the first failing edge, so at most one message is shown.
        Select Case True
            Case rect.X1 < x1
                isError = True
            Case rect.X2 > y1
                isError = True
            Case rect.Y2 > y2
                isError = True
            Case rect.Y1 < x2
                isError = True
        End Select

        If isError Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return isError
    End Function

    ''' <summary>
    ''' Returns True when the shape, shifted by moveX and moveY, must be rejected; the shape itself
    ''' is not moved, only a copy of its region is tested.
    ''' </summary>
    Private Function CheckPositionAndAdjustBlockSize(ByVal shape As SdoShape, Optional ByVal moveX As Double = 0, Optional ByVal moveY As Double = 0) As Boolean
        Dim rect As New SdoRectRegion(shape.RectRegion)
        rect.X1 += moveX
        rect.X2 += moveX
        rect.Y1 += moveY
        rect.Y2 += moveY

        Dim x1 As Double = -10
        Dim y1 As Double = 0
        Dim x2 As Double = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountX * 200
        x2 += 10
        Dim y2 As Double = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountY * 200
        Dim addCountX As Integer = 0
        Dim addCountY As Integer = 0
        Dim addCountY1 As Integer = 0
        Dim addCountY2 As Integer = 0

        ' Each loop pushes its limit outward by one 200-unit block until the region fits, counting
        ' the blocks needed; with BlockCountX=3 and X2=850 the limit goes 610, 810, 1010, so two
        ' blocks are added.
        While (rect.X1 < x1)
            x1 = x1 - 200
            addCountY1 += 1
        End While

        While (rect.X2 > x2)
            x2 = x2 + 200
            addCountY2 += 1
        End While



        While (rect.Y1 < y1)
            y1 = y1 - 200
            addCountY += 1
        End While

        While (rect.Y2 > y2)
            y2 = y2 + 200
            addCountX += 1
        End While

        ' Overflow on the left or beyond the Y2 limit is rejected outright, even if growth is also
        ' needed on another side.
        If addCountY1 > 0 OrElse addCountX > 0 Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return True
        ElseIf addCountY2 > 0 OrElse addCountY > 0 Then
            Dim blockCountX As Integer = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountX + addCountY2
            Dim blockCountY As Integer = Me._instDiaglam.ActiveInstrumentDiagram.BlockCountY + addCountY

            ' If the block-size control refuses the new counts, the shape is rejected and nothing
            ' changes.
            If (Not Me._instDiaglam.SetBlockSizeNumericControl(blockCountX, blockCountY, True)) Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If

            'move shape if Y1<0
            If addCountY > 0 Then Me._instDiaglam.MoveShapeForAddBlockCountY(addCountY)
            ' The counts are stored only after the control accepted them and shapes were shifted
            ' for new blocks below Y 0.
            Me._instDiaglam.ActiveInstrumentDiagram.BlockCountX = blockCountX
            Me._instDiaglam.ActiveInstrumentDiagram.BlockCountY = blockCountY

            ' The grid is redrawn at the new size and the view refitted.
            RefreshSdoGrid(Me._sdoActivePage, Me._instDiaglam.ActiveInstrumentDiagram.BlockCountX, Me._instDiaglam.ActiveInstrumentDiagram.BlockCountY)
            Me._sdoActivePage.ZoomAll()
        End If

        Return False
    End Function

    ''' <summary>
    ''' A Nothing owner gives a default point; otherwise the point is the pin moved half the height
    ''' toward smaller Y, so pin (100,300) with height 40 gives (100,280).
    ''' </summary>
    Public Function getCommentPin(ByVal ownerShape As SdoShape) As SdoPoint
        If (ownerShape Is Nothing) Then
            Return New SdoPoint
        End If

        Return New SdoPoint(ownerShape.Pin.X, ownerShape.Pin.Y - ownerShape.Height / 2)
    End Function
    ''' <summary>
    ''' TextColor is assigned twice; the later assignment wins, so textColor is the colour used.
    ''' </summary>
    Private Function addText(p As SdoPoint, text As String, textColor As Drawing.Color, pinType As SdoShapePinTypes, layer As InstDiagramConst.LayerKeys) As SdoTextShape
        Dim newShp = _sdoActivePage.Shapes.AddText(p, text, layer)
        newShp.PinType = pinType
        newShp.TextHAligin = SdoTextHAlignTypes.中央揃え
        newShp.TextFontName = "Arial"
        newShp.TextFontHeight = 20
        newShp.TextColor = Color.Black
        newShp.TextFontStyle = Drawing.FontStyle.Regular
        newShp.TextColor = textColor
        newShp.ZOrder(1)
        newShp.Refresh()

        ' The text is registered with the diagram only when one is active; the page is redrawn in
        ' both cases.
        If (Not Me._instDiaglam.ActiveInstrumentDiagram Is Nothing) Then
            Me._instDiaglam.ActiveInstrumentDiagram.Texts.Add(newShp)
        End If

        _sdoActivePage.Draw()

        Return newShp
    End Function

    ''' <summary>
    ''' Returns False for anything other than a multi-controller on layer 30, leaving the paste to
    ''' other handling; returns True once this handler has dealt with it, setting e.Cancel when the
    ''' position is rejected.
    ''' </summary>
    Private Function ShapePasting_CCtrlr(e As SdoCancelShapesEventArgs) As Boolean
        Dim selectedShape As SdoShape = e.ShapeList.First
        If (selectedShape Is Nothing) Then Return False
        If (selectedShape.Tag Is Nothing) Then Return False
        If (Me._instDiaglam.ActiveInstrumentDiagram Is Nothing) Then Return False
        If (selectedShape.LayerKey <> 30) Then Return False
        If (GetObjectType(selectedShape.Tag) <> ObjectTypeKeys.マルチコントローラ) Then Return False

        ' Holding Ctrl skips snapping; otherwise each axis subtracts its offset from the value
        ' GetBlockPinPos returns, so the pin lands on that value.
        If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
            'X
            Dim blockPinPos As Double = GetBlockPinPos(selectedShape.Pin.X)
            Dim chkPinPosX As Double = selectedShape.Pin.X - blockPinPos
            'Y
            blockPinPos = GetBlockPinPos(selectedShape.Pin.Y)
            Dim chkPinPosY As Double = selectedShape.Pin.Y - blockPinPos
            selectedShape.Pin = New SdoPoint(selectedShape.Pin.X - chkPinPosX, selectedShape.Pin.Y - chkPinPosY)
        End If
        selectedShape.Refresh()

        If (Me.CheckPositionAndAdjustBlockSize(selectedShape)) Then
            e.Cancel = True
            Return True
        End If

        ' A caption is created only for a non-empty model number.
        Dim controllerName As String = DirectCast(selectedShape.Tag, FixedCentralController).ModelNumber
        If (controllerName <> "") Then
            Dim tnp = getCommentPin(selectedShape)
            Dim addedText As SdoShape = addText(tnp, controllerName, Color.Black, SdoShapePinTypes.RightTop, InstDiagramConst.LayerKeys.Controller)
            ' After creation the caption is moved a further half of its own height toward smaller
            ' Y.
            addedText.Pin = New SdoPoint(tnp.X, tnp.Y - addedText.Height / 2)
            addedText.Refresh()
            ' The Tag links the caption to its controller; adding it to the drag set and the paste
            ' list makes it travel with the controller.
            addedText.Tag = selectedShape
            Me._activeDragShapes.Add(addedText)
            AddUniqueCollection(e.ShapeList, addedText)

            Dim newCtrlComment As New InstDiagComment
            newCtrlComment.OwnerShape = selectedShape
            ' The local is replaced by AddUniqueCollection's result; when that is Nothing, no
            ' caption is linked.
            newCtrlComment = AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.CtrlComments, newCtrlComment)
            If (newCtrlComment IsNot Nothing) Then
                ' Because an active diagram was required above, addText has just appended the
                ' caption to Texts, so Last is that caption.
                Dim lastText = _instDiaglam.ActiveInstrumentDiagram.Texts.Last
                If (lastText IsNot Nothing) Then
                    If (newCtrlComment.CommentShapes Is Nothing) Then
                        newCtrlComment.CommentShapes = New List(Of SdoTextShape)
                    End If
                    AddUniqueCollection(newCtrlComment.CommentShapes, lastText)
                End If
            End If
        End If

        Return True
    End Function

End Class
#End Region
