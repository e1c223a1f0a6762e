''' <summary>
''' A new design-mode project made from the start page: the design dialog's indoor units, systems
''' and outdoor units, as a user builds them, and the piping that puts them on the page.
''' </summary>
<Collection("program")>
Public Class DesignModeTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Runs action on form once no dialog it owns is shown any more.</summary>
    Private Shared Sub WhenOnTop(Of T As Form)(form As T, action As Action(Of T))
        ProgramUnderTest.WhenShown(Function(f) f Is form AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(o) o.Visible AndAlso o.Owner Is form), Sub(f) action(form))
    End Sub

    ''' <summary>Closes the design dialog of a new project, answering No to its save question.</summary>
    Private Shared Sub CloseUnsaved(design As DesignDialog)
        ProgramUnderTest.Answer("No")
        design.Close()
    End Sub

    ''' <summary>Closes the project the test made, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>A new design-mode project from the start page: New Project confirmed, then design runs on the design dialog.</summary>
    Private Sub NewDesignProject(design As Action(Of DesignDialog))
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of DesignDialog)(design)
        Dim link = _program.Control(Of LinkLabel)("_startDesignModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
    End Sub

    ''' <summary>New on the indoor unit tab: the first type (it brings its first model), set up, OK; then runs on the dialog.</summary>
    Private Sub NewIndoorUnit(design As DesignDialog, [then] As Action(Of DesignDialog), Optional setUp As Action(Of IndoorUnitProperty) = Nothing)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(Sub(iu)
                                                              ProgramUnderTest.Field(Of ComboBox)(iu, "_typeComboBox").SelectedIndex = 0
                                                              setUp?.Invoke(iu)
                                                              ProgramUnderTest.Field(Of Button)(iu, "_okButton").PerformClick()
                                                              WhenOnTop(design, [then])
                                                          End Sub)
        ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = 0
        ProgramUnderTest.Field(Of Button)(design, "_newButton").PerformClick()
    End Sub

    ''' <summary>New on the combination tab: the first system type (or the one set up), OK, then OK or Cancel in the outdoor unit dialog; then runs on the dialog.</summary>
    Private Sub NewSystem(design As DesignDialog, outdoorUnitButton As String, [then] As Action(Of DesignDialog), Optional setUp As Action(Of SelectDesignSystemDialog) = Nothing)
        ProgramUnderTest.WhenShown(Of SelectDesignSystemDialog)(
            Sub(sys)
                ProgramUnderTest.WhenShown(Of OutdoorUnitProperty)(Sub(ou)
                                                                       ProgramUnderTest.Field(Of Button)(ou, outdoorUnitButton).PerformClick()
                                                                       WhenOnTop(design, [then])
                                                                   End Sub)
                setUp?.Invoke(sys)
                ProgramUnderTest.Field(Of Button)(sys, "_okButton").PerformClick()
            End Sub)
        ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
        ProgramUnderTest.Field(Of Button)(design, "_newButton").PerformClick()
    End Sub

    Private Shared Function SystemNodes(design As DesignDialog) As TreeNodeCollection
        Return ProgramUnderTest.Field(Of TreeView)(design, "_comboTree").Nodes(0).Nodes
    End Function

    ''' <summary>On the combination tab: the first system selected, the first <paramref name="count"/> units of its unit list put into it (Add).</summary>
    Private Shared Sub AddToFirstSystem(design As DesignDialog, Optional count As Integer = 1)
        ProgramUnderTest.Field(Of TreeView)(design, "_comboTree").SelectedNode = SystemNodes(design)(0)
        Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(design, "_comboIuGrid")
        grid.Select(grid.Rows.Fixed, 1, grid.Rows.Fixed + count - 1, 1)
        ProgramUnderTest.Field(Of Button)(design, "_addButton").PerformClick()
    End Sub

    <Fact>
    Public Sub NewDesignProjectBuildsASystemWithItsUnitsOnThePage()
        Dim tree As String() = Nothing
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d1) NewSystem(design, "_okButton",
                    Sub(d2)
                        ' The unit, still in no system, goes into the new system, and Piping Schematic ends the dialog.
                        AddToFirstSystem(design)
                        tree = SystemNodes(design).Cast(Of TreeNode)().Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text.Trim()))).ToArray()
                        ProgramUnderTest.Field(Of Button)(design, "_pipingButton").PerformClick()
                    End Sub))
            End Sub)

        Assert.Equal({"System 1 - OU-V080:IU-C028"}, tree)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal("System 1", ts.Text)
        Dim ou = Assert.Single(ts.OutdoorUnits.Cast(Of OutdoorUnit)())
        Dim iu = Assert.Single(ts.IndoorUnits.Cast(Of IndoorUnit)())
        Assert.Contains(ou.Shape, ts.SdoPage.Shapes.Cast(Of Object)())
        Assert.Contains(iu.Shape, ts.SdoPage.Shapes.Cast(Of Object)())
        ' The piping joins the indoor unit to the outdoor unit.
        Assert.IsType(Of Tube)(Assert.Single(iu.InItems))
        Assert.Same(ou, Assert.Single(ts.MainTube.InItems))

        ' Design again and Piping Schematic again: the system keeps its one pipe, and the page one shape of each.
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_pipingButton").PerformClick())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_designRibbonButton").PerformClick()
        Dim tube = Assert.Single(ts.Tubes.Cast(Of Tube)())
        Assert.Same(tube, Assert.Single(Assert.Single(ts.IndoorUnits.Cast(Of IndoorUnit)()).InItems))
        Dim shapes = ts.SdoPage.Shapes.Cast(Of Belnedex.DrawingObjects.SdoShape)()
        Assert.Equal({1, 1, 1}, {GetType(OutdoorUnit), GetType(IndoorUnit), GetType(Tube)}.Select(Function(t) shapes.Count(Function(s) t.IsInstanceOfType(s.Tag))))

        ' Design again with a second indoor unit put into the piped system: Piping Schematic places it on the page, and
        ' Automatic Piping then pipes both units (the system is in the mode the dialog gives its piped systems).
        ProgramUnderTest.WhenShown(Of DesignDialog)(
            Sub(design) NewIndoorUnit(design, Sub(d)
                                                  ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
                                                  AddToFirstSystem(design)
                                                  ProgramUnderTest.Field(Of Button)(design, "_pipingButton").PerformClick()
                                              End Sub))
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_designRibbonButton").PerformClick()
        Assert.All(ts.IndoorUnits.Cast(Of IndoorUnit)(), Sub(u) Assert.Contains(u.Shape, ts.SdoPage.Shapes.Cast(Of Object)()))
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_autoTubeRibbonButton").PerformClick()
        Assert.Equal(2, ts.IndoorUnits.Count)
        Assert.All(ts.IndoorUnits.Cast(Of IndoorUnit)(), Sub(u) Assert.IsType(Of Tube)(Assert.Single(u.InItems)))

        ' Saved and opened again, the piped project opens on its drawing, not in the design dialog.
        Dim target = IO.Path.Combine(_program.UserFolder, "design" & Document.DefaultFileExtension)
        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_SaveAs").PerformClick()
        _program.CloseProject()
        Dim designShown = False
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(d)
                                                       designShown = True
                                                       d.Close()
                                                   End Sub)
        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Open").PerformClick()
        Assert.False(designShown)
        Assert.Equal("System 1", _program.Window.ActiveDocument.ActiveSystem.Text)
    End Sub

    ''' <summary>A new design saved with the design dialog's Save opens again in the design dialog, and its Piping Schematic draws it.</summary>
    <Fact>
    Public Sub DesignSavedFromTheDesignDialogOpensInItAgain()
        Dim target = IO.Path.Combine(_program.UserFolder, "unpiped" & Document.DefaultFileExtension)
        NewDesignProject(Sub(design) NewIndoorUnit(design, Sub(d1) NewSystem(design, "_okButton",
                             Sub(d2)
                                 AddToFirstSystem(design)
                                 ProgramUnderTest.ChooseFile(target)
                                 ProgramUnderTest.Field(Of Button)(design, "_saveBotton").PerformClick()
                                 CloseUnsaved(design)
                             End Sub)))
        _program.CloseProject()
        Dim systems As String() = Nothing
        ProgramUnderTest.WhenShown(Of DesignDialog)(Sub(d)
                                                       systems = SystemNodes(d).Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                                                       ProgramUnderTest.Field(Of TabControl)(d, "_mainTabControl").SelectedIndex = 1
                                                       ProgramUnderTest.Field(Of Button)(d, "_pipingButton").PerformClick()
                                                   End Sub)
        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Open").PerformClick()
        Assert.Equal({"System 1 - OU-V080"}, systems)
        Assert.NotNull(Assert.Single(_program.Window.ActiveDocument.ActiveSystem.IndoorUnits.Cast(Of IndoorUnit)()).Shape)
    End Sub

    ''' <summary>
    ''' Three indoor units and a system of the 3-way division (its first flow selector choice, single-port series 3),
    ''' Piping Schematic: each unit gets a flow selector and both joints a 3-way kit (the dialog's choice had a value the
    ''' piping did not know: no flow selector, and the second joint, 2-way, got no kit).
    ''' </summary>
    <Fact>
    Public Sub HeatRecoverySystemGetsFlowSelectorsAndAKitOnEachJoint()
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d1) NewIndoorUnit(design, Sub(d2) NewIndoorUnit(design, Sub(d3) NewSystem(design, "_okButton",
                    Sub(d4)
                        For i = 1 To 3
                            AddToFirstSystem(design)
                        Next
                        ProgramUnderTest.Field(Of Button)(design, "_pipingButton").PerformClick()
                    End Sub,
                    Sub(sys)
                        Dim type = ProgramUnderTest.Field(Of ComboBox)(sys, "_typeComboBox")
                        type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().First(Function(d) d.Is3way)
                    End Sub))))
            End Sub)

        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.True(ts.SystemDivision.Is3way)
        Assert.Equal(3, ts.FlowSelectors.Count)
        Assert.Equal(2, ts.Branches.Count)
        Assert.All(ts.Branches.Cast(Of Branch)(), Sub(b) Assert.True(b.Master.Is3way))
    End Sub

    ''' <summary>
    ''' A header and its follower (a Dx kit) made in the design dialog while neither is in a system: the follower lists the
    ''' header's group, the unit list shows each one's group setting, and both keep their group through the
    ''' Combination tab and Piping Schematic.
    ''' </summary>
    <Fact>
    Public Sub HeaderAndFollowerMadeInTheDesignDialogKeepTheirGroupThroughPiping()
        Dim settings As String() = Nothing
        Dim thrown As Exception = Nothing
        Dim grouped As Action(Of DesignDialog, String, Action(Of DesignDialog)) =
            Sub(design, radio, [then])
                NewIndoorUnit(design, [then],
                    Sub(iu)
                        ' The follower is a Dx kit: it may follow an ordinary indoor unit's group.
                        If radio = "_ctlFollowerRadioButton" Then ProgramUnderTest.Field(Of ComboBox)(iu, "_typeComboBox").SelectedItem = "DX kit"
                        Try
                            ProgramUnderTest.Field(Of RadioButton)(iu, radio).Checked = True
                        Catch ex As Exception
                            thrown = ex
                        End Try
                        If radio = "_ctlHeaderRadioButton" Then ProgramUnderTest.Field(Of ComboBox)(iu, "_groupComboBox").Text = "G1"
                    End Sub)
            End Sub
        NewDesignProject(
            Sub(design)
                grouped(design, "_ctlHeaderRadioButton", Sub(d0) grouped(design, "_ctlFollowerRadioButton",
                    Sub(d1)
                        Dim units = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(design, "_iuGrid")
                        settings = {CStr(units(units.Rows.Fixed, 11)), CStr(units(units.Rows.Fixed + 1, 11))}
                        NewSystem(design, "_okButton",
                            Sub(d2)
                                AddToFirstSystem(design, 2)
                                ProgramUnderTest.Field(Of Button)(design, "_pipingButton").PerformClick()
                            End Sub)
                    End Sub))
            End Sub)

        Assert.Null(thrown)
        Dim res = MultiLanguageUtility.ResourceUtility.GetInstance
        Assert.Equal({res.GetString("D0020F0053"), res.GetString("D0020F0054")}, settings)
        Dim ius = _program.Window.ActiveDocument.ActiveSystem.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.GroupControl)
        Assert.Equal({"G1", "G1"}, ius.Select(Function(u) u.GroupName))
        Assert.Equal({CInt(GroupControlStats.Header), CInt(GroupControlStats.Follwer)}, ius.Select(Function(u) CInt(u.GroupControl)))
    End Sub
    <Fact>
    Public Sub CombinationTabWaitsForAnIndoorUnit()
        Dim message As String = Nothing
        Dim tabAfter As Integer = -1
        NewDesignProject(
            Sub(design)
                ProgramUnderTest.WhenShown(AddressOf ProgramUnderTest.IsMessageBox,
                    Sub(box)
                        message = ProgramUnderTest.Field(Of String)(box, "msgbox_text")
                        box.Controls.OfType(Of Button)().First().PerformClick()
                        WhenOnTop(design, Sub(d)
                                              tabAfter = ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex
                                              CloseUnsaved(design)
                                          End Sub)
                    End Sub)
                ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
            End Sub)
        Assert.Equal(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0061M0004"), message)
        Assert.Equal(0, tabAfter)
    End Sub

    <Fact>
    Public Sub CancellingTheOutdoorUnitOfASecondSystemDropsThatSystem()
        Dim systems As String() = Nothing
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d0) NewSystem(design, "_okButton", Sub(d1) NewSystem(design, "_cancelButton",
                    Sub(d2)
                        systems = SystemNodes(design).Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                        CloseUnsaved(design)
                    End Sub)))
            End Sub)
        ' The first New fills the project's empty System 1; the second makes a new system, gone again on Cancel.
        Assert.Equal({"System 1 - OU-V080"}, systems)
        Assert.Null(_program.Window.ActiveDocument)
    End Sub

    ''' <summary>
    ''' A new system's Type list names each VRF division of the master data, and the one picked is the
    ''' division whose outdoor units the outdoor unit dialog then offers (the heat recovery division
    ''' was missing: no indoor unit listed its outdoor unit), each with its three-phase power supply as its
    ''' electrical summary (the master data gave none: the summary stayed empty).
    ''' </summary>
    <Fact>
    Public Sub NewSystemTypeListGivesEachVrfDivision()
        Dim vrf = FixedDatas.SystemDivisions.Cast(Of FixedSystemDivision)().Where(Function(d) d.SystemModelKey = GlobalModule.ProductEnum.VRF AndAlso Not d.HideFlag).OrderBy(Function(d) d.Key).ToArray()
        Dim listed As String() = Nothing
        Dim given As New List(Of Integer())
        Dim summaries As New List(Of String)
        Dim pick As Action(Of DesignDialog, Integer) = Nothing
        pick = Sub(design, i)
                   ProgramUnderTest.WhenShown(Of SelectDesignSystemDialog)(
                       Sub(sys)
                           Dim type = ProgramUnderTest.Field(Of ComboBox)(sys, "_typeComboBox")
                           listed = type.Items.Cast(Of Object)().Select(Function(o) type.GetItemText(o)).ToArray()
                           type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().FirstOrDefault(Function(d) d.Key = vrf(i).Key)
                           ProgramUnderTest.WhenShown(Of OutdoorUnitProperty)(
                               Sub(ou)
                                   Try
                                       summaries.Add(ProgramUnderTest.Field(Of Label)(ou, "_sammary").Text)
                                       given.Add(ProgramUnderTest.Field(Of ComboBox)(ou, "_typeCombobox").Items.Cast(Of String)().Select(Function(m) FixedDatas.OutdoorUnits.Cast(Of FixedOutdoorUnit)().First(Function(u) u.ModelName = m).DivisionKey).Distinct().ToArray())
                                   Finally
                                       ProgramUnderTest.Field(Of Button)(ou, "_cancelButton").PerformClick()
                                       WhenOnTop(design, Sub(d) If i + 1 < vrf.Length Then pick(design, i + 1) Else CloseUnsaved(design))
                                   End Try
                               End Sub)
                           ProgramUnderTest.Field(Of Button)(sys, "_okButton").PerformClick()
                       End Sub)
                   ProgramUnderTest.Field(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
                   ProgramUnderTest.Field(Of Button)(design, "_newButton").PerformClick()
               End Sub
        NewDesignProject(Sub(design) NewIndoorUnit(design, Sub(d) pick(design, 0)))
        Assert.Equal(vrf.Select(Function(d) d.DivisionName).OrderBy(Function(n) n), listed.OrderBy(Function(n) n))
        Assert.Equal(vrf.Select(Function(d) {d.Key}), given)
        Assert.All(summaries, Sub(s) Assert.Equal("3N AC 380-400-415V 50Hz", s))
    End Sub
    ''' <summary>
    ''' Rooms... in the properties of a unit of the new system (a double click on it in the Combination
    ''' tree) opens the floors and rooms on the Rooms tab, its grid set up.
    ''' </summary>
    <Fact>
    Public Sub RoomsButtonOfASystemsUnitOpensTheRoomList()
        Dim tabs As String() = Nothing
        Dim selected As String = Nothing
        Dim columns As Integer = 0
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d1) NewSystem(design, "_okButton",
                    Sub(d2)
                        AddToFirstSystem(design)
                        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
                            Sub(iu)
                                ProgramUnderTest.WhenShown(Of FileProperty)(
                                    Sub(rooms)
                                        Dim tab = ProgramUnderTest.Field(Of TabControl)(rooms, "_propertyTab")
                                        tabs = tab.TabPages.Cast(Of TabPage)().Select(Function(t) t.Name).ToArray()
                                        selected = tab.SelectedTab.Name
                                        columns = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(rooms, "_roomsGrid").Cols.Count
                                        ProgramUnderTest.Field(Of Button)(rooms, "_cancelButton").PerformClick()
                                        WhenOnTop(iu, Sub(f)
                                                          ProgramUnderTest.Field(Of Button)(iu, "_cancelButton").PerformClick()
                                                          WhenOnTop(design, Sub(d) CloseUnsaved(design))
                                                      End Sub)
                                    End Sub)
                                ProgramUnderTest.Field(Of Button)(iu, "_locatRoomsButton").PerformClick()
                            End Sub)
                        Dim tree = ProgramUnderTest.Field(Of TreeView)(design, "_comboTree")
                        tree.SelectedNode = SystemNodes(design)(0).Nodes(0)
                        ProgramUnderTest.Raise(tree, "OnDoubleClick", EventArgs.Empty)
                    End Sub))
            End Sub)
        Assert.Equal({"_floorTabPage", "_roomTabPage"}, tabs.Take(2))
        Assert.Equal("_roomTabPage", selected)
        Assert.True(columns > 2)
    End Sub

    ''' <summary>
    ''' The indoor unit list exported from the design dialog and imported into it again keeps the fan speed of a
    ''' three-speed unit at High (it came back as a speed of no name, shown as "----").
    ''' </summary>
    <Fact>
    Public Sub ExportedIndoorUnitListImportsBackWithItsFanSpeed()
        Dim target = IO.Path.Combine(_program.UserFolder, "units.xlsx")
        Dim chooseFile = Sub(title As String) ProgramUnderTest.ChooseFile(target, MultiLanguageUtility.ResourceUtility.GetInstance().GetString(title))
        Dim speeds As FanSpeeds() = Nothing
        NewDesignProject(Sub(design) NewIndoorUnit(design, Sub(d)
                                                               chooseFile("D0033F0007")
                                                               ProgramUnderTest.Answer("No")
                                                               ProgramUnderTest.Field(Of Button)(design, "_exportButton").PerformClick()
                                                               ' No: the imported units are added to the list.
                                                               ProgramUnderTest.Answer("No", Sub(box) chooseFile("D0033F0006"))
                                                               ProgramUnderTest.Field(Of Button)(design, "_importButton").PerformClick()
                                                               speeds = ProgramUnderTest.Field(Of List(Of IndoorUnit))(design, "_iuList").Select(Function(u) u.FanSpeed).ToArray()
                                                               CloseUnsaved(design)
                                                           End Sub, Sub(iu)
                                                                        ProgramUnderTest.Field(Of ComboBox)(iu, "_typeComboBox").SelectedIndex = 1
                                                                        Dim models = ProgramUnderTest.Field(Of ComboBox)(iu, "_modelComboBox")
                                                                        models.SelectedItem = models.Items.Cast(Of Object)().Single(Function(m) CStr(m).StartsWith("IU-D056 "))
                                                                        ProgramUnderTest.Field(Of NumericUpDown)(iu, "_airVolumeNum").Value = 700
                                                                    End Sub))
        Assert.Equal({FanSpeeds.High, FanSpeeds.High}, speeds)
        ' The ducted unit's air volume and static pressure, exported in columns U and V, stand under headings.
        Dim cells = OutputTests.SheetCells(target)(0)
        Assert.Equal({"Air volume", "Static pressure"}, {"U1", "V1"}.Select(Function(k) cells.SingleOrDefault(Function(c) c.Key = k).Value))
    End Sub

End Class
