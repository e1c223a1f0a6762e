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

    ' Temperatures shown in Celsius are checked against the limits in Celsius: the project's own design
    ' conditions are within them.
    <Fact>
    Public Sub IndoorUnitPropertiesShowTheProjectsDesignConditionsWithinTheirLimits()
        _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.RightClick(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape)
        Dim colours As New List(Of Color)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
            Sub(dialog)
                For Each name In {"_dbCoolingUpDown", "_wbCoolingUpDown", "_dbHeatingUpDown"}
                    colours.Add(ProgramUnderTest.Field(Of NumericUpDown)(dialog, name).BackColor)
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
            End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(3, colours.Count)
        Assert.DoesNotContain(Color.Red, colours)
    End Sub

    ' The start page is hidden while the recent project's system pages are made; its system page still
    ' fills the docking tab below the tab strip, as after File > Open.
    <Fact>
    Public Sub ProjectOpenedFromARecentEntryFillsTheDrawingArea()
        Dim target = IO.Path.Combine(_program.UserFolder, Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_SaveAs").PerformClick()
        _program.CloseProject()
        Dim links As New List(Of LinkLabel)
        Dim gather As Action(Of Control) = Sub(c)
                                               If TypeOf c Is LinkLabel AndAlso target.Equals(c.Tag) AndAlso c.Text <> "×" Then links.Add(CType(c, LinkLabel))
                                               For Each child As Control In c.Controls : gather(child) : Next
                                           End Sub
        gather(_program.Control(Of Panel)("_startPanel"))
        ProgramUnderTest.Raise(links.Single(), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(links.Single().Links(0), MouseButtons.Left))
        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Assert.Equal(tabs.ClientSize.Width, tabs.SelectedTab.Width)
        Assert.True(tabs.SelectedTab.Top > 0)
    End Sub

    ' The Delete key is the shortcut of the ribbon's hidden delete button.
    <Fact>
    Public Sub DeleteKeyDeletesTheSelectedUnit()
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.ClickPage(_program.Middle(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape))
        Dim key = Message.Create(_program.Page.WindowClient.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)
        Dim args As Object() = {key, Keys.Delete}
        Dim handled = GetType(C1.Win.C1Ribbon.C1RibbonForm).GetMethod("ProcessCmdKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, args)
        Assert.True(CBool(handled))
        Assert.Empty(System.IndoorUnits)
    End Sub

    ' Piped indoor units copied with their pipes and branches are pasted as new pipes of the system: the pipes
    ' are right-angle polylines drawn in the piping view's mode.
    <Fact>
    Public Sub PipedUnitsCopiedWithTheirPipesArePastedAsNewPipes()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(1, 450, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_autoTubeRibbonButton").PerformClick()
        Dim tubes = System.Tubes.Count
        For Each shape As Belnedex.DrawingObjects.SdoShape In _program.Page.Shapes
            If TypeOf shape.Tag Is IndoorUnit OrElse TypeOf shape.Tag Is Branch OrElse (TypeOf shape.Tag Is Tube AndAlso Not CType(shape.Tag, Tube).InItems.OfType(Of OutdoorUnit)().Any()) Then _program.Page.Selection.Add(shape)
        Next
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_copyRibbonButton").PerformClick()
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_pasteRibbonButton").PerformClick()
        _program.ClickPage(New Point(500, 200))
        Assert.Equal(4, System.IndoorUnits.Count)
        Assert.True(System.Tubes.Count > tubes)
        Assert.All(_program.Page.Shapes.Cast(Of Belnedex.DrawingObjects.SdoShape)().Select(Function(s) TryCast(s.Tag, Tube)).Where(Function(t) t IsNot Nothing), Sub(t) Assert.Contains(t, System.Tubes.Cast(Of Tube)()))
    End Sub

    ' Enter in the select indoor unit dialog's quantity editor moves to the next unit and opens its editor
    ' (the dialog's KeyDownEdit); that editor shows the next unit's own count, not the one just typed.
    <Fact>
    Public Sub EnterAfterAQuantityMovesToTheNextUnitWithItsOwnCount()
        _program.CloseProject()
        Dim counts As New List(Of Object)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                Dim units = Enumerable.Range(5, grid.Cols.Count - 5).Where(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit).ToList()
                grid.Select(grid.Rows.Fixed + 3, units(0))
                grid.StartEditing()
                grid.Editor.Text = "2"
                Dim type As Type = grid.GetType()
                While type.GetMethod("HandleEditorKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing
                    type = type.BaseType
                End While
                type.GetMethod("HandleEditorKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {Keys.Enter})
                grid.FinishEditing()
                counts.AddRange(units.Take(2).Select(Function(c) grid(grid.Rows.Fixed + 3, c)))
                ProgramUnderTest.Field(Of Button)(dialog, "_closeButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.Equal({2, 0}, counts.Select(Function(c) CInt(c)))
    End Sub
End Class
