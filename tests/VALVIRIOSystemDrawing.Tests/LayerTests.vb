Imports Belnedex.DrawingObjects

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
        Click("_instDiagRbnBtn")
        Dim texts = MultiLanguageUtility.ResourceUtility.GetInstance()
        Assert.Equal({texts.GetString("D0121F0010"), texts.GetString("D0121F0011"), texts.GetString("D0121F0012")}, shown)
    End Sub
    ''' <summary>
    ''' Deleting a pipe's size text puts it back at the pipe when the drawing is refreshed (the
    ''' delete handler looked for it on the free text layer, so the pipe kept the deleted text).
    ''' </summary>
    <Fact>
    Public Sub DeletedPipeSizeTextComesBack()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Dim ts = _program.Control(Of TubingSystem)("_activeSystem")
        Dim pipe = ts.Tubes.Cast(Of Tube)().First(Function(t) t.SizeText IsNot Nothing)
        Dim text = CType(pipe.SizeText.Shape, SdoShape)
        ts.SdoPage.Selection.Clear()
        text.Select()
        Click("_deleteRibbonButton")
        Assert.False(ts.SdoPage.Shapes.Contains(text))
        Assert.True(ts.SdoPage.Shapes.Contains(CType(pipe.SizeText.Shape, SdoShape)))
    End Sub

    Private Sub Click(name As String)
        Dim item = _program.Control(Of Object)(name)
        item.GetType().GetMethod("PerformClick").Invoke(item, Nothing)
    End Sub
End Class
