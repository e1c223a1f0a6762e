<Collection("program")>
Public Class StartTests
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsStartPage()
        Assert.True(_program.Window.Visible)
        Assert.True(FixedDatas.LoadEnd)
        Assert.Null(_program.Window.ActiveDocument)
    End Sub
End Class
