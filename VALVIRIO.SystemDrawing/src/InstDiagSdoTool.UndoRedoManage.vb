' Keeps the instrument diagram's records in step with the drawing page across undo and redo.
' DoUndo and DoRedo switch the page to selection mode, run the page's own Undo or Redo, and then
' call NormalizationShapes. NormalizationShapes first runs RemoveGhostCollection to drop
' controller, comment, text, system and legend records whose shapes are no longer on the page,
' then records the top-level shapes that no diagram collection holds. Both DoUndo and DoRedo set
' an undo-processing flag for their whole run, and AppendDeleteBuffer adds nothing while its undo
' or redo checks are on. Initialize needs the page and undo buffers to exist; it sets the undo
' depth and the button states.
Imports Belnedex.DrawingObjects

Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class InstDiagSdoTool

    Partial Public Class UndoRedoManage

        ''' <summary> 重複利用 </summary>
        Private Structure ShapeKeyTagKey
            ''' <summary>
            ''' An immutable pair of a shape key and a tag key, set only through the constructor.
            ''' </summary>
            Private _shapeKey As Integer
            Private _tagKey As Integer

            Public ReadOnly Property ShapeKey As Integer
                Get
                    Return _shapeKey
                End Get
            End Property

            Public ReadOnly Property TagKey As Integer
                Get
                    Return _tagKey
                End Get
            End Property

            ''' <summary>
            ''' val1 becomes the shape key and val2 the tag key.
            ''' </summary>
            Public Sub New(val1 As Integer, val2 As Integer)
                Me._shapeKey = val1
                Me._tagKey = val2
            End Sub

        End Structure

        ''' <summary>
        ''' Prunes every record list against the page. It keeps only records whose shape is among
        ''' the page's image, text and group shapes, and clears or drops comment texts that no
        ''' longer sit by their owner.
        ''' </summary>
        Public Sub RemoveGhostCollection()

            ' Despite its name, this list collects the image, text and group shapes still on the
            ' page; every later check in this method is a lookup against it.
            Dim deletedShapes = New List(Of SdoShape)

            ' 元に戻す際に消せなかったコントローラを取得
            Dim ctrlShapes = MySdoPage.Shapes.
                Where(Function(row) row.ShapeType = SdoShapeTypes.イメージ OrElse
                        row.ShapeType = SdoShapeTypes.テキスト OrElse
                        row.ShapeType = SdoShapeTypes.グループ)
            If ctrlShapes.Any Then

                deletedShapes.AddRange(ctrlShapes.ToList)

            End If

            'コントローラをリストから削除する
            Dim deleteCtrls As New List(Of CtrlItem)
            ' Controllers are collected first and removed in a second loop, because removing from
            ' MyControllers while enumerating it would throw.
            If MyControllers IsNot Nothing Then

                For Each ctrlitem In MyControllers

                    If IsExistShapes(deletedShapes, ctrlitem.Shape) = False Then
                        deleteCtrls.Add(ctrlitem)
                    End If

                Next

                For Each ctrl In deleteCtrls

                    If MyControllers.Contains(ctrl) = True Then
                        MyControllers.Remove(ctrl)
                    End If

                Next

            End If

            ' コメント
            For Each comcol In MyCtrlComments
                ' A comment text survives only if it is still on the page, its tag resolves to
                ' this owner's key, and it lies within 100 units of the owner's pin. For example,
                ' a distance of 80 keeps it, while 150 clears its Tag and drops it from the list.
                If comcol.CommentShapes IsNot Nothing Then
                    Dim invaildComs As New List(Of SdoTextShape)
                    For Each sdotext In comcol.CommentShapes

                        If deletedShapes.Where(Function(row) row.Key = sdotext.Key AndAlso
                                              MyInstDiagSdoTool.GetImgKeyFromTxShpTag(row) = comcol.OwnerShape.Key).Any = True Then

                            Dim linelen = SdoTools.GetPointDistance(comcol.OwnerShape.Pin, sdotext.Pin)

                            If Math.Abs(linelen) < 100.0# Then

                                invaildComs.Add(sdotext)
                            Else
                                sdotext.Tag = Nothing
                            End If

                        End If
                    Next

                    ' The list is rebuilt from the survivors, so a text that is no longer on the
                    ' page or whose tag points to another owner is removed silently, without its
                    ' Tag being cleared.
                    comcol.CommentShapes.Clear()
                    If invaildComs.Any = True Then
                        comcol.CommentShapes.AddRange(invaildComs)
                    End If
                End If
            Next
            ' Runs after all comment lists are pruned, so it sees only the surviving texts.
            MyInstDiagSdoTool.TreatInstDiagComments(MyCtrlComments)

            'テキスト
            Dim delTexts = New List(Of SdoTextShape)
            Dim hitTexts = New List(Of SdoTextShape)
            ' A text is kept if its key is on the page and that page shape's Tag is Nothing or a
            ' WireKinds value. Texts tagged with anything else, such as an owner shape, are not
            ' kept here, because those belong to comments.
            For Each txt In MyTexts

                If deletedShapes.Where(Function(row) row.Key = txt.Key AndAlso
                                       (row.Tag Is Nothing OrElse
                                       (row.Tag IsNot Nothing AndAlso TypeOf row.Tag Is GlobalModule.WireKinds))).Any = True Then
                    hitTexts.Add(txt)
                Else
                    delTexts.Add(txt)
                End If
            Next
            MyTexts.Clear()
            MyTexts.AddRange(hitTexts)

            'システム項目
            Dim deleteSysItems As New List(Of SysItem)

            ' System items are matched by their stored GroupShapeKey. An item is dropped when no
            ' image, text or group shape on the page carries that key.
            If MySysItems IsNot Nothing Then
                For Each sysRcd In MySysItems

                    If deletedShapes.Where(Function(rcd) rcd.Key = sysRcd.GroupShapeKey).Any = False Then
                        deleteSysItems.Add(sysRcd)
                    End If
                Next

                For Each removerec In deleteSysItems

                    MySysItems.Remove(removerec)

                Next
            End If

            '凡例項目
            Dim deleteLegends As New List(Of LegendItem)

            ' Legends are matched by the key of their group shape, in the same two-pass way as the
            ' controllers.
            If MyLegends IsNot Nothing Then
                For Each legendRcd In MyLegends

                    If deletedShapes.Where(Function(rcd) rcd.Key = legendRcd.GroupShape.Key).Any = False Then
                        deleteLegends.Add(legendRcd)
                    End If
                Next

                For Each removerec In deleteLegends

                    MyLegends.Remove(removerec)

                Next
            End If

        End Sub


        ''' <summary>
        ''' データとPAGEに残った図形のSYNC: records of shapes gone from the page are dropped (RemoveGhostCollection), and
        ''' the shapes an undo or redo put back (new instances under their old keys, which no record holds) are recorded
        ''' again as they were added: wires by their kind, drawn shapes, texts (a comment's text with its owner), pictures,
        ''' systems and legends.
        ''' </summary>
        Public Sub NormalizationShapes()
            ' Pruning must come first so that the set below reflects only records that still point
            ' at page shapes.
            RemoveGhostCollection()
            Dim dia = MyInstrumentDiagram
            If dia Is Nothing Then Return
            ' A set of every shape object the diagram currently records, across wires,
            ' decorations, user shapes, texts and images. A put-back shape is a new object, so the
            ' set does not find it even when its key is reused.
            Dim recorded As New HashSet(Of SdoShape)(dia.Rs485Shapes.Concat(dia.UhShapes).Concat(dia.UVShapes).Concat(dia.ABShapes).Concat(dia.PipeShapes).
                Concat(dia.UVDecoShapes).Concat(dia.ABDecoShapes).Concat(dia.UHDecoShapes).Concat(dia.UserDecoShapes).Cast(Of SdoShape).
                Concat(dia.Lines).Concat(dia.Curves).Concat(dia.Squares).Concat(dia.Circles).Concat(dia.Rounds).Concat(dia.Texts).Concat(dia.Images))
            ' Only top-level shapes are considered (ParentShapeKey -1); legend children are
            ' gathered later through their group. The branches are tested in order, so a wire tag
            ' wins over text, and text wins over layer.
            For Each shape In MySdoPage.Shapes.Where(Function(row) row.ParentShapeKey = -1 AndAlso Not recorded.Contains(row)).ToList
                If TypeOf shape Is SdoPolylineShape AndAlso TypeOf shape.Tag Is GlobalModule.WireKinds Then
                    Select Case CType(shape.Tag, GlobalModule.WireKinds)
                        Case GlobalModule.WireKinds.RS485 : MyRs485Shapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.Uh, GlobalModule.WireKinds.UhU3U4, GlobalModule.WireKinds.U3U4, GlobalModule.WireKinds.UhMain, GlobalModule.WireKinds.UhBranch : MyUhShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.Uv, GlobalModule.WireKinds.UvU1U2, GlobalModule.WireKinds.U1U2, GlobalModule.WireKinds.UvMain, GlobalModule.WireKinds.UvBranch : MyUVShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.AB : MyABShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.Pipe : MyPipeShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.UvDeco : MyUvDecoShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.AbDeco : MyABDecoShapes.Add(CType(shape, SdoPolylineShape))
                        Case GlobalModule.WireKinds.UhDeco : MyUhDecoShapes.Add(CType(shape, SdoPolylineShape))
                        ' User decoration lines go straight into the diagram's collection, not
                        ' through a My field.
                        Case GlobalModule.WireKinds.UserDecoLine : dia.UserDecoShapes.Add(CType(shape, SdoPolylineShape))
                    End Select
                ElseIf TypeOf shape Is SdoTextShape Then
                    MyTexts.Add(CType(shape, SdoTextShape))
                    Dim ownerKey = MyInstDiagSdoTool.GetImgKeyFromTxShpTag(shape)
                    ' The owner key is read from the text's tag and looked up on the page. A key
                    ' of -1 or lower, or a key not on the page, leaves the text as a plain text.
                    Dim owner = If(ownerKey > -1 AndAlso MySdoPage.Shapes.Contains(ownerKey), MySdoPage.Shapes(ownerKey), Nothing)
                    If owner IsNot Nothing Then
                        ' The tag is replaced with the owner shape object, so later
                        ' GetImgKeyFromTxShpTag calls resolve to this page instance.
                        shape.Tag = owner
                        Dim comment = MyCtrlComments.FirstOrDefault(Function(row) row.OwnerShape.Key = owner.Key)
                        If comment Is Nothing Then
                            comment = New InstDiagComment With {.OwnerShape = owner, .CommentShapes = New List(Of SdoTextShape)}
                            MyCtrlComments.Add(comment)
                        End If
                        ' An existing comment may still hold an old owner object under the same
                        ' key, so it is repointed to the current one.
                        comment.OwnerShape = owner
                        comment.CommentShapes.Add(CType(shape, SdoTextShape))
                    End If
                ElseIf shape.LayerKey = InstDiagramConst.LayerKeys.UserShape Then
                    ' A user-drawn shape is passed to AddUniqueCollection for each of the line,
                    ' curve, square, circle and round collections.
                    MyInstDiagSdoTool.AddUniqueCollection(MyLineShapes, shape)
                    MyInstDiagSdoTool.AddUniqueCollection(dia.Curves, shape)
                    MyInstDiagSdoTool.AddUniqueCollection(dia.Squares, shape)
                    MyInstDiagSdoTool.AddUniqueCollection(dia.Circles, shape)
                    MyInstDiagSdoTool.AddUniqueCollection(dia.Rounds, shape)
                ElseIf shape.LayerKey = InstDiagramConst.LayerKeys.Image Then
                    MyInstDiagSdoTool.AddUniqueCollection(dia.Images, shape)
                    ' A picture of the diagram's storage joins its image item again, as its paste did.
                    If TypeOf shape.Tag Is String AndAlso CStr(shape.Tag).Contains(MyInstDiagSdoTool.doc.InstDiaglams.ImageTemporary.FullPath) Then dia.AddImageItem(shape, IO.Path.GetFileName(CStr(shape.Tag)))
                ElseIf TypeOf shape.Tag Is SysItem AndAlso Not MySysItems.Any(Function(row) row.GroupShapeKey = shape.Key) Then
                    CType(shape.Tag, SysItem).GroupShapeKey = shape.Key
                    MySysItems.Add(CType(shape.Tag, SysItem))
                ElseIf TypeOf shape.Tag Is LegendItem AndAlso TypeOf shape Is SdoGroupShape Then
                    ' The legend's group and child list are rebuilt from the page. The legend is
                    ' added only if MyLegends does not already contain that object.
                    Dim legend = CType(shape.Tag, LegendItem)
                    legend.GroupShape = CType(shape, SdoGroupShape)
                    legend.Shapes = MySdoPage.Shapes.Where(Function(row) row.ParentShapeKey = shape.Key).ToList
                    If Not MyLegends.Contains(legend) Then MyLegends.Add(legend)
                End If
            Next
        End Sub

        ''' <summary>
        ''' undoバッファを記録
        ''' </summary>
        ''' <param name="e"></param>
        ''' <param name="shape"></param>
        ''' <returns></returns>
        Public Function AppendDeleteBuffer(e As SdoCancelShapesEventArgs, shape As SdoShape) As Boolean
            ' Returns True only when a Delete entry was added to the event's undo buffer.
            Dim ret As Boolean = False

            ' 戻し中(Undo)なら何もしない
            If Me.IsUndoProcessing Then
                Return ret
            End If

            ' 戻し中(Redo)なら何もしない
            If Me.IsRedoProcessing Then
                Return ret
            End If

            'undoバッファに追加
            If IsExistShapes(MySdoPage.Shapes, shape) Then
                e.UndoBuffer.AddShape(SdoUndoActionTypes.Delete, shape.Key, False, False)
                ret = True
            End If

            Return ret
        End Function

        Public Function Initialize() As Boolean

            ' Returns False without changing anything if either the page or the undo buffers are
            ' missing.
            Dim ret As Boolean = False
            If MySdoPage Is Nothing Then
                Return ret

            End If

            If MyUndoBuffers Is Nothing Then
                Return ret

            End If

            ' Caps the undo history at PossibleCount before the buttons first read CanUndo and
            ' CanRedo.
            Me.MyUndoBuffers.MaxUndoCount = Me.PossibleCount
            RefreshUndoRedoBtn()

            ret = True
            Return ret

        End Function

        ''' <summary>
        ''' 元に戻す回数バッファと元に戻すボタンの表示を更新する
        ''' </summary>
        Public Sub RefreshUndoRedoBtn()

            With MySdoPage
                ' The buttons mirror the page's own history state and do not track their own
                ' count.
                Me.UndoButton.Enabled = .CanUndo
                Me.RedoButton.Enabled = .CanRedo
            End With


        End Sub

        ''' <summary>
        ''' undoを行う
        ''' </summary>
        ''' <returns></returns>
        Public Function DoUndo() As Boolean

            '現在のモード・カーソル状態を保持
            Dim actMode = Me.MySdoPage.ActionMode
            ' The mode and cursor saved here are restored in Finally, which also runs on the early
            ' returns below.
            Dim currentCursor = Cursor.Current
            ' This flag is set before anything else, so deletions raised while undoing are not
            ' added to the buffer.
            Me._isUndoProcessing = True

            ' Selection mode is forced so that an active drawing tool cannot act on shapes while
            ' they are being restored.
            Me.MySdoPage.ActionMode = SdoActionModes.選択
            Try
                Cursor.Current = Cursors.WaitCursor

                ' 選択クリア
                Me.MySdoPage.Selection.Clear()

                ' Undo実行
                If MySdoPage Is Nothing Then
                    Return False
                End If
                If Not (MySdoPage.CanUndo) Then
                    Return False
                End If

                Dim ret As Boolean = False
                Try
                    ' If Undo throws, the whole undo buffer is cleared and False is returned.
                    ' NormalizationShapes still runs afterwards, so the records match whatever the
                    ' page now holds.
                    MySdoPage.Undo()
                    ret = True
                Catch ex As Exception
                    '続行不能であればバッファをクリア
                    Me.MyUndoBuffers.Clear()
                End Try

                'データとPAGEに残った図形のSYNC
                NormalizationShapes()
                Return ret

            Finally
                ' 選択クリア
                Me.MySdoPage.Selection.Clear()

                ' Redraws once after the selection is cleared, on both the success and the
                ' early-return paths.
                Me.MySdoPage.Draw()

                'モードを戻す
                Me.MySdoPage.ActionMode = actMode
                Cursor.Current = currentCursor
                ' The flag is reset before the buttons are refreshed, so later deletions are
                ' recorded again.
                Me._isUndoProcessing = False

                ' Undo/Redoボタン状態更新
                Me.RefreshUndoRedoBtn()
            End Try
        End Function

        ''' <summary>
        ''' Mirrors DoUndo, using Redo and CanRedo. It sets the same undo-processing flag, and it
        ''' redraws only on the path that reaches NormalizationShapes, not in Finally.
        ''' </summary>
        Public Function DoRedo() As Boolean

            '現在のモード・カーソル状態を保持
            Dim actMode = Me.MySdoPage.ActionMode
            Dim currentCursor = Cursor.Current
            _isUndoProcessing = True

            Me.MySdoPage.ActionMode = SdoActionModes.選択
            Try
                Cursor.Current = Cursors.WaitCursor

                ' 選択クリア
                Me.MySdoPage.Selection.Clear()

                ' Redo実行
                If MySdoPage Is Nothing Then
                    Return False
                End If
                If Not (MySdoPage.CanRedo) Then
                    Return False
                End If

                Dim ret As Boolean = False
                Try
                    MySdoPage.Redo()
                    ret = True
                Catch ex As Exception
                    '続行不能であればバッファをクリア
                    Me.MyUndoBuffers.Clear()
                End Try

                ' Runs even after a failed Redo that cleared the buffer, so the records are
                ' rebuilt from the page as it stands.
                NormalizationShapes()
                Me.MySdoPage.Draw()
                Return ret
            Finally
                ' 選択クリア
                Me.MySdoPage.Selection.Clear()

                'モードを戻す
                Me.MySdoPage.ActionMode = actMode
                Cursor.Current = currentCursor
                _isUndoProcessing = False

                'Undo/Redoボタン状態更新
                RefreshUndoRedoBtn()
            End Try
        End Function

        ''' <summary>
        ''' Delegates to the owning tool, so every check in this class uses the same page-membership
        ''' rule.
        ''' </summary>
        Public Function IsExistShapes(shapes As IEnumerable(Of SdoShape), shape As SdoShape) As Boolean

            Return MyInstDiagSdoTool.IsExistShapes(shapes, shape)

        End Function

    End Class


End Class
