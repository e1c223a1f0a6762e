' Keeps the active instrument diagram's model collections in step with the shapes on the drawing
' page by handling its events. When shapes are deleted, each one is sorted by shape type and layer
' key and removed from the matching diagram collection: system items, legends, controllers and
' their comments, wire collections, texts or basic figures. Most are then recorded in the undo
' buffer and taken off the page, and the deleted event clears the selection, redraws and refreshes
' the undo/redo buttons. Moving shapes can snap them to a 200-unit grid and carries comment texts
' along with their owner. Mouse down and mouse up toggle AllowShapeDelete, and selecting a
' controller also selects its comment texts.
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports MultiLanguageUtility
Imports STDataServices
Imports VALVIRIO
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Imaging

Partial Public Class InstDiagSdoTool

#Region "Class : UndoRedoManage"


#End Region

#Region "Event Handlers"

#Region "SDP core"

    Private Sub SdoPage_ShapeDeleting(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) _
        Handles _sdoActivePage.ShapeDeleting

        ' An empty shape list cancels the deletion, so nothing is taken from the model or the undo
        ' buffer.
        If Not e.ShapeList.Any Then
            e.Cancel = True
            Return
        End If

        ' Puts every non-イメージ shape first and every イメージ shape last. Comment text shapes are
        ' therefore detached before the owner that clears its comments is processed. Union also
        ' drops duplicate entries.
        Dim shapes2Proc = e.ShapeList.Where(Function(row) row.ShapeType <> SdoShapeTypes.イメージ) _
                           .Union(e.ShapeList.Where(Function(row) row.ShapeType = SdoShapeTypes.イメージ))
        Dim instDiagram As InstrumentDiagram = Me._instDiaglam.ActiveInstrumentDiagram

        For Each shpDel As SdoShape In shapes2Proc
            Select Case shpDel.ShapeType

                Case SdoShapeTypes.グループ
                    Select Case shpDel.LayerKey
                        ' Layer 20 groups remove every SysItem whose GroupShapeKey matches the
                        ' group's key. The matches are collected first so SysItems is not changed
                        ' while it is being enumerated.
                        Case 20
                            Dim foundItems = New List(Of SysItem)
                            For Each rcd As SysItem In instDiagram.SysItems
                                If rcd.GroupShapeKey = shpDel.Key Then
                                    foundItems.Add(rcd)
                                End If
                            Next

                            For Each itm As SysItem In foundItems
                                instDiagram.SysItems.Remove(itm)
                            Next
                            ' Continue For skips the undo recording and page removal at the end of
                            ' the loop, so this handler neither buffers nor removes a layer 20 or
                            ' layer 80 group shape itself. Groups on any other layer fall through
                            ' to that common step.
                            Continue For

                        ' Works like the layer 20 branch, but matches legend items by the key of
                        ' their GroupShape.
                        Case 80
                            Dim foundItems = New List(Of LegendItem)
                            For Each rcd As LegendItem In instDiagram.Legends
                                If rcd.GroupShape.Key = shpDel.Key Then
                                    foundItems.Add(rcd)
                                End If
                            Next

                            For Each itm As LegendItem In foundItems
                                instDiagram.Legends.Remove(itm)
                            Next
                            Continue For
                    End Select

                Case SdoShapeTypes.イメージ
                    ' On layer 30, an イメージ shape takes its comments, their text shapes and its
                    ' controllers with it. On any other layer it only leaves Images.
                    If shpDel.LayerKey = 30 Then
                        Dim delComments As New List(Of InstDiagComment)
                        Dim foundComments = instDiagram.CtrlComments.Where(Function(cmt) cmt.OwnerShape Is shpDel)
                        If foundComments.Any Then
                            delComments.AddRange(foundComments.ToList)
                        End If

                        For Each cmt As InstDiagComment In delComments
                            ' Iterates over a copy of CommentShapes, because the list is cleared
                            ' once every text has been handled.
                            Dim delText As New List(Of SdoTextShape)(cmt.CommentShapes)
                            For Each txSdo As SdoTextShape In delText
                                ' Points the text back at its deleted owner, the same link that
                                ' the テキスト branch keeps for undo.
                                txSdo.Tag = shpDel
                                If e.UndoBuffer Is Nothing = False Then
                                    ' A text that is already in the undo buffer is skipped
                                    ' entirely, so it is recorded only once and is not removed
                                    ' from the page here.
                                    If e.UndoBuffer.Where(Function(ubf) ubf Is txSdo).Any = True Then Continue For
                                    e.UndoBuffer.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Delete,
                                                          txSdo.Key, False, False)
                                End If
                                SafelyRemoveCollection(_sdoActivePage.Shapes, txSdo)
                            Next
                            cmt.CommentShapes.Clear()

                            If instDiagram.CtrlComments.Contains(cmt) = True Then instDiagram.CtrlComments.
                                Remove(cmt)
                        Next

                        ' The matching controllers are materialized first, because Controllers is
                        ' modified inside the loop.
                        Dim delControllers As New List(Of CtrlItem)(instDiagram.Controllers.Where(Function(ctrl) ctrl.Shape Is shpDel))
                        For Each delCtrl As CtrlItem In delControllers
                            If instDiagram.Controllers.Contains(delCtrl) = True Then
                                instDiagram.Controllers.Remove(delCtrl)
                            End If
                        Next
                    Else
                        SafelyRemoveCollection(instDiagram.Images, shpDel)
                    End If

                Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                    Dim isProcessLine As Boolean = False
                    ' A polyline counts as a wire when it is on layer 40 or its Tag is a WireKinds
                    ' value. Any other polyline only gets the common undo and page removal.
                    If shpDel.LayerKey = 40 Then
                        isProcessLine = True
                    ElseIf shpDel.Tag IsNot Nothing Then
                        If TypeOf shpDel.Tag Is WireKinds Then isProcessLine = True
                    End If

                    If isProcessLine = False Then Exit Select

                    Dim shp As SdoPolylineShape = CType(shpDel, SdoPolylineShape)
                    ' A layer 40 polyline with no Tag cannot be mapped to a wire collection, so it
                    ' leaves the Select here.
                    If shpDel.Tag Is Nothing Then Exit Select
                    Dim wk As WireKinds = CType(shpDel.Tag, WireKinds)

                    ' Main and Branch variants share the collection of their base kind; for
                    ' example, UvBranch leaves UVShapes. Kinds not listed here touch no
                    ' collection.
                    Select Case wk
                        Case WireKinds.Rs485
                            SafelyRemoveCollection(instDiagram.Rs485Shapes, shp)
                        Case WireKinds.Uh, WireKinds.UhMain, WireKinds.UhBranch
                            SafelyRemoveCollection(instDiagram.UhShapes, shp)
                        Case WireKinds.Uv, WireKinds.UvMain, WireKinds.UvBranch
                            SafelyRemoveCollection(instDiagram.UVShapes, shp)
                        Case WireKinds.Ab
                            SafelyRemoveCollection(instDiagram.AbShapes, shp)
                        Case WireKinds.LightPipe
                            SafelyRemoveCollection(instDiagram.PipeShapes, shp)
                        Case WireKinds.UvDeco
                            SafelyRemoveCollection(instDiagram.UVDecoShapes, shp)
                        Case WireKinds.AbDeco
                            SafelyRemoveCollection(instDiagram.AbDecoShapes, shp)
                        Case WireKinds.UhDeco
                            SafelyRemoveCollection(instDiagram.UHDecoShapes, shp)
                        Case WireKinds.UserDecoLine
                            SafelyRemoveCollection(instDiagram.UserDecoShapes, shp)
                    End Select

                Case SdoShapeTypes.テキスト
                    Dim txtShp As SdoTextShape = CType(shpDel, SdoTextShape)
                    SafelyRemoveCollection(instDiagram.Texts, txtShp)

                    Dim obsoleteComments As New List(Of InstDiagComment)
                    For Each cmt As InstDiagComment In instDiagram.CtrlComments
                        Dim sdoTexts = cmt.CommentShapes
                        If (sdoTexts.Where(Function(row As SdoTextShape) row Is txtShp).Any) Then
                            obsoleteComments.Add(cmt)
                        End If
                    Next

                    For Each cmt As InstDiagComment In obsoleteComments
                        ' When this text is the comment's only text, the whole comment is dropped.
                        ' Otherwise only this text leaves it. Exit For means only the first
                        ' matching comment is handled.
                        If (cmt.CommentShapes.Count <= 1) Then
                            instDiagram.CtrlComments.Remove(cmt)
                        Else
                            SafelyRemoveCollection(cmt.CommentShapes, txtShp)
                        End If

                        txtShp.Tag = cmt.OwnerShape 'retrieve back owner shape info, then, undo delete will re-link again
                        Exit For
                    Next

                Case Else

                    ' Only layer 50 figures have diagram collections. For example, a 円 on layer 50
                    ' leaves Circles, while one on another layer is only buffered and removed from
                    ' the page.
                    If shpDel.LayerKey = 50 Then
                        Select Case shpDel.ShapeType
                            Case SdoShapeTypes.線分
                                SafelyRemoveCollection(instDiagram.Lines, shpDel)
                            Case SdoShapeTypes.円弧
                                SafelyRemoveCollection(instDiagram.Curves, shpDel)
                            Case SdoShapeTypes.長方形
                                SafelyRemoveCollection(instDiagram.Squares, shpDel)
                            Case SdoShapeTypes.円
                                SafelyRemoveCollection(instDiagram.Circles, shpDel)
                            Case SdoShapeTypes.楕円
                                SafelyRemoveCollection(instDiagram.Rounds, shpDel)
                        End Select
                    End If
            End Select

            ' The shape is appended to the undo buffer before it leaves the page, for every shape
            ' that was not skipped by Continue For.
            UndoRedoManager.AppendDeleteBuffer(e, shpDel)
            SafelyRemoveCollection(_sdoActivePage.Shapes, shpDel)
        Next
    End Sub

    Private Sub SdoPage_ShapeDeleted(ByVal sender As System.Object, ByVal e As SdoShapesEventArgs) _
        Handles _sdoActivePage.ShapeDeleted
        ' The selection is cleared first so that no deleted shape stays selected during the
        ' refresh and redraw.
        Me._sdoActivePage.Selection.Clear()
        Me._sdoActivePage.Shapes.RefreshAll()
        Me._sdoActivePage.Draw()
        Me.AfterEditProcedure(False)

        '' undo and redo button 
        Me._undoRedoManager.RefreshUndoRedoBtn()
    End Sub


    Private Sub _sdoActivePage_MouseMove(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoMouseEventArgs) _
        Handles _sdoActivePage.MouseMove
    End Sub


    Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles _sdoActivePage.MouseDown
        ' Paired with MouseUp, which turns deletion back on once the button is released.
        _sdoActivePage.AllowShapeDelete = False

        '==> To avoid the program be crash when deleting a shape
    End Sub

    Private Sub _sdoActivePage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles _sdoActivePage.MouseUp
        ' The undo/redo buttons are refreshed here because a drag that just ended may have added
        ' undo entries.
        _sdoActivePage.AllowShapeDelete = True

        '' undo and redo button 
        Me._undoRedoManager.RefreshUndoRedoBtn()
    End Sub

    Private Sub _sdoActivePage_ShapeMoved(ByVal sender As Object, ByVal e As SdoShapesEventArgs) _
        Handles _sdoActivePage.ShapeMoved
    End Sub

    Private Sub _sdoActivePage_ShapeMoving(ByVal sender As Object, ByVal e As SdoOffsetCancelShapesEventArgs) _
        Handles _sdoActivePage.ShapeMoving
        ' adjust, shpPos and delta hold the grid-snap state that the later passes apply to every
        ' moved shape.
        Dim adjust = False
        Dim shpPos As New SdoPoint
        Dim delta As New SdoPoint
        '--- reset position of shapes moved
        For Each shp As SdoShape In e.ShapeList
            ' A true result from the zero-offset position check cancels the whole move, not just
            ' this shape.
            If CheckPositionAndAdjustBlockSize(shp, 0, 0) Then
                e.Cancel = True
                Return
            End If

            ' Holding Ctrl turns snapping off. Otherwise the reference point is the pin of an イメージ
            ' whose ShapeTagItem is InstDiagSdoIdfKey20, or the first function point of a SysItem
            ' group.
            If Not adjust AndAlso (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                Select Case shp.ShapeType
                    Case SdoShapeTypes.イメージ
                        If TypeOf shp.Tag Is ShapeTagItem Then
                            If CType(shp.Tag, ShapeTagItem).ItemType = ObjectTypeKeys.InstDiagSdoIdfKey20 Then
                                adjust = True
                                shpPos = shp.Pin
                            End If
                        End If
                    Case SdoShapeTypes.グループ
                        If TypeOf shp.Tag Is SysItem Then
                            If shp.FunctionPoints.Any Then
                                adjust = True
                                shpPos = shp.FunctionPoints.First.Location
                            End If
                        End If
                End Select

            End If
        Next
        If adjust Then
            ' delta is the offset from the centre of the 200-unit cell that holds the reference
            ' point. Example: for X = 537, Round gives 537, 537 \ 200 = 2 and 2*200+100 = 500, so
            ' delta.X = 37. For Y = 1234.6, Round gives 1235, \ 200 gives 6 and the centre is
            ' 1300, so delta.Y = -65.4.
            delta = New SdoPoint(shpPos.X - ((Math.Round(shpPos.X) \ 200) * 200 + 100),
                                 shpPos.Y - ((Math.Round(shpPos.Y) \ 200) * 200 + 100))
            ' shpPos is the first qualifying shape's: the loop above sets it only once.
        End If
        '------- Adjust moving for comment ------------
        Dim comments = New List(Of InstDiagComment)
        For Each shp As SdoShape In e.ShapeList
            Select Case shp.ShapeType

                Case SdoShapeTypes.テキスト
                    Dim txt2BeSet As SdoImageShape = Nothing
                    ' A text linked to an image that is not part of this move has its comment tag
                    ' cleared, so a comment dragged alone loses its owner link.
                    If GetImgKeyFromTxShpTag(shp, txt2BeSet) > -1 Then
                        If Not Me.IsExistShapes(e.ShapeList, txt2BeSet) Then
                            Dim conditionTxShp As SdoTextShape = TryCast(shp, SdoTextShape)
                            ClearCommentTag(conditionTxShp)
                        End If
                    End If

                Case SdoShapeTypes.イメージ
                    ' For an InstDiagSdoIdfKey20 image, its comments are first passed to
                    ' TreatInstDiagComments. Then every comment text must pass the position check,
                    ' or the whole move is cancelled.
                    If GetObjectType(shp.Tag) = ObjectTypeKeys.InstDiagSdoIdfKey20 Then
                        Dim foundComments As New List(Of InstDiagComment)
                        foundComments.AddRange(_instDiaglam.ActiveInstrumentDiagram.CtrlComments.Where(Function(
                                                                                                           cmt) cmt.OwnerShape _
                                                                                                               Is shp))
                        TreatInstDiagComments(foundComments)

                        For Each cmt As InstDiagComment In _instDiaglam.ActiveInstrumentDiagram.CtrlComments.Where _
                            (Function(c) c.OwnerShape Is shp)
                            For Each txt As SdoTextShape In cmt.CommentShapes
                                If CheckPositionAndAdjustBlockSize(txt, 0, 0) Then
                                    e.Cancel = True
                                    Return
                                End If
                            Next
                            comments.Add(cmt)
                        Next
                    End If
            End Select
        Next

        '--- reset position of shapes moved continuously
        For Each shp As SdoShape In e.ShapeList
            ' All moved shapes are shifted by the same delta, so their layout relative to each
            ' other is kept while the reference point lands on a cell centre.
            If adjust Then
                shp.Pin = New SdoPoint(shp.Pin.X - delta.X, shp.Pin.Y - delta.Y)
                shp.Refresh()
            End If
        Next
        ' Comment texts are re-pinned against their owner's comment pin. Example: pin (400,300)
        ' and a text 20 high give the text pin (400,290).
        For Each cmt As InstDiagComment In comments
            Dim shpSdi = e.ShapeList.Where(Function(shp) shp Is cmt.OwnerShape).FirstOrDefault
            If shpSdi IsNot Nothing Then
                Dim pin = getCommentPin(shpSdi)
                For Each textShp As SdoTextShape In cmt.CommentShapes
                    Dim np = New SdoPoint(pin.X, pin.Y - textShp.Height / 2)
                    textShp.Pin = np
                    textShp.Refresh()
                    If e.UndoBuffer Is Nothing = False Then
                        ' The texts are added to ShapeList only after the snap pass, so delta is
                        ' never applied to them. They are recorded as Edit undo entries only when
                        ' an undo buffer exists.
                        e.ShapeList.Add(textShp)
                        e.UndoBuffer.AddShape(SdoUndoActionTypes.Edit, textShp.Key, False, False)
                    End If
                Next
            End If
        Next
        ' The model is updated with AfterEditProcedure before the page is redrawn.
        AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    Private Sub _sdoActivePage_ShapeEditHandleMoving(ByVal sender As Object,
                                                     ByVal e As SdoCancelShapeEditHandleEventArgs) _
        Handles _sdoActivePage.ShapeEditHandleMoving
        If CheckPositionAndAdjustBlockSize(e.Shape, 0, 0) Then
            e.Cancel = True
            Return
        End If
        ' A resize is refused only when both sides would fall below 10. For example, 8x8 is
        ' refused but 8x40 is allowed.
        If e.Shape.RectRegion.Width < 10 AndAlso e.Shape.RectRegion.Height < 10 Then
            e.Cancel = True
            Return
        End If
        AfterEditProcedure(False)
    End Sub


    Private Sub Shapes_ShapeAdded(ByVal Shape As Belnedex.DrawingObjects.SdoShape)
        ' The page is reached through the shape's OwnerCollection, so the redraw targets whichever
        ' page the shape was added to.
        Shape.OwnerCollection.Page.Draw()
    End Sub


    Private Sub ShapeSelectd(sender As Object, e As EventArgs) Handles _sdoActivePage.ShapeSelected
        Dim lstComments As New List(Of SdoShape)
        ' imgTexts is a lazy query, so it is evaluated again for each selected controller.
        Dim imgTexts = _sdoActivePage.Shapes.
            Where(Function(rcd) GetImgKeyFromTxShpTag(rcd, Nothing) > -1)
        For Each shp As SdoShape In _sdoActivePage.Shapes.Selection
            Select Case shp.ShapeType
                Case SdoShapeTypes.イメージ
                    Dim ctrlShp As SdoImageShape = TryCast(shp, SdoImageShape)
                    ' Only layer 30 イメージ shapes tagged with a FixedCentralController pull in their
                    ' comment texts. The texts are matched by the image key read from their Tag.
                    If shp.LayerKey = 30 AndAlso ctrlShp IsNot Nothing AndAlso
                        TypeOf ctrlShp.Tag Is FixedCentralController Then
                        Dim texts = imgTexts.Where(Function(txtShp) GetImgKeyFromTxShpTag(txtShp, Nothing) = ctrlShp.Key)
                        For Each txShp As SdoShape In texts
                            lstComments.Add(txShp)
                        Next
                    End If

            End Select
        Next

        ' The texts are selected after the loop so the selection is not changed while it is being
        ' enumerated.
        For Each shp As SdoShape In lstComments
            shp.Select()
        Next

        _sdoActivePage.Draw()
    End Sub

#End Region

#End Region
End Class
