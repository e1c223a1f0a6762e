''' <summary>
''' Undo and redo from the ribbon's Edit group after a unit was dragged with the mouse on the
''' drawing of a drag-and-drop project.
''' </summary>
<Collection("program")>
Public Class UndoTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private Sub Mouse(onMethod As String, pt As Point)
        ProgramUnderTest.Raise(_program.Page.WindowClient, onMethod, New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
    End Sub

    <Fact>
    Public Sub UndoAndRedoOfAUnitDragTakeItsLabelsAlong()
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        Dim iu = system.IndoorUnits.Cast(Of IndoorUnit)().Single()
        Dim label = Function() system.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is iu AndAlso c.Status = CommentStatusKeys.IU_ModelNumber).Shape
        Dim offset = label().Pin.X - iu.Shape.Pin.X
        Dim home = iu.Shape.Pin.X
        Dim start = _program.Middle(iu.Shape)
        _program.ClickPage(start)
        Mouse("OnMouseDown", start)
        For i = 1 To 10
            Mouse("OnMouseMove", New Point(start.X + i * 20, start.Y))
        Next
        Mouse("OnMouseUp", New Point(start.X + 200, start.Y))
        Dim moved = iu.Shape.Pin.X
        Assert.NotEqual(home, moved)

        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_undoRibbonButton").PerformClick()
        Assert.Equal(home, iu.Shape.Pin.X)
        Assert.True(_program.Page.Shapes.Contains(label()))
        Assert.Equal(home + offset, label().Pin.X)

        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_redoRibbonButton").PerformClick()
        Assert.Equal(moved, iu.Shape.Pin.X)
        Assert.Equal(moved + offset, label().Pin.X)
    End Sub
End Class
