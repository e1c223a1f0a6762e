''' <summary>
''' Faults found re-walking jobs 1-7 by hand (session 7), each through the main window as a user meets it.
''' </summary>
<Collection("program")>
Public Class Walk7aTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    ' The drop refreshes the control wiring, which routes from the lowest row of the units left of the
    ' outdoor unit; here the lowest row holds only a unit right of it.
    <Fact>
    Public Sub UnitDroppedLeftOfTheOutdoorUnitAboveTheLowestRowJoinsTheSystem()
        _program.Drop(300, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(450, 250, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.Drop(150, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        Assert.Equal(2, System.IndoorUnits.Count)
    End Sub
End Class
