Imports System.Reflection
Imports Belnedex.DrawingObjects

''' <summary>
''' The drawing page as SPGDSSdoWrapper drives it in the main window: the owner-drawn tip over a
''' unit, the page's scroll bars and the in-place pipe diameter editor. Each test starts a drag and
''' drop project from the start page, drops units from the tool box and closes the project again.
''' </summary>
<Collection("program")>
Public Class WrapperTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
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

    Private ReadOnly Property Wrapper As SPGDSSdoWrapper
        Get
            Return _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper")
        End Get
    End Property

    ''' <summary>A private member of the wrapper (a WithEvents field is a property).</summary>
    Private Function WrapperField(Of T)(name As String) As T
        Dim p = GetType(SPGDSSdoWrapper).GetProperty(name, Flags)
        Return CType(If(p IsNot Nothing, p.GetValue(Wrapper), GetType(SPGDSSdoWrapper).GetField(name, Flags).GetValue(Wrapper)), T)
    End Function

    ''' <summary>Drops tool-box item <paramref name="item"/> at client point (x, y) of the drawing.</summary>
    ''' <summary>The pointer, no button pressed, over the pin of a shape.</summary>
    Private Sub HoverOver(shape As SdoShape)
        Dim page = System.SdoPage
        Dim at = page.ScreenDevice.GetDevicePoint(shape.Pin.X, shape.Pin.Y)
        ProgramUnderTest.Raise(page.WindowClient, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, at.X, at.Y, 0))
    End Sub

    ''' <summary>The window the tip is shown in (Mono's ToolTip keeps it in a private field).</summary>
    Private Function TipWindow() As Control
        Return CType(GetType(ToolTip).GetField("tooltip_window", Flags).GetValue(WrapperField(Of ToolTip)("_toolTip")), Control)
    End Function

    ''' <summary>Outdoor unit above, two indoor units below, Automatic Piping; the system in renewal mode.</summary>
    Private Function PipedRenewalSystem() As TubingSystem
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 300)
        _program.DropFromToolBox(1, 450, 300)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_autoTubeRibbonButton").PerformClick()
        System.RenewalMode = True
        Return System
    End Function

    ''' <summary>Selects the tube and picks the pipe diameter item of its context menu; returns the editor.</summary>
    Private Function EditDiameter(tube As Tube) As NumericUpDown
        Dim page = System.SdoPage
        page.Selection.Clear()
        page.Selection.Add(CType(tube.Shape, SdoShape))
        _program.Control(Of ToolStripMenuItem)("_editPipeDiameter").PerformClick()
        Return page.WindowClient.Controls.OfType(Of NumericUpDown)().Single()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    <Fact>
    Public Sub HoveringAUnitShowsItsTipSizedAndPaintedByTheWrapper()
        _program.DropFromToolBox(0, 300, 100)
        Dim outdoor As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        HoverOver(CType(outdoor.Shape, SdoShape))

        Dim tip = TipWindow()
        Dim text = WrapperField(Of String)("_toolTipText")
        Assert.True(tip.Visible)
        Assert.Contains(outdoor.GetModelName(), text)
        ' Popup: the text's size plus the margins; Draw: the text painted inside.
        Dim textSize = TextRenderer.MeasureText(text, SystemFonts.StatusFont)
        Assert.Equal(New Size(textSize.Width + 25, textSize.Height + 14), tip.Size)
        Using image As New Bitmap(tip.Width, tip.Height)
            Using g = Graphics.FromImage(image)
                g.Clear(Color.White)
            End Using
            tip.DrawToBitmap(image, New Rectangle(Point.Empty, tip.Size))
            Dim dark = Enumerable.Range(0, textSize.Width).Count(Function(x) image.GetPixel(12 + x, 7 + textSize.Height \ 2).GetBrightness() < 0.5F)
            Assert.True(dark > 0)
        End Using
    End Sub

    <Fact>
    Public Sub HoveringABranchShowsTheHorsepowerOfTheUnitsBelowIt()
        Dim piped = PipedRenewalSystem()
        ' Above right of its pin, clear of the branch's label and its pipes.
        Dim pin = piped.Branches.Cast(Of Branch)().First().Shape.Pin
        Dim at = piped.SdoPage.ScreenDevice.GetDevicePoint(pin.X + 7, pin.Y - 7)
        ProgramUnderTest.Raise(piped.SdoPage.WindowClient, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, at.X, at.Y, 0))
        Dim hp = piped.IndoorUnits.Cast(Of IndoorUnit)().Sum(Function(u) CDbl(u.Master.CapacityCode))
        Assert.Contains("Capacity:" & hp.ToString("0.0#") & "HP", WrapperField(Of String)("_toolTipText"))
    End Sub

    <Fact>
    Public Sub ScrollBarScrollsThePageAndClosesTheTip()
        _program.DropFromToolBox(0, 300, 100)
        Dim outdoor As SdoShape = CType(System.OutdoorUnits.Cast(Of OutdoorUnit)().Single().Shape, SdoShape)
        HoverOver(outdoor)
        Dim page = System.SdoPage
        Dim before = page.ScreenDevice.GetDevicePoint(outdoor.Pin.X, outdoor.Pin.Y)

        ' A click on the bar's down arrow: Scroll, then the new value.
        Dim bar = Wrapper.WindowVScroll
        Assert.Same(page.WindowVScrollBar, bar)
        Dim value = bar.Value + bar.SmallChange
        ProgramUnderTest.Raise(bar, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, bar.Value, value))
        bar.Value = value

        Dim after = page.ScreenDevice.GetDevicePoint(outdoor.Pin.X, outdoor.Pin.Y)
        Assert.Equal(before.Y - bar.SmallChange, after.Y)
        Assert.False(TipWindow().Visible)
    End Sub

    <Fact>
    Public Sub PipeDiameterEditorSetsTheTubesDiameterOnEnter()
        Dim tube = PipedRenewalSystem().Tubes.Cast(Of Tube)().First(Function(t) TypeOf t.OutItems(0) Is IndoorUnit)
        Dim editor = EditDiameter(tube)
        Assert.Equal(tube.BasePipes.Liquid, editor.Value)

        editor.Text = "9.5"
        ProgramUnderTest.Raise(editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))

        Assert.Empty(System.SdoPage.WindowClient.Controls.OfType(Of NumericUpDown)())
        ' The edit went through the re-sizing that follows it, and is marked as sized by hand, so
        ' later sizing, the error check and the saved project keep it.
        Assert.Equal(9.5D, tube.BasePipes.Liquid)
        Assert.True(tube.Renewal_ManualSized)
    End Sub

    <Fact>
    Public Sub EscapeClosesTheDiameterEditorWithoutAChange()
        Dim tube = PipedRenewalSystem().Tubes.Cast(Of Tube)().First(Function(t) TypeOf t.OutItems(0) Is IndoorUnit)
        Dim liquid = tube.BasePipes.Liquid
        Dim editor = EditDiameter(tube)

        editor.Text = "9.5"
        ProgramUnderTest.Raise(editor, "OnKeyDown", New KeyEventArgs(Keys.Escape))

        Assert.Empty(System.SdoPage.WindowClient.Controls.OfType(Of NumericUpDown)())
        Assert.Equal(liquid, tube.BasePipes.Liquid)
        Assert.False(tube.Renewal_ManualSized)
    End Sub
End Class
