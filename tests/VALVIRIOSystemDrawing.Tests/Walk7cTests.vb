''' <summary>
''' Gaps found re-walking jobs 15-21 by hand (the lead folds each test into the fitting class).
''' Each test starts a drag-and-drop project with one outdoor and two indoor units dropped from the tool box.
''' </summary>
<Collection("program")>
Public Class Walk7cTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, pred As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            Dim found = TryCast(c, T)
            If found IsNot Nothing AndAlso pred(found) Then Return found
            found = Find(Of T)(c, pred)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <PrinterFact>
    Public Sub PdfOutputFromTheProfilesTabFollowsTheProfileAndFromThePrintingTabTheList()
        Dim previewed As New List(Of Integer)
        Dim dialog As PrintDialog = Nothing
        Using ProgramUnderTest.Answering(Function(f)
                                             If TypeOf f Is PrintDialog Then
                                                 dialog = CType(f, PrintDialog)
                                                 ' The list: cover, index, project summary and outdoor unit list, a page each.
                                                 Dim list = Find(Of CheckedListBox)(f, Function(c) c.Name = "printItemSelectList")
                                                 For i = 0 To list.Items.Count - 1
                                                     Dim report = TryCast(list.Items(i), PrintDialog.ReportObject)
                                                     If report IsNot Nothing AndAlso {ReportNo.Cover, ReportNo.Index, ReportNo.OutdoorUnitList}.Contains(report.No) Then list.SetItemChecked(i, True)
                                                 Next
                                                 ' A new profile keeps the project summary alone.
                                                 Dim tabs = Find(Of TabControl)(f, Function(t) t.Name = "printSettingTabControl")
                                                 tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().First(Function(p) p.Name = "outputProfileTabPage")
                                                 Find(Of ToolStrip)(f, Function(t) t.Name = "_menuToolStrip").Items("_newStripButton").PerformClick()
                                                 Find(Of Button)(f, Function(b) b.Name = "generateButton").PerformClick()
                                                 tabs.SelectedIndex = 0
                                                 Find(Of Button)(f, Function(b) b.Name = "generateButton").PerformClick()
                                                 f.Close()
                                                 Return True
                                             End If
                                             If TypeOf f Is OutputProfileProperty Then
                                                 Find(Of TextBox)(f, Function(t) t.Name = "profileNameTextBox").Text = "Summary only"
                                                 Find(Of Button)(f, Function(b) b.Name = "okButton").PerformClick()
                                                 Return True
                                             End If
                                             If TypeOf f Is PrintPreviewDialog Then
                                                 Dim strip = Find(Of ToolStrip)(f, Function(t) t.Items.ContainsKey("pageOfMaxLabel"))
                                                 If Not strip.Enabled Then Return False
                                                 previewed.Add(CInt(strip.Items("pageOfMaxLabel").Text.TrimStart("/"c, " "c)))
                                                 f.Close()
                                                 Return True
                                             End If
                                             Return False
                                         End Function)
            _program.Control(Of Object)("_pdfOutButton").PerformClick()
        End Using
        Dim profiles = _program.AppConfig.OutputProfiles
        profiles.Remove(profiles.Cast(Of OutputProfile)().Single(Function(p) p.Name = "Summary only"))
        Assert.Equal({1, 4}, previewed)
    End Sub
    <PrinterFact>
    Public Sub InstallationDiagramTickedBeforeTheSelectedReportPrintsItsDiagrams()
        ' A diagram made in the editor and saved.
        ProgramUnderTest.WhenShown(Of InstDiaglam)(
            Sub(editor)
                CType(GetType(InstDiaglam).GetProperty("_saveButton", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(editor), ToolStripButton).PerformClick()
                Find(Of Button)(editor, Function(b) b.Name = "_closeBtn").PerformClick()
            End Sub)
        _program.Control(Of Object)("_instDiagRbnBtn").PerformClick()

        Dim diagrams = _program.Window.ActiveDocument.InstDiaglams.Count
        Dim previewed As New List(Of Integer)
        Dim shown As Boolean = False
        Using ProgramUnderTest.Answering(Function(f)
                                             If TypeOf f Is PrintDialog Then
                                                 Dim list = Find(Of CheckedListBox)(f, Function(c) c.Name = "printItemSelectList")
                                                 Dim generate = Find(Of Button)(f, Function(b) b.Name = "generateButton")
                                                 Find(Of CheckedListBox)(f, Function(c) c.Name = "systemSelectList").SetItemChecked(0, True)
                                                 Dim diagram = Enumerable.Range(0, list.Items.Count).First(Function(i) TypeOf list.Items(i) Is PrintDialog.ReportObject AndAlso CType(list.Items(i), PrintDialog.ReportObject).No = ReportNo.InstrumentDiagram)
                                                 ' The report listed next is ticked first: it is selected where the diagram's report goes in.
                                                 list.SetItemChecked(diagram + 1, True)
                                                 generate.PerformClick()
                                                 list.SetItemChecked(diagram, True)
                                                 shown = Find(Of Panel)(f, Function(p) p.Name = "idOptions").Visible
                                                 generate.PerformClick()
                                                 f.Close()
                                                 Return True
                                             End If
                                             If TypeOf f Is PrintPreviewDialog Then
                                                 Dim strip = Find(Of ToolStrip)(f, Function(t) t.Items.ContainsKey("pageOfMaxLabel"))
                                                 If Not strip.Enabled Then Return False
                                                 previewed.Add(CInt(strip.Items("pageOfMaxLabel").Text.TrimStart("/"c, " "c)))
                                                 f.Close()
                                                 Return True
                                             End If
                                             Return False
                                         End Function)
            _program.Control(Of Object)("_pdfOutButton").PerformClick()
        End Using
        Assert.True(shown)
        Assert.Equal(2, previewed.Count)
        Assert.Equal(previewed(0) + diagrams, previewed(1))
    End Sub
    <Fact>
    Public Sub IsometricViewPutsEachUnitsLabelOverTheUnit()
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim page = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_isometricViewC1DockingTabPage")
        ' The user clicks the 3D View tab: the mouse moves onto its header and goes down.
        tab.Refresh()
        Dim header = CType(tab.GetType().GetField("_tabRects", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(tab), Dictionary(Of Integer, Rectangle))(tab.TabPages.IndexOf(page))
        ProgramUnderTest.Raise(tab, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, header.X + 5, header.Y + 5, 0))
        ProgramUnderTest.Raise(tab, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, header.X + 5, header.Y + 5, 0))

        Dim db = _program.Control(Of IsometricDrawingPage)("_isometricPage").DrawingPage.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim read = Function(id As Teigha.DatabaseServices.ObjectId) tr.GetObject(id, Teigha.DatabaseServices.OpenMode.ForRead)
            Dim model = CType(read(db.CurrentSpaceId), Teigha.DatabaseServices.BlockTableRecord)
            Dim blocks = model.Cast(Of Teigha.DatabaseServices.ObjectId)().Select(read).OfType(Of Teigha.DatabaseServices.BlockReference)().ToList()
            Dim labels = blocks.Where(Function(b) b.Layer = "OuIuTextLayer").ToList()
            Assert.Equal(3, labels.Count)
            For Each label In labels
                Dim unit = blocks.Single(Function(b) b.AttributeCollection.Cast(Of Teigha.DatabaseServices.ObjectId)().Any(Function(a) CType(read(a), Teigha.DatabaseServices.AttributeReference).Tag = label.Name))
                Assert.True(Math.Abs(label.Position.X - unit.Position.X) < 200 AndAlso Math.Abs(label.Position.Y - unit.Position.Y) < 200, $"{label.Name} at {label.Position}, unit at {unit.Position}")
            Next
        End Using
    End Sub
End Class
