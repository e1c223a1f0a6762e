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
        Assert.True(_program.Control(Of LinkLabel)("_startQuotationModeLinkLabel").Visible)
    End Sub

    <Fact>
    Public Sub CancellingTheNewProjectDialogLeavesNoProject()
        Dim shown As Boolean = False
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        shown = True
                                                        dialog.DialogResult = DialogResult.Cancel
                                                    End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.True(shown)
        Assert.Null(_program.Window.ActiveDocument)
    End Sub
End Class
