Imports Belnedex.DrawingObjects

''' <summary>
''' Faults found walking jobs 2, 5 and 6 by hand: the Dx kit (DDC) mode a new project takes, what
''' Project Properties' OK leaves of the system, the quotation grid's capacity unit, and the page
''' after a paste by a click.
''' </summary>
<Collection("program")>
Public Class Walk6aTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    <Fact>
    Public Sub NewProjectLeftAtDxKitModeStandardIsNotHighAmbient()
        Dim shown As Object = Nothing
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                shown = ProgramUnderTest.Field(Of ComboBox)(dialog, "_cmbDxKitDDC").SelectedItem
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
        Assert.Equal(DxkitDDCMode.Standard, shown)
        Assert.False(_program.Window.ActiveDocument.ActiveSystem.SelectHiAmbient)
    End Sub

    <Fact>
    Public Sub ProjectPropertiesOkKeepsTheSystemsLeakDetectorAndBatteryKitDefaults()
        Dim system = _program.NewDragAndDropProject().ActiveSystem
        Assert.True(system.DefaultSet_LeakDetector)
        Assert.True(system.DefaultSet_BattryKit)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_ribbonButton_Project").PerformClick()
        Assert.True(system.DefaultSet_LeakDetector)
        Assert.True(system.DefaultSet_BattryKit)
    End Sub

    <Fact>
    Public Sub QuotationGridShowsCapacitiesInTheCapacityUnit()
        Dim units As New List(Of Object)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                units.Add(ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_totalC1FlexGrid")(1, 2))
                units.Add(ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_outdoorunitC1FlexGrid")(1, 2))
                dialog.DialogResult = DialogResult.Cancel
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Dim kW = UnitSetting.PhysicalUnitText(PhysicalUnit.kW)
        Assert.Equal({kW, kW}, units)
    End Sub

    <Fact>
    Public Sub UnitPastedByAClickGetsItsLabels()
        _program.NewDragAndDropProject()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        Dim original = system.IndoorUnits.Cast(Of IndoorUnit)().Single()
        _program.ClickPage(_program.Middle(original.Shape))
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_copyRibbonButton").PerformClick()
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_pasteRibbonButton").PerformClick()
        _program.ClickPage(New Point(450, 300))
        ProgramUnderTest.Raise(_program.Page.WindowClient, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Escape))
        Dim copy = system.IndoorUnits.Cast(Of IndoorUnit)().Single(Function(u) u IsNot original)
        Dim label = system.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is copy AndAlso c.Status = CommentStatusKeys.IU_ModelNumber)
        Assert.True(_program.Page.Shapes.Contains(label.Shape))
    End Sub
End Class
