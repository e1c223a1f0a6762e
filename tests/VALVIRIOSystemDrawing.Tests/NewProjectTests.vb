''' <summary>
''' The New Project dialog of the Drag &amp; Drop Mode link: its Type list and system type radios.
''' </summary>
<Collection("program")>
Public Class NewProjectTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>
    ''' Each division the Type list offers is the one the dialog hands to the new system: the radios of the
    ''' type, shown or not, do not put another division in its place (the three VRF divisions once shared
    ''' one system category, so each choice gave the first division).
    ''' </summary>
    <Fact>
    Public Sub EachTypeOfTheListIsTheDivisionTheDialogGives()
        Dim given As New List(Of Tuple(Of Object, Object))
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                Dim type = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeComboBox")
                For Each division In type.Items.Cast(Of FixedSystemDivision)().ToList()
                    type.SelectedItem = division
                    given.Add(Tuple.Create(Of Object, Object)(division, GetType(FileProperty).GetMethod("GetSystemDivision", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dialog, Nothing)))
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))

        Assert.Equal(3, given.Count)
        For Each pair In given
            Assert.Same(pair.Item1, pair.Item2)
        Next
    End Sub
End Class
