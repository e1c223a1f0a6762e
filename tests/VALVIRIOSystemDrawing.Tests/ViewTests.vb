Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports Belnedex.DrawingObjects

''' <summary>Zoom and display options of an opened project, background image, edit list, isometric 3-D view and installation diagram (jobs 10, 11, 13, 17, 18).</summary>
<Collection("program")>
Public Class ViewTests
    Implements IDisposable

    Private Const Flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly _program As ProgramUnderTest
    Private ReadOnly _folder As String

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _folder = Path.Combine(program.UserFolder, "views-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
    End Sub

    ''' <summary>Closes the test's document through File, Close, answering No to saving it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>Clicks a ribbon or menu item of the main window as the user does.</summary>
    Private Sub Click(name As String)
        Dim item = _program.Control(Of Object)(name)
        item.GetType().GetMethod("PerformClick").Invoke(item, Nothing)
    End Sub

    ''' <summary>Answers the next file or folder dialog: the file name typed (when given), then the button clicked.</summary>
    Private Shared Sub ChooseFile(file As String, Optional button As String = "Open")
        ProgramUnderTest.WhenShown(Function(f) f.GetType().FullName.Contains("CommonDialog"),
                                   Sub(form)
                                       If file IsNot Nothing Then form.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = file
                                       form.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                                   End Sub)
    End Sub

    Private Shared Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>
    ''' An outdoor unit and an indoor unit of the master data put into the system's model (placing them on
    ''' the page is the tool box's job); models gets two indoor models of the unit's division.
    ''' </summary>
    Private Shared Function AddUnits(ts As TubingSystem, ByRef models As List(Of FixedIndoorUnit)) As IndoorUnit
        Dim ou = ts.OutdoorUnits.Add()
        ou.Master = FixedDatas.OutdoorUnits.Cast(Of FixedOutdoorUnit)().First(Function(u) Not u.HideFlag AndAlso u.Division IsNot Nothing)
        ou.Shape = UnitShape(ts, ou, 200, 600)
        models = FixedDatas.IndoorUnits.Cast(Of FixedIndoorUnit)().Where(Function(f) Not f.HideFlag AndAlso f.RegionKeys.Contains(ts.Document.Properties.SecondRegion) AndAlso f.SystemDivisions.ContainsKey(ts.SystemDivisionKey)).
            GroupBy(Function(f) f.DivisionKey).First(Function(g) g.Count() >= 2).ToList()
        Dim iu = ts.IndoorUnits.Add()
        iu.MasterDivision = models(0).Division
        iu.Master(False) = models(0)
        iu.Shape = UnitShape(ts, iu, 600, 200)
        Return iu
    End Function

    Private Shared Function UnitShape(ts As TubingSystem, unit As Object, x As Double, y As Double) As SdoImageShape
        Dim shape = ts.SdoPage.Shapes.AddImage(New SdoPoint(x, y), New SdoSize(100, 60), New Bitmap(10, 6), ts.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Unit))
        shape.Tag = unit
        Return shape
    End Function

    Private Function WriteImage(name As String, width As Integer, height As Integer) As String
        Dim file = Path.Combine(_folder, name)
        Using bmp As New Bitmap(width, height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawRectangle(Pens.Blue, 5, 5, width - 10, height - 10)
            End Using
            bmp.Save(file, If(name.EndsWith(".jpg"), Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png))
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Job 11: Background Image on the ribbon, Load background image, magnification 2 set, OK: the
    ''' image lands on the system's background layer at twice its size; the ribbon's adjust buttons
    ''' then scale and move it, and Export writes it out; a second installation diagram does not take it.
    ''' </summary>
    <Fact>
    Public Sub BackgroundImageLoadsScalesMovesAndExports()
        Dim doc = _program.NewDragAndDropProject()
        Dim ts = doc.ActiveSystem
        Dim image = WriteImage("plan.png", 200, 100)
        Dim tools As List(Of String) = Nothing
        ProgramUnderTest.WhenShown(Of BackGroundDialog)(
            Sub(dialog)
                ChooseFile(image)
                Find(Of Button)(dialog, "_insertImageButton").PerformClick()
                Find(Of NumericUpDown)(dialog, "_horizontalMagnificationRatioNumericUpDown").Value = 2
                Find(Of NumericUpDown)(dialog, "_vertivalMagnificationRatioNumericUpDown").Value = 2
                Find(Of Button)(dialog, "_setButton").PerformClick()
                ' Report area on: the dialog's first choice is the whole block (page).
                Find(Of CheckBox)(dialog, "_reportAreaSettingCheck").Checked = True
                tools = Find(Of ToolStrip)(dialog, "_mainToolStrip").Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToList()
                Find(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        Click("_backgroundImageRibbonButton")
        ' The dialog's tool buttons are named by their texts, not by their designer placeholders.
        Assert.DoesNotContain(tools, Function(t) t.StartsWith("ToolStripButton"))

        Dim bg = doc.BackGroundCollection.Cast(Of BackGroundObject)().Single(Function(b) b.SystemKey = ts.Key)
        Assert.NotNull(bg.Shape)
        Assert.Equal(500 + ts.ActiveFloorKey * 1000, bg.Shape.LayerKey)
        Assert.True(ts.SdoPage.Shapes.Contains(bg.Shape))
        Dim width = bg.Shape.Width
        Dim height = bg.Shape.Height
        Assert.Equal(2.0, width / height, 2)
        ' The printed area of a page showing the background (report 9's refrigerant piping diagram) covers the whole page and its 10 margin.
        Dim printed = New ReportSheetOf_09(doc, ts, New Belnedex.ExBook.EC.PageNumber("", Nothing)).GetShapesRect(ts.SdoPage.Shapes)
        Assert.Equal(CDbl(ts.SdoPage.PaperOriginalSize.Width) + 10, CDbl(printed.X2))

        Dim adjust = _program.Control(Of C1.Win.C1Ribbon.RibbonCheckBox)("_adjustBgRibbonCheckBox")
        Assert.True(adjust.Visible)
        adjust.Checked = True
        Click("_bgScaleUpButton")
        Assert.Equal(width + 50, bg.Shape.Width, 3)
        Assert.Equal(height + 25, bg.Shape.Height, 3)
        Dim x = bg.Shape.Pin.X
        Click("_bgRightButton")
        Assert.Equal(x + 10, bg.Shape.Pin.X, 3)

        Dim exportFolder = Directory.CreateDirectory(Path.Combine(_folder, "export")).FullName
        doc.AppConfig.DefaultSavePath = exportFolder
        ChooseFile(Nothing, "OK")
        Using ProgramUnderTest.Answer("No")
            Click("_backGroundImageExportButton")
        End Using
        Assert.Equal(File.ReadAllBytes(image), File.ReadAllBytes(Path.Combine(exportFolder, bg.GetExportFileName())))

        ' A second installation diagram, keyed as the system is, gets no background from the system's image.
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                CType(GetType(InstDiaglam).GetProperty("_addButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                CType(GetType(InstDiaglam).GetProperty("_saveButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")
        Assert.Equal(ts.Key, doc.InstDiaglams(1).Key)
        Using again As New InstDiaglam(_program)
            Assert.Empty(CType(Find(Of TabControl)(again, "_sdoTab").TabPages(1).Tag, InstrumentDiagram).SdoPage.Shapes.OfType(Of SdoImageShape)())
        End Using
    End Sub

    ''' <summary>Answers the next background dialog: the image inserted, OK.</summary>
    Private Sub InsertBackground(image As String)
        ProgramUnderTest.WhenShown(Of BackGroundDialog)(
            Sub(dialog)
                ChooseFile(image)
                Find(Of Button)(dialog, "_insertImageButton").PerformClick()
                Find(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
    End Sub

    ''' <summary>
    ''' Job 11 on a system drawn per floor: an image loaded on 1F, another on 2F; on 2F the ribbon's Adjust BG
    ''' shows and its scale-up enlarges 2F's image alone (both images matched, so Adjust BG was hidden and
    ''' scale-up threw NullReferenceException).
    ''' </summary>
    <Fact>
    Public Sub BackgroundAdjustScalesTheActiveFloorsImage()
        Dim doc = _program.NewDragAndDropProject()
        _program.SeparateDrawingsForTwoFloors()
        For Each floor In {"1F", "2F"}
            _program.ShowFloor(floor)
            Dim image = WriteImage(floor & ".png", 200, 100)
            InsertBackground(image)
            Click("_backgroundImageRibbonButton")
        Next
        Dim images = doc.BackGroundCollection.Cast(Of BackGroundObject)().OrderBy(Function(b) b.FloorKey = doc.ActiveSystem.ActiveFloorKey).ToList()
        Dim widths = images.Select(Function(b) b.Shape.Width).ToList()

        Dim adjust = _program.Control(Of C1.Win.C1Ribbon.RibbonCheckBox)("_adjustBgRibbonCheckBox")
        Assert.True(adjust.Visible)
        adjust.Checked = True
        Click("_bgScaleUpButton")
        Assert.Equal(widths(0), images(0).Shape.Width)
        Assert.Equal(widths(1) + 50, images(1).Shape.Width, 3)
    End Sub

    ''' <summary>
    ''' Job 10: a project zoomed in and saved with a display option ticked, closed and opened again by File ▸ Open:
    ''' the option comes back ticked, and the zoom label beside the slider shows the opened page's zoom (the open
    ''' set the page's zoom, already 100, to 100, so nothing told the label).
    ''' </summary>
    <Fact>
    Public Sub OpenedProjectShowsItsZoomAndDisplayOptions()
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        Click("_zoomInRibbonButton")
        _program.Control(Of C1.Win.C1Ribbon.RibbonCheckBox)("_showEquivalentLengthRibbonCheckBox").Checked = True
        Dim target = Path.Combine(_folder, "zoom" & Document.DefaultFileExtension)
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()
        _program.Control(Of C1.Win.C1Ribbon.RibbonCheckBox)("_showEquivalentLengthRibbonCheckBox").Checked = False
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")

        Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonCheckBox)("_showEquivalentLengthRibbonCheckBox").Checked)
        Assert.Equal(_program.Page.Zoom.ToString("0") & "%", _program.Control(Of C1.Win.C1Ribbon.RibbonLabel)("_zoomLabel").Text)
    End Sub

    ''' <summary>
    ''' Job 13: Edit List on the ribbon lists the indoor units of the drawing; a model picked from the
    ''' row's list and a new name, confirmed with OK, go into the unit.
    ''' </summary>
    <Fact>
    Public Sub EditListChangesModelAndNameOfAnIndoorUnit()
        Dim doc = _program.NewDragAndDropProject()
        Dim models As List(Of FixedIndoorUnit) = Nothing
        Dim iu = AddUnits(doc.ActiveSystem, models)
        iu.UnitName = "Room A"

        Dim rows = 0
        Dim offered As IDictionary = Nothing
        ProgramUnderTest.WhenShown(Of EditList)(
            Sub(dialog)
                Dim grid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_editListC1FlexGrid")
                rows = grid.Rows.Count - grid.Rows.Fixed
                offered = grid.GetCellRange(1, 3).Style.DataMap
                grid(1, 3) = models(1)
                grid(1, 4) = "Room B"
                Find(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        Click("_editListRibbonButton")

        Assert.Equal(1, rows)
        Assert.True(offered.Contains(models(1)))
        Assert.Same(models(1), iu.Master(False))
        Assert.Equal("Room B", iu.UnitName)
    End Sub

    ''' <summary>A name typed and left in the cell's editor is kept when OK is clicked, as a user does.</summary>
    <Fact>
    Public Sub EditListKeepsANameStillBeingTypedOnOk()
        Dim doc = _program.NewDragAndDropProject()
        Dim models As List(Of FixedIndoorUnit) = Nothing
        Dim iu = AddUnits(doc.ActiveSystem, models)
        ProgramUnderTest.WhenShown(Of EditList)(
            Sub(dialog)
                Dim grid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_editListC1FlexGrid")
                grid.StartEditing(1, 4, ControlChars.NullChar, "Room C")
                Dim ok = Find(Of Button)(dialog, "_okButton")
                ok.Focus()
                ok.PerformClick()
            End Sub)
        Click("_editListRibbonButton")
        Assert.Equal("Room C", iu.UnitName)
    End Sub

    ''' <summary>The user clicks the 3D View tab: the mouse moves onto its header and goes down.</summary>
    Private Sub ClickIsometricTab()
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim page = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_isometricViewC1DockingTabPage")
        tab.Refresh()
        Dim headers = CType(tab.GetType().GetField("_tabRects", Flags).GetValue(tab), Dictionary(Of Integer, Rectangle))
        Dim header = headers(tab.TabPages.IndexOf(page))
        ProgramUnderTest.Raise(tab, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, header.X + 5, header.Y + 5, 0))
        ProgramUnderTest.Raise(tab, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, header.X + 5, header.Y + 5, 0))
        Assert.Same(page, tab.SelectedTab)
    End Sub

    ''' <summary>
    ''' Job 17: the 3D View tab shows the isometric page of a piped system (each unit's label over the unit) and its tool box for the active system;
    ''' the tool box's AutoCAD export, through the file and option dialogs, writes a DXF that reads
    ''' back as a drawing.
    ''' </summary>
    <Fact>
    Public Sub IsometricTabShowsTheSystemAndExportsA3DDrawing()
        Dim doc = _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        ' Piped, the pipes' lengths entered, diameters in inches (as the project's units tab sets them).
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        For Each t As Tube In doc.ActiveSystem.Tubes
            t.Length = 5D
        Next
        doc.UnitSetting.UnitSettingDict(PhysicalUnitType.Diameter) = PhysicalUnit.inch
        ClickIsometricTab()

        ' Each unit's label stands over its unit (a unit's tag-only attribute adds nothing to its extents), and the view,
        ' fitted to the drawing with a margin, shows each unit.
        Dim isometric = _program.Control(Of IsometricDrawingPage)("_isometricPage").DrawingPage.Database
        Dim view = _program.Control(Of IsometricDrawingPage)("_isometricPage").DrawingPage.HelperDevice.ActiveView
        Using tr = isometric.TransactionManager.StartTransaction()
            Dim toEye = (view.Position - view.Target).GetNormal()
            Dim across = view.UpVector.CrossProduct(toEye).GetNormal()
            Dim up = toEye.CrossProduct(across)
            Dim read = Function(id As Teigha.DatabaseServices.ObjectId) tr.GetObject(id, Teigha.DatabaseServices.OpenMode.ForRead)
            Dim blocks = CType(read(isometric.CurrentSpaceId), Teigha.DatabaseServices.BlockTableRecord).Cast(Of Teigha.DatabaseServices.ObjectId)().Select(read).OfType(Of Teigha.DatabaseServices.BlockReference)().ToList()
            Dim labels = blocks.Where(Function(b) b.Layer = "OuIuTextLayer").ToList()
            Assert.NotEmpty(labels)
            For Each label In labels
                Dim unit = blocks.Single(Function(b) b.AttributeCollection.Cast(Of Teigha.DatabaseServices.ObjectId)().Any(Function(a) CType(read(a), Teigha.DatabaseServices.AttributeReference).Tag = label.Name))
                Assert.True(Math.Abs(label.Position.X - unit.Position.X) < 200 AndAlso Math.Abs(label.Position.Y - unit.Position.Y) < 200, $"{label.Name} at {label.Position}, unit at {unit.Position}")
                Dim fromTarget = unit.Position - view.Target
                Assert.True(Math.Abs(fromTarget.DotProduct(across)) < view.FieldWidth / 2 AndAlso Math.Abs(fromTarget.DotProduct(up)) < view.FieldHeight / 2, $"{label.Name}'s unit out of view")
                ' It reads level, facing the camera: its X axis is horizontal (it was turned in its plane).
                Assert.True(Math.Abs(Teigha.Geometry.Vector3d.XAxis.TransformBy(label.BlockTransform).GetNormal().Z) < 0.001, $"{label.Name} turned")
            Next
        End Using

        Dim toolBox = _program.Control(Of MainWindowIsometricViewToolBox)("_isometricToolBox")
        Assert.True(toolBox.Visible)
        Assert.Same(doc.ActiveSystem, Find(Of ComboBox)(toolBox, "_systemComboBox").SelectedItem)
        ' The legend's Bottom Left entry puts the legend in the bottom left corner (it went top right).
        Find(Of ComboBox)(toolBox, "_legendComboBox").SelectedItem = "Bottom Left"
        Assert.Equal(IsometricDrawingPage.PositionKeys.BottomLeft, _program.Control(Of IsometricDrawingPage)("_isometricPage").ActiveItem.LegendPosition)

        Dim file = Path.Combine(_folder, "iso.dxf")
        Dim db = Export3D(toolBox, file)
        Dim entities = 0
        Using tr = db.TransactionManager.StartTransaction()
            Dim model = CType(tr.GetObject(db.CurrentSpaceId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.BlockTableRecord)
            For Each id In model
                entities += 1
            Next
        End Using
        Assert.True(entities > 0)
        ' It opens in the view it was written with, the system standing (world Z up on the screen).
        Dim gs = CType(Teigha.Runtime.SystemObjects.DynamicLinker.LoadModule("WinOpenGL.txv", False, True), Teigha.GraphicsSystem.GsModule)
        Assert.True(Teigha.GraphicsSystem.LayoutHelperDevice.SetupActiveLayoutViews(gs.CreateBitmapDevice(), New Teigha.GraphicsInterface.ContextForDbDatabase(db)).ActiveView.UpVector.Z > 0.5)
        ' The legend gives each pipe's diameters with one inch mark each.
        Dim written = IO.File.ReadAllText(file)
        Assert.Matches("\d"" \d", written)
        Assert.DoesNotContain("""""", written)
        ' With the legend table (the dialog's default) the branch carries the letter the table explains (it carried its model name).
        Assert.Contains("Brancha", written)
        ' A unit's capacities, one row on the drawing, stay one line of its label (each went onto a line of its own).
        Assert.DoesNotMatch("\\P\\C\d+;kW", written)
    End Sub

    ''' <summary>
    ''' Job 17: a piped system with a branch kit and a tee (the branch drawn by hand is a tee) shows both on the 3D View
    ''' tab (the first kind's block ended the search for branch blocks, so the other kind was not drawn).
    ''' </summary>
    <Fact>
    Public Sub IsometricTabShowsBothBranchKitsAndTees()
        Dim doc = _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Dim branches = doc.ActiveSystem.Branches.Cast(Of Branch)().ToList()
        Assert.True(branches.Count >= 2)
        Assert.DoesNotContain(branches, Function(b) b.IsTees)
        branches.Last().Direction = ManualBranchDirectionKeys.Tees_Left
        ClickIsometricTab()

        Dim isometric = _program.Control(Of IsometricDrawingPage)("_isometricPage").DrawingPage.Database
        Using tr = isometric.TransactionManager.StartTransaction()
            Dim read = Function(id As Teigha.DatabaseServices.ObjectId) tr.GetObject(id, Teigha.DatabaseServices.OpenMode.ForRead)
            Dim names = CType(read(isometric.CurrentSpaceId), Teigha.DatabaseServices.BlockTableRecord).Cast(Of Teigha.DatabaseServices.ObjectId)().Select(read).OfType(Of Teigha.DatabaseServices.BlockReference)().Select(Function(b) b.Name).ToList()
            Assert.Equal(branches.Count - 1, names.Where(Function(n) n = "BtrBranch").Count())
            Assert.Equal(1, names.Where(Function(n) n = "BtrTeesBranch").Count())
        End Using
    End Sub

    ''' <summary>The tool box's AutoCAD export, through the file and option dialogs; the written file read back.</summary>
    Private Function Export3D(toolBox As MainWindowIsometricViewToolBox, file As String) As Teigha.DatabaseServices.Database
        ChooseFile(file, "Save")
        ProgramUnderTest.WhenShown(Of AutoCad3DExportDialog)(Sub(dialog) Find(Of Button)(dialog, "_okButton").PerformClick())
        Using ProgramUnderTest.Answer("OK")
            Find(Of Button)(toolBox, "_AutoCadDXFExportButton").PerformClick()
        End Using
        Dim db As New Teigha.DatabaseServices.Database(False, True)
        db.DxfIn(file, Nothing)
        Return db
    End Function

    ''' <summary>
    ''' A system drawn per floor (system properties: separate drawings, floors 1F and 2F), an indoor unit on each
    ''' floor, each floor piped: the 3D tool box lists its floors, and choosing 1F (where the outdoor unit stands)
    ''' shows that floor's isometric page; the whole system's export gives the pipe rising to 2F its length.
    ''' </summary>
    <Fact>
    Public Sub IsometricToolBoxListsTheFloorsOfASystemDrawnPerFloor()
        _program.NewDragAndDropProject()
        _program.SeparateDrawingsForTwoFloors()
        _program.PipeTwoFloors()
        ClickIsometricTab()

        Dim toolBox = _program.Control(Of MainWindowIsometricViewToolBox)("_isometricToolBox")
        Dim floors = Find(Of ComboBox)(toolBox, "_floorComboBox")
        Assert.Equal({"1F", "2F"}, floors.Items.OfType(Of Floor)().Select(Function(f) f.FloorName))
        floors.SelectedItem = floors.Items.OfType(Of Floor)().First()
        Assert.Equal("1F", _program.Control(Of IsometricDrawingPage)("_isometricPage").ActiveItem.Floor.FloorName)

        ' The rising pipe's length (2F stands 3.5 m up) is written at its point, text high (a text set facing the camera
        ' spread hundreds of times its height along the camera's vertical).
        floors.SelectedIndex = 0
        Dim db = Export3D(toolBox, Path.Combine(_folder, "floors.dxf"))
        Using tr = db.TransactionManager.StartTransaction()
            Dim model = CType(tr.GetObject(db.CurrentSpaceId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.BlockTableRecord)
            Dim length = model.Cast(Of Teigha.DatabaseServices.ObjectId)().Select(Function(id) tr.GetObject(id, Teigha.DatabaseServices.OpenMode.ForRead)).OfType(Of Teigha.DatabaseServices.MText)().Single(Function(t) t.Text = "3.50 m")
            Dim box = length.Bounds.Value
            Assert.True((box.MaxPoint - box.MinPoint).Length < 10 * length.TextHeight, $"{box.MinPoint} {box.MaxPoint} for {length.Location}")
        End Using
    End Sub

    ''' <summary>
    ''' Job 18: Installation Diagram on the ribbon opens the editor; a second diagram added, a text on
    ''' it edited by double-click, a background picture loaded onto it, a text template written and
    ''' dragged onto it, a picture added to the image viewer, Save then Close: the document keeps both
    ''' diagrams, the template, the dropped template's height and alignment and the diagram's background.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramEditorSavesDiagramsBackgroundAndTextTemplate()
        Dim doc = _program.NewDragAndDropProject()
        Dim image = WriteImage("room.png", 120, 80)
        doc.InstDiaglams.TextTemps(0).Caption = "Note"
        Dim picture = WriteImage("unit-" + Guid.NewGuid().ToString("N") + ".jpg", 40, 30)
        Dim tabs = 0
        Dim viewerImages = 0
        Dim editedText As String = Nothing
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                CType(GetType(InstDiaglam).GetProperty("_addButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                Dim tabControl = Find(Of TabControl)(editor, "_sdoTab")
                tabs = tabControl.TabCount
                tabControl.SelectedIndex = 1

                Dim diagramPage = CType(tabControl.SelectedTab.Tag, InstrumentDiagram).SdoPage
                Dim label = diagramPage.Shapes.AddText(100, 100, "Roof")
                diagramPage.Selection.Clear()
                label.Select()
                ProgramUnderTest.WhenShown(Of InstDiagEditTextDialog)(
                    Sub(dialog)
                        Find(Of TextBox)(dialog, "commentTextBox").Text = "Roof level"
                        Find(Of Button)(dialog, "okButton").PerformClick()
                    End Sub)
                diagramPage._windowPictureBox_MouseDoubleClick(Nothing, New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0))
                editedText = label.Text

                InsertBackground(image)
                Find(Of Button)(editor, "Button_LoadBGImage").PerformClick()

                ProgramUnderTest.WhenShown(Of TextTemplateDialog)(
                    Sub(dialog)
                        Find(Of TextBox)(dialog, "_editTextBox").Text = "Outdoor units on the roof"
                        Find(Of NumericUpDown)(dialog, "_fontHeightNum").Value = 20
                        Find(Of RadioButton)(dialog, "_alignCenterRadio").Checked = True
                        Find(Of Button)(dialog, "_saveBtn").PerformClick()
                        Find(Of Button)(dialog, "_okButton").PerformClick()
                    End Sub)
                Dim templates = Find(Of ComboBox)(editor, "_textCombo")
                templates.SelectedIndex = templates.Items.Count - 1
                ' The template dragged onto the page by its Text button, its text confirmed.
                templates.SelectedItem = templates.Items.OfType(Of TextTempInfo)().Single(Function(t) t.Caption = "Outdoor units on the roof")
                Find(Of TabControl)(editor, "_toolTab").SelectedTab = Find(Of TabPage)(editor, "_toolTabPage")
                Dim textButton = Find(Of Button)(editor, "_textBtn")
                Using ProgramUnderTest.WhenShown(Of InstDiagEditTextDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
                    DragOnto(CType(tabControl.SelectedTab.Tag, InstrumentDiagram), textButton, templates.SelectedItem, New Point(200, 150),
                             Sub()
                                 For Each handler In {"_textBtn_MouseDown", "_textBtn_MouseMove"}
                                     GetType(InstDiaglam).GetMethod(handler, Flags).Invoke(editor, {textButton, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                 Next
                             End Sub)
                End Using

                Find(Of TabControl)(editor, "_toolTab").SelectedTab = Find(Of TabPage)(editor, "_templateTabPage")
                Dim viewer = Find(Of ImageTempViewer)(editor, "_imageTempViewer")
                Dim before = viewer.ImagesCount
                ChooseFile(picture)
                Find(Of Button)(editor, "_addImageTempBtn").PerformClick()
                viewerImages = viewer.ImagesCount - before

                CType(GetType(InstDiaglam).GetProperty("_saveButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")

        Assert.Equal(2, tabs)
        Assert.Equal(1, viewerImages)
        Assert.Equal("Roof level", editedText)
        Assert.True(File.Exists(Path.Combine(doc.ImageManager.ImageTempDirectory, Path.GetFileName(picture))))
        File.Delete(Path.Combine(doc.ImageManager.ImageTempDirectory, Path.GetFileName(picture)))
        Assert.Equal(2, doc.InstDiaglams.Count)
        Assert.Contains(doc.InstDiaglams.TextTemps, Function(t) t.Caption = "Outdoor units on the roof")
        Dim second = doc.InstDiaglams(1)
        ' The dropped template keeps its height and alignment (the drawn text's defaults took them: 10, left).
        Dim dropped = second.Texts.OfType(Of SdoTextShape)().Single(Function(t) t.Text = "Outdoor units on the roof")
        Assert.Equal(20.0F, dropped.TextFontHeight)
        Assert.Equal(SdoTextHAlignTypes.中央揃え, dropped.TextHAligin)
        Dim bg = doc.BackGroundCollection.Cast(Of BackGroundObject)().Single(Function(b) b.ToolMode = ToolMode.InstrumentationDiagram)
        Assert.Equal(second.Key, bg.SystemKey)
        Assert.NotEqual("", bg.OriginImageFileName)

        ' The printed sheet takes its pages from the editor built again over the document, as the
        ' print dialog does: both diagrams, the second with its background picture.
        Using again As New InstDiaglam(_program)
            Dim pages = Find(Of TabControl)(again, "_sdoTab").TabPages.Cast(Of TabPage)().Select(Function(t) CType(t.Tag, InstrumentDiagram).SdoPage).ToList()
            Assert.Equal(2, pages.Count)
            Assert.Contains(pages(1).Shapes.Cast(Of SdoShape)(), Function(shape) shape.ShapeType = SdoShapeTypes.イメージ)
            Assert.DoesNotContain(pages(0).Shapes.Cast(Of SdoShape)(), Function(shape) shape.ShapeType = SdoShapeTypes.イメージ)
        End Using
    End Sub

    ''' <summary>
    ''' Job 18: the editor's background image shrunk with its size-down button as far as it goes keeps a size above
    ''' zero (the step that took a side of a multiple of 50 to exactly zero was let through: a background of no size).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramBackgroundShrinksNoFurtherThanItsLastStep()
        Dim doc = _program.NewDragAndDropProject()
        Dim image = WriteImage("shrink.png", 50, 20)
        Dim width = 0.0
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                InsertBackground(image)
                Find(Of Button)(editor, "Button_LoadBGImage").PerformClick()
                Find(Of CheckBox)(editor, "_adjustCheck").Checked = True
                ' The image is fitted 3500 wide: 70 steps of 50 take it to zero.
                For i = 1 To 80
                    Find(Of Button)(editor, "_bgSizedownBtn").PerformClick()
                Next
                width = doc.BackGroundCollection.Cast(Of BackGroundObject)().Single(Function(b) b.ToolMode = ToolMode.InstrumentationDiagram).Shape.Width
                ProgramUnderTest.Answer("OK")
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")
        Assert.True(width > 0, width.ToString())
    End Sub

    ''' <summary>
    ''' Job 18: a CAD drawing named with an upper-case .DXF inserted as the editor's background, saved, and the editor
    ''' built again over the document: both times the drawing is the background (the name sent it to the image loader,
    ''' which refused it with the load error).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramBackgroundTakesADrawingWithAnUpperCaseExtension()
        Dim doc = _program.NewDragAndDropProject()
        Dim drawing = Path.Combine(_folder, "plan.DXF")
        File.WriteAllText(drawing, String.Join(vbLf, {"0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "0", "10", "0", "20", "0", "30", "0",
                                                      "11", "100", "21", "100", "31", "0", "0", "ENDSEC", "0", "EOF", ""}))
        Dim refused As String = Nothing
        Using ProgramUnderTest.Answer("OK", Sub(box) refused = box.Text)
            ProgramUnderTest.WhenShown(Of InstDiaglam)(
                Sub(editor)
                    InsertBackground(drawing)
                    Find(Of Button)(editor, "Button_LoadBGImage").PerformClick()
                    CType(GetType(InstDiaglam).GetProperty("_saveButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                    Find(Of Button)(editor, "_closeBtn").PerformClick()
                End Sub)
            Click("_instDiagRbnBtn")
            Using again As New InstDiaglam(_program)
                Dim page = CType(Find(Of TabControl)(again, "_sdoTab").TabPages(0).Tag, InstrumentDiagram).SdoPage
                Assert.Contains(page.Shapes.Cast(Of SdoShape)(), Function(shape) shape.ShapeType = SdoShapeTypes.イメージ)
            End Using
        End Using
        Assert.Null(refused)
    End Sub

    ''' <summary>
    ''' Job 18: a system's Refrigerant piping dragged from the editor's Diagrams tree onto the page (the tree's
    ''' drag start, the drop on the page while the drag runs, the drag ended) brings the system's diagram with
    ''' its texts and its name as a caption, without asking for any text.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramDropOfASystemBringsItsTextsWithoutAsking()
        Dim ts = _program.NewDragAndDropProject().ActiveSystem
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim drop = DropRefrigerantPiping()

        Assert.Equal(0, drop.Asked)
        Assert.Equal(1, drop.Systems)
        Assert.Contains(ts.SystemName, drop.Texts)
        Assert.Contains(ts.OutdoorUnits.First().Master.ModelName, drop.Texts)
    End Sub

    ''' <summary>
    ''' Job 18: a system dragged onto the diagram, then a picture of the image templates, that drop undone by the
    ''' editor's Undo button, then Save: the diagram keeps the system and its caption (an undo kept only the texts it
    ''' found among the pictures and groups left on the page, so it dropped every text of the diagram).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramUndoKeepsTheTextsLeftOnThePage()
        Dim doc = _program.NewDragAndDropProject()
        Dim ts = doc.ActiveSystem
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim picture = WriteImage("undo-" + Guid.NewGuid().ToString("N") + ".png", 40, 30)
        Dim images = New List(Of Integer)
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Find(Of CheckBox)(editor, "_showAllCheckBox").Checked = True
                Dim tree = Find(Of TreeView)(editor, "_tree")
                Dim node = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Refrigerant piping")
                Dim diagram = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram)
                DragOnto(diagram, tree, node, New Point(200, 150),
                         Sub() GetType(InstDiaglam).GetMethod("_tree_ItemDrag", Flags).Invoke(editor, {tree, New ItemDragEventArgs(MouseButtons.Left, node)}))
                Find(Of TabControl)(editor, "_toolTab").SelectedTab = Find(Of TabPage)(editor, "_templateTabPage")
                Dim viewer = Find(Of ImageTempViewer)(editor, "_imageTempViewer")
                ChooseFile(picture)
                Find(Of Button)(editor, "_addImageTempBtn").PerformClick()
                images.Add(diagram.SdoPage.Shapes.OfType(Of SdoImageShape)().Count())
                DragOnto(diagram, viewer, New Bitmap(40, 30), New Point(400, 300),
                         Sub() ProgramUnderTest.Raise(viewer, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
                images.Add(diagram.SdoPage.Shapes.OfType(Of SdoImageShape)().Count())
                CType(GetType(InstDiaglam).GetProperty("_undoButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                images.Add(diagram.SdoPage.Shapes.OfType(Of SdoImageShape)().Count())
                CType(GetType(InstDiaglam).GetProperty("_saveButton", Flags).GetValue(editor), ToolStripButton).PerformClick()
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")
        File.Delete(Path.Combine(doc.ImageManager.ImageTempDirectory, Path.GetFileName(picture)))

        Assert.Equal({images(0), images(0) + 1, images(0)}, images)
        Dim saved = doc.InstDiaglams(0)
        Assert.Equal(1, saved.SysItems.Count)
        Assert.Contains(saved.Texts, Function(t) t.Text = ts.SystemName)
    End Sub

    ''' <summary>
    ''' Job 18: an A,B wire, a pipe and a curve drawn with the editor's Tools (box ticked, points clicked, a right
    ''' click ends the line) are the diagram's A,B wire, with its label, pipe and curve; the pipe selected and deleted
    ''' with the Delete key leaves the diagram (the boxes drew under names the drawn line's handler did not read, so both
    ''' stayed bare lines the diagram did not keep, and the delete looked for a pipe under a third name; the curve box
    ''' drew a spline, which the diagram's curves, kept as arcs, never took).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramDrawsABWireAndPipe()
        _program.NewDragAndDropProject()
        Dim counts As New List(Of Integer)
        Dim labels As List(Of String) = Nothing
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Dim diagram = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram)
                Dim client = diagram.SdoPage.WindowClient
                Dim mouse = Sub(button As MouseButtons, x As Integer, y As Integer)
                                ProgramUnderTest.Raise(client, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
                                ProgramUnderTest.Raise(client, "OnMouseDown", New MouseEventArgs(button, 1, x, y, 0))
                                ProgramUnderTest.Raise(client, "OnMouseUp", New MouseEventArgs(button, 1, x, y, 0))
                            End Sub
                For Each box In {"_abCheck", "_pipeCheck", "_curveCheck"}
                    Find(Of CheckBox)(editor, box).Checked = True
                    mouse(MouseButtons.Left, 100, 100)
                    mouse(MouseButtons.Left, 300, 200)
                    mouse(MouseButtons.Left, 200, 250)
                    mouse(MouseButtons.Right, 200, 250)
                Next
                Find(Of CheckBox)(editor, "_curveCheck").Checked = False
                counts.Add(diagram.ABShapes.Count)
                counts.Add(diagram.PipeShapes.Count)
                counts.Add(diagram.Curves.Count)
                labels = diagram.Texts.Select(Function(t) t.Text).ToList()
                Find(Of CheckBox)(editor, "_pipeCheck").Checked = False
                diagram.SdoPage.Selection.Clear()
                diagram.PipeShapes.ForEach(Sub(pipe) pipe.Select())
                ProgramUnderTest.Raise(client, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Delete))
                counts.Add(diagram.PipeShapes.Count)
                ProgramUnderTest.Answer("OK")
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")

        Assert.Equal({1, 1, 1, 0}, counts)
        Assert.Contains("A,B", labels)
    End Sub

    ''' <summary>
    ''' Opens the editor, ticks Show all systems, drags the first system's Refrigerant piping from the Diagrams tree onto
    ''' the page (the tree's drag start, the drop on the page while the drag runs, the drag ended) and closes the editor:
    ''' what the drag threw, how often it asked for a text, the page's texts and the diagram's systems.
    ''' </summary>
    Private Function DropRefrigerantPiping() As (Failure As Exception, Asked As Integer, Texts As List(Of String), Systems As Integer)
        Dim failure As Exception = Nothing
        Dim asked = 0
        Dim texts As List(Of String) = Nothing
        Dim systems = -1
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Find(Of CheckBox)(editor, "_showAllCheckBox").Checked = True
                Dim tree = Find(Of TreeView)(editor, "_tree")
                Dim node = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Refrigerant piping")
                Dim diagram = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram)
                Using ProgramUnderTest.Answering(Function(f)
                                                     If Not TypeOf f Is InstDiagEditTextDialog Then Return False
                                                     asked += 1
                                                     f.DialogResult = DialogResult.OK
                                                     Return True
                                                 End Function)
                    Try
                        DragOnto(diagram, tree, node, New Point(200, 150),
                                 Sub() GetType(InstDiaglam).GetMethod("_tree_ItemDrag", Flags).Invoke(editor, {tree, New ItemDragEventArgs(MouseButtons.Left, node)}))
                    Catch ex As TargetInvocationException
                        failure = ex.InnerException
                    End Try
                End Using
                texts = diagram.SdoPage.Shapes.OfType(Of SdoTextShape)().Select(Function(t) t.Text).ToList()
                systems = diagram.SysItems.Count
                ProgramUnderTest.Answer("OK")
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")
        Return (failure, asked, texts, systems)
    End Function
    ''' <summary>
    ''' Job 18: a piped system with its power wiring drawn again and again (each drawing keys its shapes after
    ''' every key the page gave before, so its pull boxes' groups hold keys above the page's shape count)
    ''' dragged onto the diagram: the drag starts and drops the system as one group.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramDropOfASystemWhoseKeysOutgrewItsShapes()
        Dim ts = _program.NewDragAndDropProject().ActiveSystem
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Click("_powerWiringViewRibbonToggleButton")
        Click("_autoPowerWiringRibbonToggleButton")
        For i = 1 To 15
            ProgramUnderTest.Answer("Yes")
            Click("_autoPowerWiringRibbonToggleButton")
        Next
        Dim shapes = ts.SdoPage.Shapes
        Assert.Contains(shapes.OfType(Of SdoGroupShape)(), Function(g) g.ChildShapeKeys.Cast(Of Integer)().Any(Function(k) k >= shapes.Count))
        Dim drop = DropRefrigerantPiping()

        Assert.Null(drop.Failure)
        Assert.Equal(1, drop.Systems)
    End Sub
    ''' <summary>
    ''' Drags data onto client point pt of the diagram's page while startDrag (a drag source's handler, which blocks
    ''' in DoDragDrop) runs: a timer ticking in the drag's loop enters and moves over the page, drops where the page
    ''' took the drag, and ends the drag as a cancelled one.
    ''' </summary>
    Private Shared Sub DragOnto(diagram As InstrumentDiagram, source As Control, data As Object, pt As Point, startDrag As Action)
        Dim client = diagram.SdoPage.WindowClient
        Dim drop As New Timer With {.Interval = 100}
        AddHandler drop.Tick, Sub()
                                  drop.Dispose()
                                  Dim screen = client.PointToScreen(pt)
                                  Dim e As New DragEventArgs(New DataObject(data), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
                                  ProgramUnderTest.Raise(client, "OnDragEnter", e)
                                  ProgramUnderTest.Raise(client, "OnDragOver", e)
                                  If e.Effect <> DragDropEffects.None Then ProgramUnderTest.Raise(client, "OnDragDrop", e)
                                  AddHandler source.QueryContinueDrag, Sub(o, q) q.Action = DragAction.Cancel
                                  ' Mono's drag loop asks QueryContinueDrag on the next pointer motion: the pointer moves a pixel.
                                  Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
                              End Sub
        drop.Start()
        startDrag()
    End Sub

    ''' <summary>
    ''' Job 18: a central controller of the project dragged from the editor's Controller list onto the page is
    ''' taken (the drop guide reads the controller's object type) and placed with its model number as a label.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramDropOfAControllerPlacesItWithItsName()
        Dim ts = _program.NewDragAndDropProject().ActiveSystem
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = "Central Controls")
        Application.DoEvents()
        Dim thumbnail = CentralControl.GetThumbnailImageGroup(ts.Key.ToString).Items.Single(Function(t) t.SystemKey = ts.Key.ToString).tagetObject
        ' The Central Controls page's own drop of a controller onto the system's thumbnail.
        _program.DropController(2, thumbnail)
        Dim comments = -1
        Dim texts As List(Of String) = Nothing
        Dim model As String = Nothing
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Dim list = Find(Of ListView)(editor, "_ctrlList")
                list.Items(0).Selected = True
                model = CType(list.Items(0).Tag, FixedCentralController).ModelNumber
                Dim diagram = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram)
                DragOnto(diagram, list, list.Items(0), New Point(200, 150),
                         Sub() GetType(InstDiaglam).GetMethod("controllersListView_ItemDrag", Flags).Invoke(editor, {list, New ItemDragEventArgs(MouseButtons.Left, list.Items(0))}))
                comments = diagram.CtrlComments.Count
                texts = diagram.SdoPage.Shapes.OfType(Of SdoTextShape)().Select(Function(t) t.Text).ToList()
                ProgramUnderTest.Answer("OK")
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")

        Assert.Equal(1, comments)
        Assert.Contains(model, texts)
    End Sub
    ''' <summary>
    ''' Job 18: a picture of the editor's image templates (one added first, the first one picked) dragged onto the
    ''' page is copied into the diagram's storage and shown from the copy, so it stays whole when the drag lets go
    ''' of the template's picture.
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramDropOfAPictureShowsTheDiagramsCopy()
        Dim doc = _program.NewDragAndDropProject()
        Dim picture = WriteImage("drop-" + Guid.NewGuid().ToString("N") + ".png", 40, 30)
        Dim shown As String = Nothing
        Dim width = 0
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Find(Of TabControl)(editor, "_toolTab").SelectedTab = Find(Of TabPage)(editor, "_templateTabPage")
                Dim viewer = Find(Of ImageTempViewer)(editor, "_imageTempViewer")
                ChooseFile(picture)
                Find(Of Button)(editor, "_addImageTempBtn").PerformClick()
                Dim diagram = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram)
                DragOnto(diagram, viewer, New Bitmap(40, 30), New Point(200, 150),
                         Sub() ProgramUnderTest.Raise(viewer, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
                Dim shape = diagram.SdoPage.Shapes.OfType(Of SdoImageShape)().Single()
                shown = CStr(shape.Tag)
                Try
                    width = shape.Image.Width
                Catch ex As ArgumentException
                End Try
                ProgramUnderTest.Answer("OK")
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")
        File.Delete(Path.Combine(doc.ImageManager.ImageTempDirectory, Path.GetFileName(picture)))

        Assert.StartsWith(doc.InstDiaglams.ImageTemporary.FullPath, shown)
        Assert.True(width > 0)
    End Sub
    ''' <summary>
    ''' Job 18: an A,B wire drawn, undone and redone with the editor's buttons, then Save: the diagram keeps the wire
    ''' and its label (the redo put them back on the page as new shapes that no record of the diagram held, so the
    ''' save dropped them).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramRedoKeepsTheRedoneWireInTheDiagram()
        Dim doc = _program.NewDragAndDropProject()
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                Dim client = CType(Find(Of TabControl)(editor, "_sdoTab").SelectedTab.Tag, InstrumentDiagram).SdoPage.WindowClient
                Find(Of CheckBox)(editor, "_abCheck").Checked = True
                For Each pt In {New Point(100, 100), New Point(300, 200)}
                    ProgramUnderTest.Raise(client, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
                    ProgramUnderTest.Raise(client, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
                    ProgramUnderTest.Raise(client, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
                Next
                ProgramUnderTest.Raise(client, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 300, 200, 0))
                ProgramUnderTest.Raise(client, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 300, 200, 0))
                Find(Of CheckBox)(editor, "_abCheck").Checked = False
                For Each button In {"_undoButton", "_redoButton", "_saveButton"}
                    CType(GetType(InstDiaglam).GetProperty(button, Flags).GetValue(editor), ToolStripButton).PerformClick()
                Next
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")

        Assert.Equal(1, doc.InstDiaglams(0).ABShapes.Count)
        Assert.Contains(doc.InstDiaglams(0).Texts, Function(t) t.Text = "A,B")
    End Sub
    ''' <summary>
    ''' Job 18: a picture dropped on the first diagram, copied, pasted onto a second diagram (Copy, Paste, a click), the paste
    ''' undone and redone, Save, Close: the second diagram keeps the picture on the picture layer and the editor opens again
    ''' with it (the paste matched the layers by their texts, all empty, and put the picture on the grid layer, where the
    ''' redo's record missed it; recorded, the redone picture shared the image its deleted copy's item disposed).
    ''' </summary>
    <Fact>
    Public Sub InstallationDiagramPastedPictureOutlivesUndoAndRedo()
        Dim doc = _program.NewDragAndDropProject()
        Dim picture = WriteImage("paste-" + Guid.NewGuid().ToString("N") + ".png", 40, 30)
        Dim button = Function(editor As InstDiaglam, name As String) CType(GetType(InstDiaglam).GetProperty(name, Flags).GetValue(editor), ToolStripButton)
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                button(editor, "_addButton").PerformClick()
                Dim tabs = Find(Of TabControl)(editor, "_sdoTab")
                Dim first = CType(tabs.SelectedTab.Tag, InstrumentDiagram)
                Find(Of TabControl)(editor, "_toolTab").SelectedTab = Find(Of TabPage)(editor, "_templateTabPage")
                Dim viewer = Find(Of ImageTempViewer)(editor, "_imageTempViewer")
                ChooseFile(picture)
                Find(Of Button)(editor, "_addImageTempBtn").PerformClick()
                Dim cols = ProgramUnderTest.Field(Of Integer)(viewer, "cols"), last = viewer.ImagesCount - 1
                DragOnto(first, viewer, New Bitmap(40, 30), New Point(200, 150),
                         Sub() ProgramUnderTest.Raise(viewer, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5 + 56 * (last Mod cols), 5 + 56 * (last \ cols), 0)))
                first.SdoPage.Selection.Clear()
                first.Images.Single().Select()
                button(editor, "_clipBCopyBtn").PerformClick()
                tabs.SelectedIndex = 1
                button(editor, "_clipBPasteBtn").PerformClick()
                Dim client = CType(tabs.SelectedTab.Tag, InstrumentDiagram).SdoPage.WindowClient
                For Each m In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
                    ProgramUnderTest.Raise(client, m, New MouseEventArgs(If(m = "OnMouseMove", MouseButtons.None, MouseButtons.Left), 1, 250, 200, 0))
                Next
                For Each name In {"_undoButton", "_redoButton", "_saveButton"}
                    button(editor, name).PerformClick()
                Next
                Find(Of Button)(editor, "_closeBtn").PerformClick()
            End Sub)
        Click("_instDiagRbnBtn")

        Assert.Equal(CInt(InstDiagramConst.LayerKeys.Image), Assert.Single(doc.InstDiaglams(1).Images).LayerKey)
        Using again As New InstDiaglam(_program)
            Assert.Single(CType(Find(Of TabControl)(again, "_sdoTab").TabPages(1).Tag, InstrumentDiagram).SdoPage.Shapes.OfType(Of SdoImageShape)())
        End Using
        File.Delete(Path.Combine(doc.ImageManager.ImageTempDirectory, Path.GetFileName(picture)))
    End Sub
End Class
