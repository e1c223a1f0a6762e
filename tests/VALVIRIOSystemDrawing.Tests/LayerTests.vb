''' <summary>
''' Enum values the first code fixes by number (layer keys, generation numbers), through the jobs
''' that run on them.
''' </summary>
<Collection("program")>
Public Class LayerTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>
    ''' Installation Diagram: the legend list names its three kinds (items 0, 1001 and 1) with their
    ''' texts; it showed the bare member names and numbers.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramLegendListShowsItsTexts()
        Dim shown As List(Of String) = Nothing
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Dim legends = CType(editor.Controls.Find("_legendCombo", True).First(), ComboBox)
                shown = legends.Items.Cast(Of Object)().Select(Function(item) legends.GetItemText(item)).ToList()
                ' Closing asks whether to drop the editor's changes when it finds any.
                Using ProgramUnderTest.Answer("OK")
                    CType(editor.Controls.Find("_closeBtn", True).First(), Button).PerformClick()
                End Using
            End Sub)
        Dim ribbonButton = _program.Control(Of Object)("_instDiagRbnBtn")
        ribbonButton.GetType().GetMethod("PerformClick").Invoke(ribbonButton, Nothing)
        Dim texts = MultiLanguageUtility.ResourceUtility.GetInstance()
        Assert.Equal({texts.GetString("D0121F0010"), texts.GetString("D0121F0011"), texts.GetString("D0121F0012")}, shown)
    End Sub
End Class
