Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Belnedex.DrawingObjects

''' <summary>
''' The ComponentOne control families as the program joins them, each through a job of the main
''' window that rests on it (docking panels, the isometric item drop-down, a wiring diagram's PDF
''' page, the report preview; the ribbon, grids, multi-column combos and docking tabs are in the other test files), the Central Controls thumbnails, and the licence
''' server's update check at start.
''' </summary>
<Collection("program")>
Public Class ControlFamilyTests
    Implements IDisposable

    Private Const Flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Closes the test's document through File, Close, answering No to saving it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private Shared Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>
    ''' Clicks a ribbon button and answers every window it opens: <paramref name="answer"/> takes a
    ''' window and returns True once it has dealt with it; other message boxes are answered with
    ''' their first button.
    ''' </summary>
    Private Sub Run(button As String, answer As Func(Of Form, Boolean))
        Using ProgramUnderTest.Answering(Function(f)
                                             If answer(f) Then Return True
                                             If Not ProgramUnderTest.IsMessageBox(f) Then Return False
                                             f.Controls.OfType(Of Button)().First().PerformClick()
                                             Return True
                                         End Function)
            ' Mono hands print documents after the first a Custom paper unless the printer list is read again.
            Drawing.Printing.PrinterSettings.InstalledPrinters.Count.ToString()
            _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(button).PerformClick()
        End Using
    End Sub

    ''' <summary>Runs <paramref name="open"/>, which shows a dialog of type T, and answers the dialog with <paramref name="action"/>.</summary>
    Private Shared Sub Dialog(Of T As Form)(action As Action(Of T), open As Action)
        Dim shown = False
        Using ProgramUnderTest.WhenShown(Of T)(Sub(form)
                                                   shown = True
                                                   action(form)
                                               End Sub)
            open()
        End Using
        Assert.True(shown, GetType(T).Name & " was not shown")
    End Sub

    ''' <summary>Double-clicks the caption of a docking tab (its top row) as the user does.</summary>
    Private Shared Sub DoubleClickCaption(tab As C1.Win.C1Command.C1DockingTab)
        ProgramUnderTest.Raise(tab, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 30, 8, 0))
    End Sub

    ''' <summary>
    ''' C1Command: double-clicking the tool box's caption floats it (the docking manager's Floating
    ''' handler lets a tab made in the designer float) and its dock folds away; double-clicking again
    ''' docks it back into its own dock (QueryAllowDrop), which opens to 145 again.
    ''' </summary>
    <Fact>
    Public Sub ToolBoxFloatsAndDocksBackIntoItsOwnDock()
        _program.NewDragAndDropProject()
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_toolBoxC1DockingTab")
        Dim dock = _program.Control(Of C1.Win.C1Command.C1CommandDock)("_toolBoxC1CommandDock")

        DoubleClickCaption(tab)
        Assert.True(tab.Floating)
        Assert.IsNotType(Of MainWindow)(tab.FindForm())
        Assert.Equal(0, dock.Width)

        DoubleClickCaption(tab)
        Assert.False(tab.Floating)
        Assert.Same(dock, tab.Parent)
        Assert.Equal(145, dock.Width)
    End Sub

    ''' <summary>
    ''' C1Command: the Central Controls tab folds the System Information panel away (auto-hide); back on the
    ''' system's tab it opens again beside the drawing, which, with its scroll bars, stays clear of the
    ''' panels (the opened dock was brought to the front, so the drawing was laid out under it).
    ''' </summary>
    <Fact>
    Public Sub PanelsOpenedAgainAfterCentralControlsLeaveTheDrawingClear()
        Dim doc = _program.NewDragAndDropProject()
        Dim system = doc.ActiveSystem
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.First(Function(p) p.Tag Is doc.TubingSystems.ItemOfText("Central Controls"))
        Assert.True(_program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemInformationC1DockingTab").AutoHiding)
        tab.SelectedTab = tab.TabPages.First(Function(p) p.Tag Is system)
        Dim drawing = tab.RectangleToScreen(tab.ClientRectangle)
        For Each panel In {"_systemInformationC1CommandDock", "_errorListC1CommandDock"}
            Dim dock = _program.Control(Of C1.Win.C1Command.C1CommandDock)(panel)
            Assert.False(drawing.IntersectsWith(dock.RectangleToScreen(dock.ClientRectangle)), panel)
        Next
    End Sub

    ''' <summary>
    ''' C1Command: the tool box's accessory tab shows its list inside the tool box, where the user drags
    ''' a shut-off valve from (its page window was made outside the form while the tab was cleared).
    ''' </summary>
    <Fact>
    Public Sub ToolBoxAccessoryTabShowsItsListInsideTheToolBox()
        _program.NewDragAndDropProject()
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_toolBoxC1DockingTab")
        Dim page = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_accessoryTabPage")
        tab.SelectedTab = page
        Application.DoEvents()
        Assert.NotEmpty(_program.Control(Of ListView)("_accessoryListView").Items)
        Assert.Equal(tab.PointToScreen(page.Location), page.PointToScreen(Point.Empty))
    End Sub

    ''' <summary>
    ''' C1Input: on the 3D View tab the tool box's item drop-down opens the item list form named by
    ''' its DropDownFormClassName; unticking the system there and closing the list with Enter leaves
    ''' the system out of the output, and the drop-down counts no item.
    ''' </summary>
    <Fact>
    Public Sub IsometricItemListLeavesAnUntickedSystemOutOfTheOutput()
        Dim doc = _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_isometricViewC1DockingTabPage")
        Dim toolBox = _program.Control(Of MainWindowIsometricViewToolBox)("_isometricToolBox")
        Dim dropDown = Find(Of C1.Win.C1Input.C1DropDownControl)(toolBox, "_selectedItemDropDownList")
        Dim listed As New List(Of String)
        ProgramUnderTest.WhenShown(Of IsometricSelectItemDialog)(
            Sub(list)
                Dim grid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(list, "_isometricDatasGrid")
                For row = grid.Rows.Fixed To grid.Rows.Count - 1
                    listed.Add(CStr(grid(row, 1)))
                    grid(row, 0) = False
                Next
                ProgramUnderTest.Raise(list, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            End Sub)
        dropDown.OpenDropDown()

        Assert.Equal({doc.ActiveSystem.Text}, listed)
        Assert.All(toolBox.IsometricDatas.Cast(Of IsometricData)(), Sub(d) Assert.False(d.IncludeInOutput))
        Assert.Equal(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0076F0014"), 0), dropDown.Text)
    End Sub

    ''' <summary>
    ''' C1Pdf: PDF output with the wiring diagram ticked draws the system's drawing onto a PDF page of
    ''' its own, which replaces the diagram sheet's page in the output.
    ''' </summary>
    <PrinterFact>
    Public Sub PdfOutputHoldsTheWiringDiagramPage()
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim target = Path.Combine(_program.UserFolder, "diagram-" & Guid.NewGuid().ToString("N") & ".pdf")
        Dim counted = 0
        Run("_pdfOutButton", Function(f)
                                 If TypeOf f Is PrintDialog Then
                                     ProgramUnderTest.Raise(Find(Of CheckBox)(f, "selectAllSystemCheck"), "OnClick", EventArgs.Empty)
                                     Dim list = Find(Of CheckedListBox)(f, "printItemSelectList")
                                     For i = 0 To list.Items.Count - 1
                                         Dim report = TryCast(list.Items(i), PrintDialog.ReportObject)
                                         If report IsNot Nothing AndAlso report.No = ReportNo.CadWiring Then list.SetItemChecked(i, True)
                                     Next
                                     counted = CInt(Find(Of Label)(f, "approxPagesLabel").Text)
                                     Find(Of Button)(f, "generateButton").PerformClick()
                                     f.Close()
                                     Return True
                                 End If
                                 If TypeOf f Is PrintPreviewDialog Then
                                     Dim strip = f.Controls.Find("toolStrip", True).OfType(Of ToolStrip)().First()
                                     If Not strip.Enabled Then Return False
                                     strip.Items("pdfOutputButton").PerformClick()
                                     f.Close()
                                     Return True
                                 End If
                                 If f.GetType().FullName.Contains("CommonDialog") Then
                                     f.Controls.OfType(Of ComboBox)().First(Function(c) Not c.Text.Contains("(*.")).Text = target
                                     f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                                     Return True
                                 End If
                                 Return False
                             End Function)

        ' The project summary and one wiring diagram page, drawn by the program into a page-sized picture.
        Dim pdf = Text.Encoding.ASCII.GetString(File.ReadAllBytes(target))
        Assert.Equal(2, counted)
        Assert.Equal(2, Regex.Matches(pdf, "/Type\s*/Page[^s]").Count)
        Assert.Contains(Regex.Matches(pdf, "/Width\s+(\d+)").Cast(Of Match)(), Function(m) CInt(m.Groups(1).Value) > 1000)
    End Sub

    ''' <summary>A control or component of a form by its designer name.</summary>
    Private Shared Function Member(Of T)(form As Object, name As String) As T
        Dim p = form.GetType().GetProperty(name, Flags)
        Return CType(If(p IsNot Nothing, p.GetValue(form), form.GetType().GetField(name, Flags).GetValue(form)), T)
    End Function

    ''' <summary>
    ''' C1Preview: Print shows the report in the preview first, one page at a time as a page-sized
    ''' picture; choosing 50% from the zoom menu shrinks the page and ticks that item.
    ''' </summary>
    <PrinterFact>
    Public Sub PrintPreviewShowsTheReportPageAndZooms()
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim pageWidth As Double = 0
        Dim zoom As Double = 0
        Dim ticked As Boolean = False
        Run("_printButton", Function(f)
                                If TypeOf f Is PrintDialog Then
                                    Find(Of Button)(f, "generateButton").PerformClick()
                                    f.Close()
                                    Return True
                                End If
                                If TypeOf f Is PrintPreviewDialog Then
                                    If Not Member(Of ToolStrip)(f, "toolStrip").Enabled Then Return False
                                    Dim preview = Member(Of C1.Win.C1Preview.C1PrintPreviewControl)(f, "printPreview")
                                    pageWidth = CType(preview.Document, C1.C1Preview.C1PrintDocument).PageLayout.PageSettings.Width.Inches
                                    Member(Of ToolStripMenuItem)(f, "zoom50").PerformClick()
                                    zoom = preview.PreviewPane.ZoomFactor
                                    ticked = Member(Of ToolStripMenuItem)(f, "zoom50").Checked
                                    f.Close()
                                    Return True
                                End If
                                Return False
                            End Function)

        Assert.Equal(8.27, pageWidth, 2)
        Assert.Equal(0.5, zoom)
        Assert.True(ticked)
    End Sub

    ''' <summary>Pixels of the image that are not white.</summary>
    Private Shared Function Drawn(image As Image) As Integer
        Dim bmp = New Bitmap(image)
        Return (From x In Enumerable.Range(0, bmp.Width) From y In Enumerable.Range(0, bmp.Height) Where bmp.GetPixel(x, y).ToArgb() <> Color.White.ToArgb()).Count()
    End Function

    ''' <summary>
    ''' The Central Controls page shows a system as a thumbnail of its drawing (made when the tab is
    ''' shown): AutoCAD export takes the thumbnail again from the system's page before it exports.
    ''' </summary>
    <Fact>
    Public Sub CentralControlThumbnailIsRedrawnFromItsSystemOnExport()
        Dim doc = _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim system = doc.ActiveSystem
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.First(Function(p) p.Tag Is doc.TubingSystems.ItemOfText("Central Controls"))
        tab.SelectedTab = tab.TabPages.First(Function(p) p.Tag Is system)
        Dim thumbnail As SdoImageShape = CentralControl.GetThumbnailImageGroup(system.Key.ToString).Items.Single().tagetObject
        thumbnail.Image = New Bitmap(52, 52)

        Dialog(Of AutoCADExport)(Sub(dialog) dialog.Close(), Sub() _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_cadOutButton").PerformClick())
        Assert.True(Drawn(thumbnail.Image) > 0)
    End Sub

    ''' <summary>
    ''' The update check when the main window is shown, with a registered user: the installed
    ''' versions are written for the licence server, which refuses, so there is nothing to update and
    ''' the updater is not shown.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckAtStartShowsNoUpdaterWhenTheServerRefuses()
        Dim config = Root.LicenseManager.UserConfig
        Dim regId = config.RegId
        Dim status = config.DataStatusFlg
        Dim versionFile = Path.Combine(Root.AppDeclare.UserDataDirectory, "VersionInfo.json")
        Dim shown = False
        Dim closeUpdater = ProgramUnderTest.WhenShown(Of SelectionToolUpdater)(Sub(updater)
                                                                                    shown = True
                                                                                    updater.Close()
                                                                                End Sub)
        Try
            config.RegId = "1"
            config.DataStatusFlg = 2
            File.Delete(versionFile)
            ProgramUnderTest.Raise(_program.Window, "OnShown", EventArgs.Empty)
            Application.DoEvents()
        Finally
            closeUpdater.Dispose()
            config.RegId = regId
            config.DataStatusFlg = status
        End Try

        Assert.False(shown)
        Dim version = String.Join(".", Application.ProductVersion.Split("."c).Take(3))
        Assert.Contains("""version"":""" & version & """", File.ReadAllText(versionFile))
    End Sub
End Class
