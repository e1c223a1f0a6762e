' Drives the running program's tools and help commands from its main window, checking what they
' change in the shared settings, clients, prices, weather data, licence manager and open project.
' Most tests queue a handler with ProgramUnderTest.WhenShown and then press a ribbon button, or
' invoke a private MainWindow handler by reflection. The handler must be queued before the press,
' because the modal dialog it answers opens inside that press. Inside a handler the dialog's
' designer fields are reached by reflection through Ctl, and nested dialogs are queued the same
' way before the button that opens them. All tests share one program instance through the
' "program" collection, so each puts back what it changes in a Finally block, and Dispose drops
' handlers that never ran.
Imports System.IO
Imports System.Reflection

''' <summary>
''' Tools and help (jobs 19 and 21): import systems, weather data, application settings, client
''' data, unit pricing, proxy, submittals; manual, update information, about, user registration,
''' limit override. Each starts from the main window's own ribbon button or handler.
''' </summary>
<Collection("program")>
Public Class ToolsTests
    Implements IDisposable

    ''' <summary>
    ''' Instance members of either visibility, so reflection finds the private designer fields of
    ''' forms and the private MainWindow methods the tests call; Ctl adds DeclaredOnly at each level
    ''' of its base-type walk.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    ''' <summary>
    ''' The program is shared by every test of the "program" collection: its window, AppConfig and
    ''' licence manager outlive a test, which is why the tests restore what they change.
    ''' </summary>
    Private ReadOnly _program As ProgramUnderTest

    ''' <summary>
    ''' xUnit makes a new instance for each test and passes in the collection's shared program, so
    ''' Dispose below runs once after every test.
    ''' </summary>
    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Answers waiting for a window that never came are dropped with their test.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Without this, a handler queued by a test whose window never showed could still be
        ' waiting and answer a dialog that a later test of the collection opens.
        ProgramUnderTest.StopWaiting()
    End Sub

#Region "Helpers"
    ''' <summary>A control or field of a form or object by its designer name.</summary>
    Private Shared Function Ctl(Of T)(owner As Object, name As String) As T
        ' The walk starts at the runtime type and climbs, because with DeclaredOnly a lookup sees
        ' only members declared on that exact type. Private fields declared on a base form are not
        ' returned for a derived type, so one lookup on the runtime type would miss them.
        Dim type As Type = owner.GetType()
        While type IsNot Nothing
            ' A property is tried before a field at each level, so a property of the same name on
            ' a level wins over a field there.
            Dim p = type.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            ' CType converts the value to T; a value of an unrelated type throws
            ' InvalidCastException rather than returning Nothing.
            If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
            Dim f = type.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
            ' Object's BaseType is Nothing, which ends the loop once every level has been
            ' searched.
            type = type.BaseType
        End While
        ' Only reached when no level declares a property or field of that name; the exception
        ' names the runtime type, not the level where the search ended.
        Throw New MissingMemberException(owner.GetType().Name, name)
    End Function

    Private Function Ribbon(name As String) As C1.Win.C1Ribbon.RibbonButton
        ' The ribbon button is found by name among the main window's controls; PerformClick runs
        ' its Click handler as a user's click would, including any modal dialog it opens.
        Return _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name)
    End Function

    ''' <summary>Runs action on the first visible open form whose type has this name.</summary>
    Private Shared Sub WhenShownNamed(typeName As String, action As Action(Of Form))
        ' The match is on the type's simple Name, not FullName, so forms the tests do not
        ' reference by type (message boxes, file dialogs, submittal forms) can be matched, and so
        ' can any form type of that name.
        ProgramUnderTest.WhenShown(Function(f) f.GetType().Name = typeName, action)
    End Sub

    ''' <summary>Answers the next message box, noting its text.</summary>
    Private Shared Sub WhenMessage(answer As DialogResult, Optional texts As List(Of String) = Nothing)
        ' Only the next message box is answered; a second one needs another call, or
        ' AnsweringMessages, which covers every box shown during an action.
        WhenShownNamed("MessageBoxForm", Sub(box)
                                             ' msgbox_text is a private field of the message box
                                             ' form, so its text is read by reflection; texts
                                             ' keeps them in the order the boxes appear.
                                             If texts IsNot Nothing Then texts.Add(Ctl(Of String)(box, "msgbox_text"))
                                             ' Setting DialogResult on a modal form closes it, and
                                             ' ShowDialog returns this answer to the code that
                                             ' showed the box.
                                             box.DialogResult = answer
                                         End Sub)
    End Sub
    ''' <summary>Runs action, answering every message box it shows.</summary>
    Private Shared Sub AnsweringMessages(answer As DialogResult, action As Action, Optional texts As List(Of String) = Nothing)
        ' Unlike WhenMessage, this handler stays in force for every form shown while action runs
        ' and ends when the Using block disposes it, also when action throws.
        Using ProgramUnderTest.Answering(Function(box)
                                             ' Only forms IsMessageBox accepts get an answer and
                                             ' have their text noted; any other form is left as it
                                             ' is.
                                             If ProgramUnderTest.IsMessageBox(box) Then
                                                 If texts IsNot Nothing Then texts.Add(Ctl(Of String)(box, "msgbox_text"))
                                                 box.DialogResult = answer
                                             End If
                                             Return True
                                         End Function)
            ' The action runs inside the Using block, so message boxes it raises synchronously are
            ' answered before it returns.
            action()
        End Using
    End Sub

    ''' <summary>A new project the way the start links make one (CreateDocument, SetNewDocument).</summary>
    Private Function NewDocument() As Document
        ' Follows the start links' steps through private MainWindow methods, since no public
        ' member makes a document.
        Dim window = _program.Window
        ' CreateDocument takes no arguments and returns the new document as Object, cast at the
        ' end.
        Dim doc = GetType(MainWindow).GetMethod("CreateDocument", Flags).Invoke(window, Nothing)
        ' SetNewDocument makes the created document the window's current one.
        GetType(MainWindow).GetMethod("SetNewDocument", Flags).Invoke(window, {doc})
        ' The application menu is then refreshed for the document now open, as the third step
        ' after the two the start links take.
        GetType(MainWindow).GetMethod("RefreshAppMenu", Flags).Invoke(window, Nothing)
        ' The cast is to Document; tests use the returned object to read its systems and
        ' properties after the ribbon commands have run.
        Return CType(doc, Document)
    End Function

    ''' <summary>Answers the next file or folder dialog with this path (Cancel when it is Nothing).</summary>
    Private Shared Sub WhenPathAsked(path As String)
        ' The form named DialogForm hosts a common file or folder dialog, and its "owner" field
        ' holds that CommonDialog, whose private buttons are then pressed by reflection. Only one
        ' dialog is answered per call, so an export followed by an import calls this twice.
        WhenShownNamed("DialogForm", Sub(form)
                                         Dim dialog = Ctl(Of CommonDialog)(form, "owner")
                                         ' A Nothing path presses Cancel, so the command that
                                         ' asked sees no path.
                                         If path Is Nothing Then
                                             Ctl(Of Button)(dialog, "cancelButton").PerformClick()
                                         ElseIf TypeOf dialog Is FolderBrowserDialog Then
                                             ' For a folder dialog the path is set directly and OK
                                             ' pressed.
                                             CType(dialog, FolderBrowserDialog).SelectedPath = path
                                             Ctl(Of Button)(dialog, "okButton").PerformClick()
                                         Else
                                             ' For an open or save dialog the path is typed into
                                             ' the file name box, as a user would, and the Open or
                                             ' Save button pressed.
                                             Ctl(Of ComboBox)(dialog, "fileNameComboBox").Text = path
                                             Ctl(Of Button)(dialog, "openSaveButton").PerformClick()
                                         End If
                                     End Sub)
    End Sub
#End Region

#Region "Weather data"
    ''' <summary>
    ''' Exports the weather of one master city, imports that file under a new country and city, and
    ''' uses the new city in a system's seasonal power dialog.
    ''' </summary>
    <Fact>
    Public Sub WeatherDataExportedForACityImportsBackUnderAnotherName()
        ' The export is written below the program's user folder, so it does not touch the
        ' program's own data.
        Dim folder = Path.Combine(_program.UserFolder, "weather")
        Directory.CreateDirectory(folder)
        ' Every message box text seen during the export and import is kept, so a failing
        ' File.Exists assertion shows what the program said instead.
        Dim messages As New List(Of String)
        ProgramUnderTest.WhenShown(Of ExportWeatherDataDialog)(Sub(dialog)
                                                                   ' Index 3 of the output setting list is chosen; with
                                                                   ' it the export is expected to write
                                                                   ' Germany_Berlin.csv inside an ExportWeatherData
                                                                   ' folder, as the path below checks.
                                                                   Ctl(Of ComboBox)(dialog, "_outputSettingComboBox").SelectedIndex = 3
                                                                   Ctl(Of TextBox)(dialog, "_folderNameTextBox").Text = folder
                                                                   ' Queued before the Export click, since the click
                                                                   ' raises its message box before it returns.
                                                                   WhenMessage(DialogResult.OK, messages)
                                                                   Ctl(Of Button)(dialog, "_exportButton").PerformClick()
                                                                   ' The dialog stays open after exporting, so it is
                                                                   ' closed here to let the ribbon click return.
                                                                   dialog.Close()
                                                               End Sub)
        Ribbon("_weatherDataExportButton").PerformClick()
        Dim exported = Path.Combine(folder, "ExportWeatherData", "Germany_Berlin.csv")
        Assert.True(File.Exists(exported), String.Join("|", messages))

        ' The import's target file name is expected to be "999_ImportData_" then country and city,
        ' in the folder the weather data saves imports to. It is declared outside Try so Finally
        ' can delete it.
        Dim imported = Path.Combine(FixedDatas.WeatherData.ImportDataSavingFloderPath, "999_ImportData_Testland_Testcity.csv")
        Try
            ProgramUnderTest.WhenShown(Of ImportWeatherDataDialog)(Sub(dialog)
                                                                       ' Country and city are typed as new text rather than
                                                                       ' picked from the lists, so the import must add
                                                                       ' both.
                                                                       Ctl(Of ComboBox)(dialog, "_countryComboBox").Text = "Testland"
                                                                       Ctl(Of ComboBox)(dialog, "_cityComboBox").Text = "Testcity"
                                                                       Ctl(Of TextBox)(dialog, "_fileNameTextBox").Text = exported
                                                                       WhenMessage(DialogResult.OK, messages)
                                                                       Ctl(Of Button)(dialog, "_importButton").PerformClick()
                                                                       dialog.Close()
                                                                   End Sub)
            Ribbon("_weatherDataImportButton").PerformClick()
            Assert.True(File.Exists(imported), String.Join("|", messages))
            ' WeatherDataArea maps a country to its cities; the new city must now be offered under
            ' the new country.
            Assert.Contains("Testcity", FixedDatas.WeatherData.WeatherDataArea("Testland"))
            ' A fresh FixedWeatherData reads the master data again, so the comparison does not
            ' depend on what the import changed in FixedDatas.WeatherData.
            Dim original = New FixedWeatherData().GetWeatherData("Germany", "Berlin")
            Dim back = FixedDatas.WeatherData.GetWeatherData("Testland", "Testcity")
            ' The values are nested collections: this compares the first value stored under key 1
            ' at the first two levels.
            Assert.Equal(original(1)(1)(0), back(1)(1)(0))
            ' The total count of values, summed over both levels, must also match, so the round
            ' trip neither drops nor adds any.
            Assert.Equal(original.Sum(Function(m) m.Value.Sum(Function(d) d.Value.Count)), back.Sum(Function(m) m.Value.Sum(Function(d) d.Value.Count)))

            ' A system's seasonal settings take the imported city; once the import is gone, its seasonal power dialog still opens.
            _program.NewDragAndDropProject()
            ' A unit from the first tool box entry is dropped at (300, 100) in the new project,
            ' giving it a system for the seasonal power ribbon command.
            _program.DropFromToolBox(0, 300, 100)
            ProgramUnderTest.WhenShown(Of MainSPC_2)(Sub(dialog)
                                                         ' Setting SelectedItem only takes effect when the
                                                         ' country is among the list's items, so the
                                                         ' calculation uses the imported country only if the
                                                         ' dialog offers it.
                                                         Ctl(Of ComboBox)(dialog, "_countryComboBox").SelectedItem = "Testland"
                                                         Ctl(Of Button)(dialog, "_calculateButton").PerformClick()
                                                         dialog.Close()
                                                     End Sub)
            Ribbon("_spcRibbonButton").PerformClick()
            ' The import file is removed and the weather data reloaded, so the system's seasonal
            ' settings now name a city that no longer exists.
            File.Delete(imported)
            FixedDatas.WeatherData = New FixedWeatherData()
            Dim shown = False
            ' The flag proves the dialog still opened after its saved city vanished; an exception
            ' in the ribbon click would have ended the test before the assertion.
            ProgramUnderTest.WhenShown(Of MainSPC_2)(Sub(dialog)
                                                         shown = True
                                                         dialog.Close()
                                                     End Sub)
            Ribbon("_spcRibbonButton").PerformClick()
            Assert.True(shown)
        Finally
            ' Deleted again here in case an assertion stopped the test earlier; File.Delete does
            ' nothing when the file is absent.
            File.Delete(imported)
            ' Reloading leaves the shared FixedDatas.WeatherData without the test city for the
            ' tests that follow.
            FixedDatas.WeatherData = New FixedWeatherData()
            _program.CloseProject()
        End Try
    End Sub

    ''' <summary>
    ''' A weather file whose hours run on from January 1, hour 0, but stop before the year ends
    ''' (here after January) is refused with the import error, and nothing is saved for the city.
    ''' </summary>
    <Fact>
    Public Sub WeatherDataImportRefusesAFileThatStopsBeforeTheYearEnds()
        Dim source = Path.Combine(_program.UserFolder, "january.csv")
        ' The header names month, day, hour and dry-bulb temperature, tab separated like the data
        ' rows.
        Dim lines As New List(Of String) From {"Month" & vbTab & "Day" & vbTab & "Hour" & vbTab & "DBT"}
        ' 31 days of 24 hours (0 to 23) make 744 rows for January alone, so the hours run on
        ' without a gap but end after January 31, hour 23.
        For d As Integer = 1 To 31
            For h As Integer = 0 To 23
                lines.Add(String.Join(vbTab, 1, d, h, "5.0"))
            Next
        Next
        File.WriteAllLines(source, lines)
        ' The file a successful import would have written, checked below to be absent.
        Dim imported = Path.Combine(FixedDatas.WeatherData.ImportDataSavingFloderPath, "999_ImportData_Testland_Januarycity.csv")
        Dim messages As New List(Of String)
        Try
            ProgramUnderTest.WhenShown(Of ImportWeatherDataDialog)(Sub(dialog)
                                                                       Ctl(Of ComboBox)(dialog, "_countryComboBox").Text = "Testland"
                                                                       Ctl(Of ComboBox)(dialog, "_cityComboBox").Text = "Januarycity"
                                                                       Ctl(Of TextBox)(dialog, "_fileNameTextBox").Text = source
                                                                       WhenMessage(DialogResult.OK, messages)
                                                                       Ctl(Of Button)(dialog, "_importButton").PerformClick()
                                                                       dialog.Close()
                                                                   End Sub)
            Ribbon("_weatherDataImportButton").PerformClick()
            ' Exactly one message box is shown, and its text is the resource with id D0119M0001 in
            ' the current language.
            Assert.Equal({MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0119M0001")}, messages)
            Assert.False(File.Exists(imported))
        Finally
            ' Removes the file should the import have saved it, and reloads the weather data so no
            ' test city stays for later tests.
            File.Delete(imported)
            FixedDatas.WeatherData = New FixedWeatherData()
        End Try
    End Sub
#End Region

#Region "Application settings"
    <Fact>
    Public Sub ApplicationSettingsOkTurnsOnAutoSaveEveryGivenMinutes()
        ' The configuration object is shared with the main window, so its auto-save values are
        ' saved first and restored in Finally.
        Dim config = _program.AppConfig
        Dim wasOn = config.AutoSave
        Dim wasMinutes = config.AutoSaveMinutes
        ' The window's private timer is checked directly, since the dialog's OK must start or stop
        ' it, not just change the settings.
        Dim timer = _program.Control(Of Timer)("_autoSaveTimer")
        Try
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  Ctl(Of CheckBox)(dialog, "_autoSaveingCheckBox").Checked = True
                                                                  Ctl(Of NumericUpDown)(dialog, "_autoSavingNumericUpDown").Value = 7
                                                                  Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            Assert.True(config.AutoSave)
            Assert.Equal(7, config.AutoSaveMinutes)
            Assert.True(timer.Enabled)
            ' The interval is in milliseconds: 7 minutes × 60 × 1000 = 420000.
            Assert.Equal(7 * 60 * 1000, timer.Interval)

            ' Turned off again, no more backups are made.
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  ' Only the check box is cleared; the minutes stay,
                                                                  ' and the timer must stop.
                                                                  Ctl(Of CheckBox)(dialog, "_autoSaveingCheckBox").Checked = False
                                                                  Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            Assert.False(config.AutoSave)
            Assert.False(timer.Enabled)
        Finally
            ' The saved values go back into the settings; the timer is disabled separately because
            ' setting these properties is not shown to touch it.
            config.AutoSave = wasOn
            config.AutoSaveMinutes = wasMinutes
            timer.Enabled = False
        End Try
    End Sub

    <Fact>
    Public Sub ApplicationSettingsOkWithAProjectOpenRechecksItsSystems()
        ' A project opened the start links' way, with its first system.
        Dim doc = NewDocument()
        Try
            Dim system = doc.ActiveSystem
            ' A new system is the active one: the first is rechecked only by the loop over every system.
            ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) Ctl(Of Button)(dialog, "_okButton").PerformClick())
            ' Adding a system shows its properties dialog, answered OK above, and makes the new
            ' system the active one.
            Ribbon("_systemAddRibbonButton").PerformClick()
            Dim active = doc.ActiveSystem
            ' The first system's errors are cleared, so any error found afterwards must come from
            ' the recheck that the settings' OK runs.
            system.ErrorLists.Clear()
            ' The settings are confirmed unchanged; OK alone must trigger the recheck.
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog) Ctl(Of Button)(dialog, "_okButton").PerformClick())
            Ribbon("_appSettingButton").PerformClick()
            ' The recheck must leave the active system as it was.
            Assert.Same(active, doc.ActiveSystem)
            Assert.NotEmpty(system.ErrorLists)
        Finally
            _program.CloseProject()
        End Try
    End Sub
    ''' <summary>Relative humidities are kept as entered (percent), also when temperatures show in °F.</summary>
    <Fact>
    Public Sub ApplicationSettingsKeepTheHumiditiesAsEnteredInFahrenheit()
        Dim config = _program.AppConfig
        ' The unit setting dictionary is changed in place, so the old temperature unit is kept and
        ' put back in Finally.
        Dim units = config.UnitSetting.UnitSettingDict
        Dim wasUnit = units(GlobalModule.PhysicalUnitType.Temperature)
        ' Both cooling humidities are saved, since OK writes them back into the shared settings.
        Dim wasInternal = config.Internal.RH.Cooling, wasFreshAir = config.FreshAir.RH.Cooling
        Dim shownRH As Decimal
        Try
            ' °F is set before the dialog opens, so the dialog shows temperatures in °F.
            units(GlobalModule.PhysicalUnitType.Temperature) = GlobalModule.PhysicalUnit.FahrenHeit
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  ' 55 is typed for the fresh air humidity.
                                                                  Ctl(Of NumericUpDown)(dialog, "_afaRHNumeric").Value = 55
                                                                  ' The internal humidity is only read, so after OK it
                                                                  ' must equal what was shown; any unit conversion on
                                                                  ' the way would change it.
                                                                  shownRH = Ctl(Of NumericUpDown)(dialog, "_intCoolRHNumeric").Value
                                                                  Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            ' 55 stays 55: the humidity percent is not converted when the temperature unit is °F.
            Assert.Equal(55D, config.FreshAir.RH.Cooling)
            Assert.Equal(shownRH, config.Internal.RH.Cooling)
        Finally
            units(GlobalModule.PhysicalUnitType.Temperature) = wasUnit
            config.Internal.RH.Cooling = wasInternal
            config.FreshAir.RH.Cooling = wasFreshAir
        End Try
    End Sub

    ''' <summary>
    ''' The remote controller list offers the master data's controllers; the one chosen is the
    ''' default a new indoor unit gets, and Update puts it on the open project's indoor units.
    ''' </summary>
    <Fact>
    Public Sub ApplicationSettingsRemoteControllerIsGivenToNewIndoorUnits()
        Dim config = _program.AppConfig
        ' Only the remote controller key is changed by the test, so only it is restored.
        Dim wasKey = config.DefaultRemoconKey
        Dim offered As New List(Of String)
        Try
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  Dim combo = Ctl(Of ComboBox)(dialog, "_remoteComboBox")
                                                                  ' GetItemText gives each item's text as the combo
                                                                  ' shows it, so the lists compare with what the user
                                                                  ' sees.
                                                                  offered.AddRange(combo.Items.Cast(Of Object)().Select(Function(item) combo.GetItemText(item)))
                                                                  ' IndexOf gives -1 when the text is not offered,
                                                                  ' which clears the selection, and the model check
                                                                  ' below then fails.
                                                                  combo.SelectedIndex = offered.IndexOf("RC-R1   -   Wireless remote controller")
                                                                  Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            Assert.Contains("RC-W1   -   Wired remote controller", offered)
            ' The project is made after the settings' OK, so its units take the default just
            ' chosen.
            Dim doc = _program.NewDragAndDropProject()
            _program.DropFromToolBox(0, 300, 100)
            _program.DropFromToolBox(1, 300, 350)
            ' Single throws unless the system holds exactly one indoor unit, the one dropped from
            ' the second tool box entry.
            Dim iu = doc.ActiveSystem.IndoorUnits.Cast(Of IndoorUnit)().Single()
            ' The unit has exactly one remote controller, and its model number is the part of the
            ' chosen list text before the spaces.
            Assert.Equal("RC-R1", Assert.Single(iu.RemoteControllers).ModelNumber)

            ' Update, confirmed, gives the open project's indoor units the controller chosen, also when the dialog is then cancelled.
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  Dim combo = Ctl(Of ComboBox)(dialog, "_remoteComboBox")
                                                                  ' The wired controller is chosen this time, but only
                                                                  ' for Update; the dialog is cancelled afterwards.
                                                                  combo.SelectedIndex = offered.IndexOf("RC-W1   -   Wired remote controller")
                                                                  ' Update asks for confirmation with a message box,
                                                                  ' answered OK.
                                                                  AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_remoconUpdateButton").PerformClick())
                                                                  ' Cancel closes the dialog, and the assertion below
                                                                  ' shows that the update already applied to the open
                                                                  ' project stays.
                                                                  Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            Assert.Equal("RC-W1", Assert.Single(iu.RemoteControllers).ModelNumber)
        Finally
            config.DefaultRemoconKey = wasKey
            _program.CloseProject()
        End Try
    End Sub

    ''' <summary>
    ''' The default region, frequency, system type, remote controller, temperature unit and
    ''' static pressure unit with its decimals are written when the program ends and shown again
    ''' when it starts.
    ''' </summary>
    <Fact>
    Public Sub ApplicationSettingsAreShownAgainAfterARestart()
        ' The private _appConfig field of Root, set on _program below, so the program is used as
        ' the Root it belongs to.
        Dim field = GetType(Root).GetField("_appConfig", Flags)
        Dim was = _program.AppConfig
        Dim chosen As New List(Of String)
        Dim shown As New List(Of String)
        Dim names = {"_region2ndComboBox", "_systemTypeComboBox", "_remoteComboBox"}
        ' The values are kept as Object because they are enums and integers of different types;
        ' Finally casts each back by its place in the array.
        Dim saved = {was.SecondRegion, CType(was.DefaultSystem, Object), was.DefaultRemoconKey, was.DefaultFrequency, was.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature),
                     was.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure), was.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure)}
        ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                              ' The last of each list; the frequency before the system type, whose list it rebuilds.
                                                              For Each name In names
                                                                  ' The last entry of each list is chosen, so every
                                                                  ' value differs from the first entry a combo might
                                                                  ' show by default.
                                                                  Dim combo = Ctl(Of ComboBox)(dialog, name)
                                                                  combo.SelectedIndex = combo.Items.Count - 1
                                                                  ' Checked on the first pass, after the region and
                                                                  ' before the system type; on later passes it is
                                                                  ' already checked, and setting True again changes
                                                                  ' nothing.
                                                                  Ctl(Of RadioButton)(dialog, "_60HzRadioBtn").Checked = True
                                                              Next
                                                              ' The unit grid sits inside a unit setting control
                                                              ' of the dialog, reached by two reflection lookups.
                                                              Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Ctl(Of Object)(dialog, "_unitSettiongControl1"), "grid")
                                                              ' Row 1, column 1 holds the temperature unit.
                                                              grid(1, 1) = "°F"
                                                              ' The static pressure unit brings its decimals.
                                                              grid(8, 1) = "in.wg."
                                                              ' Writing a cell does not raise the grid's
                                                              ' after-edit logic, so it is raised here for row 8,
                                                              ' column 1. That handler is what brings the decimals
                                                              ' into column 2.
                                                              ProgramUnderTest.Raise(grid, "OnAfterEdit", New C1.Win.C1FlexGrid.RowColEventArgs(8, 1))
                                                              ' The expected texts, compared after the restart:
                                                              ' the three combo texts, then "°F" and the pressure
                                                              ' unit with its decimals, "in.wg. 2".
                                                              chosen.AddRange(names.Select(Function(n) Ctl(Of ComboBox)(dialog, n).Text).Concat({"°F", "in.wg. 2"}))
                                                              Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                          End Sub)
        ' The handler above runs inside this click and presses OK.
        Ribbon("_appSettingButton").PerformClick()
        Try
            ' Disposing the configuration writes the settings, and a new AppConfig reads them
            ' back, as ending and starting the program would.
            was.Dispose()
            field.SetValue(_program, New AppConfig(New ST.Common.AppDeclare(ST.Common.AppDeclare.Applications.Tubing)))
            ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                                  shown.AddRange(names.Select(Function(n) Ctl(Of ComboBox)(dialog, n).Text))
                                                                  Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Ctl(Of Object)(dialog, "_unitSettiongControl1"), "grid")
                                                                  ' The pressure row's unit and decimals cells are
                                                                  ' joined with a space, in the form the chosen list
                                                                  ' expects.
                                                                  shown.AddRange({CStr(grid(1, 1)), grid(8, 1) & " " & grid(8, 2)})
                                                                  Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                              End Sub)
            Ribbon("_appSettingButton").PerformClick()
            ' The frequency has no combo, so it is checked directly on the configuration read
            ' after the restart.
            Assert.Equal(GlobalModule.FrequencyKeys.Hz60, _program.AppConfig.DefaultFrequency)
        Finally
            ' The old values are written onto the new configuration, which is the one the program
            ' now uses.
            With _program.AppConfig
                .SecondRegion = CType(saved(0), GlobalModule.SecondRegionKeys)
                .DefaultSystem = CType(saved(1), GlobalModule.SystemTypeKeys)
                .DefaultRemoconKey = CInt(saved(2))
                .DefaultFrequency = CType(saved(3), GlobalModule.FrequencyKeys)
                .UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature) = CType(saved(4), GlobalModule.PhysicalUnit)
                .UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure) = CType(saved(5), GlobalModule.PhysicalUnit)
                .UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure) = CInt(saved(6))
            End With
        End Try
        ' Compared after Finally has restored the settings, so a mismatch does not leave the
        ' chosen values in place.
        Assert.Equal(chosen, shown)
    End Sub

    <Fact>
    Public Sub TemperatureProfilesExportedToExcelImportBack()
        ' The workbook is written in the user folder by the export and read back by the import.
        Dim book = Path.Combine(_program.UserFolder, "profiles.xlsx")
        Dim before As List(Of String) = Nothing
        Dim after As List(Of String) = Nothing
        Dim office As DesignCondition = Nothing
        Dim newCoolingDB As Decimal
        ' The profiles live in the shared settings; Add returns the new profile for its name and
        ' temperatures to be set.
        Dim profiles = _program.AppConfig.DesignConditions
        With profiles.Add()
            .Name = "Office summer"
            .FreshAir.DB.Cooling = 33D
            .FreshAir.WB.Cooling = 26D
        End With
        profiles.Add().Name = "Shop winter"
        ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                              Dim tabs = Ctl(Of TabControl)(dialog, "_mainTabControl")
                                                              ' The temperature tab holds the profile list and its
                                                              ' export, import and edit buttons.
                                                              tabs.SelectedTab = Ctl(Of TabPage)(dialog, "_tempretureTabPage")
                                                              Dim list = Ctl(Of ListBox)(dialog, "_designConditionListBox")
                                                              ' The names as listed before the round trip.
                                                              before = list.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList()
                                                              WhenPathAsked(book)
                                                              ' Every message box the export raises is answered
                                                              ' No; the path dialog before it is answered by the
                                                              ' line above.
                                                              AnsweringMessages(DialogResult.No, Sub() Ctl(Of Button)(dialog, "_exportButton").PerformClick())
                                                              WhenPathAsked(book)
                                                              ' A second path answer is queued for the import, and
                                                              ' its messages are answered OK.
                                                              AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_importButton").PerformClick())
                                                              after = list.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList()
                                                              ' The dialog's own profiles, as the import left
                                                              ' them, not the settings' collection.
                                                              office = Ctl(Of DesignConditions)(dialog, "_activeDesignConditions").Cast(Of DesignCondition)().First(Function(d) d.Name = "Office summer")
                                                              ' With Imperial chosen, Edit Profile ▸ New starts at the settings' temperatures in °F.
                                                              Ctl(Of RadioButton)(dialog, "_unitImperialRadioButton").Checked = True
                                                              ProgramUnderTest.WhenShown(Of DesignConditionsSetting)(Sub(edit)
                                                                                                                         Ctl(Of ToolStripButton)(edit, "_newStripButton").PerformClick()
                                                                                                                         ' The DB that New puts in the editor while Imperial
                                                                                                                         ' is chosen.
                                                                                                                         newCoolingDB = Ctl(Of NumericUpDown)(edit, "_intCoolDBNum").Value
                                                                                                                         ' The new profile is cancelled and the editor
                                                                                                                         ' closed, so nothing is added.
                                                                                                                         Ctl(Of ToolStripButton)(edit, "_cancelStripButton").PerformClick()
                                                                                                                         Ctl(Of Button)(edit, "_closeButton").PerformClick()
                                                                                                                     End Sub)
                                                              Ctl(Of Button)(dialog, "_editProfileButton").PerformClick()
                                                              ' Cancel closes the settings; the assertions use
                                                              ' only what was captured inside the dialog.
                                                              Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                          End Sub)
        Try
            Ribbon("_appSettingButton").PerformClick()
        Finally
            ' Clear removes every profile in the collection, those made before the test as well as
            ' the two added here.
            profiles.Clear()
        End Try
        Assert.True(File.Exists(book))
        Assert.Equal({"Office summer", "Shop winter"}, before)
        Assert.Equal(before, after)
        ' The fresh air's cooling DB comes back too, and its RH follows its DB and WB.
        Assert.Equal(33D, office.FreshAir.DB.Cooling)
        ' The RH is computed from DB 33 and WB 26, not stored, so only a range is checked.
        Assert.InRange(office.FreshAir.RH.Cooling, 50D, 70D)
        ' The internal cooling DB of the settings converted to °F, e.g. 26 × 9 / 5 + 32 = 78.8.
        Assert.Equal(_program.AppConfig.Internal.DB.Cooling * 9 / 5 + 32, newCoolingDB)
    End Sub

    ''' <summary>
    ''' A profile workbook with a temperature emptied in Excel is refused with one message, and the profiles stay as
    ''' they were instead of taking the emptied temperature as 0.
    ''' </summary>
    <Fact>
    Public Sub TemperatureProfilesWorkbookWithAnEmptiedTemperatureIsNotImported()
        ' A workbook of its own, so this test's edit does not touch the other profile test's file.
        Dim book = Path.Combine(_program.UserFolder, "profiles-emptied.xlsx")
        Dim messages As New List(Of String)
        Dim office As DesignCondition = Nothing
        Dim profiles = _program.AppConfig.DesignConditions
        With profiles.Add()
            .Name = "Office summer"
            .FreshAir.DB.Cooling = 33D
        End With
        ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                              Ctl(Of TabControl)(dialog, "_mainTabControl").SelectedTab = Ctl(Of TabPage)(dialog, "_tempretureTabPage")
                                                              WhenPathAsked(book)
                                                              AnsweringMessages(DialogResult.No, Sub() Ctl(Of Button)(dialog, "_exportButton").PerformClick())
                                                              ' The profile's fresh air cooling DB (column 10 of its row, the first, 7) emptied in the workbook.
                                                              Dim edit As New Belnedex.ExBook.EC.ReportBook(book, Path.GetFileName(book))
                                                              edit.Open()
                                                              ' Only sheets whose row 7, column 1 holds the
                                                              ' profile's name are changed.
                                                              For Each sheet In edit.ExBook.Sheets.Cast(Of Belnedex.ExBook.EC.ExSheet)().Where(Function(sh) "Office summer".Equals(sh.GetValueByAddress(7, 1)))
                                                                  ' Setting Nothing empties row 7, column 10.
                                                                  sheet.SetValueByAddress(7, 10, Nothing)
                                                              Next
                                                              ' Saved to the user folder, where the exported file
                                                              ' lies, so the import below reads the edited
                                                              ' workbook.
                                                              edit.SaveAs(_program.UserFolder)
                                                              edit.Close()
                                                              WhenPathAsked(book)
                                                              ' The import's message texts are collected for the
                                                              ' check below.
                                                              AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_importButton").PerformClick(), messages)
                                                              ' Single also proves the refused import did not add
                                                              ' a second profile of this name.
                                                              office = Ctl(Of DesignConditions)(dialog, "_activeDesignConditions").Cast(Of DesignCondition)().Single(Function(d) d.Name = "Office summer")
                                                              Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                          End Sub)
        Try
            Ribbon("_appSettingButton").PerformClick()
        Finally
            profiles.Clear()
        End Try
        ' Exactly one message, the resource text with id D0061M0002.
        Assert.Equal({MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0061M0002")}, messages)
        ' The fresh air cooling DB kept 33 rather than being set to 0 from the empty cell.
        Assert.Equal(33D, office.FreshAir.DB.Cooling)
    End Sub

    <Fact>
    Public Sub RemovingATemperatureProfileSavesEditsToTheOneShownNext()
        Dim kept As List(Of DesignCondition) = Nothing
        Dim heating As Decimal
        Dim profiles = _program.AppConfig.DesignConditions
        ' Three profiles, so removing the first leaves two and a next profile to show.
        profiles.Add().Name = "Office"
        profiles.Add().Name = "Shop"
        profiles.Add().Name = "Store"
        ProgramUnderTest.WhenShown(Of Application_Option)(Sub(dialog)
                                                              Ctl(Of TabControl)(dialog, "_mainTabControl").SelectedTab = Ctl(Of TabPage)(dialog, "_tempretureTabPage")
                                                              ' Edit Profile opens on the first profile; Remove shows Shop in its row, whose heating DB is then changed and saved.
                                                              ProgramUnderTest.WhenShown(Of DesignConditionsSetting)(Sub(edit)
                                                                                                                         ' Remove takes out the first profile, and the editor
                                                                                                                         ' moves on to the next one.
                                                                                                                         Ctl(Of ToolStripButton)(edit, "_removeStripButton").PerformClick()
                                                                                                                         Dim heatDB = Ctl(Of NumericUpDown)(edit, "_intHeatDBNum")
                                                                                                                         ' One is added unless that would pass the Maximum,
                                                                                                                         ' in which case one is taken off; either way the
                                                                                                                         ' value stays in range and differs from the old one.
                                                                                                                         heating = If(heatDB.Value < heatDB.Maximum, heatDB.Value + 1, heatDB.Value - 1)
                                                                                                                         heatDB.Value = heating
                                                                                                                         ' Save writes the changed heating DB to the profile
                                                                                                                         ' now shown.
                                                                                                                         Ctl(Of ToolStripButton)(edit, "_saveStripButton").PerformClick()
                                                                                                                         Ctl(Of Button)(edit, "_closeButton").PerformClick()
                                                                                                                     End Sub)
                                                              Ctl(Of Button)(dialog, "_editProfileButton").PerformClick()
                                                              ' The dialog's own profile list, copied while the
                                                              ' dialog is still open.
                                                              kept = Ctl(Of DesignConditions)(dialog, "_activeDesignConditions").Cast(Of DesignCondition)().ToList()
                                                              Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                          End Sub)
        Try
            Ribbon("_appSettingButton").PerformClick()
        Finally
            profiles.Clear()
        End Try
        ' The first profile is gone, and the other two keep their order.
        Assert.Equal({"Shop", "Store"}, kept.Select(Function(d) d.Name))
        ' The edit went to Shop, the profile shown after the removal.
        Assert.Equal(heating, kept(0).Internal.DB.Heating)
    End Sub
#End Region

#Region "Client data"
    <Fact>
    Public Sub ClientDataSavesANewClient()
        ' Clients are the dictionary's keys; the value is a number, here one more than the count.
        Dim clients = _program.AppConfig.UserClientData.UserClientDict
        ' The dialog opens on a client with a site; New leaves that site to it.
        Dim shown As New ClientData With {.CompanyName = "Tools Test Ltd Shown"}
        ' The shown client's site, checked at the end to still belong to it after New.
        shown.UserLocales.UserLocaleDict.Add(New UserLocale With {.Description = "Depot"}, 1)
        clients.Add(shown, clients.Count + 1)
        Try
            ProgramUnderTest.WhenShown(Of UserClientData)(Sub(dialog)
                                                              ' New starts an empty client in the dialog.
                                                              Ctl(Of ToolStripButton)(dialog, "_newToolStripButton").PerformClick()
                                                              Ctl(Of TextBox)(dialog, "_companyNameTextBox").Text = "Tools Test Ltd"
                                                              ' Only company and town are typed; the country is
                                                              ' left to the program.
                                                              Ctl(Of TextBox)(dialog, "_townCityTextBox").Text = "Leeds"
                                                              ' Locations/Sites... ▸ Edit gives the new client, which has none, a new site in its country.
                                                              ProgramUnderTest.WhenShown(Of LocationData)(Sub(site)
                                                                                                             Ctl(Of TextBox)(site, "_descriptionTextBox").Text = "Plant"
                                                                                                             Ctl(Of Button)(site, "_okButton").PerformClick()
                                                                                                         End Sub)
                                                              ' The site combo is driven with the events a user's
                                                              ' choice raises. Setting SelectedIndex alone does
                                                              ' not raise SelectionChangeCommitted, so the events
                                                              ' are raised by hand around it.
                                                              Dim locate = Ctl(Of ComboBox)(dialog, "_locateComboBox")
                                                              ProgramUnderTest.Raise(locate, "OnDropDown", EventArgs.Empty)
                                                              ' The first entry is chosen, which opens the
                                                              ' LocationData dialog queued above.
                                                              locate.SelectedIndex = 0
                                                              ProgramUnderTest.Raise(locate, "OnSelectionChangeCommitted", EventArgs.Empty)
                                                              ProgramUnderTest.Raise(locate, "OnDropDownClosed", EventArgs.Empty)
                                                              ' Save writes the new client into the settings'
                                                              ' client dictionary.
                                                              Ctl(Of ToolStripButton)(dialog, "_saveToolStripButton").PerformClick()
                                                              Ctl(Of Button)(dialog, "_closeButton").PerformClick()
                                                          End Sub)
            Ribbon("_clientButton").PerformClick()
            ' Single proves exactly one client of that name was saved.
            Dim saved = clients.Keys.Single(Function(c) c.CompanyName = "Tools Test Ltd")
            Assert.Equal("Leeds", saved.TownCity)
            ' The country was never typed, yet both client and site are expected to have it.
            Assert.Equal("United Kingdom", saved.Country)
            Assert.Equal("United Kingdom", saved.UserLocales.UserLocaleDict.Keys.Single().Country)
            ' The client shown first still has only its own site.
            Assert.Equal("Depot", shown.UserLocales.UserLocaleDict.Keys.Single().Description)
        Finally
            ' The matching clients are copied to a list before removal, since removing keys while
            ' enumerating the dictionary throws.
            For Each c In clients.Keys.Where(Function(k) k.CompanyName.StartsWith("Tools Test Ltd")).ToList()
                clients.Remove(c)
            Next
        End Try
    End Sub
    <Fact>
    Public Sub ClientDataExportedToExcelImportsBack()
        Dim clients = _program.AppConfig.UserClientData.UserClientDict
        ' The workbook the client export writes and the import reads.
        Dim book = Path.Combine(_program.UserFolder, "clients.xlsx")
        ' A client with a town, country, e-mail and one site, so the round trip covers fields at
        ' both levels.
        Dim client As New ClientData With {.CompanyName = "Round Trip Ltd", .TownCity = "York", .Country = "United Kingdom", .Email = "info@roundtrip.example"}
        client.UserLocales.UserLocaleDict.Add(New UserLocale With {.Description = "Depot", .TownCity = "Hull", .Country = "United Kingdom"}, 1)
        clients.Add(client, clients.Count + 1)
        Try
            ProgramUnderTest.WhenShown(Of UserClientData)(Sub(dialog)
                                                              WhenPathAsked(book)
                                                              ' Every message box the export raises is answered
                                                              ' No.
                                                              AnsweringMessages(DialogResult.No, Sub() Ctl(Of Button)(dialog, "_exportButton").PerformClick())
                                                              ' The client is removed before the import, so only
                                                              ' the import can bring it back.
                                                              clients.Remove(client)
                                                              WhenPathAsked(book)
                                                              ' The import's message boxes are answered OK.
                                                              AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_importButton").PerformClick())
                                                              Ctl(Of Button)(dialog, "_closeButton").PerformClick()
                                                          End Sub)
            Ribbon("_clientButton").PerformClick()
            Assert.True(File.Exists(book))
            ' Single shows the import brought the client back exactly once.
            Dim back = clients.Keys.Single(Function(c) c.CompanyName = "Round Trip Ltd")
            Assert.Equal("York", back.TownCity)
            Assert.Equal("info@roundtrip.example", back.Email)
            Dim depot = back.UserLocales.UserLocaleDict.Keys.Single()
            Assert.Equal("Depot", depot.Description)
            Assert.Equal("Hull", depot.TownCity)
        Finally
            ' Removes every client of that name, however many the import made.
            For Each c In clients.Keys.Where(Function(k) k.CompanyName = "Round Trip Ltd").ToList()
                clients.Remove(c)
            Next
        End Try
    End Sub
    ''' <summary>
    ''' Project properties ▸ Client ▸ Select: the picked client fills the client and site fields,
    ''' which OK keeps in the project.
    ''' </summary>
    <Fact>
    Public Sub ClientChosenInProjectPropertiesIsKeptInTheProject()
        Dim clients = _program.AppConfig.UserClientData.UserClientDict
        ' A client with a town and one site, whose values must reach the project.
        Dim client As New ClientData With {.CompanyName = "Chosen Ltd", .TownCity = "Bath"}
        client.UserLocales.UserLocaleDict.Add(New UserLocale With {.Description = "Site A"}, 1)
        clients.Add(client, clients.Count + 1)
        ' A project opened the start links' way.
        Dim doc = NewDocument()
        Try
            SelectClientInProjectProperties(Sub(d)
                                                ' The select dialog lists clients in its grid, one
                                                ' per row after the header row.
                                                Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "_grid")
                                                ' The row whose column 1 has the company name is
                                                ' selected; First throws when no row has it.
                                                grid.Select(Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) CStr(grid(r, 1)) = "Chosen Ltd"), 1)
                                            End Sub)
            ' The project keeps the client's name, town and site after the properties' OK.
            Assert.Equal("Chosen Ltd", doc.Properties.CustomerName)
            Assert.Equal("Bath", doc.Properties.ClientTownCity)
            Assert.Equal("Site A", doc.Properties.SiteName)
        Finally
            clients.Remove(client)
            _program.CloseProject()
        End Try
    End Sub
    ''' <summary>
    ''' Project properties ▸ Client ▸ Select with two clients: the list marks the first, and OK with no row
    ''' clicked fills in that client.
    ''' </summary>
    <Fact>
    Public Sub ClientSelectOkWithNoClickTakesTheMarkedFirstClient()
        Dim clients = _program.AppConfig.UserClientData.UserClientDict
        ' Two clients are added, so the list has one to mark and one not to.
        Dim added = {New ClientData With {.CompanyName = "Alpha Ltd"}, New ClientData With {.CompanyName = "Beta GmbH"}}
        ' Each client gets one more than the count at its time of adding.
        Array.ForEach(added, Sub(c) clients.Add(c, clients.Count + 1))
        Dim doc = NewDocument()
        Try
            SelectClientInProjectProperties(Sub(d)
                                            End Sub)
            ' With no row clicked, OK fills in the first client.
            Assert.Equal("Alpha Ltd", doc.Properties.CustomerName)
        Finally
            ' Only the two added clients are removed.
            Array.ForEach(added, Sub(c) clients.Remove(c))
            _program.CloseProject()
        End Try
    End Sub

    ''' <summary>
    ''' Project properties ▸ Client ▸ Select: pick runs in the select dialog before its OK; then the properties' OK (also
    ''' when the select throws, so that a failure ends the test rather than leaving the dialog open).
    ''' </summary>
    Private Sub SelectClientInProjectProperties(pick As Action(Of SelectClientDialog))
        ' The project properties dialog opens from the project ribbon button pressed below.
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        ' The client tab holds the Select button.
                                                        Ctl(Of TabControl)(dialog, "_propertyTab").SelectedTab = Ctl(Of TabPage)(dialog, "_clientTabPage")
                                                        ' The select dialog's handler is queued before the
                                                        ' Select button is pressed.
                                                        ProgramUnderTest.WhenShown(Of SelectClientDialog)(Sub(d)
                                                                                                              pick(d)
                                                                                                              ' Button1 is the select dialog's OK.
                                                                                                              Ctl(Of Button)(d, "Button1").PerformClick()
                                                                                                          End Sub)
                                                        ' Try and Finally let the properties dialog be
                                                        ' closed even when the select fails.
                                                        Try
                                                            Ctl(Of Button)(dialog, "_clientSelectButton").PerformClick()
                                                        Finally
                                                            ' The properties' OK writes the client fields into
                                                            ' the project.
                                                            Ctl(Of Button)(dialog, "_okButton").PerformClick()
                                                        End Try
                                                    End Sub)
        ' Every handler above runs inside this press.
        Ribbon("_ribbonButton_Project").PerformClick()
    End Sub
#End Region

#Region "Unit pricing"
    ''' <summary>Opens unit pricing from the ribbon and runs action on it; Save or Cancel is up to the action.</summary>
    Private Sub WithUnitPricing(action As Action(Of C1.Win.C1FlexGrid.C1FlexGrid, UnitPricing))
        ' The handler gets the price grid and the dialog itself, so each test reads cells and
        ' presses buttons.
        ProgramUnderTest.WhenShown(Of UnitPricing)(Sub(dialog) action(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_priceFlexGrid"), dialog))
        ' The pricing dialog opens from the ribbon, and the handler closes it.
        Ribbon("_pricingButton").PerformClick()
    End Sub

    <Fact>
    Public Sub UnitPriceEditsPersistAcrossARestart()
        ' -1 stays if the dialog never shows, and the assertion then fails.
        Dim shown As Decimal = -1
        Dim model As String = Nothing
        Dim typed As New List(Of Object)
        WithUnitPricing(Sub(grid, dialog)
                            ' Row 1 is the first model; column 0 holds its model name and column 3
                            ' its price.
                            model = CStr(grid(1, 0))
                            ' Typed into the price cell: a price that is no number leaves the price as it was.
                            For Each entry In {"12x", "1234.5"}
                                ' Each text goes through the grid's editor, so the grid's own
                                ' checks on typed input run, unlike when a cell is assigned.
                                grid.StartEditing(1, 3)
                                grid.Editor.Text = entry
                                Try
                                    grid.FinishEditing()
                                    typed.Add(grid(1, 3))
                                Catch ex As Exception
                                    typed.Add(ex.GetType().Name)
                                End Try
                            Next
                            ' Save writes the prices into the settings.
                            Ctl(Of Button)(dialog, "_saveButton").PerformClick()
                        End Sub)
        ' "12x" leaves the price at 0, and "1234.5" is taken as 1234.5.
        Assert.Equal(New Object() {0D, 1234.5D}, typed)
        ' The settings are written when the program ends and read when it starts again.
        Dim field = GetType(Root).GetField("_appConfig", Flags)
        ' Disposing the configuration writes it, and the new AppConfig below reads it as a fresh
        ' start would.
        CType(field.GetValue(_program), AppConfig).Dispose()
        field.SetValue(_program, New AppConfig(New ST.Common.AppDeclare(ST.Common.AppDeclare.Applications.Tubing)))
        WithUnitPricing(Sub(grid, dialog)
                            ' The same model is in row 1 after the restart, so the price compared
                            ' belongs to the same unit.
                            Assert.Equal(model, CStr(grid(1, 0)))
                            shown = CDec(grid(1, 3))
                            ' The price is set back to 0 and saved, so the edit does not reach
                            ' later tests.
                            grid(1, 3) = 0D
                            Ctl(Of Button)(dialog, "_saveButton").PerformClick()
                        End Sub)
        ' The price saved before the restart is shown after it.
        Assert.Equal(1234.5D, shown)
    End Sub
    <Fact>
    Public Sub UnitPricesExportedToExcelImportBack()
        ' The workbook the price export writes and the import reads.
        Dim book = Path.Combine(_program.UserFolder, "prices.xlsx")
        Dim back As Decimal = -1
        WithUnitPricing(Sub(grid, dialog)
                            ' A price that differs from 0 is set before the export.
                            grid(1, 3) = 77.25D
                            WhenPathAsked(book)
                            ' The export's message boxes are answered No.
                            AnsweringMessages(DialogResult.No, Sub() Ctl(Of Button)(dialog, "_exportButton").PerformClick())
                            ' The price is cleared, so only the import can bring back 77.25.
                            grid(1, 3) = 0D
                            WhenPathAsked(book)
                            ' The import's message boxes are answered OK.
                            AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_importButton").PerformClick())
                            back = CDec(grid(1, 3))
                            ' Cancel closes the dialog without Save.
                            Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                        End Sub)
        Assert.True(File.Exists(book))
        Assert.Equal(77.25D, back)
    End Sub

    ''' <summary>
    ''' Import of a file that is no workbook says that the file could not be read (an unhandled exception left the Import
    ''' button instead).
    ''' </summary>
    <Fact>
    Public Sub ImportingAFileThatIsNoWorkbookSaysItCouldNotBeRead()
        Dim book = Path.Combine(_program.UserFolder, "notes.xlsx")
        ' A text file given the workbook extension, so the import has a file it cannot read as a
        ' workbook.
        File.WriteAllText(book, "no workbook")
        Dim texts As New List(Of String)
        Dim thrown As Exception = Nothing
        WithUnitPricing(Sub(grid, dialog)
                            WhenPathAsked(book)
                            ' Record.Exception returns whatever escapes the Import click instead
                            ' of failing there, so the dialog is still cancelled.
                            thrown = Record.Exception(Sub() AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_importButton").PerformClick(), texts))
                            Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                        End Sub)
        Assert.Null(thrown)
        ' The message box must say the file could not be read.
        Assert.Contains("Some data in the file could not be read.", texts)
    End Sub

    ''' <summary>
    ''' Reset all of a client gives the default price list's prices, also when the first client listed has no prices of
    ''' its own (every price became 0).
    ''' </summary>
    <Fact>
    Public Sub ResetAllGivesTheDefaultPricesWhenTheFirstClientHasNone()
        Dim clients = _program.AppConfig.UserClientData.UserClientDict
        ' The clients and their values are copied, since the dictionary is cleared and refilled.
        Dim kept = clients.ToList()
        clients.Clear()
        ' Plain Ltd, with no prices of its own, is added first, before the others are put back.
        clients.Add(New ClientData With {.CompanyName = "Plain Ltd"}, 0)
        kept.ForEach(Sub(c) clients.Add(c.Key, c.Value))
        Dim reset As Decimal = -1
        Try
            WithUnitPricing(Sub(grid, dialog)
                                ' The dialog opens on the default price list.
                                grid(1, 3) = 55D
                                ' The client is chosen by its value, the company name.
                                Ctl(Of ComboBox)(dialog, "_clientComboBox").SelectedValue = "Plain Ltd"
                                ' Reset all asks for confirmation, answered Yes.
                                AnsweringMessages(DialogResult.Yes, Sub() Ctl(Of Button)(dialog, "_resetAllButton").PerformClick())
                                ' The price in row 1 after the reset.
                                reset = CDec(grid(1, 3))
                                Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                            End Sub)
        Finally
            ' The dictionary is refilled with the clients it had before, without Plain Ltd.
            clients.Clear()
            kept.ForEach(Sub(c) clients.Add(c.Key, c.Value))
        End Try
        ' The reset gives the default list's price shown in the grid, not 0.
        Assert.Equal(55D, reset)
    End Sub
#End Region

#Region "Proxy"
    <Fact>
    Public Sub ProxySetByHandIsKeptAndShownAgain()
        ' The program's licence manager, whose proxy options are set through the dialog and
        ' cleared in Finally.
        Dim manager = Root.LicenseManager
        Dim address As String = Nothing
        Dim port As String = Nothing
        Try
            ProgramUnderTest.WhenShown(Of ProxyOptionDialog)(Sub(dialog)
                                                                 ' Using a proxy, set up by hand.
                                                                 Ctl(Of RadioButton)(dialog, "_hasProxy").Checked = True
                                                                 Ctl(Of RadioButton)(dialog, "_setupMyself").Checked = True
                                                                 Ctl(Of TextBox)(dialog, "_proxyAddress").Text = "127.0.0.1"
                                                                 Ctl(Of TextBox)(dialog, "_proxyPort").Text = "3128"
                                                                 ' OK stores the options in the licence manager and
                                                                 ' writes them to its option file.
                                                                 Ctl(Of Button)(dialog, "_ok").PerformClick()
                                                             End Sub)
            Ribbon("_proxyButton").PerformClick()
            Assert.True(manager.ProxyOptionArgs.ProxyUse)
            ' The stored address carries the http scheme and the port after a colon.
            Assert.Equal("http://127.0.0.1:3128", manager.ProxyOptionArgs.ProxyAddress)
            ' The option file's path is a private field of the manager, read by reflection; the
            ' file must hold the same address.
            Assert.Contains("http://127.0.0.1:3128", File.ReadAllText(Ctl(Of String)(manager, "_proxyOptionPath")))
            ' The dialog is opened again, only to read what it shows.
            ProgramUnderTest.WhenShown(Of ProxyOptionDialog)(Sub(dialog)
                                                                 address = Ctl(Of TextBox)(dialog, "_proxyAddress").Text
                                                                 port = Ctl(Of TextBox)(dialog, "_proxyPort").Text
                                                                 Ctl(Of Button)(dialog, "_cancel").PerformClick()
                                                             End Sub)
            Ribbon("_proxyButton").PerformClick()
            ' Address and port are shown split again, without the scheme.
            Assert.Equal("127.0.0.1", address)
            Assert.Equal("3128", port)
        Finally
            ' Fresh proxy options are written, so later tests run without the proxy set here.
            manager.SetProxyOptArgsFile(New ST.Common.ProductManageArgs.ProxyOptionAgrs())
        End Try
    End Sub

    ''' <summary>
    ''' A proxy set by hand without its address ("http://:8080") makes a registration fail with the reason shown and the
    ''' form kept open (the call threw UriFormatException out of the Register button).
    ''' </summary>
    <Fact>
    Public Sub RegistrationThroughAProxyWithoutAddressFailsWithItsReason()
        Dim messages As New List(Of String)
        Dim thrown As Exception = Nothing
        Try
            ProgramUnderTest.WhenShown(Of ProxyOptionDialog)(Sub(dialog)
                                                                 Ctl(Of RadioButton)(dialog, "_hasProxy").Checked = True
                                                                 Ctl(Of RadioButton)(dialog, "_setupMyself").Checked = True
                                                                 Ctl(Of TextBox)(dialog, "_proxyAddress").Text = ""
                                                                 Ctl(Of Button)(dialog, "_ok").PerformClick()
                                                             End Sub)
            ' The proxy without an address is saved before registration is tried.
            Ribbon("_proxyButton").PerformClick()
            ' The licence agreement is accepted, which leads on to the registration form.
            ProgramUnderTest.WhenShown(Of UserRegistrationScalable)(Sub(agreement) Ctl(Of Button)(agreement, "ok_Button").PerformClick())
            ProgramUnderTest.WhenShown(Of UserRegistration)(Sub(dialog)
                                                                ' Every field gets the same text, enough for the
                                                                ' form to send a request.
                                                                For Each entry In {"_firstNameTextBox", "_lastNameTextBox", "_companyTextBox", "_mailTextBox"}
                                                                    Ctl(Of TextBox)(dialog, entry).Text = "x@y.z"
                                                                Next
                                                                ' One message box is expected, the registration
                                                                ' failure with its reason.
                                                                WhenMessage(DialogResult.OK, messages)
                                                                Try
                                                                    ' An exception out of Register is caught here, so
                                                                    ' the form is still cancelled and the assertion
                                                                    ' below reports it.
                                                                    Ctl(Of Button)(dialog, "_registButton").PerformClick()
                                                                Catch ex As Exception
                                                                    thrown = ex
                                                                End Try
                                                                Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                            End Sub)
            ' The registration dialogs open from this ribbon button.
            Ribbon("_userRegist1RibbonButton").PerformClick()
        Finally
            ' The proxy options are cleared even when the registration failed.
            Root.LicenseManager.SetProxyOptArgsFile(New ST.Common.ProductManageArgs.ProxyOptionAgrs())
        End Try
        ' Nothing escaped the Register button, one message box with text was shown, and the user
        ' stays unregistered.
        Assert.Null(thrown)
        Assert.NotEmpty(Assert.Single(messages))
        Assert.False(Root.LicenseManager.IsRegist)
    End Sub
#End Region

#Region "Help"
    <Fact>
    Public Sub ManualShipsWhereTheHelpButtonOpensIt()
        ' The manual is expected in the Documents folder under the program's start path.
        Dim manual = Path.Combine(Application.StartupPath, "Documents", "Selection_Tool_Operation_Manual_3rd.pdf")
        Assert.True(File.Exists(manual))
        ' Read as text only to check the file begins with the PDF signature.
        Assert.StartsWith("%PDF", File.ReadAllText(manual))
    End Sub

    <Fact>
    Public Sub UpdateInformationShowsTheNewsTheServerLastGave()
        ' The update information file in the user data folder, which the dialog is expected to
        ' read.
        Dim news = Path.Combine(Root.AppDeclare.UserDataDirectory, "UpdateInfo.json")
        Dim texts As New List(Of String)
        Try
            ' One news entry with a release time, a title, empty contents and help contents.
            File.WriteAllText(news, "[{""releasedt"":""2026-12-01 10:00"",""title"":""Version 2.5 released"",""contents"":"""",""helpcontents"":""New outdoor units""}]")
            ProgramUnderTest.WhenShown(Of UpdateInformation)(Sub(dialog)
                                                                 ' The list grows while it is walked: each control's
                                                                 ' children are added to its end, so every nested
                                                                 ' control is visited.
                                                                 Dim all As New List(Of Control) From {dialog}
                                                                 For i = 0 To Integer.MaxValue
                                                                     ' The walk ends once the index passes the last
                                                                     ' control added.
                                                                     If i >= all.Count Then Exit For
                                                                     all.AddRange(all(i).Controls.Cast(Of Control))
                                                                 Next
                                                                 ' Only visible labels count, so the texts are those
                                                                 ' the dialog shows.
                                                                 texts.AddRange(all.OfType(Of Label).Where(Function(l) l.Visible).Select(Function(l) l.Text))
                                                                 dialog.Close()
                                                             End Sub)
            Ribbon("_informationRibbonButton").PerformClick()
        Finally
            ' The news file is removed even when the dialog failed.
            File.Delete(news)
        End Try
        Assert.Contains("Version 2.5 released", texts)
        Assert.Contains("New outdoor units", texts)
        ' The release time is shown day first, with a time zone suffix.
        Assert.Contains("01/12/2026 10:00 (JST)", texts)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndDataVersionsAndTheTrialEnd()
        Dim version As String = Nothing
        Dim licence As String = Nothing
        ProgramUnderTest.WhenShown(Of AboutCarrierDialog)(Sub(dialog)
                                                              ' The version and licence labels are read, and the
                                                              ' dialog is closed.
                                                              version = Ctl(Of Label)(dialog, "versionLabel").Text
                                                              licence = Ctl(Of Label)(dialog, "licenseLabel").Text
                                                              dialog.Close()
                                                          End Sub)
        Ribbon("_aboutRibbonButton").PerformClick()
        ' The program version's first three parts, e.g. "a.b.c.d" gives "a.b.c", must appear in
        ' the label.
        Dim parts = Application.ProductVersion.Split("."c)
        Assert.Contains(String.Join(".", parts.Take(3)), version)
        Assert.Contains(FixedDatas.MasterDataVersion, version)
        ' The master data version must not be empty, or the Contains above would hold for any
        ' text.
        Assert.False(String.IsNullOrEmpty(FixedDatas.MasterDataVersion))
        ' The trial ends 13 days after the first install date, e.g. installed on day 1, it ends on
        ' day 14.
        Dim trialEnd = Root.LicenseManager.GetFirstInstallDatetime().Date.AddDays(13)
        ' The label reads this prefix then the end date in short date form.
        Assert.Equal("Expiration Date(JST) " & trialEnd.ToShortDateString(), licence)
    End Sub

    <Fact>
    Public Sub UserRegistrationIsRefusedAndLeavesTheUserUnregistered()
        Dim messages As New List(Of String)
        ' The refusing licence server runs for the registration and is disposed afterwards.
        Using server = StartLicenseServer()
            ' The agreement is accepted, so the registration form opens.
            ProgramUnderTest.WhenShown(Of UserRegistrationScalable)(Sub(agreement) Ctl(Of Button)(agreement, "ok_Button").PerformClick())
            ProgramUnderTest.WhenShown(Of UserRegistration)(Sub(dialog)
                                                                Ctl(Of TextBox)(dialog, "_firstNameTextBox").Text = "Ann"
                                                                Ctl(Of TextBox)(dialog, "_lastNameTextBox").Text = "Lee"
                                                                Ctl(Of TextBox)(dialog, "_companyTextBox").Text = "Tools Test Ltd"
                                                                Ctl(Of TextBox)(dialog, "_mailTextBox").Text = "ann@tools.example"
                                                                ' Queued before Register, since its message box
                                                                ' opens inside the click.
                                                                WhenMessage(DialogResult.OK, messages)
                                                                Ctl(Of Button)(dialog, "_registButton").PerformClick()
                                                                ' The form is cancelled after the refusal.
                                                                Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                            End Sub)
            Ribbon("_userRegist1RibbonButton").PerformClick()
        End Using
        ' Exactly one message box, showing the refusal message the server sends.
        Assert.Equal({LicenseServer.RefusingLicenseServer.RefusalMessage}, messages)
        Assert.False(Root.LicenseManager.IsRegist)
        ' No registration id is kept after a refusal.
        Assert.Equal("", Root.LicenseManager.UserConfig.RegId)
    End Sub

    ''' <summary>The licence server stand-in on its usual address, which refuses every request.</summary>
    Private Shared Function StartLicenseServer() As LicenseServer.RefusingLicenseServer
        ' Callers hold it in a Using block, so it stops when their test's requests are done.
        Return New LicenseServer.RefusingLicenseServer()
    End Function
#End Region

#Region "Submittals"
    ''' <summary>Runs a submittal import (or export) with the folder given, returning the rows of its completed and failed grids.</summary>
    Private Function RunSubmittal(import As Boolean, folder As String) As (Completed As List(Of String), Failed As List(Of String))
        ' Rows of the completed and failed grids, one text per row.
        Dim completed As New List(Of String)
        Dim failed As New List(Of String)
        ' The folder answer is queued first, since the command asks for the folder before it shows
        ' its result dialog.
        WhenPathAsked(folder)
        WhenShownNamed("SubmittalDialog", Sub(dialog)
                                              ' Both grids are read the same way, each into its
                                              ' own list.
                                              For Each pair In {(Name:="_completedFlexGrid", Rows:=completed), (Name:="_failedFlexGrid", Rows:=failed)}
                                                  Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, pair.Name)
                                                  ' Only rows after the fixed header rows hold data.
                                                  For r = grid.Rows.Fixed To grid.Rows.Count - 1
                                                      ' Cells from column 1 on are joined with "|", and
                                                      ' trailing separators are trimmed. Cells "a.pdf", ""
                                                      ' and "text" give "a.pdf||text"; cells "b.pdf", "M"
                                                      ' and "" give "b.pdf|M".
                                                      pair.Rows.Add(String.Join("|", Enumerable.Range(1, grid.Cols.Count - 1).Select(Function(c) CStr(grid(r, c)))).TrimEnd("|"c))
                                                  Next
                                              Next
                                              ' The result dialog is closed so the ribbon click
                                              ' returns.
                                              dialog.Close()
                                          End Sub)
        ' The same routine serves import and export, chosen by the ribbon button.
        Ribbon(If(import, "_submittalImportButton", "_submittalExportButton")).PerformClick()
        Return (completed, failed)
    End Function

    <Fact>
    Public Sub SubmittalsImportByModelNameAndExportAgain()
        ' The first indoor unit model of the master data gives a file name the import should
        ' match.
        Dim model = FixedDatas.IndoorUnits.Cast(Of FixedIndoorUnit)().First().ModelName
        Dim source = Path.Combine(_program.UserFolder, "submittals-in")
        Dim target = Path.Combine(_program.UserFolder, "submittals-out")
        Directory.CreateDirectory(source)
        Directory.CreateDirectory(target)
        ' Three files: one named for a known model, one for an unknown model, and one without a
        ' model and number in its name.
        For Each name In {model & "_01.pdf", "NOSUCHMODEL_01.pdf", "brochure.pdf"}
            ' Each file holds only a PDF header, enough for the import to copy it.
            File.WriteAllText(Path.Combine(source, name), "%PDF-1.4")
        Next
        ' The import stores sheets in a SubmittalData folder under My Documents.
        Dim store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "SubmittalData")
        Dim stored = Path.Combine(store, model & "_01.pdf")
        Try
            Dim imported = RunSubmittal(True, source)
            ' Only the model's file is completed, and its row shows the model beside the file
            ' name.
            Assert.Equal({model & "_01.pdf|" & model}, imported.Completed)
            Dim text = Function(id As String) MultiLanguageUtility.ResourceUtility.GetInstance.GetString(id)
            ' Each failed row shows the file, an empty cell and the reason from resource ids
            ' D0067F0010 and D0067F0009. The rows are sorted descending, so the check does not
            ' depend on the grid's order.
            Assert.Equal({"NOSUCHMODEL_01.pdf||" & text("D0067F0010"), "brochure.pdf||" & text("D0067F0009")}, imported.Failed.OrderByDescending(Function(r) r))
            ' The completed file is in the store.
            Assert.True(File.Exists(stored))

            ' The export writes the stored sheet into the target folder and lists it as completed.
            Dim exported = RunSubmittal(False, target)
            Assert.Contains(model & "_01.pdf|" & model, exported.Completed)
            Assert.True(File.Exists(Path.Combine(target, model & "_01.pdf")))

            ' Imported back, the exported file replaces the stored one when the user chooses Replace.
            File.WriteAllText(stored, "%PDF-1.4 old")
            ' The prompt shown when the file is already stored is answered Replace.
            WhenShownNamed("SubmittalMessage", Sub(prompt) Ctl(Of Button)(prompt, "_replaceButton").PerformClick())
            Assert.Contains(model & "_01.pdf|" & model, RunSubmittal(True, target).Completed)
            ' The stored file again has the content of the exported one, not the "old" text
            ' written before.
            Assert.Equal("%PDF-1.4", File.ReadAllText(stored))
        Finally
            ' Only the stored sheet is removed; the test folders stay in the user folder.
            File.Delete(stored)
        End Try
    End Sub

    ''' <summary>A project's PDF output lists on its Submittal Data tab the sheet imported for its indoor unit's model, not a
    ''' copy of it beside it whose name is not the model and a number.</summary>
    <PrinterFact>
    Public Sub SubmittalImportedForAUnitOfTheProjectIsListedForItsOutput()
        ' A project with units dropped from the first two tool box entries.
        _program.NewDragAndDropProject()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        ' The model name of the first indoor unit's master record names the sheet file.
        Dim model = _program.Window.ActiveDocument.ActiveSystem.IndoorUnits.GetIndoorUnits().First().Master(False).ModelName
        Dim source = Path.Combine(_program.UserFolder, "submittals-project")
        Directory.CreateDirectory(source)
        ' The sheet is numbered 02, following the model name and a number the import expects.
        File.WriteAllText(Path.Combine(source, model & "_02.pdf"), "%PDF-1.4")
        Dim stored = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "SubmittalData", model & "_02.pdf")
        ' A copy beside the stored sheet, whose name adds " - Copy" after the number.
        Dim copy = Path.Combine(Path.GetDirectoryName(stored), model & "_02 - Copy.pdf")
        Dim listed As New List(Of String)
        Dim failure As Exception = Nothing
        Try
            RunSubmittal(True, source)
            ' The copy is made after the import, straight in the store, so only the PDF output's
            ' listing can include it.
            File.Copy(stored, copy)
            ProgramUnderTest.WhenShown(Of PrintDialog)(Sub(dialog)
                                                           Try
                                                               ' Raising OnClick runs the select-all handler as a
                                                               ' user's click would.
                                                               ProgramUnderTest.Raise(Ctl(Of CheckBox)(dialog, "selectAllSystemCheck"), "OnClick", EventArgs.Empty)
                                                               Dim items = Ctl(Of CheckedListBox)(dialog, "printItemSelectList")
                                                               ' The submittal report item is checked; First throws
                                                               ' if the list has no such item, and the Catch keeps
                                                               ' that.
                                                               items.SetItemChecked(Enumerable.Range(0, items.Items.Count).First(Function(i) TypeOf items.Items(i) Is PrintDialog.ReportObject AndAlso CType(items.Items(i), PrintDialog.ReportObject).No = GlobalModule.ReportNo.Submittal), True)
                                                               listed.AddRange(Ctl(Of ListBox)(dialog, "submittalDataList").Items.Cast(Of String)())
                                                           Catch ex As Exception
                                                               failure = ex
                                                           End Try
                                                           dialog.Close()
                                                       End Sub)
            ' The print dialog opens from the PDF output button.
            Ribbon("_pdfOutButton").PerformClick()
        Finally
            ' Both the stored sheet and its copy are removed, and the project closed.
            File.Delete(stored)
            File.Delete(copy)
            _program.CloseProject()
        End Try
        Assert.Null(failure)
        ' Only the stored sheet is listed, with its full path, and not the copy.
        Assert.Equal({stored}, listed)
    End Sub
#End Region

#Region "Import systems"
    <Fact>
    Public Sub SystemsImportFromAnotherProject()
        ' The project file saved and then imported from, in the user folder with the program's own
        ' extension.
        Dim file = Path.Combine(_program.UserFolder, "source" & Document.DefaultFileExtension)
        Dim doc = _program.NewDragAndDropProject()
        Try
            ' The first system's name, which the imported system must bear.
            Dim name = doc.TubingSystems.Cast(Of TubingSystem)().First().SystemName
            ' The system holds an outdoor unit and a DX kit.
            _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
            ' The indoor unit is one whose division type name is "DX kit".
            _program.Drop(450, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit AndAlso CType(tag, FixedIndoorUnit).Division.TypeName = "DX kit")
            WhenPathAsked(file)
            ' Save As asks for the path answered above; its messages are answered OK.
            AnsweringMessages(DialogResult.OK, Sub() _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_SaveAs").PerformClick())
            Assert.True(IO.File.Exists(file))
            Dim here = doc.TubingSystems.Cast(Of TubingSystem)().First()
            ' The system left in the project is renamed, so the imported one can be told from it
            ' by name.
            here.SystemName = "Here"
            ' A central controller on its thumbnail stays in the project (the file opened for the import left it alone).
            Dim central = doc.TubingSystems.ItemOfText("Central Controls")
            ' The systems' docking tab, used to show the central controls page and then the system
            ' again.
            Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
            tabs.SelectedTab = central.TabPage
            ' A controller is dropped onto the thumbnail of the renamed system; the manager
            ' returned is checked to still be there after the import.
            Dim manager = _program.DropController(2, CentralControl.GetThumbnailImageGroup(here.Key.ToString).Items.Single().tagetObject)
            ' Imported in the wiring view, the page stays in it.
            tabs.SelectedTab = here.TabPage
            ' The wiring view is turned on before the import.
            _program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)("_wireViewRibbonToggleButton").PerformClick()

            Dim listed As New List(Of String)
            ' The file to import from is answered first, before the system selection dialog opens.
            WhenPathAsked(file)
            ProgramUnderTest.WhenShown(Of CopyWithTubingSystemsDialog)(Sub(dialog)
                                                                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_systemNameGrid")
                                                                           ' Every system the file offers is listed from column
                                                                           ' 1 after the header rows.
                                                                           For r = grid.Rows.Fixed To grid.Rows.Count - 1
                                                                               listed.Add(CStr(grid(r, 1)))
                                                                           Next
                                                                           ' The first system is checked in column 0, and the
                                                                           ' after-edit logic is raised by hand, since
                                                                           ' assigning the cell does not raise it.
                                                                           grid(grid.Rows.Fixed, 0) = True
                                                                           ProgramUnderTest.Raise(grid, "OnAfterEdit", New C1.Win.C1FlexGrid.RowColEventArgs(grid.Rows.Fixed, 0))
                                                                           ' OK imports; its messages are answered OK.
                                                                           AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_okButton").PerformClick())
                                                                       End Sub)
            ' The import command opens the path dialog, then the system selection, both answered
            ' above.
            Ribbon("_importMenu_importButton").PerformClick()
            Assert.Contains(name, listed)
            ' Single proves exactly one system of the original name was added.
            Dim imported = doc.TubingSystems.Cast(Of TubingSystem)().Single(Function(t) t.SystemName = name)
            ' The imported system has one indoor unit, the DX kit, and one outdoor unit.
            Assert.True(Assert.Single(imported.IndoorUnits.Cast(Of IndoorUnit)()).IsDxKit)
            Assert.Single(imported.OutdoorUnits.Cast(Of OutdoorUnit)())
            Assert.Contains("Here", doc.TubingSystems.Cast(Of TubingSystem)().Select(Function(t) t.SystemName))
            ' The central controller placed before the import is still among the central controls'
            ' images.
            Assert.Contains(manager, CentralControl.GetInstance(central).ControllerImages)
            ' The input mode stays Wiring after the import.
            Assert.Equal(InputModeTypes.Wiring, _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper").InputMode)
        Finally
            _program.CloseProject()
        End Try
    End Sub
#End Region

#Region "Limit override"
    <Fact>
    Public Sub LimitOverrideRequestCarriesTheProjectAndIsRefused()
        ' The path given when the request asks where to save the project.
        Dim target = Path.Combine(_program.UserFolder, "override" & Document.DefaultFileExtension)
        Dim doc = NewDocument()
        Dim messages As New List(Of String)
        ' Set inside the Using block, so the server's last request is read before it stops.
        Dim body As String
        Try
            Using server = StartLicenseServer()
                ' The request dialog is matched by name; its comment is typed and the request
                ' sent.
                WhenShownNamed("RequestOverrideDialog", Sub(dialog)
                                                            Ctl(Of TextBox)(dialog, "_commentTextBox").Text = "Please allow"
                                                            WhenPathAsked(target)
                                                            ' Sending asks for the path answered above, and its
                                                            ' message boxes are answered OK and kept.
                                                            AnsweringMessages(DialogResult.OK, Sub() Ctl(Of Button)(dialog, "_sendRequestButton").PerformClick(), messages)
                                                            Ctl(Of Button)(dialog, "_cancelButton").PerformClick()
                                                        End Sub)
                ' The request and receive buttons show only for registered users; this is their handler.
                GetType(MainWindow).GetMethod("_limitOverReqButton_Click", Flags).Invoke(_program.Window, {Nothing, EventArgs.Empty})
                ' The body of the last request the refusing server got.
                body = server.LastRequestBody
            End Using
            ' One message, the server's refusal, and no request id is kept on the active system.
            Assert.Equal({LicenseServer.RefusingLicenseServer.RefusalMessage}, messages)
            Assert.True(String.IsNullOrEmpty(doc.ActiveSystem.RequestIDforLimitOverride))
            ' The body is JSON carrying the typed comment.
            Assert.Contains("""comment"":""Please allow""", body)

            ' The project travels with the request as the text of a project file, which opens again.
            Dim sent = Path.Combine(_program.UserFolder, "sent" & Document.DefaultFileExtension)
            ' The regular expression takes the "filetext" value up to the next quote, which base64
            ' text never contains, and decodes it into a project file.
            File.WriteAllBytes(sent, Convert.FromBase64String(Text.RegularExpressions.Regex.Match(body, """filetext"":""([^""]*)""").Groups(1).Value))
            ' The file sent with the request is opened through the window's private open method.
            Dim opened = CType(GetType(MainWindow).GetMethod("OpenDocumentDialogAndOpen", Flags).Invoke(_program.Window, {sent, False, True}), Document)
            Assert.NotNull(opened)
            ' The sent project has the same system names, in the same order.
            Assert.Equal(doc.TubingSystems.Cast(Of TubingSystem)().Select(Function(t) t.SystemName), opened.TubingSystems.Cast(Of TubingSystem)().Select(Function(t) t.SystemName))
            ' The opened document is disposed, since it was not made the window's current one.
            opened.Dispose()
        Finally
            _program.CloseProject()
        End Try
    End Sub

    <Fact>
    Public Sub ReceivingALimitOverrideAppliesTheApprovedLimitsByCheck()
        Dim doc = NewDocument()
        Try
            Dim system = doc.ActiveSystem
            ' Two requested overrides, with check keys 1013 and 1020.
            With system.LimitOverrides.Add
                .CheckKey = 1013
                .RequestItemID = "1"
            End With
            With system.LimitOverrides.Add
                .CheckKey = 1020
                .RequestItemID = "2"
            End With
            ' A received override only for check key 1020, with its lower and upper limits.
            With system.ReceivedLimitOverrides.Add
                .CheckKey = 1020
                .LowerLimit = 5D
                .UpperLimit = 150D
            End With
            ' A request id and an approval, so the receive handler has an approved request to
            ' apply.
            system.RequestIDforLimitOverride = "42"
            system.IsApprovalLimitOverride = True
            ' The receive handler is private and its button shows only for registered users, so it
            ' is invoked by reflection.
            GetType(MainWindow).GetMethod("_limitOverReceiveButton_Click", Flags).Invoke(_program.Window, {Nothing, EventArgs.Empty})
            ' The received limits are applied to the requested override with the same check key.
            Assert.Equal(150D, system.LimitOverrides.Find(1020).UpperLimit)
            Assert.Equal(5D, system.LimitOverrides.Find(1020).LowerLimit)
            ' Check key 1013 got nothing back, so its upper limit stays Nothing.
            Assert.Null(system.LimitOverrides.Find(1013).UpperLimit)
            ' After applying, the received list is emptied, the request id cleared and the
            ' approval flag reset.
            Assert.Equal(0, system.ReceivedLimitOverrides.Count)
            Assert.Equal("", system.RequestIDforLimitOverride)
            Assert.False(system.IsApprovalLimitOverride)
        Finally
            _program.CloseProject()
        End Try
    End Sub
#End Region

End Class
