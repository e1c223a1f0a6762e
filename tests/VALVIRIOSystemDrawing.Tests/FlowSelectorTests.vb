''' <summary>
''' Flow selectors of a 3-way system and the FS switch item of their context menu.
''' </summary>
<Collection("program")>
Public Class FlowSelectorTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    ''' <summary>
    ''' New drag and drop project of the 3-way division, outdoor unit and two indoor units,
    ''' Automatic Piping: a series 3 flow selector sits on each indoor unit's pipe, joined to the
    ''' pipe on both sides. The FS switch item of a flow selector makes it a series 4 one and back.
    ''' </summary>
    <Fact>
    Public Sub AutoPipingJoinsFlowSelectorsToTheirPipesAndFsSwitchTurnsTheirSeries()
        _program.NewDragAndDropProject(Function(d) d.Is3way)
        Assert.True(System.SystemDivision.Is3way)
        _program.Drop(300, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(150, 500, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.Drop(450, 500, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_autoTubeRibbonButton").PerformClick()
        Application.DoEvents()

        ' Each flow selector has a pipe in and a sized pipe out.
        Assert.Equal(2, System.FlowSelectors.Count)
        For Each f As FlowSelector In System.FlowSelectors
            Assert.IsType(Of Tube)(Assert.Single(f.InItems))
            ' The pipe below a single series 3 flow selector is sized from the FromFS rows.
            Assert.True(Assert.IsType(Of Tube)(Assert.Single(f.OutItems)).BasePipes.Gaz > 0)
            Assert.Equal(3, f.Master.SeriesKey)
        Next
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).First()
        Dim fs = System.FlowSelectors.Cast(Of FlowSelector)().Single(Function(f) System.Connection.GetBottomConnectedIndoorUnits(f, Nothing).Contains(iu))

        Assert.Contains("_switchFsSeriesToolStripMenuItem", _program.RightClick(fs.Shape))
        _program.MenuItem("_switchFsSeriesToolStripMenuItem")
        Assert.Equal(4, fs.Master.SeriesKey)
        Assert.Contains("_switchFsSeriesToolStripMenuItem", _program.RightClick(fs.Shape))
        _program.MenuItem("_switchFsSeriesToolStripMenuItem")
        Assert.Equal(3, fs.Master.SeriesKey)

        ' Dragged along its pipe and the drag undone, its label stands beside it again (it stayed where the drag had put it).
        Dim label = Function() CType(fs.NameText.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X & "," & CType(fs.NameText.Shape, Belnedex.DrawingObjects.SdoShape).Pin.Y
        Dim before = label()
        Dim start = _program.Middle(fs.Shape)
        _program.ClickPage(start)
        For Each m In {"OnMouseDown", "OnMouseMove", "OnMouseUp"}
            ProgramUnderTest.Raise(_program.Page.WindowClient, m, New MouseEventArgs(MouseButtons.Left, 1, start.X, start.Y + If(m = "OnMouseDown", 0, 30), 0))
        Next
        Assert.NotEqual(before, label())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_undoRibbonButton").PerformClick()
        Assert.Equal(before, label())
    End Sub
    ''' <summary>A flow selector of one branch dropped off any pipe is refused with a message that says why (it was empty).</summary>
    <Fact>
    Public Sub SingleBranchFlowSelectorDroppedOffAPipeIsRefusedWithItsReason()
        _program.NewDragAndDropProject(Function(d) d.Is3way)
        Dim text As String = Nothing
        ProgramUnderTest.Answer("OK", Sub(box) text = ProgramUnderTest.Field(Of String)(box, "msgbox_text"))
        _program.Drop(450, 500, "_accessoryListView", Function(tag) TypeOf tag Is FixedFlowSelector AndAlso CType(tag, FixedFlowSelector).BranchCount = 1)
        Assert.Empty(System.FlowSelectors)
        Assert.False(String.IsNullOrEmpty(text))
    End Sub
End Class
