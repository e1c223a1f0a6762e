' Merges pairs of straight control wires that continue each other along one line into a single
' wire. RepairWire first scans the given wires and collects each two-vertex wire whose only
' outgoing item is another two-vertex wire on the same horizontal or vertical line. For each pair,
' it then stretches the first wire over the second and gives it the second's outgoing items. It
' removes the second wire from the page and from _activeSystem.ControlWires, recording Edit and
' Delete entries in the optional undo buffer. It returns True if any pair was merged, and in that
' case clears the page selection.
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SPGDSSdoWrapper : Inherits SdoWrapperBase

#Region "修復糸"

    ''' <summary>
    ''' Returns True only when at least one pair was merged; when undo is Nothing, no undo entries
    ''' are written.
    ''' </summary>
    Private Function RepairWire(ByVal flrWires As IEnumerable, ByVal undo As Belnedex.DrawingObjects.SdoUndoBuffer) As Boolean

        ' Each entry is a two-element array: the kept wire at index 0 and the wire to be absorbed
        ' at index 1.
        Dim removeTargets As New List(Of ControlWire())
        Dim withRemoveIds As New List(Of ControlWire)

        For Each flrWire As ControlWire In flrWires
            ' A wire already taken into a pair is not examined again, so a wire absorbed as the
            ' second of one pair never starts a pair of its own.
            If withRemoveIds.Contains(flrWire) Then Continue For

            If flrWire.Shape Is Nothing Then Continue For
            ' Only straight single-segment wires qualify; a wire with no shape or with bends is
            ' left as is.
            If flrWire.Shape.Vertexes.Count <> 2 Then Continue For

            '行き先糸が1件でない場合は除外
            If flrWire.OutItems.Count <> 1 Then Continue For

            Dim toWire As ControlWire = TryCast(flrWire.OutItems(0), ControlWire)
            If toWire Is Nothing Then Continue For

            If toWire.Shape Is Nothing Then Continue For
            If toWire.Shape.Vertexes.Count <> 2 Then Continue For

            'それぞれの座標点を取得
            Dim flrP0 As Belnedex.DrawingObjects.SdoPoint = flrWire.Shape.Vertexes.Item(0)
            Dim flrP1 As Belnedex.DrawingObjects.SdoPoint = flrWire.Shape.Vertexes.Item(1)
            Dim toP0 As Belnedex.DrawingObjects.SdoPoint = toWire.Shape.Vertexes.Item(0)
            Dim toP1 As Belnedex.DrawingObjects.SdoPoint = toWire.Shape.Vertexes.Item(1)

            'Y座標が同じだったら修復対象
            If flrP0.IdenticalY(flrP1.Y) AndAlso flrP0.IdenticalY(toP0.Y) AndAlso flrP0.IdenticalY(toP1.Y) Then
                ' All four Y values are equal, so both segments lie on one horizontal line, e.g.
                ' (0,5)-(10,5) followed by (10,5)-(20,5).
                removeTargets.Add(New ControlWire() {flrWire, toWire})
                withRemoveIds.AddRange(New ControlWire() {flrWire, toWire})
                Continue For
            End If

            'X座標が同じだったら修復対象
            If flrP0.IdenticalX(flrP1.X) AndAlso flrP0.IdenticalX(toP0.X) AndAlso flrP0.IdenticalX(toP1.X) Then
                ' All four X values are equal, so both segments lie on one vertical line.
                removeTargets.Add(New ControlWire() {flrWire, toWire})
                withRemoveIds.AddRange(New ControlWire() {flrWire, toWire})
                Continue For
            End If

        Next

        Dim repaired As Boolean = False

        ' Shapes and wire lists change only in this loop, after the scan, so the scan tests every
        ' wire in its original position.
        For Each removeTarget As ControlWire() In removeTargets
            'Undo作成
            '糸の移動
            If undo IsNot Nothing Then
                'v2.99.00 ADD
                'Undo対象図形と同一のSPGShapeObjectが既に登録されていればUndo追加しない
                Dim saShape As Belnedex.DrawingObjects.SdoShape = removeTarget(0).Shape
                ' An existing undo entry for the same shape key is reused with its action
                ' switched, so this method adds at most one entry per shape.
                Dim savedUndo As Belnedex.DrawingObjects.SdoUndoBufferItem = undo.Where(Function(x) x.ShapeKey = saShape.Key).FirstOrDefault
                If savedUndo IsNot Nothing Then
                    savedUndo.Action = Belnedex.DrawingObjects.SdoUndoActionTypes.Edit
                Else
                    undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Edit, saShape.Key, False, False)
                End If
            End If

            '新しい座標に修正
            Dim flrP0 As Belnedex.DrawingObjects.SdoPoint = removeTarget(0).Shape.Vertexes.Item(0)
            Dim flrP1 As Belnedex.DrawingObjects.SdoPoint = removeTarget(0).Shape.Vertexes.Item(1)
            Dim toP0 As Belnedex.DrawingObjects.SdoPoint = removeTarget(1).Shape.Vertexes.Item(0)
            Dim toP1 As Belnedex.DrawingObjects.SdoPoint = removeTarget(1).Shape.Vertexes.Item(1)

            Dim switchWireEndIndex As Boolean = True

            ' Comparing True with each Identical result picks the kept wire's first endpoint that
            ' meets the absorbed wire, and replaces it with the absorbed wire's far endpoint. With
            ' the example above, flrP1 (10,5) matches toP0, so vertex 1 becomes toP1 (20,5) and
            ' the wire spans (0,5)-(20,5). If no endpoints meet, the vertexes stay unchanged.
            If switchWireEndIndex = flrP0.Identical(toP0) Then
                removeTarget(0).Shape.Vertexes.Item(0) = toP1
                removeTarget(0).Shape.Refresh()
            ElseIf switchWireEndIndex = flrP0.Identical(toP1) Then
                removeTarget(0).Shape.Vertexes.Item(0) = toP0
                removeTarget(0).Shape.Refresh()
            ElseIf switchWireEndIndex = flrP1.Identical(toP0) Then
                removeTarget(0).Shape.Vertexes.Item(1) = toP1
                removeTarget(0).Shape.Refresh()
            ElseIf switchWireEndIndex = flrP1.Identical(toP1) Then
                removeTarget(0).Shape.Vertexes.Item(1) = toP0
                removeTarget(0).Shape.Refresh()
            End If

            '行き先糸を引き継ぎ
            removeTarget(0).OutItems.Clear()
            ' The kept wire's single outgoing item was the absorbed wire; it now leads wherever
            ' the absorbed wire led.
            removeTarget(0).OutItems.AddRange(removeTarget(1).OutItems)

            removeTarget(0).Shape.Refresh()
            ' TakeInShapeParam runs after the final Refresh, so the wire reads the shape in its
            ' merged form.
            removeTarget(0).TakeInShapeParam()

            repaired = True

            'Undo作成
            '糸の削除
            For i As Integer = 1 To removeTarget.Count - 1    '修復対象の２件目以降を削除対象とする
                ' The index starts at 1, so the kept wire at index 0 is never deleted.
                Dim n As ControlWire = removeTarget(i)
                If n Is Nothing Then Continue For

                ' The page shape is removed only while still on the page; the wire is detached
                ' from its shape and dropped from ControlWires either way.
                If _activeSystem.SdoPage.Shapes.Contains(n.Shape) Then
                    Dim removeShape As Belnedex.DrawingObjects.SdoShape = _activeSystem.SdoPage.Shapes(n.Shape.Key)
                    If undo IsNot Nothing Then
                        'v2.99.00 ADD
                        '削除対象図形と同一のSPGShapeObjectが既に登録されていればUndo追加しない
                        Dim savedUndo As Belnedex.DrawingObjects.SdoUndoBufferItem = undo.Where(Function(x) x.ShapeKey = removeShape.Key).FirstOrDefault
                        If savedUndo IsNot Nothing Then
                            savedUndo.Action = Belnedex.DrawingObjects.SdoUndoActionTypes.Delete
                        Else
                            undo.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Delete, removeShape.Key, False, False)
                        End If
                    End If
                    _activeSystem.SdoPage.Shapes.Remove(removeShape, True)
                End If
                '図形を解除
                n.Shape = Nothing
                '要素を解除
                _activeSystem.ControlWires.Remove(n)
            Next
        Next

        ' The selection is cleared only when shapes were reshaped or removed.
        If repaired Then _activeSystem.SdoPage.Selection.Clear()

        Return repaired

    End Function

#End Region

End Class
