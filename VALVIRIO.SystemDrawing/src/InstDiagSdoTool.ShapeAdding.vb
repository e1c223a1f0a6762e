' Handles shapes as they are added to the active instrument-diagram page, and keeps the diagram's
' comment records consistent. The ShapeAdding handler sends pastes to the system, legend and
' controller handlers first. It then rejects the addition if there is no active diagram, undo/redo
' is running, or a shape's position fails the check, and otherwise files each shape into the
' matching collection of the active diagram. Signal wires get their colour from SetAttrPolyLine
' and a label text placed by getTextPos, and those labels are appended to the event's shape list
' so they are added in the same operation. Other helpers detach comment shapes from
' InstDiagComment records, drop records left with no shapes, and link an untagged text to an
' instrument image on right-click.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class InstDiagSdoTool

	''' <summary>
	''' Clears the text shape's Tag, then collects every comment record in the active diagram whose
	''' CommentShapes contain a shape with the same Key. TreatInstDiagComments then processes those
	''' records and drops any left with no shapes.
	''' </summary>
	Public Sub ClearCommentTag(txtShape As SdoTextShape)
		txtShape.Tag = Nothing

		'計装ダイアグラム内のコメント検査
		Dim delDatas As New List(Of InstDiagComment)
		For Each rcd As InstDiagComment In _instDiaglam.ActiveInstrumentDiagram.CtrlComments
			If rcd.CommentShapes IsNot Nothing Then
				For Each shape As SdoShape In rcd.CommentShapes
					If shape.Key = txtShape.Key Then
						'コメント図形が共有されている場合

						'リストに加える
						delDatas.Add(rcd)
						' Leaving the inner loop at the first match means a record is added to
						' delDatas at most once, even if its shape list holds the key more than
						' once.
						Exit For
					End If
				Next
			End If
		Next

		'対象データを抽出、あれば処理する
		'不要計装パート除去処理
		TreatInstDiagComments(delDatas)
	End Sub

	''' <summary>
	''' 単一の不要なコメントデータの処理
	''' </summary>
	Private Sub TreatInstDiagComments(idComment As InstDiagComment)
		' Wraps one record in a list so the list overload does all the work; Nothing is ignored.
		If idComment IsNot Nothing Then
			Dim comments As New List(Of InstDiagComment)
			comments.Add(idComment)
			TreatInstDiagComments(comments)
		End If
	End Sub

	''' <summary>
	''' 不要なコメントデータの処理
	''' </summary>
	Public Sub TreatInstDiagComments(idComments As List(Of InstDiagComment))
		' A Nothing list does nothing; an empty list runs both loops zero times.
		If idComments IsNot Nothing Then
			Dim removeList As New List(Of InstDiagComment)

			For Each row As InstDiagComment In idComments
				'コメントがブロックから外された場合の処理
				TreatInstDiagComment(row)

				' TreatInstDiagComment runs first, so this test sees CommentShapes as that call
				' left it; both a Nothing list and an empty list mark the record for removal.
				If row.CommentShapes Is Nothing Then
					removeList.Add(row)
				ElseIf row.CommentShapes.Count = 0 Then
					removeList.Add(row)
				End If
			Next

			' Removal happens in a separate pass over removeList, so CtrlComments is never changed
			' while idComments is being enumerated, which matters when the caller passes
			' CtrlComments itself.
			For Each row As InstDiagComment In removeList
				'不要な部分をダイアグラムから取り除く
				If _instDiaglam.ActiveInstrumentDiagram.CtrlComments.Contains(row) Then
					_instDiaglam.ActiveInstrumentDiagram.CtrlComments.Remove(row)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' SDO　ポリラインシェイプに線色設定
	''' </summary>
	Private Function SetAttrPolyLine(shape As SdoShape, lineColor As Color) As SdoPolylineShape
		' Non-polyline shapes give Nothing, and the wire cases in ShapeAdding then skip that shape
		' with Continue For.
		Dim pLine As SdoPolylineShape = TryCast(shape, SdoPolylineShape)
		If pLine Is Nothing Then Return Nothing

		pLine.LineWidth = 1
		pLine.LineColor = lineColor
		pLine.LinePrintWidth.Items.Clear()
		' The line's Tag is set to the current WireKind, so each wire records the kind it was
		' drawn with.
		pLine.Tag = _instDiaglam.WireKind
		pLine.ZOrder(1)

		Return pLine
	End Function
    ''' <summary>
    ''' 強制的に３点目に文字を打ち直す。
    ''' </summary>
    ''' <param name="e">マウスイベント</param>
    Private Sub AgainCommentCombine(ByVal e As SdoMouseEventArgs)

        ' Only a right-click with exactly two selected shapes goes further.
        If e Is Nothing OrElse e.Button <> Windows.Forms.MouseButtons.Right Then
            Return
        End If
        Dim selections As SdoShapeSelection = Me._sdoActivePage.Selection
        If selections Is Nothing OrElse selections.Count <> 2 Then
            Return
        End If

        ' These are instrument images on the System layer.
        Dim Texts = From row As SdoShape In selections Where
                row.ShapeType = SdoShapeTypes.イメージ AndAlso
                    row.LayerKey = InstDiagramConst.LayerKeys.System AndAlso
                    row.Tag IsNot Nothing AndAlso
                    GlobalModule.GetObjectType(row.Tag) = ObjectTypeKeys.Instrument
        If Texts IsNot Nothing Then
            Dim isFind As Boolean = False
            ' For each selected instrument image, looks for a System-layer text in the selection
            ' whose Tag already references that image; finding one stops the relinking below.
            For Each text As SdoShape In Texts
                Dim ret = From row As SdoShape In selections Where
                row.ShapeType = SdoShapeTypes.テキスト AndAlso
                    row.LayerKey = InstDiagramConst.LayerKeys.System AndAlso
                    row.Tag Is text

                If ret.Any() Then
                    isFind = True
                    Exit For
                End If
            Next
            ' When no selected text already points to a selected image, every untagged
            ' System-layer text in the selection gets its Tag set to the image. For one image and
            ' one untagged text, the text becomes that image's label, which is the link
            ' GetImgKeyFromTxShpTag later reads back.
            If isFind = False Then
                Dim imgShapes = From row As SdoShape In selections Where
                row.ShapeType = SdoShapeTypes.テキスト AndAlso
                    row.LayerKey = InstDiagramConst.LayerKeys.System AndAlso
                    row.Tag Is Nothing
                If imgShapes IsNot Nothing Then
                    For Each text As SdoShape In Texts
                        For Each shape As SdoShape In imgShapes
                            shape.Tag = text

                        Next
                    Next
					_undoRedoManager.RemoveGhostCollection()
				End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Snaps a coordinate to the centre of a 200-unit band, mirrored about zero. The \ operator
    ''' rounds its operands to whole numbers and truncates toward zero, so 350 gives 1*200+100 =
    ''' 300, 50 gives 100, -50 gives 0-100 = -100, and -350 gives -200-100 = -300.
    ''' </summary>
    Private Function GetBlockPinPos(pinPos As Double) As Double
        If pinPos < 0 Then
            Return CDbl((CDbl(pinPos) \ 200) * 200) - (200 \ 2)
        Else
            Return CDbl((CDbl(pinPos) \ 200) * 200) + (200 \ 2)
        End If
    End Function
    ''' <summary>
    ''' テキスト図形のタグ（ブロック）からブロックのキーを取得
    ''' </summary>
    Private Function GetImgKeyFromTxShpTag(shape As SdoShape, Optional ByRef imgShape As SdoImageShape = Nothing) As Integer
        'パラメータshapeが不正の場合、戻り値：-1を返す
        If shape Is Nothing Then Return -1
        ' Both the runtime type and the ShapeType must say text; either check failing returns -1.
        If TypeOf shape Is SdoTextShape = False Then Return -1
        If shape.ShapeType <> SdoShapeTypes.テキスト Then Return -1
        'テキスト図形のタグが不正の場合、戻り値：-1を返す
        If shape.Tag Is Nothing Then Return -1
        If TypeOf shape.Tag Is SdoImageShape = False Then Return -1
        ' imgShape is assigned before the instrument test, so a caller passing it ByRef receives
        ' the image even when the result is -1.
        imgShape = DirectCast(shape.Tag, SdoImageShape)
        ' The image's Key is returned only when the image's own Tag resolves to an Instrument
        ' object type.
        If GlobalModule.GetObjectType(imgShape.Tag) = ObjectTypeKeys.Instrument Then Return imgShape.Key
        Return -1
    End Function
    ''' <summary>
    ''' After an addition, refreshes the undo/redo buttons and replaces the selection with exactly
    ''' the added shapes, which include the wire labels appended in ShapeAdding.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdded(sender As Object, e As Belnedex.DrawingObjects.SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
        Me._undoRedoManager.RefreshUndoRedoBtn()
        Me._sdoActivePage.Selection.Clear()
        For Each shape As SdoShape In e.ShapeList
            shape.Select()
        Next
	End Sub
    ''' <summary>
    ''' コマンド(AddCommand)の実行又はユーザーが図形の追加(ClickMode)アクション実施した場合、図形追加後に発生する
    ''' 主に図形の追加処理を担う
    ''' </summary>
    ''' <param name="sender">発行元オブジェクト</param>
    ''' <param name="e">return値</param>
    Private Sub SdoPage_ShapeAdding(sender As Object, e As Belnedex.DrawingObjects.SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeAdding
        ' Pasted or dropped systems, legends and controllers are handed off before the checks
        ' below, so the undo/redo and missing-diagram cancels do not apply to them.
        If Me._sdoActivePage.ActionMode = SdoActionModes.貼り付け Then
            If SdoPage_ShapePasting(sender, e) Then Return
        End If
        ' Every later step writes into the active diagram's collections, so without one the whole
        ' addition is cancelled.
        If Me._instDiaglam.ActiveInstrumentDiagram Is Nothing Then
            e.Cancel = True
            Return
        End If
        If Me._undoRedoManager.IsUndoProcessing Then
            e.Cancel = True
            Return
        End If
        If Me._undoRedoManager.IsRedoProcessing Then
            e.Cancel = True
            Return
        End If
        '追加する図形の位置をチェック
        For Each shape As SdoShape In e.ShapeList
            If shape.ShapeType = SdoShapeTypes.テキスト Then
                Dim cursorRegion As New SdoRectRegion(shape.RectRegion.X1, shape.RectRegion.Y1, shape.RectRegion.X1, shape.RectRegion.Y1)
                If Me.CheckPositionAndAdjustBlockSize(shape, 0, 0) Then
                    e.Cancel = True
                    Return
                Else
                    Continue For
                End If
            Else
                If Me.CheckPositionAndAdjustBlockSize(shape, 0, 0) Then
                    e.Cancel = True
                    Return
                End If
            End If
        Next

        ' Collects wire labels created in the loop below; they are added to e.ShapeList only
        ' afterwards, because that list is being enumerated.
        Dim appendShapes As New List(Of SdoShape)
        For Each shape As SdoShape In e.ShapeList
            Select Case shape.ShapeType
                Case SdoShapeTypes.直角ポリライン, SdoShapeTypes.直角ポリライン    '配線（信号線）
                    If _instDiaglam.ActiveInstrumentDiagram IsNot Nothing Then

                        Dim WireKindStr As String = String.Empty
                        Dim WireKindColor As Color = Color.Black
                        ' The colour comes from the wire kind: RS485 is purple, the Uh group blue,
                        ' the Uv group green, AB red, and Pipe dark blue with width 3 and corner
                        ' radius 10. For example, UhU3U4 gives a blue line stored in UhShapes and
                        ' a blue label reading Uh(U3,U4).
                        Select Case Me._instDiaglam.WireKind
                            Case GlobalModule.WireKinds.RS485
                                WireKindColor = Color.Purple
                                Dim pLine As SdoPolylineShape = SetAttrPolyLine(shape, WireKindColor)
                                If pLine Is Nothing Then Continue For
                                ' The IsExistShapes test keeps each polyline in its collection
                                ' only once.
                                If Me.IsExistShapes(_instDiaglam.ActiveInstrumentDiagram.Rs485Shapes, pLine) = False Then
                                    _instDiaglam.ActiveInstrumentDiagram.Rs485Shapes.Add(pLine)
                                End If
                                WireKindStr = "RS-485"

                            Case GlobalModule.WireKinds.Uh, GlobalModule.WireKinds.UhU3U4, GlobalModule.WireKinds.U3U4
                                WireKindColor = Color.Blue
                                Dim pLine As SdoPolylineShape = SetAttrPolyLine(shape, WireKindColor)
                                If pLine Is Nothing Then Continue For
                                If Me.IsExistShapes(_instDiaglam.ActiveInstrumentDiagram.UhShapes, pLine) = False Then
                                    _instDiaglam.ActiveInstrumentDiagram.UhShapes.Add(pLine)
                                End If
                                Select Case Me._instDiaglam.WireKind
                                    Case GlobalModule.WireKinds.Uh
                                        WireKindStr = "Uh"
                                    Case GlobalModule.WireKinds.UhU3U4
                                        WireKindStr = "Uh(U3,U4)"
                                    Case GlobalModule.WireKinds.U3U4
                                        WireKindStr = "U3,U4"
                                End Select

                            Case GlobalModule.WireKinds.Uv, GlobalModule.WireKinds.UvU1U2, GlobalModule.WireKinds.U1U2
                                WireKindColor = Color.Green
                                Dim pLine As SdoPolylineShape = SetAttrPolyLine(shape, WireKindColor)
                                If pLine Is Nothing Then Continue For
                                If Me.IsExistShapes(_instDiaglam.ActiveInstrumentDiagram.UVShapes, pLine) = False Then
                                    _instDiaglam.ActiveInstrumentDiagram.UVShapes.Add(pLine)
                                End If
                                Select Case Me._instDiaglam.WireKind
                                    Case GlobalModule.WireKinds.Uv
                                        WireKindStr = "Uv"
                                    Case GlobalModule.WireKinds.UvU1U2
                                        WireKindStr = "Uv(U1,U2)"
                                    Case GlobalModule.WireKinds.U1U2
                                        WireKindStr = "U1,U2"
                                End Select

                            Case GlobalModule.WireKinds.AB
                                WireKindColor = Color.Red
                                Dim pLine As SdoPolylineShape = SetAttrPolyLine(shape, WireKindColor)
                                If pLine Is Nothing Then Continue For
                                If Me.IsExistShapes(_instDiaglam.ActiveInstrumentDiagram.ABShapes, pLine) = False Then
                                    _instDiaglam.ActiveInstrumentDiagram.ABShapes.Add(pLine)
                                End If
                                WireKindStr = "A,B"

                            ' Pipe never sets WireKindStr, so pipes get no label text.
                            Case GlobalModule.WireKinds.Pipe
                                WireKindColor = Color.DarkBlue
                                Dim pLine As SdoPolylineShape = SetAttrPolyLine(shape, WireKindColor)
                                pLine.VertexCornerType = SdoVertexCornerTypes.角
                                pLine.VertexCornerRadius = 10
                                pLine.LineWidth = 3
                                pLine.Refresh()
                                If pLine Is Nothing Then Continue For
                                If Me.IsExistShapes(_instDiaglam.ActiveInstrumentDiagram.PipeShapes, pLine) = False Then
                                    _instDiaglam.ActiveInstrumentDiagram.PipeShapes.Add(pLine)
                                End If

                        End Select
                        ' The label sits at the midpoint of the wire's longest segment, on the
                        ' Wire layer, in the wire's colour.
                        If String.IsNullOrEmpty(WireKindStr) = False Then
                            Dim strPos As New SdoPoint
                            Dim shapePinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle
                            getTextPos(shape, strPos, shapePinType)
                            Dim txt As SdoTextShape = addText(strPos, WireKindStr, WireKindColor, shapePinType, InstDiagramConst.LayerKeys.Wire)
                            appendShapes.Add(txt)
                        End If

                    End If

                Case SdoShapeTypes.線分   '配線
                    ' Plain line segments are tagged with WireKinds.Line rather than the currently
                    ' chosen wire kind.
                    shape.Tag = GlobalModule.WireKinds.Line
                    Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Lines, shape)
                Case SdoShapeTypes.円弧
                        Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Curves, shape)
                    Case SdoShapeTypes.長方形
                        Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Squares, shape)
                    Case SdoShapeTypes.円
                        Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Circles, shape)
                    Case SdoShapeTypes.楕円
                        Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Rounds, shape)
                    Case SdoShapeTypes.テキスト
                        Dim txtShape As SdoTextShape = TryCast(shape, SdoTextShape)
                        If txtShape IsNot Nothing Then
                            ' A drawn text gets these defaults before the dialog opens on it; a dropped text
                            ' template keeps the font, height, colour and alignment it was written with.
                            If txtShape.LayerKey <> InstDiagramConst.LayerKeys.TextTemp Then
                                txtShape.PinType = SdoShapePinTypes.LeftTop
                                txtShape.TextHAligin = SdoTextHAlignTypes.左揃え
                                txtShape.TextFontName = "Arial"
                                txtShape.TextFontHeight = 10
                                txtShape.TextColor = Color.Black
                                txtShape.TextFontStyle = FontStyle.Regular
                            End If

                            Dim retVal As DialogResult
                            Dim dialog As New InstDiagEditTextDialog(txtShape)
                            dialog.StartPosition = FormStartPosition.CenterParent
                            ' The dialog reopens until the edited text passes the position check;
                            ' closing it with anything other than OK at any round cancels the
                            ' whole addition and disposes the dialog.
                            Do
                                retVal = dialog.ShowDialog(Me._instDiaglam)

                                If retVal <> DialogResult.OK Then
                                    e.Cancel = True
                                    dialog.Dispose()
                                    Return
                                End If

                                ' RefrectionData is called with the shape before each re-check, so
                                ' the position test runs on the shape as that call leaves it.
                                dialog.RefrectionData(txtShape)

                            Loop Until CheckPositionAndAdjustBlockSize(txtShape, 0, 0) = False

                            ' The text is registered and the page redrawn only after the dialog
                            ' loop has succeeded.
                            Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Texts, txtShape)
                            Me._sdoActivePage.Draw()

                        End If
                    Case SdoShapeTypes.イメージ
                        ' replaceImage runs before registration, so the Images collection gets the
                        ' shape as replaceImage left it.
                        replaceImage(shape)
                        Me.AddUniqueCollection(_instDiaglam.ActiveInstrumentDiagram.Images, shape)
                    Case SdoShapeTypes.グループ

                    Case SdoShapeTypes.グループ

                    Case SdoShapeTypes.円弧

                    Case SdoShapeTypes.グループ

                End Select
            Next

        ' Appended labels become part of the same addition as their wires, and the IsExistShapes
        ' test keeps a label from being listed twice.
        For Each shape As SdoShape In appendShapes
            If IsExistShapes(e.ShapeList, shape) = False Then
                e.ShapeList.Add(shape)
            End If
        Next

    End Sub

    Private Sub SdoPage_ShapeAdded(sender As Object, e As Belnedex.DrawingObjects.SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
    End Sub


    ''' <summary>
    ''' Shape Pastingイベント：システム・凡例・コントローラの貼り付けを各処理に渡す
    ''' False when none of them takes the shapes (pictures, text templates), which are then added
    ''' as drawn ones.
    ''' </summary>
    Private Function SdoPage_ShapePasting(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' An empty paste returns True, so the caller returns at once. Otherwise the three handlers
        ' are tried in order, and OrElse stops at the first one that takes the shapes.
        If e.ShapeList.Count = 0 Then Return True
        Return ShapePasting_System(e) OrElse ShapePasting_Legend(e) OrElse ShapePasting_CCtrlr(e)
    End Function

    ''' <summary>
    ''' 線の文字位置：最も長い線分の中点と、線分の向きに合わせたピン種別、その線分の両端
    ''' </summary>
    Public Sub getTextPos(ByVal shape As SdoShape, ByRef pos As SdoPoint, ByRef pinType As SdoShapePinTypes, Optional ByVal points As List(Of SdoPoint) = Nothing)
        ' Starting baseLen at -1 makes the first segment always win; on ties the earlier segment
        ' is kept. Vertex 0 must exist, and with a single vertex p1 equals p2, so pos is that
        ' vertex and the pin is LeftMiddle.
        Dim baseLen As Double = -1
        Dim p1 As SdoPoint = shape.Vertexes.Item(0)
        Dim p2 As SdoPoint = p1
        For idx As Integer = 0 To shape.Vertexes.Count - 2
            Dim len As Double = SdoTools.GetPointDistance(shape.Vertexes.Item(idx), shape.Vertexes.Item(idx + 1))
            If len > baseLen Then
                baseLen = len
                p1 = shape.Vertexes.Item(idx)
                p2 = shape.Vertexes.Item(idx + 1)
            End If
        Next
        ' For vertexes (0,0), (0,100), (50,100), the segment lengths are 100 and 50, so pos is
        ' (0,50) and the vertical segment gives LeftMiddle.
        pos = New SdoPoint((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
        ' Only equal X counts as vertical; horizontal and slanted segments both get CenterBottom.
        If p1.X = p2.X Then
            pinType = SdoShapePinTypes.LeftMiddle
        Else
            pinType = SdoShapePinTypes.CenterBottom
        End If
        ' When a list is passed, the ends of the chosen segment are appended to it.
        If points IsNot Nothing Then
            points.Add(p1)
            points.Add(p2)
        End If
    End Sub

End Class
