Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports Belnedex.DrawingObjects

''' <summary>Runs the test only where a printer is installed: the program opens its print, Excel and PDF dialogs only then.</summary>
Public Class PrinterFactAttribute
    Inherits FactAttribute

    Public Sub New()
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then Skip = "needs an installed printer (CUPS with a PDF queue, as .ci/run sets up)"
    End Sub
End Class

''' <summary>
''' Output jobs from the main window's ribbon: print, Excel and PDF output through the print dialog
''' (profiles, item edit, preview), AutoCAD export, and mailing the project. Each test starts a
''' drag-and-drop project with one outdoor and two indoor units dropped from the tool box.
''' </summary>
<Collection("program")>
Public Class OutputTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest
    Private ReadOnly _messages As New List(Of String)

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
    End Sub

    ''' <summary>Closes the project without saving it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private Shared Function Find(Of T As Control)(parent As Control, pred As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            Dim found = TryCast(c, T)
            If found IsNot Nothing AndAlso pred(found) Then Return found
            found = Find(Of T)(c, pred)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub Click(form As Form, name As String)
        Dim button = Find(Of Button)(form, Function(b) b.Name = name OrElse b.Text.Replace("&", "") = name)
        button.PerformClick()
    End Sub

    Private Shared Sub ClickTool(form As Form, name As String)
        Dim strip = Find(Of ToolStrip)(form, Function(t) t.Items.OfType(Of ToolStripItem)().Any(Function(i) i.Name = name))
        strip.Items.OfType(Of ToolStripItem)().First(Function(i) i.Name = name).PerformClick()
    End Sub

    ''' <summary>Answers a print preview once its pages are made: notes their count and closes it.</summary>
    Private Shared Function NotePreviewedPages(f As Form, previewed As List(Of Integer)) As Boolean
        If Not TypeOf f Is PrintPreviewDialog Then Return False
        Dim strip = Find(Of ToolStrip)(f, Function(t) t.Items.ContainsKey("pageOfMaxLabel"))
        If Not strip.Enabled Then Return False
        previewed.Add(CInt(strip.Items("pageOfMaxLabel").Text.TrimStart("/"c, " "c)))
        f.Close()
        Return True
    End Function

    ''' <summary>Ticks a check box as a click does (Mono raises CheckStateChanged for clicks only).</summary>
    Private Shared Sub Tick(form As Form, name As String)
        ProgramUnderTest.Raise(Find(Of CheckBox)(form, Function(c) c.Name = name), "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Types a full path into the file dialog's name box and saves.</summary>
    Private Shared Sub SaveAs(fileDialog As Form, path As String)
        Find(Of ComboBox)(fileDialog, Function(c) Not c.Text.Contains("(*.")).Text = path
        Click(fileDialog, "Save")
    End Sub

    ''' <summary>The program's text for a resource ID in the language in use.</summary>
    Private Shared Function Resource(id As String) As String
        Return MultiLanguageUtility.ResourceUtility.GetInstance().GetString(id)
    End Function

    Private Shared Function MessageText(box As Form) As String
        Return Convert.ToString(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
    End Function

    ''' <summary>
    ''' Clicks a ribbon button and answers every window it opens: <paramref name="answer"/> takes a
    ''' window and returns True once it has dealt with it (False: not ready yet, ask again); message
    ''' boxes it leaves are noted and answered No (or OK).
    ''' </summary>
    Private Sub Run(button As String, answer As Func(Of Form, Boolean))
        Using ProgramUnderTest.Answering(Function(f)
                                             If answer(f) Then Return True
                                             If ProgramUnderTest.IsMessageBox(f) Then
                                                 _messages.Add(MessageText(f))
                                                 Click(f, If(Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = "No") IsNot Nothing, "No", "OK"))
                                             End If
                                             Return Not TypeOf f Is PrintPreviewDialog
                                         End Function)
            _program.Control(Of Object)(button).PerformClick()
        End Using
    End Sub

    ''' <summary>Every text cell of an .xlsx workbook.</summary>
    Private Shared Function WorkbookTexts(path As String) As List(Of String)
        Using zip = ZipFile.OpenRead(path)
            Using reader As New StreamReader(zip.GetEntry("xl/sharedStrings.xml").Open())
                Return Regex.Matches(reader.ReadToEnd(), "<t[^>]*>([^<]*)</t>").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
            End Using
        End Using
    End Function

    ''' <summary>The text cells of each sheet of an .xlsx workbook.</summary>
    Private Shared Function SheetTexts(path As String) As List(Of List(Of String))
        Return SheetCells(path).Select(Function(sheet) sheet.Select(Function(c) c.Value).ToList()).ToList()
    End Function

    ''' <summary>AutoCAD Export to DXF files in folder, with what pick ticks, answering its question OK.</summary>
    Private Sub ExportDxf(folder As String, pick As Action(Of Form))
        Run("_cadOutButton", Function(f)
                                 If TypeOf f Is AutoCADExport Then
                                     Find(Of TextBox)(f, Function(t) t.Name = "_saveFolderTextBox").Text = folder
                                     Find(Of ComboBox)(f, Function(c) c.Name = "_cadExportFileTypeComboBox").SelectedIndex = CInt(Belnedex.CadDrawing.CadPageData.FileFormats.Dxf)
                                     pick(f)
                                     Click(f, "_exportButton")
                                     f.Close()
                                     Return True
                                 End If
                                 If f.GetType().Name = "MessageBoxForm" AndAlso MessageText(f) = Resource("D0002M0001") Then
                                     Click(f, "OK")
                                     Return True
                                 End If
                                 Return False
                             End Function)
    End Sub

    Private Function UnitModels() As IEnumerable(Of String)
        Return System.OutdoorUnits.Cast(Of OutdoorUnit)().Select(Function(u) CStr(u.Master.ModelName)).Concat(System.IndoorUnits.Cast(Of IndoorUnit)().Select(Function(u) CStr(u.Master.ModelName))).ToList()
    End Function

    <PrinterFact>
    Public Sub ExcelOutputHoldsTheProjectsUnits()
        ' The project set to pounds, Fahrenheit and kBTU/h, as its units tab does.
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Weight) = PhysicalUnit.lbs
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Capacity) = PhysicalUnit.kBTU_h
        Dim texts = ExcelTexts("report.xlsx", Sub(f) Tick(f, "selectAllCheck"))

        Assert.Contains(Resource("D0053M0003"), _messages)
        For Each unit In UnitModels()
            Assert.Contains(unit, texts)
        Next
        Assert.Contains(texts, Function(t) t.EndsWith(" lbs"))
        Assert.DoesNotContain(texts, Function(t) t.EndsWith(" kg"))
        ' The outdoor unit list heads its power input columns with the unit it gives them in (they read kW).
        Assert.Contains("Cooling Power Input (kBTU/h)", texts)
        ' The piping and wiring diagram's size legend keeps its label column (A,B of the control wires) beside its size column.
        Dim legends = SheetTexts(Path.Combine(_program.UserFolder, "report.xlsx")).Where(Function(sheet) sheet.Contains(Resource("D0113F0000"))).ToList()
        Assert.NotEmpty(legends)
        Assert.All(legends, Sub(sheet) Assert.Contains("A,B", sheet))
        ' The project wiring diagram gives the control wires' size (1.25 mm²) as each system's diagram does.
        Assert.All(legends, Sub(sheet) Assert.Contains(String.Format(Resource("D0113F0007"), "1.25", "1000", "2.0", "2000"), sheet))
        ' The piping and wiring diagram gives its system's name right under its title; the wiring-only and piping-only diagrams their page counter on the page's last row (42), under the drawing.
        Dim sheets = SheetCells(Path.Combine(_program.UserFolder, "report.xlsx"))
        Assert.Contains(sheets.SelectMany(Function(sheet) sheet), Function(c) c.Value = Resource("D0053F0015") AndAlso sheets.Any(Function(sheet) sheet.Contains(c) AndAlso sheet.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 1), System.SystemName))))
        ' The indoor unit list gives the first unit's cooling RH in % (47.0), not turned into degrees.
        Dim rh = sheets.SelectMany(Function(sheet) sheet).First(Function(c) c.Value = Resource("D0104F0018")).Key
        Assert.Contains(sheets.SelectMany(Function(sheet) sheet), Function(c) c.Key = Offset(rh, 1) AndAlso c.Value = System.IndoorUnits.Cast(Of IndoorUnit)().First().Temperature.RH.Cooling.ToString("0.0"))
        Dim counter = String.Format(Resource("D0059F0021"), 1, 1)
        Assert.NotEmpty(sheets.Where(Function(sheet) sheet.Any(Function(c) c.Value = counter)))
        Assert.All(sheets.Where(Function(sheet) sheet.Any(Function(c) c.Value = counter)), Sub(sheet) Assert.Contains(New KeyValuePair(Of String, String)("M42", counter), sheet))
        ' The table of contents joins each entry's two rows, its last entry's too (they were joined down to the page's end).
        Using zip = ZipFile.OpenRead(Path.Combine(_program.UserFolder, "report.xlsx"))
            Dim spans = zip.Entries.Where(Function(e) e.FullName.StartsWith("xl/worksheets/sheet")).SelectMany(Function(e) Regex.Matches(New StreamReader(e.Open()).ReadToEnd(), "<mergeCell ref=""[A-Z]+(\d+):[A-Z]+(\d+)""").Cast(Of Match)()).ToList()
            Assert.All(spans, Sub(m) Assert.True(CInt(m.Groups(2).Value) - CInt(m.Groups(1).Value) <= 1, m.Value))
            ' The system details join each indoor unit's required capacity (T:U) as they join its rated one (J:L), the second unit's too.
            Dim refs = spans.Select(Function(m) m.Value.Split(""""c)(1)).ToList()
            Assert.All(refs.Where(Function(r) Regex.IsMatch(r, "^J\d+:L\d+$")), Sub(r) Assert.Contains(r.Replace("J", "T").Replace("L", "U"), refs))
        End Using
        ' Every numbered sheet, the system details sheet among them, stands in page order.
        Using zip = ZipFile.OpenRead(Path.Combine(_program.UserFolder, "report.xlsx")), reader As New StreamReader(zip.GetEntry("xl/workbook.xml").Open())
            Dim names = Regex.Matches(reader.ReadToEnd(), "<sheet [^>]*name=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
            Assert.Contains(names, Function(n) n.EndsWith("_" & System.SystemName & "_" & Resource("D0059F0001").Trim()))
            Dim pages = names.Where(Function(n) Char.IsDigit(n(0))).Select(Function(n) CInt(n.Split("_"c)(0))).ToList()
            Assert.Equal(pages.OrderBy(Function(p) p), pages)
        End Using
    End Sub

    ''' <summary>Excel output for every system of the reports <paramref name="pick"/> ticks, saved as <paramref name="name"/>: the workbook's texts.</summary>
    Private Function ExcelTexts(name As String, pick As Action(Of Form)) As List(Of String)
        Dim target = Path.Combine(_program.UserFolder, name)
        Run("_excelOutButton", Function(f)
                                   If TypeOf f Is PrintDialog Then
                                       Tick(f, "selectAllSystemCheck")
                                       pick(f)
                                       Click(f, "generateButton")
                                       f.Close()
                                       Return True
                                   End If
                                   If f.GetType().FullName.Contains("CommonDialog") Then
                                       SaveAs(f, target)
                                       Return True
                                   End If
                                   Return False
                               End Function)
        Return WorkbookTexts(target)
    End Function

    ''' <summary>Excel output of one report for every system of the project, piped first unless <paramref name="pipe"/> is False (its first option ticked if <paramref name="ticked"/>, each pipe's length given by <paramref name="length"/>): the workbook's texts.</summary>
    Private Function ExcelReportTexts(no As ReportNo, Optional ticked As Boolean = False, Optional length As Func(Of Tube, Decimal) = Nothing, Optional pipe As Boolean = True) As List(Of String)
        If pipe Then
            ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
            _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        End If
        If length IsNot Nothing Then
            For Each t As Tube In System.Tubes
                t.Length = length(t)
            Next
        End If
        Return ExcelTexts("report-" & CInt(no) & ".xlsx", Sub(f)
                                                              Dim list = Find(Of CheckedListBox)(f, Function(c) c.Name = "printItemSelectList")
                                                              For i = 0 To list.Items.Count - 1
                                                                  Dim report = TryCast(list.Items(i), PrintDialog.ReportObject)
                                                                  If report IsNot Nothing AndAlso report.No = no Then list.SetItemChecked(i, True)
                                                                  If ticked AndAlso report IsNot Nothing AndAlso report.No = no Then report.Options(0).Checked = True
                                                              Next
                                                          End Sub)
    End Function

    ' The indoor unit list of a project in feet gives a unit's room area and volume in ft² and ft³ (10 m², 30 m³ read 32.81, 98.43).
    <PrinterFact>
    Public Sub IndoorUnitListGivesTheRoomsAreaAndVolumeInFeet()
        Dim room = System.Rooms.Add()
        room.Area = 10D
        room.Volume = 30D
        _program.RightClick(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape)
        _program.Control(Of ToolStripMenuItem)("_roomToolStripMenuItem").DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Tag Is room).PerformClick()
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        File.Delete(Path.Combine(_program.UserFolder, "report-22.xlsx"))
        Dim texts = ExcelReportTexts(ReportNo.Rpt22)
        Assert.Contains("107.64", texts)
        Assert.Contains("1059.44", texts)
    End Sub

    <PrinterFact>
    Public Sub ExcelListReportsHoldEveryUnitModel()
        ' Each list report alone: the total equipment list holds every unit, the indoor unit list every indoor unit.
        Dim totals = ExcelReportTexts(ReportNo.Rpt20)
        For Each unit In UnitModels()
            Assert.Contains(unit, totals)
        Next
        ' The total equipment list's Model heading stands right above the outdoor unit's model.
        Dim cells = TextCells(Path.Combine(_program.UserFolder, "report-20.xlsx"))
        Assert.Contains(New KeyValuePair(Of String, String)(Offset(cells.First(Function(c) c.Value = UnitModels().First()).Key, -1), Resource("D0097F0002")), cells)
        Dim indoor = ExcelReportTexts(ReportNo.Rpt22, length:=Function(t) If(TypeOf t.OutItems(0) Is IndoorUnit, 7D, 5D))
        For Each unit In System.IndoorUnits.Cast(Of IndoorUnit)()
            Assert.Contains(CStr(unit.Master.ModelName), indoor)
        Next
        ' Each unit's pipe from its last branch (7 m; 5 m more to the outdoor unit) stands under a heading that names the last branch.
        cells = TextCells(Path.Combine(_program.UserFolder, "report-22.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = "7.00" AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, -1), "Real Pipe Length from Last Branch")))
        ' The indoor unit list heads its columns (System Name among them).
        Assert.Contains(Resource("D0004F0024"), indoor)
        ' Under Air Flow (m³/h): the first unit's (IU-C028) high fan speed airflow, 780 m³/h.
        Assert.Contains("780", indoor)
        ' The outdoor unit list's System Name heading stands above the system's name.
        ExcelReportTexts(ReportNo.Rpt21)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-21.xlsx"))
        Dim heading = Regex.Match(cells.First(Function(c) c.Value = Resource("D0004F0024")).Key, "([A-Z]+)(\d+)")
        Dim value = Regex.Match(cells.First(Function(c) c.Value = Me.System.Text).Key, "([A-Z]+)(\d+)")
        Assert.Equal(heading.Groups(1).Value, value.Groups(1).Value)
        Assert.True(CInt(heading.Groups(2).Value) < CInt(value.Groups(2).Value))
        ' The project and the system equipment lists' Model heading stands right above the first indoor unit's model;
        ' with prices shown, its units are priced at the unit price the project quotation keeps for that model (4321 each).
        Dim first = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        _program.Window.ActiveDocument.Properties.QuotationData.UnitPricingDatas.Add(New UnitPricingData With {.objectKey = UnitPriceObjectKeys.FixedIndoorUnit, .masterDataKey = CStr(first.Master.Key), .price = 4321D})
        Dim price = _program.Window.ActiveDocument.UnitSetting.CurrenyToUnitWithUnitText(4321D * System.IndoorUnits.Cast(Of IndoorUnit)().Count(Function(u) u.Master Is first.Master))
        ' The outdoor unit's option chosen in its first slot (its properties) is priced at the price kept for that option (777; the system list looked it up by the slot's number).
        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        _program.RightClick(ou.Shape)
        ProgramUnderTest.WhenShown(Of OutdoorUnitProperty)(Sub(d)
                                                              ProgramUnderTest.Field(Of ComboBox)(d, "_hdslot1Combo").SelectedIndex = 1
                                                              ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick()
                                                          End Sub)
        _program.MenuItem("_propertyMenuItem")
        _program.Window.ActiveDocument.Properties.QuotationData.UnitPricingDatas.Add(New UnitPricingData With {.objectKey = UnitPriceObjectKeys.OutdoorOption, .masterDataKey = CStr(ou.OptionBords(0).Key), .price = 777D})
        For Each no In {ReportNo.Rpt05, ReportNo.Rpt07}
            ExcelReportTexts(no, ticked:=True)
            cells = TextCells(Path.Combine(_program.UserFolder, "report-" & CInt(no) & ".xlsx"))
            Dim model = cells.First(Function(c) c.Value = CStr(first.Master.ModelName)).Key
            Assert.Contains(New KeyValuePair(Of String, String)(Offset(model, -1), Resource("D0001F0219")), cells)
            Assert.Contains(price, cells.Select(Function(c) c.Value))
            Assert.Contains(_program.Window.ActiveDocument.UnitSetting.CurrenyToUnitWithUnitText(777D), cells.Select(Function(c) c.Value))
        Next
        ' The part load table: the cooling table's temperature unit heading (above the heating title) stands right above the cooling row's outdoor temperature (35 °C), the heating table's (under the heating title) right above the heating row's outdoor dry bulb (7 °C).
        ExcelReportTexts(ReportNo.PartLoadTable)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-" & CInt(ReportNo.PartLoadTable) & ".xlsx"))
        Dim heatingTitle = CInt(Regex.Match(cells.First(Function(c) c.Value = Resource("D0122F0005")).Key, "\d+").Value)
        Dim units = cells.Where(Function(c) c.Value = "(°C)" AndAlso Regex.IsMatch(c.Key, "^A\d+$")).Select(Function(c) CInt(c.Key.Substring(1))).ToList()
        Assert.Contains(New KeyValuePair(Of String, String)("A" & (units.First(Function(r) r < heatingTitle) + 1), "35.0 °C"), cells)
        Assert.Contains(New KeyValuePair(Of String, String)("A" & (units.First(Function(r) r > heatingTitle) + 1), "7.00"), cells)
        ' The SEER/SCOP sheet's model name heading stands right above the system's name.
        ' Its Etasc caption of the average climate names the average climate, whatever the system's climate.
        Me.System.SEERMode = SEERModes.Cold
        ExcelReportTexts(ReportNo.Rpt39)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-39.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0037F0033") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 1), Me.System.Text)))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0037F0055") & " " & Resource("D0037F0041"))
        ' Its Tj captions carry the temperature unit (Tj = + 35 °C).
        Assert.Contains(cells, Function(c) c.Value.EndsWith("+ 35 " & UnitSetting.PhysicalUnitText(PhysicalUnit.Celsius)))
        ' The system details sheet's indoor unit Model Name heading stands above the first unit's model (the heading rows name a unit's two rows).
        ExcelReportTexts(ReportNo.Rpt08)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-8.xlsx"))
        Dim firstModel = cells.First(Function(c) c.Value = CStr(System.IndoorUnits.Cast(Of IndoorUnit)().First().Master.ModelName)).Key
        Assert.Contains(New KeyValuePair(Of String, String)(Offset(firstModel, -2), Resource("D0067F0007")), cells)
        ' A heat pump system shows its units' heating capacities, not "n/a".
        Assert.DoesNotContain("n/a", cells.Select(Function(c) c.Value))
        ' Its Capacity / Code heading pair stands right above the first unit's capacity code.
        Assert.Contains(cells, Function(c) c.Value = Resource("D0097F0016") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, -1), Resource("D0097F0013"))) AndAlso cells.Any(Function(v) v.Key = Offset(c.Key, 1) AndAlso v.Value <> ""))
        ' The project quotation's client name heading stands right above the client's name.
        Dim properties = _program.Window.ActiveDocument.Properties
        Dim customer = properties.CustomerName
        properties.CustomerName = "Client Ltd"
        ExcelReportTexts(ReportNo.Rpt02)
        ExcelReportTexts(ReportNo.Rpt01)
        properties.CustomerName = customer
        cells = TextCells(Path.Combine(_program.UserFolder, "report-2.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0092F0001") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 1), "Client Ltd")))
        ' The cover page's client name heading stands right left of the client's name.
        cells = TextCells(Path.Combine(_program.UserFolder, "report-1.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0092F0012") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 0, 1), "Client Ltd")))
        ' The project note's project name heading stands right left of the project's name.
        ExcelReportTexts(ReportNo.Rpt04)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-4.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0093F0001") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 0, 1), properties.SubjectName.Trim())))
        ' The project compliance's verdict heading stands right above the first rule's mark (✔ or ✖).
        ExcelReportTexts(ReportNo.Rpt06)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-6.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0095F0003") AndAlso cells.Any(Function(v) v.Key = Offset(c.Key, 1) AndAlso (v.Value = "✔" OrElse v.Value = "✖")))
        ' A standard (not fresh air) system's design conditions list its indoor rows (Indoor Cooling DB among them), each right left of its limits (outdoor cooling DB: -5 to 46 °C in the master data).
        Assert.Contains(cells, Function(c) c.Value = Resource("D0059F0007"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0059F0011") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 0, 1), "-5.0°C - 46.0°C")))
        ' The outdoor unit details' electrical information heading stands right above the outdoor unit's electrical caption.
        ExcelReportTexts(ReportNo.Rpt10)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-10.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0019F0047") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 1), CStr(System.OutdoorUnits.Cast(Of OutdoorUnit)().First().Master.ErectricalCaptionOU))))
        ' The refrigerant piping diagram's legend (under this wide drawing) gives the capacity ratio right left of its value.
        ExcelReportTexts(ReportNo.Rpt09)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-9.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0001F0568") AndAlso cells.Any(Function(v) v.Key = Offset(c.Key, 0, 1) AndAlso v.Value.EndsWith("%")))
        ' The indoor / outdoor unit list's outdoor unit Name heading stands right above the outdoor unit's model.
        ExcelReportTexts(ReportNo.Rpt41)
        cells = TextCells(Path.Combine(_program.UserFolder, "report-41.xlsx"))
        Assert.Contains(New KeyValuePair(Of String, String)(Offset(cells.First(Function(c) c.Value = CStr(System.OutdoorUnits.Cast(Of OutdoorUnit)().First().Master.ModelName)).Key, -1), Resource("D0104F0035")), cells)
        ' A heat recovery project's system (OU-R080 and an indoor unit, piped through its flow selector) gets its part load table too.
        _program.CloseProject()
        _program.NewDragAndDropProject(Function(d) d.Is3way)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        File.Delete(Path.Combine(_program.UserFolder, "report-" & CInt(ReportNo.PartLoadTable) & ".xlsx"))
        Assert.Contains(ExcelReportTexts(ReportNo.PartLoadTable), Function(t) t.StartsWith("OU-R080 "))
        ' With an R454B system beside it, the project and the system equipment lists name R454B over its charge (it read R32, and blank).
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                       Dim type = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeComboBox")
                                                       type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().First(Function(d) d.RefrigerantType = RefrigerantTypeKeys.R454B)
                                                       ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                   End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemAddRibbonButton").PerformClick()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        For Each no In {ReportNo.Rpt05, ReportNo.Rpt07}
            File.Delete(Path.Combine(_program.UserFolder, "report-" & CInt(no) & ".xlsx"))
            Assert.Contains(String.Format(Resource("D0094F0009"), "R454B"), ExcelReportTexts(no))
        Next
    End Sub

    ''' <summary>The text cells of an .xlsx workbook's sheets: cell reference and text.</summary>
    Private Shared Function TextCells(path As String) As List(Of KeyValuePair(Of String, String))
        Return SheetCells(path).SelectMany(Function(sheet) sheet).ToList()
    End Function

    ''' <summary>The text cells of each sheet of an .xlsx workbook: cell reference and text.</summary>
    Friend Shared Function SheetCells(path As String) As List(Of List(Of KeyValuePair(Of String, String)))
        Using zip = ZipFile.OpenRead(path)
            Dim read = Function(entry As ZipArchiveEntry)
                           Using reader As New StreamReader(entry.Open())
                               Return reader.ReadToEnd()
                           End Using
                       End Function
            Dim strings = Regex.Matches(read(zip.GetEntry("xl/sharedStrings.xml")), "<si>([\s\S]*?)</si>").Cast(Of Match)().Select(Function(si) String.Concat(Regex.Matches(si.Value, "<t[^>]*>([^<]*)</t>").Cast(Of Match)().Select(Function(t) Net.WebUtility.HtmlDecode(t.Groups(1).Value)))).ToList()
            Return zip.Entries.Where(Function(e) e.FullName.StartsWith("xl/worksheets/sheet")).Select(Function(e) Regex.Matches(read(e), "<c r=""([A-Z]+\d+)""[^>]*t=""s""[^>]*><v>(\d+)</v>").Cast(Of Match)().Select(Function(m) New KeyValuePair(Of String, String)(m.Groups(1).Value, strings(CInt(m.Groups(2).Value)))).ToList()).ToList()
        End Using
    End Function

    ''' <summary>The reference of the cell <paramref name="rows"/> below and <paramref name="columns"/> right of <paramref name="cell"/> (negative: above, left).</summary>
    Friend Shared Function Offset(cell As String, rows As Integer, Optional columns As Integer = 0) As String
        Dim parts = Regex.Match(cell, "^([A-Z]+)(\d+)$")
        Dim column = parts.Groups(1).Value.Aggregate(0, Function(n, c) n * 26 + AscW(c) - 64) + columns
        Dim letters = ""
        While column > 0
            letters = ChrW(65 + (column - 1) Mod 26) & letters
            column = (column - 1) \ 26
        End While
        Return letters & (CInt(parts.Groups(2).Value) + rows)
    End Function

    ''' <summary>Drops a ventilator onto the Ventilators tab and goes back to the first system: the ventilator's model.</summary>
    Private Function DropVentilator() As String
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = "Ventilators")
        Application.DoEvents()
        _program.Drop(300, 200, "_heatExchangerListView", Function(tag) True)
        Dim model = CStr(System.Ventilators.Cast(Of Ventilator)().Single().Master.ModelName)
        tab.SelectedIndex = 0
        Application.DoEvents()
        Return model
    End Function

    ''' <summary>
    ''' The Dx kit details give the kit's controller and valve kit (DXC-01, DXV-056 in the shipped data); the
    ''' ventilators' system diagram and unit list each give every ventilator's model, the unit list under its column headings.
    ''' </summary>
    <PrinterFact>
    Public Sub ExcelDxKitAndVentilatorReportsHoldTheirUnits()
        _program.DropFromToolBox(3, 650, 350)
        Dim texts = ExcelReportTexts(ReportNo.Rpt28)
        Assert.Contains("DXC-01", texts)
        Assert.Contains("DXV-056", texts)
        ' The Controller label stands right beside the kit's controller.
        Dim cells = TextCells(Path.Combine(_program.UserFolder, "report-28.xlsx"))
        Dim controller = cells.First(Function(c) c.Value = "DXC-01").Key
        Assert.Contains(New KeyValuePair(Of String, String)(Offset(controller, 0, -1), Resource("D0087F0001")), cells)

        Dim model = DropVentilator()
        Assert.Contains(model, ExcelReportTexts(ReportNo.Rpt26))
        ' The system diagram's Model heading stands above the ventilator's model (the heading rows name a unit's two rows).
        cells = TextCells(Path.Combine(_program.UserFolder, "report-26.xlsx"))
        Assert.Contains(New KeyValuePair(Of String, String)(Offset(cells.First(Function(c) c.Value = model).Key, -2), Resource("D0097F0002")), cells)
        Dim unitList = ExcelReportTexts(ReportNo.Rpt27)
        Assert.Contains(model, unitList)
        ' The unit list heads its columns (Total MOCP among them).
        Assert.Contains(Resource("D0103F0029"), unitList)
    End Sub

    ''' <summary>
    ''' The address list: a smart manager dropped onto the system's thumbnail on the Central Controls tab gives
    ''' Excel output a workbook of its own (named by the manager's model, from the template its master data names) with the system's units.
    ''' </summary>
    <PrinterFact>
    Public Sub ExcelAddressListWritesTheManagersSystem()
        Dim first = System
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = "Central Controls")
        Application.DoEvents()
        Dim manager = _program.DropController(2, CentralControl.GetThumbnailImageGroup(first.Key.ToString).Items.Single(Function(t) t.SystemKey = first.Key.ToString).tagetObject)
        tab.SelectedIndex = 0
        Application.DoEvents()
        ExcelReportTexts(ReportNo.Rpt19)
        Dim texts = WorkbookTexts(Path.Combine(_program.UserFolder, manager.Master.ModelNumber & ".xlsx"))
        ' Units of no address set yet share one row (the report lists an address once): the first indoor unit's.
        Assert.Contains(CStr(System.OutdoorUnits.Cast(Of OutdoorUnit)().First().Master.ModelName), texts)
        Assert.Contains(CStr(System.IndoorUnits.Cast(Of IndoorUnit)().First().Master.ModelName), texts)
        ' An individually controlled unit's group / indoor unit name has no group part ("group/").
        Assert.DoesNotContain(texts, Function(t) t.StartsWith("/"))
    End Sub

    Private ReadOnly _previewPages As New List(Of Drawing.Bitmap)

    ''' <summary>
    ''' Makes a PDF through the PDF dialog with the reports <paramref name="pick"/> ticks, and returns the
    ''' pages the dialog counted, the pages the preview shows and the pages of the saved file; each page the preview shows is kept.
    ''' </summary>
    Private Function OutputPdf(pick As Action(Of Form)) As Integer()
        Dim target = Path.Combine(_program.UserFolder, "report.pdf")
        If File.Exists(target) Then File.Delete(target)
        Dim counted As Integer = 0
        Dim previewed As Integer = 0
        Run("_pdfOutButton", Function(f)
                                 If TypeOf f Is PrintDialog Then
                                     pick(f)
                                     counted = CInt(Find(Of Label)(f, Function(l) l.Name = "approxPagesLabel").Text)
                                     Click(f, "generateButton")
                                     f.Close()
                                     Return True
                                 End If
                                 If TypeOf f Is PrintPreviewDialog Then
                                     ' The preview shows its pages once the PDF is made.
                                     Dim pages = Find(Of ToolStrip)(f, Function(t) t.Items.OfType(Of ToolStripItem)().Any(Function(i) i.Name = "pdfOutputButton"))
                                     If Not pages.Enabled Then Return False
                                     previewed = CInt(pages.Items.OfType(Of ToolStripItem)().First(Function(i) i.Name = "pageOfMaxLabel").Text.TrimStart("/"c, " "c))
                                     Dim images = CType(f.GetType().GetField("_pageImagePathDic", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Dictionary(Of Integer, String))
                                     For i = 1 To previewed
                                         If i > 1 Then ClickTool(f, "goNextButton")
                                         _previewPages.Add(New Drawing.Bitmap(New MemoryStream(File.ReadAllBytes(images(i)))))
                                     Next
                                     ClickTool(f, "pdfOutputButton")
                                     f.Close()
                                     Return True
                                 End If
                                 If f.GetType().FullName.Contains("CommonDialog") Then
                                     SaveAs(f, target)
                                     Return True
                                 End If
                                 Return False
                             End Function)

        Dim pdf = File.ReadAllBytes(target)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(pdf, 0, 4))
        Return {counted, previewed, Regex.Matches(Text.Encoding.ASCII.GetString(pdf), "/Type\s*/Page[^s]").Count}
    End Function

    <PrinterFact>
    Public Sub PdfOutputHasOnePagePerSelectedSheet()
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        ' The project summary is ticked already; the cover, the index, the outdoor unit list, the system details, the refrigerant piping diagram and the indoor unit list are one page each too.
        Dim pages = OutputPdf(Sub(f)
                                  Tick(f, "selectAllSystemCheck")
                                  Dim list = Find(Of CheckedListBox)(f, Function(c) c.Name = "printItemSelectList")
                                  For i = 0 To list.Items.Count - 1
                                      Dim report = TryCast(list.Items(i), PrintDialog.ReportObject)
                                      If report IsNot Nothing AndAlso {ReportNo.Cover, ReportNo.Index, ReportNo.OutdoorUnitList, ReportNo.Rpt08, ReportNo.Rpt09, ReportNo.Rpt41}.Contains(report.No) Then list.SetItemChecked(i, True)
                                  Next
                              End Sub)
        Assert.Equal({7, 7, 7}, pages)
        ' Each previewed page is measured from its first text (the text of a column's cells begins 2 pt in).
        Dim dpi = _previewPages(0).Width / 595.2
        Dim ink = Function(page As Drawing.Bitmap, x As Integer, y As Integer) page.GetPixel(x, y).GetBrightness() < 0.5
        Dim first = Function(page As Drawing.Bitmap) Enumerable.Range(0, page.Width).First(Function(x) Enumerable.Range(0, page.Height \ 2).Any(Function(y) ink(page, x, y)))
        ' The cover's first text, the "Project name" label in A13, stands 0.7 inch in, Excel's margin for a sheet that sets
        ' none (it stood at the paper's edge), and below the twelve empty rows (180 pt) above it, as the sheet prints from A1
        ' (it stood at the page's top); it is cut at its cell's edge, as the project's name stands in the next cell: nothing
        ' is drawn between them (it ran on under the name).
        Dim cover = _previewPages(0)
        Dim x0 = first(cover)
        Dim top = Enumerable.Range(0, cover.Height).First(Function(y) ink(cover, x0, y) OrElse Enumerable.Range(x0, CInt(50 * dpi)).Any(Function(x) ink(cover, x, y)))
        Assert.True(x0 > 50 * dpi, x0.ToString())
        Assert.True(top > 150 * dpi, top.ToString())
        Assert.False(Enumerable.Range(x0 + CInt(46.2 * dpi), CInt(dpi)).Any(Function(x) Enumerable.Range(top, CInt(10 * dpi)).Any(Function(y) ink(cover, x, y))))
        ' The index (second page) underlines an entry's joined title cells too (B:C), as their lower row's cells give it (a
        ' joined area's bottom border was taken from its upper row).
        Dim index = _previewPages(1)
        Dim x1 = first(index)
        Assert.True(Enumerable.Range(0, index.Height \ 2).Any(Function(y) Enumerable.Range(x1 + CInt(5 * dpi), CInt(35 * dpi)).All(Function(x) index.GetPixel(x, y).GetBrightness() < 0.8)))
        ' The system details (fifth page) shrink the outdoor unit's model, their fifth line in column A, to fit its cell, as the
        ' report asks (it was cut at the cell's edge): 2 pt on each side of the edge stay empty before the capacity beside it.
        Dim details = _previewPages(4)
        Dim x2 = first(details)
        Dim inkA = Function(y As Integer) Enumerable.Range(x2, CInt(25 * dpi)).Any(Function(x) ink(details, x, y))
        Dim model = Enumerable.Range(1, details.Height \ 2).Where(Function(y) inkA(y) AndAlso Not inkA(y - 1)).ElementAt(4)
        Dim inked = Enumerable.Range(x2, CInt(55 * dpi)).Where(Function(x) Enumerable.Range(model, CInt(7 * dpi)).Any(Function(y) ink(details, x, y))).ToList()
        Dim gap = inked.Zip(inked.Skip(1), Function(a, b) b - a).Max()
        Assert.True(gap > 3 * dpi, gap.ToString())
        ' The piped system's diagram is drawn on the sixth page between its title's rule and its lower rule (the page was
        ' white: libgdiplus records nothing into the metafile it was drawn into).
        Dim diagram = _previewPages(5)
        Assert.True(Enumerable.Range(CInt(144 * dpi), CInt(360 * dpi)).Any(Function(y) Enumerable.Range(0, diagram.Width).Any(Function(x) diagram.GetPixel(x, y).GetBrightness() < 0.8)))
        ' The units' pictures lie where their pipes end: the highest and the lowest pipe pixels, the outdoor unit's and the
        ' indoor units' pipe ends, meet a picture's grey frame (libgdiplus drew them up and left, off the page's offset).
        Dim pipe = Function(c As Drawing.Color) c.R > c.G + 40 AndAlso c.G > c.B + 40
        Dim grey = Function(c As Drawing.Color) c.GetBrightness() < 0.9 AndAlso Math.Abs(CInt(c.R) - c.B) < 20
        Dim pipeRows = Enumerable.Range(CInt(144 * dpi), CInt(360 * dpi)).Where(Function(y) Enumerable.Range(0, diagram.Width).Any(Function(x) pipe(diagram.GetPixel(x, y)))).ToList()
        For Each pipeEnd In {(pipeRows.First(), -1), (pipeRows.Last(), 1)}
            Dim x = Enumerable.Range(0, diagram.Width).First(Function(px) pipe(diagram.GetPixel(px, pipeEnd.Item1)))
            Assert.True(Enumerable.Range(1, CInt(3 * dpi)).Any(Function(d) grey(diagram.GetPixel(x, pipeEnd.Item1 + pipeEnd.Item2 * d))), pipeEnd.ToString())
        Next
        ' The legend's first box on the left, the System Information, shows its title and item names left of their values
        ' (only the values were drawn: a text given no colour was drawn see-through): ink within 50 pt right of its left frame.
        Dim frameLine = Function(x As Integer, y As Integer) Enumerable.Range(y, CInt(20 * dpi)).All(Function(d) diagram.GetPixel(x, d).GetBrightness() < 0.8)
        Dim frameX = Enumerable.Range(0, diagram.Width \ 4).First(Function(x) Enumerable.Range(0, diagram.Height \ 2).Any(Function(y) frameLine(x, y)))
        Dim frameTop = Enumerable.Range(0, diagram.Height \ 2).First(Function(y) frameLine(frameX, y))
        Dim frameBottom = Enumerable.Range(frameTop, diagram.Height - frameTop).First(Function(y) diagram.GetPixel(frameX, y).GetBrightness() >= 0.8)
        Assert.True(Enumerable.Range(frameTop + 3, frameBottom - frameTop - 6).Any(Function(y) Enumerable.Range(frameX + 3, CInt(50 * dpi)).Any(Function(x) ink(diagram, x, y))), String.Format("{0}, {1}-{2}", frameX, frameTop, frameBottom))
        ' That drawing lies landscape, as its sheet, on its own page, the sixth, not the system details' page before it
        ' (the workbook's page of the diagram lies landscape too); every page after the cover, the indoor unit list's last
        ' one too, carries the footer's stamps (as many contents as the index page).
        Dim pdf = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Path.Combine(_program.UserFolder, "report.pdf")))
        Dim dictionaries = Regex.Matches(Regex.Match(pdf, "/Type/Pages/Count \d+/Kids\[([^\]]*)\]").Groups(1).Value, "(\d+) 0 R").Cast(Of Match)().Select(Function(k) Regex.Match(pdf, "\n" & k.Groups(1).Value & " 0 obj\s*<<[^\n]*").Value).ToList()
        Assert.Equal({True, True, True, True, True, False, True}, dictionaries.Select(Function(d) Regex.Match(d, "/MediaBox\[([\d.]+) ([\d.]+) ([\d.]+) ([\d.]+)\]").Groups).Select(Function(b) Val(b(4).Value) - Val(b(2).Value) > Val(b(3).Value) - Val(b(1).Value)))
        Dim contents = dictionaries.Select(Function(d) Regex.Matches(Regex.Match(d, "/Contents\[[^\]]*\]").Value, " R").Count).ToList()
        Assert.Equal(Enumerable.Repeat(contents(1), 6), contents.Skip(1))
    End Sub

    <PrinterFact>
    Public Sub PdfOutputWithEveryReportTickedHasTheCountedPages()
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        Dim pages = OutputPdf(Sub(f)
                                  Tick(f, "selectAllSystemCheck")
                                  Tick(f, "selectAllCheck")
                              End Sub)
        Assert.True(pages(0) > 4)
        Assert.Equal({pages(0), pages(0), pages(0)}, pages)
        ' The piping and wiring diagram per system (11th page) and the project wiring diagram (15th) name the first control
        ' wire left of its blue label in their legend's box (only the labels were drawn: a text given no colour was see-through).
        Dim blue = Function(c As Drawing.Color) c.B > c.R + 80 AndAlso c.B > c.G + 80
        For Each page In {_previewPages(10), _previewPages(14)}
            Dim dpi = page.Width / 841.9
            Dim label = Enumerable.Range(0, page.Height \ 3).SelectMany(Function(y) Enumerable.Range(0, page.Width).Where(Function(x) blue(page.GetPixel(x, y))).Select(Function(x) New Drawing.Point(x, y))).First()
            Dim frameX = Enumerable.Range(0, label.X).Last(Function(x) Enumerable.Range(label.Y - CInt(5 * dpi), CInt(10 * dpi)).All(Function(y) page.GetPixel(x, y).GetBrightness() < 0.8))
            Assert.True(Enumerable.Range(frameX + 3, label.X - frameX - 6).Any(Function(x) Enumerable.Range(label.Y - CInt(2 * dpi), CInt(7 * dpi)).Any(Function(y) page.GetPixel(x, y).GetBrightness() < 0.5)), label.ToString())
        Next
    End Sub

    <PrinterFact>
    Public Sub PrintingTwiceSendsBothPreviewedReportsToThePrinter()
        Dim jobs = Function() Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Split(CChar(vbLf)).Count(Function(l) l.Trim().Length > 0)
        Dim before = jobs()
        Dim printer As String = Nothing
        Dim printDialog As Form = Nothing
        ' Twice in a row, as a user prints a second copy.
        For copy = 1 To 2
            Run("_printButton", Function(f)
                                    If TypeOf f Is PrintDialog Then
                                        printDialog = f
                                        printer = Find(Of ComboBox)(f, Function(c) c.Name = "printerComboBox").Text
                                        Click(f, "generateButton")
                                        f.Close()
                                        Return True
                                    End If
                                    If TypeOf f Is PrintPreviewDialog Then
                                        Dim strip = Find(Of ToolStrip)(f, Function(t) t.Items.OfType(Of ToolStripItem)().Any(Function(i) i.Name = "printButton"))
                                        If Not strip.Enabled Then Return False
                                        ClickTool(f, "printButton")
                                        f.Close()
                                        Return True
                                    End If
                                    If f.GetType().Name = "MessageBoxForm" AndAlso MessageText(f) = String.Format(Resource("D0053M0005"), Find(Of ComboBox)(printDialog, Function(c) c.Name = "printerComboBox").Text) Then
                                        Click(f, "Yes")
                                        Return True
                                    End If
                                    Return False
                                End Function)
        Next

        Assert.Equal(Drawing.Printing.PrinterSettings.InstalledPrinters(0), printer)
        Assert.DoesNotContain(_messages, Function(m) m.StartsWith(Resource("D0053M0007")))
        Assert.Equal(before + 2, jobs())
    End Sub

    <PrinterFact>
    Public Sub ProfileAndPrintItemMadeInTheDialogAreKept()
        DropVentilator()
        Dim pasted = 0
        Run("_excelOutButton", Function(f)
                                   If TypeOf f Is PrintDialog Then
                                       Click(f, "_editSystemsButton")
                                       ClickTool(f, "_newStripButton")
                                       ClickTool(f, "_saveStripButton")
                                       f.Close()
                                       Return True
                                   End If
                                   If TypeOf f Is printItemEditDialog Then
                                       ClickTool(f, "newItemToolStripButton")
                                       ' The ventilators' control wiring pasted onto the new item's page.
                                       Dim tree = Find(Of TreeView)(f, Function(t) t.Name = "systemTreeView")
                                       pasted = PasteTreeNode(f, tree.Nodes(0).Nodes(0))
                                       f.Close()
                                       Return True
                                   End If
                                   If TypeOf f Is PrintItemProperty Then
                                       Click(f, "OK")
                                       Return True
                                   End If
                                   If TypeOf f Is OutputProfileProperty Then
                                       Find(Of TextBox)(f, Function(t) t.Name = "profileNameTextBox").Text = "Site copy"
                                       Click(f, "okButton")
                                       Return True
                                   End If
                                   Return False
                               End Function)

        Dim profile = _program.AppConfig.OutputProfiles.Cast(Of OutputProfile)().Single(Function(p) p.Name = "Site copy")
        ' The project summary is ticked when the dialog opens, and the profile keeps it.
        Assert.True(profile.IsOutput(ReportNo.SystemOverview))
        Assert.False(profile.IsOutput(ReportNo.EquipmentList))
        Dim item = Assert.Single(_program.Window.ActiveDocument.SystemDiagramPrintItems.Cast(Of SystemDiaglamPrintItem)())
        ' It keeps the pasted diagram, drawn on its page (the ventilator's image and name).
        Assert.Single(item.Details)
        Assert.True(pasted > 0)
        ' A system's refrigerant piping, tagged as the dialog tags it, brings the system's pipes onto the item's page.
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        item.Details.Add(New PrintItemDetail(System, Nothing, InputModeTypes.Refrigerant, New SdoPoint(0, 0)))
        Dim printed As New SdoPage(New SdoRoot())
        item.InitShapes(printed.Shapes)
        Assert.Contains(printed.Shapes.Cast(Of SdoShape)(), Function(s) s.LayerKey = ReservedLayerKeys.RefrigerantTubing)
    End Sub

    ''' <summary>In the print item dialog: the tree node clicked, then pasted on the item's page at (50, 50); gives the count of shapes pasted.</summary>
    Private Shared Function PasteTreeNode(dialog As Form, node As TreeNode) As Integer
        node.TreeView.SelectedNode = node
        ProgramUnderTest.Raise(node.TreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        Dim page = ProgramUnderTest.Field(Of SdoPage)(dialog, "_sdoPage")
        Dim before = page.Shapes.Count
        For Each m In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            ProgramUnderTest.Raise(page.WindowClient, m, New MouseEventArgs(If(m = "OnMouseMove", MouseButtons.None, MouseButtons.Left), 1, 50, 50, 0))
        Next
        Return page.Shapes.Count - before
    End Function

    ''' <summary>
    ''' A system drawn per floor in a print item: the item dialog lists each floor's piping and wiring, and the
    ''' floor's refrigerant piping pasted into a new item brings that floor's units and pipes onto its page.
    ''' </summary>
    <PrinterFact>
    Public Sub PrintItemTakesOneFloorOfASystemDrawnPerFloor()
        _program.CloseProject()
        _program.NewDragAndDropProject()
        _program.SeparateDrawingsForTwoFloors()
        _program.PipeTwoFloors()
        ' The dialog lists a system whose units and risers stand on their block centres, where a move puts them.
        For Each shape In System.SdoPage.Shapes.Cast(Of SdoShape)().Where(Function(s) TypeOf s.Tag Is OutdoorUnit OrElse TypeOf s.Tag Is IndoorUnit OrElse TypeOf s.Tag Is Riser).ToList()
            shape.Pin = GlobalModule.GetBlockCenter(shape.Pin)
        Next
        Dim floors As New List(Of String)
        Run("_excelOutButton", Function(f)
                                   If TypeOf f Is PrintDialog Then
                                       Click(f, "_editSystemsButton")
                                       f.Close()
                                       Return True
                                   End If
                                   If TypeOf f Is printItemEditDialog Then
                                       ClickTool(f, "newItemToolStripButton")
                                       Dim tree = Find(Of TreeView)(f, Function(t) t.Name = "systemTreeView")
                                       floors.AddRange(tree.Nodes(0).Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is Floor).Select(Function(n) n.Text))
                                       If floors.Any() Then
                                           PasteTreeNode(f, tree.Nodes(0).Nodes(0).Nodes(0))
                                       End If
                                       f.Close()
                                       Return True
                                   End If
                                   If TypeOf f Is PrintItemProperty Then
                                       Click(f, "OK")
                                       Return True
                                   End If
                                   Return False
                               End Function)
        Assert.Equal({"1F", "2F"}, floors)
        Dim item = Assert.Single(_program.Window.ActiveDocument.SystemDiagramPrintItems.Cast(Of SystemDiaglamPrintItem)())
        Assert.Equal("1F", Assert.Single(item.Details).Floor.FloorName)
        Dim printed As New SdoPage(New SdoRoot())
        item.InitShapes(printed.Shapes)
        ' 1F holds the outdoor unit and one indoor unit.
        Assert.Equal(2, printed.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is OutdoorUnit OrElse TypeOf s.Tag Is IndoorUnit))
        Assert.Contains(printed.Shapes.Cast(Of SdoShape)(), Function(s) s.LayerKey = ReservedLayerKeys.RefrigerantTubing)
        ' The refrigerant piping diagram's total piping length counts the riser between the floors (3.5 m), as the check sheet does (it read 0.00 m).
        File.Delete(Path.Combine(_program.UserFolder, "report-9.xlsx"))
        ExcelReportTexts(ReportNo.Rpt09, pipe:=False)
        Dim cells = TextCells(Path.Combine(_program.UserFolder, "report-9.xlsx"))
        Assert.Contains(cells, Function(c) c.Value = Resource("D0001F0189") AndAlso cells.Contains(New KeyValuePair(Of String, String)(Offset(c.Key, 0, 1), "3.50 m")))
        ' In a project in feet, 2F's elevation above the outdoor unit (3.5 m) is given in feet (it read 3.50feet).
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        File.Delete(Path.Combine(_program.UserFolder, "report-9.xlsx"))
        Assert.Contains(ExcelReportTexts(ReportNo.Rpt09, pipe:=False), Function(t) t.EndsWith(" 11.48feet"))
    End Sub

    <Fact>
    Public Sub AutoCadExportReadsBackWithTheSystemsUnits()
        ' A ventilator too, with the Central Controls tab never shown: its thumbnail, which gives the
        ' whole project's Ventilators drawing its ventilators, is made on the export's image refresh.
        Dim model = DropVentilator()
        ' A DX kit too (tool box item 3): the schematic's Dx kit details draw each of its two valve kits.
        _program.DropFromToolBox(3, 650, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        Dim branches = System.Branches.Cast(Of Branch)().Where(Function(b) b.Master IsNot Nothing).Select(Function(b) CStr(b.Master.ModelName)).ToList()
        Assert.NotEmpty(branches)
        Dim folder = Path.Combine(_program.UserFolder, "cad")
        Directory.CreateDirectory(folder)
        ' The refrigerant piping schematic too, with the Dx kit details shown, and the wiring diagram:
        ' its indoor units, the DX kit among them, share one power line.
        ExportDxf(folder, Sub(f)
                              Tick(f, "_schematicCheckBox")
                              Tick(f, "_showDxDretailCheck")
                              Tick(f, "_wiringCheckBox")
                              Find(Of RadioButton)(f, Function(r) r.Name = "_entireProjectRadioButton").Checked = True
                          End Sub)

        Assert.Contains(Resource("D0002M0004"), _messages)
        Dim schematic = UnitDxfConverter.CreateDxfShapePage(Assert.Single(Directory.GetFiles(folder, "*_Drawing.dxf"), Function(f) Not f.Contains("_Ventilators_")), New SdoRoot())
        Assert.Equal(2, schematic.Shapes.OfType(Of SdoTextShape)().Count(Function(t) t.Text = "DXV-056"))
        ' With the document's ShowBranchName on (its default), the branch's comment names it, as on
        ' screen, and the branch itself adds no second label.
        For Each name In branches
            Assert.Equal(branches.Where(Function(b) b = name).Count(), schematic.Shapes.OfType(Of SdoTextShape)().Count(Function(t) t.Text = name))
        Next
        Dim wiring = UnitDxfConverter.CreateDxfShapePage(Assert.Single(Directory.GetFiles(folder, "*_" & System.Text & "_Wiring_1.dxf")), New SdoRoot())
        ' Two breakers: the outdoor unit's and the one of the indoor units' shared power line.
        Assert.Equal(2, wiring.Shapes.OfType(Of SdoTextShape)().Count(Function(t) t.Text = "B"))
        Dim dxf = Assert.Single(Directory.GetFiles(folder, "*_Piping_1.dxf"), Function(f) Not f.Contains("_Ventilators_"))
        Dim page = UnitDxfConverter.CreateDxfShapePage(dxf, New SdoRoot())
        Dim texts = page.Shapes.OfType(Of SdoTextShape)().Select(Function(t) t.Text).ToList()
        For Each unit In UnitModels()
            Assert.Contains(unit, texts)
        Next
        Assert.Contains(page.Shapes.Cast(Of SdoShape)(), Function(s) s.ShapeType = SdoShapeTypes.線分)
        ' The refrigerant pipes keep the constant width their export page gives them (3); they came out as hairlines.
        ' They take their layer's colour (blue), as the page draws them; they came out black.
        Assert.Contains(page.Shapes.Cast(Of SdoShape)(), Function(s) s.Layer.Text = CadDataExportPage.RefrigerantPipeLayerName AndAlso s.LineWidth = 3 AndAlso s.LineColor.ToArgb() = Drawing.Color.Blue.ToArgb())
        Dim ventilators = UnitDxfConverter.CreateDxfShapePage(Assert.Single(Directory.GetFiles(folder, "*_Ventilators_Piping_1.dxf")), New SdoRoot()).Shapes.OfType(Of SdoTextShape)()
        Assert.Contains(model, ventilators.Select(Function(t) t.Text))
    End Sub

    ''' <summary>
    ''' Two indoor units of one group with an ungrouped one between them on their row: the control wiring
    ''' schematic gives each its own group wire, and none runs past the unit between (the test for a unit
    ''' between never held, and threw on a unit drawn from its CAD file).
    ''' </summary>
    <Fact>
    Public Sub AutoCadControlWiringSchematicGroupWireStopsAtAnUngroupedUnitBetween()
        _program.DropFromToolBox(1, 300, 350)
        Dim units = System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(iu) iu.Shape.Pin.X).ToList()
        For Each pair In {Tuple.Create(units(0), "_ctlHeaderRadioButton"), Tuple.Create(units(2), "_ctlFollowerRadioButton")}
            _program.RightClick(pair.Item1.Shape)
            ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
                Sub(dialog)
                    ProgramUnderTest.Field(Of RadioButton)(dialog, pair.Item2).Checked = True
                    Dim combo = ProgramUnderTest.Field(Of ComboBox)(dialog, "_groupComboBox")
                    If pair.Item2 = "_ctlHeaderRadioButton" Then combo.Text = "G1" Else combo.SelectedItem = "G1"
                    ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                End Sub)
            _program.MenuItem("_propertyMenuItem")
        Next
        Assert.Equal({"G1", "G1"}, {units(0).GroupName, units(2).GroupName})
        Dim folder = Path.Combine(_program.UserFolder, "cad-group")
        Directory.CreateDirectory(folder)
        ExportDxf(folder, Sub(f)
                              Tick(f, "_pipingCheckBox")
                              Tick(f, "_schematicControlWireCheckBox")
                          End Sub)
        Dim page = UnitDxfConverter.CreateDxfShapePage(Assert.Single(Directory.GetFiles(folder, "*_DrawingControlWire.dxf")), New SdoRoot())
        Dim wires = page.Shapes.OfType(Of SdoPolylineShape)().Where(Function(s) s.Layer.Text = "AB_LINE").ToList()
        Assert.NotEmpty(wires)
        Dim middle = units(1).Shape.Pin.X
        Assert.DoesNotContain(wires, Function(s) s.RectRegion.X1 < middle AndAlso s.RectRegion.X2 > middle)
        ' The group wire's label gives the group's number and name, as on screen (it read *G1).
        Assert.Contains(_program.Window.ActiveDocument.IndoorUnitGroups("G1") & ":G1", page.Shapes.OfType(Of SdoTextShape)().Select(Function(t) t.Text))
    End Sub

    ''' <summary>The mail profile the Outlook stand-in reads: one account, mails written into the outbox folder.</summary>
    Private Function MailProfile() As String
        Dim userData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Contoso Climate", "SelectionTool", "UserDatas")
        Dim outbox = Path.Combine(_program.UserFolder, "outbox-" & Guid.NewGuid().ToString("N"))
        File.WriteAllText(Path.Combine(userData, "Outlook.xml"), "<Outlook PickupDirectory=""" & outbox & """><Account SmtpAddress=""me@example.com"" /></Outlook>")
        Return outbox
    End Function

    Private _mailStayedOpen As Boolean

    Private Sub Mail(saveAs As String, mailTo As String, Optional thenCancel As Boolean = False)
        Run("_mailRibbonButton", Function(f)
                                     If f.GetType().FullName.Contains("CommonDialog") Then
                                         Me.SaveAs(f, saveAs)
                                         Return True
                                     End If
                                     If f.GetType().Name = "NewEmail" Then
                                         Find(Of TextBox)(f, Function(t) t.Name = "toTextBox").Text = mailTo
                                         Find(Of TextBox)(f, Function(t) t.Name = "subjectTextBox").Text = "Project"
                                         Find(Of TextBox)(f, Function(t) t.Name = "bodyTextBox").Text = "See the attached project."
                                         Click(f, "sendButton")
                                         If thenCancel Then
                                             _mailStayedOpen = f.Visible
                                             f.Close()
                                         End If
                                         Return True
                                     End If
                                     Return False
                                 End Function)
    End Sub

    <Fact>
    Public Sub MailLeavesAnEmlWithTheProjectAttached()
        Dim outbox = MailProfile()
        Dim project = Path.Combine(_program.UserFolder, "mailed.tcst")
        Mail(project, "ann@example.com")
        ' The project saved for the mail is shown with its path.
        Assert.Contains(project, _program.Control(Of C1.Win.C1Ribbon.RibbonLabel)("_filePathLabel").Text)

        Dim eml = File.ReadAllText(Assert.Single(Directory.GetFiles(outbox, "*.eml")))
        Assert.Contains("From: me@example.com", eml)
        Assert.Contains("To: ann@example.com", eml)
        Dim attached = Regex.Match(eml, "name=mailed\.tcst[\s\S]*?\r?\n\r?\n([A-Za-z0-9+/=\r\n]+)").Groups(1).Value
        Assert.Equal(File.ReadAllBytes(project), Convert.FromBase64String(attached))
    End Sub

    <Fact>
    Public Sub MailToABadAddressIsRefused()
        Dim outbox = MailProfile()
        Mail(Path.Combine(_program.UserFolder, "refused.tcst"), "ann.example.com", thenCancel:=True)

        Assert.Contains(Resource("D0117M0004"), _messages)
        Assert.True(_mailStayedOpen)
        Assert.False(Directory.Exists(outbox) AndAlso Directory.GetFiles(outbox).Any())
    End Sub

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
                                             Return NotePreviewedPages(f, previewed)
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
                                             Return NotePreviewedPages(f, previewed)
                                         End Function)
            _program.Control(Of Object)("_pdfOutButton").PerformClick()
        End Using
        Assert.True(shown)
        Assert.Equal(2, previewed.Count)
        Assert.Equal(previewed(0) + diagrams, previewed(1))
    End Sub

    ' A leak detector interface stands in the project and the system equipment lists' Leak Detector Interface section,
    ' its model right under the section's title and column headings (it went into accessories, leaving that section empty).
    <PrinterFact>
    Public Sub EquipmentListsGiveALeakDetectorInterfaceItsOwnSection()
        _program.Drop(600, 200, "_accessoryListView", Function(tag) TypeOf tag Is FixedLeakDetectorIF)
        Dim model = CStr(System.LeakDetectorIFs.Cast(Of LeakDetectorIF)().Single().Master.ModelName)
        For Each no In {ReportNo.Rpt05, ReportNo.Rpt07}
            File.Delete(Path.Combine(_program.UserFolder, "report-" & CInt(no) & ".xlsx"))
            ExcelReportTexts(no)
            Dim cells = TextCells(Path.Combine(_program.UserFolder, "report-" & CInt(no) & ".xlsx"))
            Assert.Contains(New KeyValuePair(Of String, String)(Offset(cells.First(Function(c) c.Value = model).Key, -2), Resource("D0001F1489")), cells)
        Next
    End Sub

End Class
