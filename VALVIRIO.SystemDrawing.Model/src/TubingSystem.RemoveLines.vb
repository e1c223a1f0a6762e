' Keeps a tubing system's refrigerant and wiring drawing in step with its model: one method drops
' a deleted shape's object from the system's keyed collections, and the rest reshape tube
' polylines on the page. CollectPolygonShapes makes each floor of a building active in turn and
' calls CollectPolygonShapesProc, which runs three phases. First, in refrigerant mode, it cuts
' tubes at fitting pins or moves a tube junction onto a flow selector or shutoff valve. Second, it
' splits tubes where another tube's end touches them and merges tubes that meet end to end. Third,
' it deletes duplicate and straight-through vertices. Each shape is entered in an undo buffer as
' an edit before its vertices change, and MoveFlowSelector and MoveShutoffValve both rely on
' ChangeTubeVertexes to re-cut a pair of tubes.
Imports Belnedex

Partial Public Class TubingSystem
  Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " 線や連結配線、管を取り除く "

  ''' <summary>オブジェクトを特定して配線を取り除く</summary>
  ''' <param name="shape"></param>
  ''' <remarks></remarks>
  Public Sub RemoveLineConnectedObject(ByVal shape As DrawingObjects.SdoShape)
    Dim otype As ObjectTypeKeys
    ' A shape with no Tag is ignored, and a tag of any type not listed below passes through the
    ' Select with no change.
    If IsNothing(shape.Tag) = False Then
      otype = GlobalModule.GetObjectType(shape.Tag)
      Select Case otype
        Case ObjectTypeKeys.配管
          Dim tube As Tube = CType(shape.Tag, Tube)
          ' Each removal is guarded by a key check, so calling this twice, or for an object this
          ' system does not hold, leaves the collections unchanged.
          If _tubes.Contains(tube.Key) Then
            _tubes.Remove(tube.Key)
          End If
          ' A tube also takes its size label off the page, and the lead line is removed even when
          ' the label is not in _comments.
          If IsNothing(tube.SizeText) = False Then
            If IsNothing(tube.SizeText.LeadLine) = False Then
              _sdoPage.Shapes.Remove(tube.SizeText.LeadLine.Key, True)
            End If
            If _comments.Contains(tube.SizeText.Key) Then
              ' The page shape is removed only if it is still on the page, but the comment key is
              ' dropped from _comments either way.
              If _sdoPage.Shapes.Contains(tube.SizeText.Shape) = True Then
                _sdoPage.Shapes.Remove(tube.SizeText.Shape, True)
              End If
              _comments.Remove(tube.SizeText.Key)
            End If
          End If

        Case ObjectTypeKeys.操作配線
          Dim controlWire As ControlWire = CType(shape.Tag, ControlWire)
          If _controlWires.Contains(controlWire.Key) Then
            _controlWires.Remove(controlWire.Key)
          End If

        Case ObjectTypeKeys.リンク配線
          Dim linkSystem As LinkSystem = CType(shape.Tag, LinkSystem)
          If _linkSystems.Contains(linkSystem.Key) Then
            _linkSystems.Remove(linkSystem.Key)
            ' Link numbers are recomputed only after a link system was actually removed, so the
            ' numbering covers the remaining ones.
            Me.Document.RefreshLinkSystemNumbers()
          End If

        Case ObjectTypeKeys.電源配線
          Dim powerWire As PowerWire = CType(shape.Tag, PowerWire)
          If _powerWires.Contains(powerWire.Key) Then
            _powerWires.Remove(powerWire.Key)
          End If

      End Select
    End If
  End Sub

#End Region

#Region " フローセレクタが配管の途中に有った場合に移動する "

  ''' <summary>フローセレクタが配管分離点に有る場合に移動する</summary>
  ''' <param name="fs">移動するフローセレクタオブジェクト</param>
  ''' <param name="undo">処理を戻す用のデータバッファー</param>
  ''' <returns>処理した場合、真を返す</returns>
  Private Function MoveFlowSelector(ByVal fs As FlowSelector, ByVal undo As DrawingObjects.SdoUndoBuffer) As Boolean
    ' Expects InItems(0) and OutItems(0) to exist and be tubes; the caller checks both before it
    ' calls.
    Dim inPipe As Tube = CType(fs.InItems(0), Tube)
    Dim outPipe As Tube = CType(fs.OutItems(0), Tube)
    Dim result As Boolean = False
    If IsNothing(fs.Shape) = False Then
      If IsNothing(inPipe.Shape) = False AndAlso IsNothing(outPipe.Shape) = False Then
        Dim iSp As DrawingObjects.SdoShape = inPipe.Shape
        Dim oSp As DrawingObjects.SdoShape = outPipe.Shape
        Dim pt As DrawingObjects.SdoPoint = CType(fs.Shape, DrawingObjects.SdoShape).Pin
        Dim iSt As Integer = 0
        Dim iFn As Integer = iSp.Vertexes.Count - 1
        Dim oSt As Integer = 0
        Dim oFn As Integer = oSp.Vertexes.Count - 1
        ' Both tubes are entered as edits before any vertex changes so undo can restore them; this
        ' happens even when no endpoint pair matches below.
        undo.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, iSp.Key, False, False)
        undo.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, oSp.Key, False, False)
        Dim pin As New DrawingObjects.SdoPoint(0, 0)
        ' drt is always True, so each branch asks whether two tube ends coincide. iSt and oSt are
        ' both 0, and the first match among the four end pairings wins. If none matches, pin stays
        ' at (0,0) and no vertices change.
        Dim drt As Boolean = True
        If drt = iSp.Vertexes.Item(0).Identical(oSp.Vertexes.Item(iSt)) Then
          pin = iSp.Vertexes.Item(0)
          ChangeTubeVertexes(iSp, iSt, oSp, oSt, pt)
        ElseIf drt = iSp.Vertexes.Item(0).Identical(oSp.Vertexes.Item(oFn)) Then
          pin = iSp.Vertexes.Item(0)
          ChangeTubeVertexes(iSp, iSt, oSp, oFn, pt)
        ElseIf drt = iSp.Vertexes.Item(iFn).Identical(oSp.Vertexes.Item(iSt)) Then
          pin = iSp.Vertexes.Item(iFn)
          ChangeTubeVertexes(iSp, iFn, oSp, oSt, pt)
        ElseIf drt = iSp.Vertexes.Item(iFn).Identical(oSp.Vertexes.Item(oFn)) Then
          pin = iSp.Vertexes.Item(iFn)
          ChangeTubeVertexes(iSp, iFn, oSp, oFn, pt)
        End If

        '元の場所がフローセレクタの始点に一致しない　かつ　移動先がフローセレクタの始点と一致した場合
        If Not pin.Identical(iSp.Vertexes.Item(iSp.Vertexes.Count - 1)) _
            AndAlso pt.Identical(iSp.Vertexes.Item(iSp.Vertexes.Count - 1)) Then
          result = True
        End If

        ' Size labels are flagged for reset and the shapes redrawn only on success; on False the
        ' caller ends phase one.
        If result = True Then
          inPipe.SizeTextResetFlg = True
          outPipe.SizeTextResetFlg = True
          inPipe.Shape.Refresh()
          outPipe.Shape.Refresh()
        End If

      End If

    End If

    Return result

  End Function

#End Region

#Region " シャットオフバルブが配管の途中に有った場合に移動する "

  ''' <summary>シャットオフバルブが配管分離点に有る場合に移動する</summary>
  ''' <param name="sv">移動するシャットオフバルブオブジェクト</param>
  ''' <param name="undo">処理を戻す用のデータバッファー</param>
  ''' <returns>処理した場合、真を返す</returns>
  Private Function MoveShutoffValve(ByVal sv As ShutoffValve, ByVal undo As DrawingObjects.SdoUndoBuffer) As Boolean
    ' Same steps as MoveFlowSelector, applied to a shutoff valve and its inlet and outlet tubes.
    Dim inPipe As Tube = CType(sv.InItems(0), Tube)
    Dim outPipe As Tube = CType(sv.OutItems(0), Tube)
    Dim result As Boolean = False
    If IsNothing(sv.Shape) = False Then
      If IsNothing(inPipe.Shape) = False AndAlso IsNothing(outPipe.Shape) = False Then
        Dim iSp As DrawingObjects.SdoShape = inPipe.Shape
        Dim oSp As DrawingObjects.SdoShape = outPipe.Shape
        Dim pt As DrawingObjects.SdoPoint = CType(sv.Shape, DrawingObjects.SdoShape).Pin
        Dim iSt As Integer = 0
        Dim iFn As Integer = iSp.Vertexes.Count - 1
        Dim oSt As Integer = 0
        Dim oFn As Integer = oSp.Vertexes.Count - 1
        ' As in MoveFlowSelector, the undo entries are added before the shared end is searched
        ' for, whether or not a match follows.
        undo.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, iSp.Key, False, False)
        undo.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, oSp.Key, False, False)
        Dim pin As New DrawingObjects.SdoPoint(0, 0)
        Dim drt As Boolean = True
        If drt = iSp.Vertexes.Item(0).Identical(oSp.Vertexes.Item(iSt)) Then
          pin = iSp.Vertexes.Item(0)
          ChangeTubeVertexes(iSp, iSt, oSp, oSt, pt)
        ElseIf drt = iSp.Vertexes.Item(0).Identical(oSp.Vertexes.Item(oFn)) Then
          pin = iSp.Vertexes.Item(0)
          ChangeTubeVertexes(iSp, iSt, oSp, oFn, pt)
        ElseIf drt = iSp.Vertexes.Item(iFn).Identical(oSp.Vertexes.Item(iSt)) Then
          pin = iSp.Vertexes.Item(iFn)
          ChangeTubeVertexes(iSp, iFn, oSp, oSt, pt)
        ElseIf drt = iSp.Vertexes.Item(iFn).Identical(oSp.Vertexes.Item(oFn)) Then
          pin = iSp.Vertexes.Item(iFn)
          ChangeTubeVertexes(iSp, iFn, oSp, oFn, pt)
        End If

        '元の場所がシャットオフバルブの始点に一致しない　かつ　移動先がシャットオフバルブの始点と一致した場合
        If Not pin.Identical(iSp.Vertexes.Item(iSp.Vertexes.Count - 1)) _
            AndAlso pt.Identical(iSp.Vertexes.Item(iSp.Vertexes.Count - 1)) Then
          result = True
        End If

        If result = True Then
          inPipe.SizeTextResetFlg = True
          outPipe.SizeTextResetFlg = True
          inPipe.Shape.Refresh()
          outPipe.Shape.Refresh()
        End If
      End If
    End If

    Return result

  End Function

#End Region

#Region " シェイプを入れ替える "

  ''' <summary>
  ''' Joins the inlet and outlet tubes into one path through their shared end, then cuts that path
  ''' at crossPt, so the inlet ends at crossPt and the outlet starts there.
  ''' </summary>
  Private Sub ChangeTubeVertexes(ByVal iSp As DrawingObjects.SdoShape, ByVal iPos As Integer _
                                 , ByVal oSp As DrawingObjects.SdoShape, ByVal oPos As Integer _
                                 , ByVal crossPt As DrawingObjects.SdoPoint)
    PointOnSdoPolyline(crossPt, iSp, False)
    PointOnSdoPolyline(crossPt, oSp, False)
    Dim pl As New List(Of DrawingObjects.SdoPoint)
    Dim rIdx As Integer = 0
    ' iPos 0 means the inlet's first vertex is the shared end, so the inlet is reversed to make
    ' the path end at the junction. For example, an inlet of [(0,0),(10,0)] whose shared end is
    ' index 1 gives pl = [(0,0),(10,0)].
    If iPos = 0 Then
      For i As Integer = iSp.Vertexes.Count - 1 To 0 Step -1
        pl.Add(iSp.Vertexes.Item(i))
      Next
    Else
      For i As Integer = 0 To iSp.Vertexes.Count - 1
        pl.Add(iSp.Vertexes.Item(i))
      Next
    End If
    ' The outlet is appended without its shared vertex, so the junction appears once. An outlet of
    ' [(10,0),(10,5)] with oPos 0 makes pl = [(0,0),(10,0),(10,5)].
    If oPos = 0 Then
      For i As Integer = 1 To oSp.Vertexes.Count - 1
        pl.Add(oSp.Vertexes.Item(i))
      Next
    Else
      For i As Integer = oSp.Vertexes.Count - 2 To 0 Step -1
        pl.Add(oSp.Vertexes.Item(i))
      Next
    End If
    rIdx = 0
    Dim pt As DrawingObjects.SdoPoint
    ' Only a segment whose ends share crossPt's X, or share its Y, is matched, in either
    ' direction, and crossPt must lie strictly between the two ends.
    ' If no segment matches, rIdx stays 0 and the cut falls after the first vertex.
    For i As Integer = 0 To pl.Count - 2
      pt = pl(i)
      'X軸で比較し、Y軸に沿っての移動
      If pt.IdenticalX(crossPt.X) Then
        pt = pl(i + 1)
        If pt.IdenticalX(crossPt.X) Then
          If (pl(i).Y > crossPt.Y AndAlso crossPt.Y > pl(i + 1).Y) OrElse (pl(i).Y < crossPt.Y AndAlso crossPt.Y < pl(i + 1).Y) Then
            rIdx = i
            Exit For
          End If
        End If
      End If
      pt = pl(i)
      'Y軸で比較し、X軸に沿っての移動
      If pt.IdenticalY(crossPt.Y) Then
        pt = pl(i + 1)
        If pt.IdenticalY(crossPt.Y) Then
          ' With the pl above and crossPt (10,3), segment 0 fails because its Y is not 3. Segment
          ' 1 has both X values at 10 and 0 < 3 < 5, so rIdx becomes 1.
          If (pl(i).X < crossPt.X AndAlso crossPt.X < pl(i + 1).X) OrElse (pl(i).X > crossPt.X AndAlso crossPt.X > pl(i + 1).X) Then
            rIdx = i
            Exit For
          End If
        End If
      End If
    Next
    ' The inlet keeps pl(0..rIdx) plus crossPt, and the outlet gets crossPt plus the rest. For
    ' rIdx 1 the inlet is [(0,0),(10,0),(10,3)] and the outlet is [(10,3),(10,5)].
    iSp.Vertexes.Clear()
    For i As Integer = 0 To rIdx
      iSp.Vertexes.Add(pl(i))
    Next
    iSp.Vertexes.Add(crossPt)
    oSp.Vertexes.Clear()
    oSp.Vertexes.Add(crossPt)
    For i As Integer = rIdx + 1 To pl.Count - 1
      oSp.Vertexes.Add(pl(i))
    Next
  End Sub

#End Region

#Region " 印字する図形を集める "

  ''' <summary>印字する図形を集める</summary>
  ''' <remarks></remarks>
  Public Sub CollectPolygonShapes(ByVal shapes As DrawingObjects.SdoShapeCollection,
                                  ByVal layerKey As GlobalModule.ReservedLayerKeys,
                                  Optional ByVal undoBuffer As DrawingObjects.SdoUndoBuffer = Nothing,
                                  Optional ByVal inputMode As GlobalModule.InputModeTypes = GlobalModule.InputModeTypes.None)

    ' A system whose Text is "Central Controls" gets no processing at all.
    If Me.Text <> "Central Controls" Then
      If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Me.Floors.Any Then
        ' The active floor's tube and accessory layer visibility is saved and hidden here. It is
        ' restored after ActiveFloor is set back, so the restore acts on the same floor's layers.
        Dim fL As Boolean = SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine)).Visible
        SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine)).Visible = False
        Dim fL2 As Boolean = SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible
        SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = False

        Dim nowFloor As Floor = Me.ActiveFloor

        For Each targetFloor As Floor In Me.Floors
          ' Layer keys are resolved through ConvertToActiveFloorLayerKey, so each floor must be
          ' made active before its layers are shown and processed.
          Me.ActiveFloor = targetFloor

          SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine)).Visible = True

          SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = True

          Me.CollectPolygonShapesProc(shapes, layerKey, undoBuffer, inputMode)
          ' The floor just processed is hidden again, so only one floor's tube and accessory
          ' layers are visible during each pass.
          SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine)).Visible = False
          SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = False
        Next

        Me.ActiveFloor = nowFloor

        SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine)).Visible = fL
        SdoPage.Layers(ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = fL2

        ' Returning here keeps the single-floor call below from running again for building
        ' systems.
        Return

      End If

      CollectPolygonShapesProc(shapes, layerKey, undoBuffer, inputMode)
    End If
  End Sub

  ''' <summary>印字する図形を集める（処理）</summary>
  ''' <remarks></remarks>
  Public Sub CollectPolygonShapesProc(ByVal shapes As DrawingObjects.SdoShapeCollection, ByVal layerKey As GlobalModule.ReservedLayerKeys, Optional ByVal undoBuffer As DrawingObjects.SdoUndoBuffer = Nothing _
                                      , Optional ByVal inputMode As GlobalModule.InputModeTypes = GlobalModule.InputModeTypes.None)

    ' None means the caller gave no mode, so the system's own _inputMode applies.
    If inputMode = GlobalModule.InputModeTypes.None Then
      inputMode = _inputMode
    End If

    Dim udFlg As Boolean = False
    ' Edits go to the passed buffer, else to the page's active buffer, else to a new one. udFlg
    ' marks a new buffer, which joins the page at the end only if it holds entries.
    Dim ud As DrawingObjects.SdoUndoBuffer = _sdoPage.UndoBuffers.ActiveItem
    If IsNothing(undoBuffer) = False Then
      ud = undoBuffer
    Else
      ud = _sdoPage.UndoBuffers.ActiveItem
    End If
    If IsNothing(ud) Then
      ud = _sdoPage.UndoBuffers.Create
      udFlg = True
    End If

    Dim result As Boolean = False

    '汎用の短い線を連結して長い配管にする
    If inputMode = GlobalModule.InputModeTypes.冷媒配管 Then
      '１ 分岐管(電磁弁　立ち管)と配管が重なっている場合の分離処理
      Do
        result = False
        For Each sp As DrawingObjects.SdoShape In shapes
          '分岐管
          If sp.ShapeType = DrawingObjects.SdoShapeTypes.イメージ AndAlso sp.LayerKey = ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories) Then
            Dim otyp As ObjectTypeKeys = GlobalModule.GetObjectType(sp.Tag)
            '分岐管なら切断処理を続ける
            If otyp = ObjectTypeKeys.電磁弁 OrElse otyp = ObjectTypeKeys.立ち管 Then
              Dim cPt As DrawingObjects.SdoPoint = sp.Pin

              For Each tb As DrawingObjects.SdoShape In shapes
                If Tube.IsTubeShape(tb) Then
                  If tb.LayerKey = ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine) Then
                    Dim _Tmp As Boolean = False
                    Dim _inx As Integer = PointOnSdoPolyline(cPt, tb, _Tmp)
                    ' Only a non-negative index with the flag left False counts as the pin lying
                    ' on this tube.
                    If _inx >= 0 AndAlso _Tmp = False Then
                      Dim evType As Boolean = False '電磁弁 流れの方向が逆
                      Dim _fs As FlowSelector = Nothing
                      ' evType is set for a solenoid-valve flow selector whose in and out items
                      ' are both tubes and this tube is one of them. Then the shared end of those
                      ' tubes is moved to the pin; a standing pipe or an unrelated tube is split
                      ' at the pin instead.
                      If otyp = ObjectTypeKeys.電磁弁 Then
                        _fs = CType(sp.Tag, FlowSelector)
                        If _fs.InItems.Count > 0 AndAlso GlobalModule.GetObjectType(_fs.InItems(0)) = ObjectTypeKeys.配管 _
                            AndAlso _fs.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(_fs.OutItems(0)) = ObjectTypeKeys.配管 Then
                          If CType(_fs.InItems(0), Tube).Shape.Equals(tb) OrElse CType(_fs.OutItems(0), Tube).Shape.Equals(tb) Then
                            evType = True
                          End If
                        End If
                      End If

                      If evType AndAlso Not _fs Is Nothing Then
                        If Me.MoveFlowSelector(_fs, ud) = True Then
                          result = True
                        Else
                          ' A False result ends the whole of phase one, not only the handling of
                          ' this fitting.
                          Exit Do
                        End If
                      Else
                        If SplitSdoPolyline(shapes, tb, cPt, ud) Then
                          result = True
                        Else
                          Exit Do
                        End If
                      End If
                    End If
                  End If
                End If

                ' After any change, both For loops are left so the Do loop rescans the changed
                ' shapes.
                If result = True Then
                  Exit For
                End If
              Next
              If result Then
                Exit For
              End If
            ElseIf otyp = ObjectTypeKeys.シャットオフバルブ Then
              Dim cPt As DrawingObjects.SdoPoint = sp.Pin
              ' Unlike the flow-selector branch, the tag is always cast here, and the valve then
              ' chooses between a move and a split with the same evType test.
              Dim shv As ShutoffValve = CType(sp.Tag, ShutoffValve)

              For Each tb As DrawingObjects.SdoShape In shapes
                If Tube.IsTubeShape(tb) Then
                  If tb.LayerKey = ConvertToActiveFloorLayerKey(ReservedLayerKeys.TubeLine) Then
                    Dim _Tmp As Boolean = False
                    Dim _inx As Integer = PointOnSdoPolyline(cPt, tb, _Tmp)
                    If _inx >= 0 AndAlso _Tmp = False Then
                      Dim evType As Boolean = False 'シャットオフバルブ 流れの方向が逆
                      If shv.InItems.Count > 0 AndAlso GlobalModule.GetObjectType(shv.InItems(0)) = ObjectTypeKeys.配管 _
                         AndAlso shv.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(shv.OutItems(0)) = ObjectTypeKeys.配管 Then
                        If CType(shv.InItems(0), Tube).Shape.Equals(tb) OrElse CType(shv.OutItems(0), Tube).Shape.Equals(tb) Then
                          evType = True
                        End If
                      End If

                      If evType AndAlso Not shv Is Nothing Then
                        If Me.MoveShutoffValve(shv, ud) = True Then
                          result = True
                        Else
                          Exit Do
                        End If
                      Else
                        If SplitSdoPolyline(shapes, tb, cPt, ud) Then
                          result = True
                        Else
                          Exit Do
                        End If
                      End If
                    End If
                  End If
                End If

                If result = True Then
                  Exit For
                End If
              Next
              If result Then
                Exit For
              End If
            End If
          End If
        Next
      Loop While result = True
    End If

    ' Phase two runs in every input mode and is capped at 3000 passes. Each pass applies one split
    ' or one merge and then restarts.
    Dim cntr As Integer = 0

    Do
      cntr += 1
      If cntr > 3000 Then
        Exit Do
      End If
      result = False

      For Each sp As DrawingObjects.SdoShape In shapes
        ' Only open polylines on the requested layer take part, both as sp and as dsp; a tube
        ' whose first vertex equals its last is skipped.
        If sp.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(sp) AndAlso
           Not sp.Vertexes.Item(0).Identical(sp.Vertexes.Item(sp.Vertexes.Count - 1)) Then
          For pCnt As Integer = 0 To 1
            Dim dPSp As DrawingObjects.SdoShape = Nothing
            Dim cnt As Integer = 0
            Dim _Tmp As Boolean = False

            ' pCnt 0 checks sp's first vertex and pCnt 1 its last, so both ends are tried.
            Dim crossPt As DrawingObjects.SdoPoint = If(pCnt = 0 _
                                                       , sp.Vertexes.Item(0) _
                                                       , sp.Vertexes.Item(sp.Vertexes.Count - 1))

            For Each dsp As DrawingObjects.SdoShape In shapes
              If dsp.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(dsp) AndAlso dsp IsNot sp AndAlso
                 Not dsp.Vertexes.Item(0).Identical(dsp.Vertexes.Item(dsp.Vertexes.Count - 1)) Then

                Dim chkTubeOverlapRet As Boolean = False
                ' A tube pair that CheckTubeOverlap reports, or any pair with decoration line
                ' data, is neither split nor counted as a joint.
                If GlobalModule.GetObjectType(sp.Tag) = ObjectTypeKeys.配管 AndAlso
                   GlobalModule.GetObjectType(dsp.Tag) = ObjectTypeKeys.配管 Then
                  chkTubeOverlapRet = CheckTubeOverlap(sp, dsp)
                End If
                'コアPJ　装飾線　配管との重なり文字　追加対応（重なっている場合は分離しない）
                If TypeOf sp.Tag Is DecorationLineData OrElse TypeOf dsp.Tag Is DecorationLineData Then
                  chkTubeOverlapRet = True
                End If

                'コアPJ　装飾線　配管との重なり文字　追加対応（重なっている場合は分離しない）
                If TypeOf sp.Tag Is PowerDecorationLineData OrElse TypeOf dsp.Tag Is PowerDecorationLineData Then
                  chkTubeOverlapRet = True
                End If


                If chkTubeOverlapRet = False Then
                  ' An end of sp lying on dsp splits dsp there, forming a T joint. The split tube
                  ' loses BallValveConnected, and under renewal conditions both tubes' base pipe
                  ' sizes are reset to 0.
                  If PointOnSdoPolyline(crossPt, dsp, _Tmp) >= 0 AndAlso _Tmp = False AndAlso SplitSdoPolyline(shapes, dsp, crossPt, ud) Then
                    If TypeOf dsp.Tag Is Tube Then
                      Dim tb As Tube = CType(dsp.Tag, Tube)
                      tb.BallValveConnected = False

                      If _systemDivision IsNot Nothing Then
                        If _systemDivision.IsRenewal OrElse _renewalMode = True OrElse _systemDivision(_jpmini_RenewalType) Then
                          tb.BasePipes.Gaz = 0
                          tb.BasePipes.Liquid = 0
                          tb.BasePipes.Discharge = 0
                          CType(sp.Tag, Tube).BasePipes.Gaz = 0
                          CType(sp.Tag, Tube).BasePipes.Liquid = 0
                          CType(sp.Tag, Tube).BasePipes.Discharge = 0
                        End If
                      End If
                    End If
                    result = True
                    Exit For
                  ElseIf crossPt.Identical(dsp.Vertexes.Item(0)) Or crossPt.Identical(dsp.Vertexes.Item(dsp.Vertexes.Count - 1)) Then
                    cnt += 1
                    dPSp = dsp
                  End If
                End If
              End If
            Next
            If result = True Then
              Exit For
            End If
            ' Exactly one touching tube marks a plain joint that may be merged. Two or more mark a
            ' branch and zero a free end; both cases are left alone. Merging happens only in
            ' refrigerant mode.
            If cnt = 1 Then
              If inputMode = GlobalModule.InputModeTypes.冷媒配管 Then
                ' A solenoid valve, reducer, PMV kit, standing pipe or shutoff valve image found
                ' at the joint blocks the merge, so the tubes on each side stay separate.
                Dim chngSp As DrawingObjects.SdoShape = SearchSdoShapeEx(_sdoPage, crossPt, ReservedLayerKeys.Accessories, DrawingObjects.SdoShapeTypes.イメージ, Nothing, 1)
                Dim b As Boolean = True
                If IsNothing(chngSp) = False Then
                  Select Case GlobalModule.GetObjectType(chngSp.Tag)
                    Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.レデューサー, ObjectTypeKeys.PMVキット, ObjectTypeKeys.立ち管, ObjectTypeKeys.シャットオフバルブ
                      b = False
                  End Select
                End If

                If b Then
                  ' After a merge, renewal conditions reset the base pipe sizes of the merged
                  ' tube.
                  If CombineSdoPolyline(shapes, sp, dPSp, ud) Then
                    result = True
                    If _systemDivision IsNot Nothing Then
                      If _systemDivision.IsRenewal OrElse _renewalMode = True OrElse _systemDivision(_jpmini_RenewalType) Then
                        CType(sp.Tag, Tube).BasePipes.Gaz = 0
                        CType(sp.Tag, Tube).BasePipes.Liquid = 0
                        CType(sp.Tag, Tube).BasePipes.Discharge = 0
                      End If
                    End If
                    Exit For
                  End If
                End If
              End If
            End If
          Next
          If result = True Then
            Exit For
          End If
        End If
      Next
    Loop While result = True

    ' Phase three removes redundant vertices from every tube on the layer and flags size labels
    ' for reset.
    For Each sp As DrawingObjects.SdoShape In shapes
      If sp.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(sp) Then
        Dim i As Integer = 1
        Do
          ' A two-vertex polyline with equal points is left as it is, so the shape keeps two
          ' vertices.
          If sp.Vertexes.Count = 2 AndAlso sp.Vertexes.Item(i).Identical(sp.Vertexes.Item(i - 1)) Then
            Exit Do
          End If
          If i <= sp.Vertexes.Count - 1 Then
            ' A duplicate of the previous vertex is removed and i is not advanced, so the next
            ' vertex moves into slot i and is compared again.
            If sp.Vertexes.Item(i).Identical(sp.Vertexes.Item(i - 1)) Then
              ud.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, sp.Key, False, False)
              sp.Vertexes.Remove(i)
              sp.Refresh()
              If TypeOf sp.Tag Is Tube Then
                CType(sp.Tag, Tube).SizeTextResetFlg = True
              End If
              result = True
            Else
              If i + 1 <= sp.Vertexes.Count - 1 Then
                ' A middle vertex on a shared vertical or horizontal line is removed;
                ' (0,0),(5,0),(10,0) becomes (0,0),(10,0). A reversal along one line, such as
                ' (0,0),(10,0),(5,0), also loses its middle vertex.
                If (sp.Vertexes.Item(i - 1).X = sp.Vertexes.Item(i).X And sp.Vertexes.Item(i).X = sp.Vertexes.Item(i + 1).X) _
                    Or (sp.Vertexes.Item(i - 1).Y = sp.Vertexes.Item(i).Y And sp.Vertexes.Item(i).Y = sp.Vertexes.Item(i + 1).Y) Then
                  ' Each removal is recorded as an edit before the vertex list changes, so undo
                  ' can restore the points removed.
                  ud.AddShape(DrawingObjects.SdoUndoActionTypes.Edit, sp.Key, False, False)
                  sp.Vertexes.Remove(i)
                  sp.Refresh()
                  If TypeOf sp.Tag Is Tube Then
                    CType(sp.Tag, Tube).SizeTextResetFlg = True
                  End If
                  result = True
                Else
                  i = i + 1
                End If
              Else
                Exit Do
              End If
            End If
          Else
            Exit Do
          End If
        Loop Until i > sp.Vertexes.Count - 1
      End If
    Next
    If udFlg AndAlso ud.Count > 0 Then
      _sdoPage.UndoBuffers.Add(ud)
    End If
  End Sub

#End Region

End Class
