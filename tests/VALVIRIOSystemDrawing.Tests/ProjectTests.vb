Imports System.IO

''' <summary>
''' New project, open, save, close and the project's systems, run from the main window as a user
''' runs them. Each test starts its own project and closes it again without saving.
''' </summary>
<Collection("program")>
Public Class ProjectTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Private ReadOnly Property Window As MainWindow
        Get
            Return _program.Window
        End Get
    End Property

    Private Function SystemTabs() As List(Of String)
        Return _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().Where(Function(p) p.TabVisible).Select(Function(p) p.Text).ToList()
    End Function

#Region "driving"
    Private Shared Function Find(Of T As Control)(parent As Control, match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            Dim found As T = If(TypeOf child Is T AndAlso match(DirectCast(child, T)), DirectCast(child, T), Find(child, match))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub Press(form As Form, name As String)
        Find(Of Button)(form, Function(b) b.Name = name).PerformClick()
    End Sub

    Private Sub OkOnFileProperty(Optional edit As Action(Of FileProperty) = Nothing)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        If edit IsNot Nothing Then edit(dialog)
                                                        Press(dialog, "_okButton")
                                                    End Sub)
    End Sub

    Private Sub EnterText(name As String, text As String)
        OkOnFileProperty(Sub(dialog) Find(Of TextBox)(dialog, Function(t) t.Name = name).Text = text)
    End Sub

    Private Sub ClickLink(name As String)
        ClickLink(_program.Control(Of LinkLabel)(name))
    End Sub

    Private Shared Sub ClickLink(link As LinkLabel)
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
    End Sub

    Private Sub Click(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
    End Sub

    Private Function TempProjectPath() As String
        Return Path.Combine(_program.UserFolder, Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
    End Function

    ''' <summary>
    ''' Waits for the start of a two-second step of the clock. Saved compares a new save with the file, and the
    ''' time of its zip entry steps every two seconds: a save now and its check fall in one step.
    ''' </summary>
    Private Shared Sub WaitForTwoSecondStep()
        Do While Date.Now.Second Mod 2 = 1 OrElse Date.Now.Millisecond > 200
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>A new drag and drop project saved under a new name and closed again.</summary>
    Private Function SavedProject() As String
        _program.NewDragAndDropProject()
        Dim target = TempProjectPath()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()
        Return target
    End Function

    ''' <summary>The start page's recent entry (or its remove mark) for a path.</summary>
    Private Function RecentLink(filePath As String, Optional remove As Boolean = False) As LinkLabel
        Return Find(Of LinkLabel)(_program.Control(Of Panel)("_startPanel"), Function(l) filePath.Equals(l.Tag) AndAlso (l.Text = "×") = remove)
    End Function
#End Region

    ''' <summary>Closes whatever the test left open, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    <Fact>
    Public Sub NewDragAndDropProjectOpensItsSystemOnTheDrawingPage()
        Dim doc = _program.NewDragAndDropProject()

        Assert.NotNull(doc)
        Assert.Equal(1, doc.TubingSystems.Cast(Of TubingSystem)().Count(Function(ts) ts.OperationMode = OperationModeKeys.DragAndDropMode))
        Assert.Contains(doc.ActiveSystem.Text, SystemTabs())
        Assert.True(_program.Control(Of Panel)("_mainPanel").Visible)
    End Sub

    <Fact>
    Public Sub NewDesignProjectOpensTheDesignDialogAndClosingItLeavesNoProject()
        Dim designedTitle As String = Nothing
        Dim asked As Boolean = False
        EnterText("_projectTitleTextBox", "Designed")
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(design)
                                                        designedTitle = ProgramUnderTest.Field(Of Document)(design, "_documentCopy").Properties.SubjectName
                                                        ProgramUnderTest.Answer("No", Sub() asked = True)
                                                        design.Close()
                                                    End Sub)
        ClickLink("_startDesignModeLinkLabel")

        ' The design dialog works on the project as its New Project dialog named it, and asks
        ' before its unsaved project is closed.
        Assert.Equal("Designed", designedTitle)
        Assert.True(asked)
        Assert.Null(Window.ActiveDocument)
    End Sub

    ''' <summary>
    ''' A project opened after a new design mode project was left in its design dialog draws its units and pipe on
    ''' its page window (it showed a white page, smaller, with neither).
    ''' </summary>
    <Fact>
    Public Sub ProjectOpenedAfterALeftDesignProjectDrawsItsUnits()
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Dim target = TempProjectPath()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()
        OkOnFileProperty()
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(design)
                                                        ProgramUnderTest.Answer("No")
                                                        design.Close()
                                                    End Sub)
        ClickLink("_startDesignModeLinkLabel")

        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Application.DoEvents()
        Dim client = _program.Page.WindowClient
        Using shown As New Bitmap(client.Width, client.Height)
            client.DrawToBitmap(shown, client.ClientRectangle)
            Dim paperAndMargin = {SpgDrawingConfig.PaperColor.ToArgb(), SpgDrawingConfig.MarginColor.ToArgb()}
            Assert.True(Enumerable.Range(0, shown.Width).Any(Function(x) Enumerable.Range(0, shown.Height).Any(Function(y) Not paperAndMargin.Contains(shown.GetPixel(x, y).ToArgb()))))
        End Using
    End Sub

    <Fact>
    Public Sub NewQuotationProjectGoesBackFromTheIndoorUnitsToTheProjectDialog()
        Dim projectDialogs As Integer = 0
        Dim caption As String = Nothing
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                projectDialogs += 1
                ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
                    Sub(units)
                        caption = units.Text
                        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(again)
                                                                        projectDialogs += 1
                                                                        Press(again, "_cancelButton")
                                                                    End Sub)
                        Press(units, "_backButton")
                    End Sub)
                Press(dialog, "_okButton")
            End Sub)
        Click("_newQuotation")

        Assert.Equal(2, projectDialogs)
        Assert.Null(Window.ActiveDocument)
        ' The caption (text D0029F0000, shared with the LC dialog) is no form's name.
        Assert.Equal("Select Indoor Units", caption)
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenGivesBackTheProject()
        Dim doc = _program.NewDragAndDropProject()
        doc.Properties.SubjectName = "Round trip"
        Dim target = TempProjectPath()
        Dim systems = doc.TubingSystems.Count

        WaitForTwoSecondStep()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        Assert.True(File.Exists(target))
        Assert.Equal(target, doc.FilePath)
        Assert.True(doc.Saved)
        _program.CloseProject()
        Assert.Null(Window.ActiveDocument)

        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Assert.NotNull(Window.ActiveDocument)
        Assert.Equal(target, Window.ActiveDocument.FilePath)
        Assert.Equal("Round trip", Window.ActiveDocument.Properties.SubjectName)
        Assert.Equal(systems, Window.ActiveDocument.TubingSystems.Count)
    End Sub

    <Fact>
    Public Sub RecentProjectOpensFromTheStartPageAndItsEntryCanBeRemoved()
        Dim target = SavedProject()
        Dim other = SavedProject()
        Assert.Equal({other, target}, Window.FileAccessHistries.Take(2))

        ClickLink(RecentLink(target))
        Assert.Equal(target, Window.ActiveDocument.FilePath)
        ' The start page is hidden while the project's system pages are made; its system page still fills the
        ' docking tab below the tab strip, as after File > Open.
        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Assert.Equal(tabs.ClientSize.Width, tabs.SelectedTab.Width)
        Assert.True(tabs.SelectedTab.Top > 0)
        Assert.Equal(target, Window.FileAccessHistries.First())
        Assert.Equal(1, Window.FileAccessHistries.Count(Function(h) h = target))
        _program.CloseProject()

        ClickLink(RecentLink(target, remove:=True))
        Assert.DoesNotContain(target, Window.FileAccessHistries)
        Assert.Null(RecentLink(target))
        Assert.NotNull(RecentLink(other))

        ProgramUnderTest.Answer("OK")
        ClickLink("_removeRecentAllLinkLabel")
        Assert.Empty(Window.FileAccessHistries)
        Assert.Null(RecentLink(other))

        ' An entry whose file has gone says so and offers to drop the entry.
        Dim gone = SavedProject()
        File.Delete(gone)
        ProgramUnderTest.Answer("OK", Sub(box) ProgramUnderTest.Answer("Yes"))
        ClickLink(RecentLink(gone))
        Assert.Empty(Window.FileAccessHistries)
    End Sub

    ''' <summary>
    ''' The window takes file drops; a project dropped on the start page opens and is shown with its path, as
    ''' after File > Open.
    ''' </summary>
    <Fact>
    Public Sub QuotationOnlyProjectFileOpensWhenDropped()
        Dim target = Path.ChangeExtension(SavedProject(), Document.DefaultFileExtensionForQuatationOnly)
        File.Move(Path.ChangeExtension(target, Document.DefaultFileExtension), target)
        Dim drop As New DataObject(DataFormats.FileDrop, New String() {target})

        Assert.True(Window.AllowDrop)
        ProgramUnderTest.Raise(Window, "OnDragDrop", New DragEventArgs(drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal(target, Window.ActiveDocument.FilePath)
        Assert.True(_program.Control(Of Panel)("_mainPanel").Visible)
        Assert.Contains(target, _program.Control(Of C1.Win.C1Ribbon.RibbonLabel)("_filePathLabel").Text)
    End Sub

    ''' <summary>
    ''' The program started with a saved project as its argument (as a file manager starts it) shows that project
    ''' once its window is shown, whichever of Activated and Shown comes first (Mono raises Shown first, and no
    ''' Activated without a window manager): start page hidden, the project's systems in the tabs, Save enabled,
    ''' its zoom beside the slider. A file named with /TempFile opens untitled and is deleted; the recent list
    ''' keeps its entries.
    ''' </summary>
    <Fact>
    Public Sub ProjectOpensFromTheCommandLine()
        Dim target = SavedProject()
        _program.StartedWith({target}, Sub()
                                           Assert.False(_program.Control(Of Panel)("_startPanel").Visible)
                                           Assert.Equal(target, Window.ActiveDocument.FilePath)
                                           Assert.Contains(Window.ActiveDocument.ActiveSystem.Text, SystemTabs())
                                           Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Save").Enabled)
                                           Assert.Equal("100%", _program.Control(Of C1.Win.C1Ribbon.RibbonLabel)("_zoomLabel").Text)
                                       End Sub)

        Dim temp = TempProjectPath()
        File.Copy(target, temp)
        _program.StartedWith({temp, "/TempFile"}, Sub()
                                                      Assert.Equal("", Window.ActiveDocument.FilePath)
                                                      Assert.False(File.Exists(temp))
                                                      Assert.Equal(target, Window.FileAccessHistries.First())
                                                  End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheOpenedFileAndAutosaveABackupBesideIt()
        Dim target = SavedProject()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Dim doc = Window.ActiveDocument
        doc.TubingSystems.ItemAt(0).Text = "Saved again"
        Assert.False(doc.Saved)

        WaitForTwoSecondStep()
        Click("_appMenu_Save")
        Assert.True(doc.Saved)
        ProgramUnderTest.Raise(_program.Control(Of Timer)("_autoSaveTimer"), "OnTick", EventArgs.Empty)
        Assert.True(File.Exists(Path.ChangeExtension(target, Nothing) & "_autobackup" & Document.DefaultFileExtension))
        _program.CloseProject()

        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Assert.Equal("Saved again", Window.ActiveDocument.TubingSystems.ItemAt(0).Text)
    End Sub

    <Fact>
    Public Sub ClosingAsksToSaveAChangedProjectAndCancelKeepsIt()
        Dim doc = _program.NewDragAndDropProject()
        Assert.False(doc.Saved)

        ProgramUnderTest.Answer("Cancel")
        Click("_appMenu_Quit")
        Assert.True(Window.Visible)
        Assert.Same(doc, Window.ActiveDocument)

        ProgramUnderTest.Answer("No")
        Click("_appMenu_Close")
        Assert.Null(Window.ActiveDocument)
        Assert.False(_program.Control(Of Panel)("_mainPanel").Visible)
    End Sub

    <Fact>
    Public Sub DesignFileClosedInItsDesignDialogLeavesTheOpenProjectWorking()
        Dim designed = _program.NewDragAndDropProject()
        designed.ActiveSystem.OperationMode = OperationModeKeys.DESIGN
        Dim target = TempProjectPath()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()

        Dim doc = _program.NewDragAndDropProject()
        Dim systems = doc.TubingSystems.Count
        ProgramUnderTest.Answer("No")
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(design)
                                                        ProgramUnderTest.Answer("No")
                                                        design.Close()
                                                    End Sub)
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Assert.Same(doc, Window.ActiveDocument)
        ' The project still shown takes a new system.
        OkOnFileProperty()
        Click("_systemAddRibbonButton")
        Assert.Equal(systems + 1, doc.TubingSystems.Count)
    End Sub

    <Fact>
    Public Sub ProjectPropertiesChangeTheProject()
        Dim doc = _program.NewDragAndDropProject()
        EnterText("_projectTitleTextBox", "Renamed")
        Click("_ribbonButton_Project")
        Assert.Equal("Renamed", doc.Properties.SubjectName)
    End Sub

    ''' <summary>Save As into a new file, close the project and open the file again.</summary>
    Private Sub SaveAsAndReopen()
        Dim target = TempProjectPath()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
    End Sub

    ''' <summary>
    ''' The refrigerant limit density unit (Ld) chosen in Project Properties is kept through Save As and Open, and so are
    ''' the decimals of a static pressure in in.wg. (as a North American project has them).
    ''' </summary>
    <Fact>
    Public Sub ProjectPropertiesLimitDensityUnitIsSavedWithTheProject()
        With _program.NewDragAndDropProject().UnitSetting
            .UnitSettingDict(PhysicalUnitType.Pressure) = PhysicalUnit.In_WG
            .UnitDecimalDict(PhysicalUnitType.Pressure) = 2
        End With
        OkOnFileProperty(Sub(dialog)
                             Dim units = ProgramUnderTest.Field(Of Object)(dialog, "_unitSettiongControl1")
                             ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(units, "grid")(ProgramUnderTest.Field(Of Integer)(units, "DensityRow"), 1) = "lbs/feet³"
                         End Sub)
        Click("_ribbonButton_Project")
        SaveAsAndReopen()
        Assert.Equal("lbs/feet³", Window.ActiveDocument.UnitSetting.LimitDensityUnit)
        Assert.Equal(2, Window.ActiveDocument.UnitSetting.UnitDecimalDict(PhysicalUnitType.Pressure))
    End Sub

    <Fact>
    Public Sub SystemPropertiesRenameTheSystemTab()
        Dim doc = _program.NewDragAndDropProject()
        doc.Properties.Cycle = CycleKeys.Hz60
        Dim title = doc.Properties.SubjectName
        EnterText("_systemNameTextBox", "Ground floor")
        Click("_systemRibbonButton")
        Assert.Equal("Ground floor", doc.ActiveSystem.Text)
        Assert.Contains("Ground floor", SystemTabs())
        ' The project's title and frequency, not shown in System Properties, stay as they were.
        Assert.Equal(Of Object)({title, CycleKeys.Hz60}, {doc.Properties.SubjectName, doc.Properties.Cycle})
    End Sub

    <Fact>
    Public Sub SystemPropertiesCopyFloorDialogNamesItsBoxes()
        _program.NewDragAndDropProject()
        Dim labels As New List(Of String)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                             ProgramUnderTest.Field(Of RadioButton)(dialog, "_separateDrawing").Checked = True
                             ProgramUnderTest.Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = ProgramUnderTest.Field(Of TabPage)(dialog, "_floorTabPage")
                             Press(dialog, "_newFloorButton")
                             ProgramUnderTest.WhenShown(Of CopyFloor)(Sub(copy)
                                                                          labels.AddRange({"_floorLabel", "_nameLabel", "_elevationLabel"}.Select(Function(n) ProgramUnderTest.Field(Of Label)(copy, n).Text))
                                                                          Press(copy, "_cancelButton")
                                                                      End Sub)
                             Press(dialog, "_copyFloorButton")
                             ' A second floor at the first one's elevation: OK refuses them, saying why.
                             Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_floorsGrid")
                             Press(dialog, "_newFloorButton")
                             grid(1, 1) = "1F" : grid(2, 1) = "2F"
                             ProgramUnderTest.Answer("OK", Sub(box) labels.Add(ProgramUnderTest.Field(Of String)(box, "msgbox_text")))
                             Press(dialog, "_okButton")
                             grid(2, 2) = 3.5D
                             ' OK again after the refused close has passed (the dialog closes on a click's result after the click).
                             OkOnFileProperty()
                         End Sub)
        Click("_systemRibbonButton")
        Assert.Equal({"Floor to copy :", "New floor name :", "New floor elevation :", "Two floors have the same elevation. Give each floor an elevation of its own."}, labels)
    End Sub

    <Fact>
    Public Sub NewDuplicateAndDeleteSystemChangeTheSystemTabs()
        Dim doc = _program.NewDragAndDropProject()
        Dim first = doc.ActiveSystem.Text
        Dim tabs = SystemTabs().Count

        EnterText("_systemNameTextBox", "Added")
        Click("_systemAddRibbonButton")
        Assert.Equal(tabs + 1, SystemTabs().Count)
        Assert.Equal("Added", doc.ActiveSystem.Text)

        ' Duplicated in the wiring view, the copy opens in the wiring view.
        Dim wireView = _program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)("_wireViewRibbonToggleButton")
        wireView.PerformClick()
        ProgramUnderTest.Answer("OK")
        Click("_systemCopyRibbonButton")
        Assert.Equal(tabs + 2, SystemTabs().Count)
        Assert.True(wireView.Pressed)
        Assert.Equal(InputModeTypes.Wiring, _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper").InputMode)

        ProgramUnderTest.Answer("Yes")
        _program.Control(Of ToolStripMenuItem)("_deleteSystemMenuItem").PerformClick()
        Assert.Equal(tabs + 1, SystemTabs().Count)
        Assert.Contains(first, SystemTabs())
        Assert.Contains("Added", SystemTabs())

        ' The first tab deleted, the system taking its place is the one worked on and stays first (Central Controls did).
        _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").SelectedIndex = 0
        ProgramUnderTest.Answer("Yes")
        _program.Control(Of ToolStripMenuItem)("_deleteSystemMenuItem").PerformClick()
        Assert.Equal({"Added", "Added"}, {_program.Control(Of TubingSystem)("_activeSystem").Text, doc.TubingSystems.ItemAt(0).Text})
    End Sub

    <Fact>
    Public Sub SystemPropertiesKeepTheNamedNewRoomAndDropTheBlankOne()
        Dim doc = _program.NewDragAndDropProject()
        doc.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
        Dim shown As New List(Of String)
        Dim freshAirRH As Decimal
        OkOnFileProperty(Sub(dialog)
                             Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_roomsGrid")
                             ' The Rooms tab, New, then the name typed into the row's name cell; a second New row stays unnamed.
                             ProgramUnderTest.Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = ProgramUnderTest.Field(Of TabPage)(dialog, "_roomTabPage")
                             Press(dialog, "_newRoomButton")
                             grid.StartEditing(grid.Rows.Count - 1, 2, "H"c)
                             grid.Editor.Text = "Hall"
                             grid.FinishEditing()
                             Dim columns = Function(caption As String) grid.Cols.Cast(Of C1.Win.C1FlexGrid.Column)().Where(Function(c) (CStr(grid(grid.Rows.Fixed - 1, c.Index)) & "").StartsWith(caption)).Select(Function(c) c.Index)
                             ' A cell of the row typed: its first key opening the editor, the rest typed after it.
                             Dim type = Sub(caption As String, first As Char, rest As String)
                                            grid.ShowCell(grid.Rows.Count - 1, columns(caption).First())
                                            grid.StartEditing(grid.Rows.Count - 1, columns(caption).First(), first)
                                            Find(Of TextBox)(grid.Editor, Function(t) True).SelectedText = rest
                                            grid.FinishEditing()
                                        End Sub
                             ' Its cooling load typed as 4.5, its volume as 75 (the first key put in as typed, not reformatted to 7.00).
                             type("Cooling", "4"c, ".5")
                             type("Volume", "7"c, "5")
                             ' A fresh air heating DB set (the grid then shows the stored fresh air humidity).
                             grid(grid.Rows.Count - 1, columns("DB").Last()) = 20D
                             Press(dialog, "_newRoomButton")
                             freshAirRH = CDec(grid(grid.Rows.Count - 2, columns("RH").Last()))
                             shown.Add(CStr(grid(grid.Rows.Fixed - 2, columns("Room Location").First())))
                             shown.Add(CStr(grid(grid.Rows.Count - 1, columns("Movement of People").First())))
                             shown.Add(CStr(grid(grid.Rows.Count - 1, columns("Ventilation").First())))
                             shown.Add(ProgramUnderTest.Field(Of GroupBox)(dialog, "_roomImpExpGroupBox").Text)
                         End Sub)
        Click("_systemRibbonButton")
        Assert.Equal({"Hall"}, doc.ActiveSystem.Rooms.Cast(Of Room)().Select(Function(r) r.RoomName).ToArray())
        Assert.Equal(4.5D, doc.ActiveSystem.Rooms.Cast(Of Room)().Single().LoadCooling)
        Assert.Equal(75D, doc.ActiveSystem.Rooms.Cast(Of Room)().Single().Volume)
        ' Its fresh air humidity is kept as shown, in %, also in Fahrenheit (it was taken for a temperature).
        Assert.Equal(freshAirRH, doc.ActiveSystem.Rooms.Cast(Of Room)().Single().AFARH)
        ' Reopened and OK'd, it stays (the grid showed it turned into degrees and kept that).
        OkOnFileProperty()
        Click("_systemRibbonButton")
        Assert.Equal(freshAirRH, doc.ActiveSystem.Rooms.Cast(Of Room)().Single().AFARH)
        ' The heading over the room's location and a new room's movement and ventilation cells show texts, not IDs;
        ' the box of the Import / Export buttons (a Floors and Rooms workbook) is not headed by its designer name.
        Assert.Equal({"For VRF calculation", "Restricted", "Mechanical", "Floors and Rooms"}, shown)
    End Sub

    ''' <summary>
    ''' System Properties ▸ Rooms: a room's cooling WB, then DB, put in above its range is taken as its maximum, and the
    ''' humidity shown beside it is the one of that maximum, as for a room given the maximum itself (it was worked out
    ''' from the value put in, over the one of the maximum).
    ''' </summary>
    <Fact>
    Public Sub RoomCoolingTemperatureAboveItsRangeGivesTheHumidityOfItsMaximum()
        _program.NewDragAndDropProject()
        Dim maximums As New List(Of Decimal)
        Dim humidities As New List(Of Decimal)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_roomsGrid")
                                                        ProgramUnderTest.Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = ProgramUnderTest.Field(Of TabPage)(dialog, "_roomTabPage")
                                                        Dim column = Function(caption As String) Enumerable.Range(0, grid.Cols.Count).First(Function(c) (CStr(grid(grid.Rows.Fixed - 1, c)) & "").StartsWith(caption))
                                                        Press(dialog, "_newRoomButton")
                                                        Press(dialog, "_newRoomButton")
                                                        Dim first = grid.Rows.Count - 2
                                                        For Each caption In {"WB", "DB"}
                                                            grid(first, column(caption)) = 99D
                                                            maximums.Add(CDec(grid(first, column(caption))))
                                                            grid(first + 1, column(caption)) = maximums.Last()
                                                            humidities.AddRange({CDec(grid(first, column("RH"))), CDec(grid(first + 1, column("RH")))})
                                                        Next
                                                        Press(dialog, "_cancelButton")
                                                    End Sub)
        Click("_systemRibbonButton")
        Assert.All(maximums, Sub(m) Assert.True(m < 99D))
        Assert.Equal({humidities(1), humidities(3)}, {humidities(0), humidities(2)})
    End Sub

    ''' <summary>
    ''' System Properties ▸ Rooms of a project in °F: a room exported to a Floors and Rooms workbook imports back
    ''' (its area, volume and load cells were checked against limits overflowing in °F).
    ''' </summary>
    <Fact>
    Public Sub RoomsExportedToExcelImportBackInFahrenheit()
        ' An R454B system: an R32 system's rooms are not exported.
        _program.NewDragAndDropProject(Function(d) d.RefrigerantType <> RefrigerantTypeKeys.R32).UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
        Dim book = Path.Combine(_program.UserFolder, "rooms.xlsx")
        Dim messages As New List(Of String)
        Dim rooms = 0
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_roomsGrid")
                                                        ProgramUnderTest.Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = ProgramUnderTest.Field(Of TabPage)(dialog, "_roomTabPage")
                                                        Press(dialog, "_newRoomButton")
                                                        grid.StartEditing(grid.Rows.Count - 1, 2, "H"c)
                                                        grid.Editor.Text = "Hall"
                                                        grid.FinishEditing()
                                                        Press(dialog, "_exportButton")
                                                        Press(dialog, "_importButton")
                                                        rooms = grid.Rows.Count - grid.Rows.Fixed
                                                        Press(dialog, "_cancelButton")
                                                    End Sub)
        ' The file dialogs get the workbook's path; Export's offer to open it is answered No.
        Using ProgramUnderTest.Answering(Function(f)
                                             If f.GetType().Name = "DialogForm" Then
                                                 Dim fileDialog = ProgramUnderTest.Field(Of CommonDialog)(f, "owner")
                                                 ProgramUnderTest.Field(Of ComboBox)(fileDialog, "fileNameComboBox").Text = book
                                                 ProgramUnderTest.Field(Of Button)(fileDialog, "openSaveButton").PerformClick()
                                             ElseIf ProgramUnderTest.IsMessageBox(f) Then
                                                 messages.Add(ProgramUnderTest.Field(Of String)(f, "msgbox_text"))
                                                 f.DialogResult = DialogResult.No
                                             End If
                                             Return True
                                         End Function)
            Click("_systemRibbonButton")
        End Using
        Assert.Equal({MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0053M0003")}, messages)
        Assert.Equal(2, rooms)
        ' The workbook heads each column it fills: the rooms' loads and RoT mark (N-Q, the rooms grid's Load columns) and the unit texts in S2-S4.
        Dim cells = OutputTests.SheetCells(book).Single()
        Assert.Equal({"Cooling load", "Sensible load", "Heating load", "RoT"}, {"N2", "O2", "P2", "Q2"}.Select(Function(k) cells.SingleOrDefault(Function(c) c.Key = k).Value))
        Assert.Equal({"Temperature", "Capacity", "Length"}, cells.Where(Function(c) c.Key.StartsWith("S")).Select(Function(c) cells.SingleOrDefault(Function(h) h.Key = "R" & c.Key.Substring(1)).Value))
    End Sub

    ''' <summary>System Properties ▸ Rooms of an R32 system in a project in feet: a room's refrigerant density shows in lbs/ft³ as the density in kg/m³ of the same room in metres, converted.</summary>
    <Fact>
    Public Sub RoomDensityInAFeetProjectIsTheMetricDensityConverted()
        Dim doc = _program.NewDragAndDropProject(Function(d) d.RefrigerantType = RefrigerantTypeKeys.R32)
        _program.DropFromToolBox(0, 300, 100)
        With doc.ActiveSystem.Rooms.Add()
            .RoomName = "Hall"
            .Area = 20D
            .Volume = 50D
        End With
        Dim shown = Function()
                        Dim density As Decimal
                        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                                        Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_roomsGrid")
                                                                        Dim col = Enumerable.Range(0, grid.Cols.Count).First(Function(c) CStr(grid(grid.Rows.Fixed - 1, c)) = "Allowable Refrigerant Density")
                                                                        density = CDec(grid(grid.Rows.Fixed, col))
                                                                        Press(dialog, "_cancelButton")
                                                                    End Sub)
                        Click("_systemRibbonButton")
                        Return density
                    End Function
        Dim metric = shown()
        doc.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        doc.UnitSetting.LimitDensityUnit = "lbs/feet³"
        Assert.Equal(ConvertValue.DensityKgmeter_to_LbFeet(metric), shown())
    End Sub

    ''' <summary>
    ''' System Properties ▸ Rooms: a room's rule of thumb changed in its details (the row's button, then Close) is kept by
    ''' OK and dropped by Cancel (the dialog's copy of the room held the system room's coefficients themselves, so Cancel
    ''' kept the change).
    ''' </summary>
    <Fact>
    Public Sub SystemPropertiesCancelLeavesTheRoomsRuleOfThumb()
        Dim doc = _program.NewDragAndDropProject()
        Dim room = doc.ActiveSystem.Rooms.Add()
        room.RoomName = "Hall"
        room.ROTCheck = True
        Dim before = room.ROTValue.Cooling
        For Each button In {"_cancelButton", "_okButton"}
            ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                            Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_roomsGrid")
                                                            ProgramUnderTest.Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = ProgramUnderTest.Field(Of TabPage)(dialog, "_roomTabPage")
                                                            ProgramUnderTest.Raise(grid, "OnCellButtonClick", New C1.Win.C1FlexGrid.RowColEventArgs(grid.Rows.Fixed, 1))
                                                            Dim cooling = ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_rotCoolUpDown")
                                                            cooling.Value += 10 * cooling.Increment
                                                            Press(dialog, "_roomDetailCloseButton")
                                                            Press(dialog, button)
                                                        End Sub)
            Click("_systemRibbonButton")
            If button = "_cancelButton" Then Assert.Equal(before, room.ROTValue.Cooling)
        Next
        Assert.True(room.ROTValue.Cooling > before)
    End Sub

    ''' <summary>A new project left at the Dx kit (DDC) mode Standard is not taken for High Ambient.</summary>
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

    ''' <summary>
    ''' New Project with Renewal Mode ticked (the data's VRF heat pump R32 has a renewal piping table): Automatic Piping
    ''' sizes the main pipe from that table, its size label's context menu offers the pipe diameter, and a diameter
    ''' entered there shows on the label and in the error list.
    ''' </summary>
    <Fact>
    Public Sub NewProjectInRenewalModeSizesFromTheRenewalTableAndTakesAPipeDiameter()
        Dim offered = False
        OkOnFileProperty(Sub(dialog)
                             Dim renewal = Find(Of CheckBox)(dialog, Function(c) c.Name = "_renewalModeCheckBox")
                             offered = renewal.Visible
                             renewal.Checked = True
                         End Sub)
        ClickLink("_startDragAndDropModeLinkLabel")
        Assert.True(offered)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 300)
        _program.DropFromToolBox(1, 450, 300)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Dim system = Window.ActiveDocument.ActiveSystem, main = system.MainTube
        Dim label = Function() _program.Page.Shapes.OfType(Of Belnedex.DrawingObjects.SdoTextShape)().First(Function(s) TypeOf s.Tag Is Comment AndAlso CType(s.Tag, Comment).OwnerObject Is main)
        ' 8 HP: gas 25.4 from the renewal table (the standard table gives 22.2).
        Assert.Contains("12.7 / 25.4", label().Text)
        Assert.Contains("_editPipeDiameter", _program.RightClick(label()))
        ' The item lies over the drawing: as the menu closes, the pointer is over the drawing again, which then takes the focus.
        Cursor.Position = _program.Page.WindowClient.PointToScreen(_program.Middle(label()))
        _program.MenuItem("_editPipeDiameter")
        Dim editor = _program.Page.WindowClient.Controls.OfType(Of NumericUpDown)().Single()
        editor.Text = "15.9"
        ProgramUnderTest.Raise(editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Contains("15.9 / 25.4", label().Text)
        Assert.Contains(system.ErrorLists, Function(e) e.ErrorTypeKey = ErrorListTypeKeys.PipeDiameterForRenewal AndAlso e.RelatedObject Is main)
    End Sub

    ''' <summary>Project Properties' OK keeps the active system's leak detector and battery kit defaults.</summary>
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

    ''' <summary>
    ''' Each division the Type list offers is the one the dialog hands to the new system: the radios of the
    ''' type, shown or not, do not put another division in its place (the three VRF divisions once shared
    ''' one system category, so each choice gave the first division).
    ''' </summary>
    <Fact>
    Public Sub EachTypeOfTheListIsTheDivisionTheDialogGives()
        Dim given As New List(Of Tuple(Of Object, Object))
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                Dim type = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeComboBox")
                For Each division In type.Items.Cast(Of FixedSystemDivision)().ToList()
                    type.SelectedItem = division
                    given.Add(Tuple.Create(Of Object, Object)(division, GetType(FileProperty).GetMethod("GetSystemDivision", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dialog, Nothing)))
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))

        Assert.Equal(3, given.Count)
        For Each pair In given
            Assert.Same(pair.Item1, pair.Item2)
        Next
    End Sub

    ''' <summary>
    ''' OK in the System Properties of a VRF system keeps the editing and piping buttons and the
    ''' seasonal power consumption button as they were; so does going to another tab and back.
    ''' </summary>
    <Fact>
    Public Sub SystemPropertiesOkKeepsTheVrfSystemsButtons()
        Dim doc = _program.NewDragAndDropProject()
        Assert.Equal(GlobalModule.ProductEnum.VRF, doc.ActiveSystem.Product)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()

        For Each name In {"_autoTubeRibbonButton", "_clearPipeRibbonButton", "_cutRibbonButton", "_copyRibbonButton", "_pasteRibbonButton"}
            Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).Enabled, name)
        Next
        Dim spc = _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_spcRibbonButton")
        Assert.True(spc.Visible)

        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim systemTab = tabs.SelectedIndex
        tabs.SelectedIndex = tabs.TabPages.IndexOf(tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) p.Text = "Central Controls"))
        tabs.SelectedIndex = systemTab
        Assert.True(spc.Visible)
    End Sub

    ''' <summary>System Properties show a new system's design conditions, its fresh air intake ones too, within their limits.</summary>
    <Fact>
    Public Sub SystemPropertiesShowTheNewSystemsDesignConditionsWithinTheirLimits()
        _program.NewDragAndDropProject()
        Dim colours As New Dictionary(Of String, Color)
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                For Each name In {"_intCoolDBNumeric", "_outCoolDBNumeric", "_afaCoolDBNumeric", "_afaCoolWBNumeric", "_afaRHNumeric", "_afaHeatDBNumeric"}
                    colours(name) = ProgramUnderTest.Field(Of NumericUpDown)(dialog, name).BackColor
                Next
                Press(dialog, "_cancelButton")
            End Sub)
        Click("_systemRibbonButton")
        Assert.Equal(6, colours.Count)
        Assert.All(colours, Sub(c) Assert.NotEqual(Color.Red, c.Value))
    End Sub

    ''' <summary>An opened project's indoor unit and ventilator property dialogs work on the opened project (not on the one closed before).</summary>
    <Fact>
    Public Sub PropertyDialogsOfAnOpenedProjectWorkOnIt()
        _program.NewDragAndDropProject()
        _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tabs.SelectedIndex = tabs.TabPages.IndexOf(tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) p.Text = "Ventilators"))
        _program.Drop(300, 200, "_heatExchangerListView", Function(tag) True)
        SaveAsAndReopen()

        Dim shown As New List(Of Document)
        For Each name In {"Ventilators", Window.ActiveDocument.TubingSystems.Cast(Of TubingSystem)().First().Text}
            tabs.SelectedIndex = tabs.TabPages.IndexOf(tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) p.Text = name))
            Dim system = _program.Control(Of TubingSystem)("_activeSystem")
            _program.RightClick(If(name = "Ventilators", system.Ventilators.Cast(Of Ventilator)().First().Shape, system.IndoorUnits.Cast(Of IndoorUnit)().First().Shape))
            ProgramUnderTest.WhenShown(Function(f) TypeOf f Is VentilatorProperty OrElse TypeOf f Is IndoorUnitProperty,
                                       Sub(dialog)
                                           shown.Add(CType(dialog, DialogBaseBase).CurrentDocument)
                                           Press(dialog, "_cancelButton")
                                       End Sub)
            _program.MenuItem("_propertyMenuItem")
        Next
        Assert.Equal(2, shown.Count)
        Assert.All(shown, Sub(d) Assert.Same(Window.ActiveDocument, d))
    End Sub

End Class
