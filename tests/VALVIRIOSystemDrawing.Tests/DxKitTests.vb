Imports Belnedex.DrawingObjects
Imports C1.Win.C1FlexGrid

''' <summary>
''' DX kits on a drag and drop project: the tool box's DX kit division dropped as an indoor unit,
''' its context menu's DX kit details dialog, and what the kit list, the clipboard and the project
''' quotation make of it.
''' </summary>
<Collection("program")>
Public Class DxKitTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    ''' <summary>The outdoor unit and the tool box's DX kit below it; returns the kit.</summary>
    Private Function PlaceDxKit() As IndoorUnit
        _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(450, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit AndAlso CType(tag, FixedIndoorUnit).Division.TypeName = "DX kit")
        Return System.IndoorUnits.Cast(Of IndoorUnit)().Single()
    End Function

    Private Sub Ribbon(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The rows of a grid as text, from its first column on.</summary>
    Private Shared Function Rows(grid As C1FlexGrid) As List(Of String())
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(r) Enumerable.Range(0, grid.Cols.Count).Select(Function(c) CStr(grid(r, c))).ToArray()).ToList()
    End Function

    <Fact>
    Public Sub DxKitDetailsListTheKitAndOkNamesItsValves()
        Dim kit = PlaceDxKit()
        Assert.True(kit.IsDxKit)
        Assert.True(kit.Master(False).IsDxKit)
        Assert.Contains("_dxDetailStripMenuItem", _program.RightClick(kit.Shape))

        Dim grid As List(Of String()) = Nothing
        Dim shownColumns As Integer = 0
        Dim paints As Integer = 0
        ' The dialog fills its grid when it is shown; the names typed into the pipe name row are
        ' then confirmed with OK.
        ProgramUnderTest.WhenShown(Of DxKitProperty3)(
            Sub(dialog)
                ' Once shown, the drawing of the kit's pipes settles: over ten turns of a timer it
                ' is not painted again and again.
                AddHandler ProgramUnderTest.Field(Of PictureBox)(dialog, "_pictBox").Paint, Sub() paints += 1
                Dim ticks = 0
                Dim timer As New Timer With {.Interval = 30}
                AddHandler timer.Tick,
                    Sub()
                        ticks += 1
                        If ticks < 10 Then Return
                        timer.Dispose()
                        Dim dataGrid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_dataGrid")
                        grid = Rows(dataGrid)
                        shownColumns = dataGrid.Cols.Cast(Of Column)().Count(Function(c) c.Visible)
                        dataGrid(4, 1) = "AHU-1"
                        dataGrid(4, 2) = "AHU-2"
                        ProgramUnderTest.Field(Of Button)(dialog, "_okBtn").PerformClick()
                    End Sub
                timer.Start()
            End Sub)
        _program.MenuItem("_dxDetailStripMenuItem")

        ' One column of titles and one for each valve kit of the kit's detail: capacity,
        ' controller (one for the kit), valve kit, level.
        Assert.InRange(paints, 0, 3)
        Assert.Equal(3, shownColumns)
        Assert.Equal({"2 HP", "2 HP"}, {grid(0)(1), grid(0)(2)})
        Assert.Equal({"DXC-01", Nothing}, {grid(1)(1), grid(1)(2)})
        Assert.Equal({"DXV-056", "DXV-056"}, {grid(2)(1), grid(2)(2)})
        Assert.Equal({"AHU-1", "AHU-2"}, {kit.DxControlName_1, kit.DxControlName_2})
        ' OK refreshes the kit list: the kit's controller once and its valve kit for each valve.
        Dim kits = _program.Control(Of C1FlexGrid)("_kitListFlexGrid")
        Dim qty = Function(model As String) CDec(kits(Enumerable.Range(0, kits.Rows.Count).Single(Function(r) CStr(kits(r, 3)) = model), 2))
        Assert.Equal(1D, qty("DXC-01"))
        Assert.Equal(2D, qty("DXV-056"))
    End Sub

    <Fact>
    Public Sub OnlyADxKitOffersDxKitDetails()
        _program.Drop(450, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit AndAlso Not CType(tag, FixedIndoorUnit).IsDxKit)
        Dim unit = System.IndoorUnits.Cast(Of IndoorUnit)().Single()
        Assert.False(unit.IsDxKit)
        Assert.DoesNotContain("_dxDetailStripMenuItem", _program.RightClick(unit.Shape))
    End Sub

    <Fact>
    Public Sub CopiedDxKitIsNotPasted()
        Dim kit = PlaceDxKit()
        _program.ClickPage(_program.Middle(kit.Shape))
        Ribbon("_copyRibbonButton")
        ' The paste is refused with a message box (answered OK), and no unit is added.
        Using ProgramUnderTest.Answer("OK")
            Ribbon("_pasteRibbonButton")
            _program.ClickPage(New Point(300, 400))
            ProgramUnderTest.Raise(_program.Page.WindowClient, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Escape))
        End Using
        Assert.Same(kit, System.IndoorUnits.Cast(Of IndoorUnit)().Single())
    End Sub

    <Fact>
    Public Sub ProjectQuotationPricesADxKitByItsControllerAndValveKits()
        PlaceDxKit()
        Dim grid As List(Of String()) = Nothing
        ProgramUnderTest.WhenShown(Of ProjectQuotationDialog)(
            Sub(dialog)
                grid = Rows(ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_componentsGrid"))
                dialog.Close()
            End Sub)
        Ribbon("_projectQuotationRibbonButton")
        Dim quantity = Function(model As String) grid.Single(Function(r) r.Contains(model))(3)
        Assert.Equal(1D, CDec(quantity("DXC-01")))
        Assert.Equal(2D, CDec(quantity("DXV-056")))
        Assert.DoesNotContain(grid, Function(r) r.Contains("DX-K112"))
    End Sub

    ''' <summary>
    ''' A DX kit on a set of two outdoor units, piped, the second unit's connecting pipe the longer: the kit's actual
    ''' capacity takes its pipe length from that farther unit (the typical unit's pipe was taken for every unit).
    ''' </summary>
    <Fact>
    Public Sub DxKitCapacityPipeLengthRunsFromTheFartherOutdoorUnit()
        Dim kit = PlaceDxKit()
        _program.RightClick(System.OutdoorUnits.Cast(Of OutdoorUnit)().Single().Shape)
        ProgramUnderTest.WhenShown(Function(f) f.Modal, Sub(dialog)
                                                           Dim types = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeCombobox")
                                                           Dim setModel = FixedDatas.OutdoorUnits.Cast(Of FixedOutdoorUnit)().First(Function(f) f.SetFlag)
                                                           types.SelectedItem = types.Items.Cast(Of Object)().First(Function(i) i.ToString() = setModel.ModelName)
                                                           ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                       End Sub)
        _program.MenuItem("_propertyMenuItem")
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
        System.OuConnectTubes.ItemAt(1).Length = 10D
        Dim farthest = System.OutdoorUnits.Cast(Of OutdoorUnit)().Max(Function(ou) System.GetOutdoorUnitConnectLength(ou, True))
        Assert.True(farthest > System.GetOutdoorUnitConnectLength(System.OutdoorUnits.Typical, True))
        Assert.True(System.Calculation().Result_Cool(kit.Key.ToString()).H_室外_室内_配管相当長 >= farthest)
    End Sub
End Class
