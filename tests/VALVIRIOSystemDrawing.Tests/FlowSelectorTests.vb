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
        _program.Drop(150, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.Drop(450, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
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
    End Sub
    ''' <summary>
    ''' A design-mode project: three indoor units and a system of the 3-way division (its first flow selector choice,
    ''' single-port series 3), Piping Schematic: each unit gets a flow selector and both joints a 3-way kit (the dialog's
    ''' choice had a value the piping did not know: no flow selector, and the second joint, 2-way, got no kit).
    ''' </summary>
    <Fact>
    Public Sub DesignModeHeatRecoverySystemGetsFlowSelectorsAndAKitOnEachJoint()
        Dim design As DesignDialog = Nothing
        Dim whenOnTop = Sub(action As Action) ProgramUnderTest.WhenShown(Function(f) f Is design AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(o) o.Visible AndAlso o.Owner Is design), Sub(f) action())
        Dim click = Sub(tab As Integer, button As String)
                        ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = tab
                        ProgramUnderTest.Field(Of Button)(design, button).PerformClick()
                    End Sub
        Dim pipe = Sub()
                       Dim tree = ProgramUnderTest.Field(Of TreeView)(design, "_comboTree")
                       tree.SelectedNode = tree.Nodes(0).Nodes(0)
                       Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(design, "_comboIuGrid")
                       For i = 1 To 3
                           grid.Select(grid.Rows.Fixed, 1)
                           click(1, "_addButton")
                       Next
                       click(1, "_pipingButton")
                   End Sub
        Dim newSystem = Sub()
                            ProgramUnderTest.WhenShown(Of SelectDesignSystemDialog)(
                                Sub(sys)
                                    ProgramUnderTest.WhenShown(Of OutdoorUnitProperty)(Sub(ou)
                                                                                           ProgramUnderTest.Field(Of Button)(ou, "_okButton").PerformClick()
                                                                                           whenOnTop(pipe)
                                                                                       End Sub)
                                    Dim type = ProgramUnderTest.Field(Of ComboBox)(sys, "_typeComboBox")
                                    type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().First(Function(d) d.Is3way)
                                    ProgramUnderTest.Field(Of Button)(sys, "_okButton").PerformClick()
                                End Sub)
                            click(1, "_newButton")
                        End Sub
        Dim units = 0
        Dim newUnit As Action = Nothing
        newUnit = Sub()
                      units += 1
                      ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(Sub(iu)
                                                                            ProgramUnderTest.Field(Of ComboBox)(iu, "_typeComboBox").SelectedIndex = 0
                                                                            ProgramUnderTest.Field(Of Button)(iu, "_okButton").PerformClick()
                                                                            whenOnTop(If(units < 3, newUnit, newSystem))
                                                                        End Sub)
                      click(0, "_newButton")
                  End Sub
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(d)
                                                       design = d
                                                       newUnit()
                                                   End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDesignModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))

        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.True(ts.SystemDivision.Is3way)
        Assert.Equal(3, ts.FlowSelectors.Count)
        Assert.Equal(2, ts.Branches.Count)
        Assert.All(ts.Branches.Cast(Of Branch)(), Sub(b) Assert.True(b.Master.Is3way))
    End Sub
End Class
