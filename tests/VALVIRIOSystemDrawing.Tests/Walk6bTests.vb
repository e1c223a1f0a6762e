''' <summary>
''' Faults found walking jobs 11-21 by hand, run from the main window as a user runs them.
''' </summary>
<Collection("program")>
Public Class Walk6bTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>
    ''' OK in the System Properties of a VRF system keeps the editing and piping buttons and the
    ''' seasonal power consumption button as they were; so does going to another tab and back.
    ''' </summary>
    <Fact>
    Public Sub SystemPropertiesOkKeepsTheVrfSystemsButtons()
        Dim doc = _program.NewDragAndDropProject()
        Assert.Equal(GlobalModule.ProductEnum.VRF, doc.ActiveSystem.Product)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()

        For Each name In {"_autoTubeRibbonButton", "_clearPipeRibbonButton", "_cutRibbonButton", "_copyRibbonButton", "_pasteRibbonButton"}
            Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).Enabled, name)
        Next
        Dim spc = _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_spcRibbonButton")
        Assert.True(spc.Visible)

        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim systemTab = tabs.SelectedIndex
        tabs.SelectedIndex = tabs.TabPages.IndexOf(tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) p.Text = "Central Controls"))
        tabs.SelectedIndex = systemTab
        Assert.True(spc.Visible)
    End Sub
End Class
