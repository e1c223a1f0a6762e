Imports Belnedex.DrawingObjects

''' <summary>Walk of jobs 8-14 (piping, wiring, view, background, dialogs, lists, calculations).</summary>
<Collection("program")>
Public Class Walk7bTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private Sub Click(button As String)
        _program.Control(Of Object)(button).PerformClick()
    End Sub

    Private Sub AutoPiping(Optional branch As Boolean = False)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog)
                                                                      ProgramUnderTest.Field(Of RadioButton)(dialog, "BranchButton").Checked = branch
                                                                      dialog.DialogResult = DialogResult.OK
                                                                  End Sub)
        Click("_autoTubeRibbonButton")
    End Sub

    ''' <summary>
    ''' Automatic piping run again (the vertical pattern after the normal one) leaves no length or joint label
    ''' of the replaced pipes and joints: the new ones take the cleared ones' keys, and the labels were
    ''' told from the new by key.
    ''' </summary>
    <Fact>
    Public Sub AutoPipingAgainLeavesNoLabelOfTheReplacedPipes()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        AutoPiping()
        AutoPiping(True)
        Dim owners = System.SdoPage.Shapes.Cast(Of SdoShape)().Select(Function(s) TryCast(s.Tag, Comment)).Where(Function(c) c IsNot Nothing).Select(Function(c) c.OwnerObject).ToList()
        Assert.Equal(System.Tubes.Count, owners.OfType(Of Tube)().Count())
        Assert.All(owners.OfType(Of Tube)(), Sub(t) Assert.True(System.Tubes.IndexOf(t) >= 0))
        Assert.All(owners.OfType(Of Branch)(), Sub(b) Assert.True(System.Branches.IndexOf(b) >= 0))
    End Sub

    ''' <summary>Closes the test's project and starts an IMS one from the Drag &amp; Drop link (first combination).</summary>
    Private Sub NewImsProject()
        _program.CloseProject()
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                ProgramUnderTest.Field(Of ComboBox)(dialog, "_productComboBox").SelectedItem = GlobalModule.ProductEnum.MultiSplit
                ProgramUnderTest.WhenShown(Of IMS_Selection)(Sub(selection) ProgramUnderTest.Field(Of Button)(selection, "_okButton").PerformClick())
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
    End Sub

    ''' <summary>
    ''' An IMS system started from the Drag &amp; Drop link gets its outdoor unit's capacity corrected for pipe
    ''' length by the pipe-length formula, not the outdoor-temperature one (which left 1.35 % of the rating).
    ''' </summary>
    <Fact>
    Public Sub ImsOutdoorUnitCapacityIsCorrectedByThePipeLengthFormula()
        NewImsProject()
        Assert.True(System.IsIMS)
        System.Calculation()
        Dim rated = System.IMSCombination.CoolCapacity
        Assert.InRange(System.CorrectedOUCapacityCool, rated * 0.9D, rated * 1.1D)
        Assert.InRange(System.CorrectedOUCapacityHeat, System.IMSCombination.HeatCapacity * 0.9D, System.IMSCombination.HeatCapacity * 1.1D)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub
End Class
