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
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Answer(DialogResult.No)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Close").PerformClick()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private ReadOnly Property Page As SdoPage
        Get
            Return System.SdoPage
        End Get
    End Property

    ''' <summary>Answers the next message box with <paramref name="result"/>; returns whether one was shown.</summary>
    Private Shared Function Answer(result As DialogResult) As Func(Of Boolean)
        Dim shown As Boolean = False
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim box = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                      If box IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          shown = True
                          box.DialogResult = result
                      End If
                  End Sub
        AddHandler Application.Idle, handler
        Return Function() shown
    End Function

    ''' <summary>Drags the first tool box item whose tag passes <paramref name="isItem"/> onto client point (x, y), as UnitTests does.</summary>
    Private Sub Drop(x As Integer, y As Integer, isItem As Func(Of Object, Boolean))
        Dim list = _program.Control(Of ListView)("_unitListView")
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) isItem(i.Tag))
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, {list, EventArgs.Empty})
        Dim client = Page.WindowClient
        Dim screen = client.PointToScreen(New Point(x, y))
        Dim e As New DragEventArgs(New DataObject(item), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
        ProgramUnderTest.Raise(client, "OnDragEnter", e)
        ProgramUnderTest.Raise(client, "OnDragOver", e)
        ProgramUnderTest.Raise(client, "OnDragDrop", e)
        Dim wrapper = _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper")
        wrapper.EndDragDropMode()
        wrapper.clearGuideShape()
    End Sub

    ''' <summary>The outdoor unit and the tool box's DX kit below it; returns the kit.</summary>
    Private Function PlaceDxKit() As IndoorUnit
        Drop(200, 100, Function(tag) TypeOf tag Is FixedOutdoorUnit)
        Drop(450, 300, Function(tag) TypeOf tag Is FixedIndoorUnit AndAlso CType(tag, FixedIndoorUnit).Division.TypeName = "DX kit")
        Return System.IndoorUnits.Cast(Of IndoorUnit)().Single()
    End Function

    Private Function Middle(shape As SdoShape) As Point
        Dim r = shape.RectRegion
        Return Page.ScreenDevice.GetDevicePoint((r.X1 + r.X2) / 2, (r.Y1 + r.Y2) / 2)
    End Function

    Private Sub Mouse(onMethod As String, button As MouseButtons, pt As Point)
        ProgramUnderTest.Raise(Page.WindowClient, onMethod, New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
    End Sub

    Private Sub Click(pt As Point, Optional button As MouseButtons = MouseButtons.Left)
        Mouse("OnMouseMove", MouseButtons.None, pt)
        Mouse("OnMouseDown", button, pt)
        Mouse("OnMouseUp", button, pt)
        Application.DoEvents()
    End Sub

    ''' <summary>Selects <paramref name="shape"/> and right-clicks it; returns the names of the context menu items shown.</summary>
    Private Function RightClick(shape As SdoShape) As List(Of String)
        Dim menu = _program.Control(Of ContextMenuStrip)("_editContextMenuStrip")
        Click(Middle(shape))
        Click(Middle(shape), MouseButtons.Right)
        Dim shown = menu.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Available).Select(Function(i) i.Name).ToList()
        menu.Close()
        Return shown
    End Function

    Private Sub MenuItem(name As String)
        _program.Control(Of ToolStripMenuItem)(name).PerformClick()
        Application.DoEvents()
    End Sub

    Private Sub Ribbon(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>A control or field of a form by its designer name.</summary>
    Private Shared Function Field(Of T)(form As Object, name As String) As T
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim p = form.GetType().GetProperty(name, flags)
        Return CType(If(p IsNot Nothing, p.GetValue(form), form.GetType().GetField(name, flags).GetValue(form)), T)
    End Function

    ''' <summary>The rows of a grid as text, from its first column on.</summary>
    Private Shared Function Rows(grid As C1FlexGrid) As List(Of String())
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(r) Enumerable.Range(0, grid.Cols.Count).Select(Function(c) CStr(grid(r, c))).ToArray()).ToList()
    End Function

    <Fact>
    Public Sub DxKitDetailsListTheKitAndOkNamesItsValves()
        Dim kit = PlaceDxKit()
        Assert.True(kit.IsDxKit)
        Assert.True(kit.Master(False).IsDxKit)
        Assert.Contains("_dxDetailStripMenuItem", RightClick(kit.Shape))

        Dim grid As List(Of String()) = Nothing
        Dim shownColumns As Integer = 0
        Dim paints As Integer = 0
        ' The dialog fills its grid when it is shown; the names typed into the pipe name row are
        ' then confirmed with OK.
        ProgramUnderTest.WhenShown(Of DxKitProperty3)(
            Sub(dialog)
                ' Once shown, the drawing of the kit's pipes settles: over ten turns of a timer it
                ' is not painted again and again.
                AddHandler Field(Of PictureBox)(dialog, "_pictBox").Paint, Sub() paints += 1
                Dim ticks = 0
                Dim timer As New Timer With {.Interval = 30}
                AddHandler timer.Tick,
                    Sub()
                        ticks += 1
                        If ticks < 10 Then Return
                        timer.Dispose()
                        Dim dataGrid = Field(Of C1FlexGrid)(dialog, "_dataGrid")
                        grid = Rows(dataGrid)
                        shownColumns = dataGrid.Cols.Cast(Of Column)().Count(Function(c) c.Visible)
                        dataGrid(4, 1) = "AHU-1"
                        dataGrid(4, 2) = "AHU-2"
                        Field(Of Button)(dialog, "_okBtn").PerformClick()
                    End Sub
                timer.Start()
            End Sub)
        MenuItem("_dxDetailStripMenuItem")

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
        Drop(450, 300, Function(tag) TypeOf tag Is FixedIndoorUnit AndAlso Not CType(tag, FixedIndoorUnit).IsDxKit)
        Dim unit = System.IndoorUnits.Cast(Of IndoorUnit)().Single()
        Assert.False(unit.IsDxKit)
        Assert.DoesNotContain("_dxDetailStripMenuItem", RightClick(unit.Shape))
    End Sub

    <Fact>
    Public Sub CopiedDxKitIsNotPasted()
        Dim kit = PlaceDxKit()
        Click(Middle(kit.Shape))
        Ribbon("_copyRibbonButton")
        Dim refused = Answer(DialogResult.OK)
        Ribbon("_pasteRibbonButton")
        Click(New Point(300, 400))
        ProgramUnderTest.Raise(Page.WindowClient, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Escape))
        Assert.True(refused())
        Assert.Same(kit, System.IndoorUnits.Cast(Of IndoorUnit)().Single())
    End Sub

    <Fact>
    Public Sub ProjectQuotationPricesADxKitByItsControllerAndValveKits()
        PlaceDxKit()
        Dim grid As List(Of String()) = Nothing
        ProgramUnderTest.WhenShown(Of ProjectQuotationDialog)(
            Sub(dialog)
                grid = Rows(Field(Of C1FlexGrid)(dialog, "_componentsGrid"))
                dialog.Close()
            End Sub)
        Ribbon("_projectQuotationRibbonButton")
        Dim quantity = Function(model As String) grid.Single(Function(r) r.Contains(model))(3)
        Assert.Equal(1D, CDec(quantity("DXC-01")))
        Assert.Equal(2D, CDec(quantity("DXV-056")))
        Assert.DoesNotContain(grid, Function(r) r.Contains("DX-K112"))
    End Sub
End Class
