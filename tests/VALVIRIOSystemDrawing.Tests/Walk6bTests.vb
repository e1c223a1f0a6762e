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
    ''' seasonal power consumption button as they were.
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
        Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_spcRibbonButton").Visible)
    End Sub
End Class
