Imports System.IO

''' <summary>
''' Starts the program as Root.Run does once the licence checks are behind it: the shipped data put
''' where the readers look, the texts (English unless a language is given), the master data, AppConfig, the dialogs and the main
''' window. The user data folder is a new temporary one. Tests begin behind the licence checks.
''' </summary>
Public Class ProgramUnderTest
    Inherits Root
    Implements IDisposable

    Public Sub New()
        Me.New(MultiLanguageUtility.ResourceUtility.LanguageResources.English)
    End Sub

    ''' <summary>The start in <paramref name="language"/>, as Root.Run loads the one lang.txt names.</summary>
    Friend Sub New(language As MultiLanguageUtility.ResourceUtility.LanguageResources)
        MyBase.New(NewUserFolder())
        UserFolder = Environment.GetEnvironmentVariable("HOME")

        Dim startup As String = Application.StartupPath
        ST.Common.AppDeclare.UpgradeLanguageFile(startup)
        ST.Common.AppDeclare.UpgradeMasterDataFile(startup)
        ST.Common.AppDeclare.UpgradePictureFile(startup)
        _helpProvider = New HelpProvider()
        _temporaryFiles = New TemporaryFiles()
        _language = language
        MultiLanguageUtility.ResourceUtility.GetInstance.LoadLanguageResource(_language)
        FixedDatas.LoadFrst(startup)
        _appConfig = New AppConfig(New ST.Common.AppDeclare(ST.Common.AppDeclare.Applications.Tubing))
        FixedDatas.Load(startup, [Enum].Parse(GetType(GlobalModule.LanguageKeys), language.ToString()))
        _dialogs = New Dialogs(Me)
        _mainWindow = New MainWindow(Me, New String() {})
        _mainWindow.Show()
        ' Xvfb has no window manager to activate the window, so the event is raised as one would.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_mainWindow, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Public ReadOnly Property UserFolder As String

    ' The new user folder is in place before Root makes its licence manager.
    Private Shared Function NewUserFolder() As String()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vsd-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("HOME", folder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(folder, ".local", "share"))
        Return New String() {}
    End Function

    Public ReadOnly Property Window As MainWindow
        Get
            Return _mainWindow
        End Get
    End Property

    Private Shared ReadOnly Waiting As New List(Of Timer)

    ''' <summary>
    ''' Hands each visible open form to answer, which returns True once it has dealt with it (False: again
    ''' later), until the timer returned is disposed. The timer ticks in the loops of modal dialogs too, where an
    ''' Application.Idle handler may run before a dialog is shown and then never again. answer runs from the loop
    ''' (BeginInvoke), not from the Tick, which Mono does not raise again while it runs: what answer opens is
    ''' answered too.
    ''' </summary>
    Public Shared Function Answering(answer As Func(Of Form, Boolean)) As Timer
        Dim done As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.Visible AndAlso o.IsHandleCreated AndAlso done.Add(o)).ToList()
                                       f.BeginInvoke(New MethodInvoker(Sub() If timer.Enabled AndAlso Not (f.Visible AndAlso answer(f)) Then done.Remove(f)))
                                   Next
                               End Sub
        Waiting.Add(timer)
        timer.Start()
        Return timer
    End Function

    ''' <summary>Runs action once on the first visible open form that matches, from the loop that shows it.</summary>
    Public Shared Function WhenShown(match As Func(Of Form, Boolean), action As Action(Of Form)) As Timer
        Dim timer As Timer = Nothing
        timer = Answering(Function(f)
                              If Not match(f) Then Return False
                              timer.Dispose()
                              action(f)
                              Return True
                          End Function)
        Return timer
    End Function

    Public Shared Function WhenShown(Of T As Form)(action As Action(Of T)) As Timer
        Return WhenShown(Function(f) TypeOf f Is T, Sub(f) action(CType(f, T)))
    End Function

    Public Shared Function IsMessageBox(form As Form) As Boolean
        Return form.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>Presses the button <paramref name="caption"/> of the next message box, shown to seen first.</summary>
    Public Shared Function Answer(caption As String, Optional seen As Action(Of Form) = Nothing) As Timer
        Return WhenShown(AddressOf IsMessageBox, Sub(box)
                                                     If seen IsNot Nothing Then seen(box)
                                                     box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = caption).PerformClick()
                                                 End Sub)
    End Function

    ''' <summary>Drops every answer still waiting.</summary>
    Public Shared Sub StopWaiting()
        Waiting.ForEach(Sub(t) t.Dispose())
        Waiting.Clear()
    End Sub

    ''' <summary>A control or component of the main window by its designer name.</summary>
    Public Function Control(Of T)(name As String) As T
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim p = GetType(MainWindow).GetProperty(name, flags)
        Return CType(If(p IsNot Nothing, p.GetValue(_mainWindow), GetType(MainWindow).GetField(name, flags).GetValue(_mainWindow)), T)
    End Function

    ''' <summary>Raises an event of a control as the user's action would, through its protected On... method.</summary>
    Public Shared Sub Raise(target As Object, onMethod As String, e As EventArgs)
        target.GetType().GetMethod(onMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, {e})
    End Sub

    ' Every window is disposed and finalized while the X connection is alive, so nothing is left
    ' for the test domain's unload to finalize.
    ''' <summary>
    ''' Drops tool box item <paramref name="item"/> on the active system's page at client point (x, y), as a
    ''' user's click on the item and drag onto the page do.
    ''' </summary>
    Public Sub DropFromToolBox(item As Integer, x As Integer, y As Integer)
        Dim list = Control(Of ListView)("_unitListView")
        list.SelectedItems.Clear()
        list.Items(item).Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_mainWindow, {list, EventArgs.Empty})
        Dim client As Control = Control(Of TubingSystem)("_activeSystem").SdoPage.WindowClient
        Dim screen = client.PointToScreen(New Point(x, y))
        Raise(client, "OnDragDrop", New DragEventArgs(New DataObject(list.Items(item)), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.Move))
        Control(Of SPGDSSdoWrapper)("_sdoWrapper").EndDragDropMode()
    End Sub

    ''' <summary>A control, field or property of <paramref name="target"/> by its designer name, through its base types.</summary>
    Public Shared Function Field(Of T)(target As Object, name As String) As T
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            Dim p = type.GetProperty(name, flags)
            If p IsNot Nothing Then Return CType(p.GetValue(target), T)
            Dim f = type.GetField(name, flags)
            If f IsNot Nothing Then Return CType(f.GetValue(target), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>Enters a path into the next open or save file dialog (or the one of the given title) and confirms it.</summary>
    Public Shared Sub ChooseFile(filePath As String, Optional title As String = Nothing)
        WhenShown(Function(f) If(title Is Nothing, f.Text = "Save As" OrElse f.Text = "Open", f.Text = title),
                  Sub(f)
                      Dim all = Descendants(f).ToList()
                      all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = filePath
                      all.OfType(Of Button)().First(Function(b) {"Save", "Open"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                  End Sub)
    End Sub

    Private Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Descendants(x)))
    End Function

    ''' <summary>
    ''' Drops the answers the test still waits for, then File ▸ Close of the open project, answering No to the
    ''' save question. A saved project may ask too: Saved compares a new save with the file, and the time of its
    ''' zip entry steps every two seconds.
    ''' </summary>
    Public Sub CloseProject()
        StopWaiting()
        If _mainWindow.ActiveDocument Is Nothing Then Return
        Using Answering(Function(f)
                            If IsMessageBox(f) Then f.DialogResult = DialogResult.No
                            Return True
                        End Function)
            Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Close").PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Runs <paramref name="test"/> on a main window started with command-line <paramref name="args"/> as Root.Run
    ''' starts it (shown, with only the events Mono raises), then closes its project and goes back to the first window.
    ''' </summary>
    Public Sub StartedWith(args As String(), test As Action)
        Dim first = _mainWindow
        _mainWindow = New MainWindow(Me, args)
        Try
            _mainWindow.Show()
            Application.DoEvents()
            test()
        Finally
            CloseProject()
            _mainWindow.Dispose()
            _mainWindow = first
        End Try
    End Sub

    ''' <summary>The active system's page.</summary>
    Public ReadOnly Property Page As Belnedex.DrawingObjects.SdoPage
        Get
            Return Control(Of TubingSystem)("_activeSystem").SdoPage
        End Get
    End Property

    ''' <summary>
    ''' Drags the item of tool box list <paramref name="listName"/> whose tag <paramref name="isItem"/> picks onto
    ''' client point (x, y) of the drawing: the list's drag start (its click handler), the drag over and drop on
    ''' the page window, then what the list does when DoDragDrop returns.
    ''' </summary>
    Public Sub Drop(x As Integer, y As Integer, listName As String, isItem As Func(Of Object, Boolean))
        Dim list = Control(Of ListView)(listName)
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) isItem(i.Tag))
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_mainWindow, {list, EventArgs.Empty})
        Dim client = Page.WindowClient
        Dim screen = client.PointToScreen(New Point(x, y))
        Dim e As New DragEventArgs(New DataObject(item), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
        Raise(client, "OnDragEnter", e)
        Raise(client, "OnDragOver", e)
        Raise(client, "OnDragDrop", e)
        Dim wrapper = Control(Of SPGDSSdoWrapper)("_sdoWrapper")
        wrapper.EndDragDropMode()
        wrapper.clearGuideShape()
    End Sub

    ''' <summary>The client point of the drawing at the middle of <paramref name="shape"/>.</summary>
    Public Function Middle(shape As Belnedex.DrawingObjects.SdoShape) As Point
        Dim r = shape.RectRegion
        Return Page.ScreenDevice.GetDevicePoint((r.X1 + r.X2) / 2, (r.Y1 + r.Y2) / 2)
    End Function

    ''' <summary>A mouse move, press and release at client point <paramref name="pt"/> of the drawing.</summary>
    Public Sub ClickPage(pt As Point, Optional button As MouseButtons = MouseButtons.Left)
        For Each m In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            Raise(Page.WindowClient, m, New MouseEventArgs(If(m = "OnMouseMove", MouseButtons.None, button), 1, pt.X, pt.Y, 0))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Selects the first of <paramref name="shapes"/> (the others added as a Ctrl click does) and right-clicks it;
    ''' returns the names of the context menu items shown.
    ''' </summary>
    Public Function RightClick(ParamArray shapes As Belnedex.DrawingObjects.SdoShape()) As List(Of String)
        Dim menu = Control(Of ContextMenuStrip)("_editContextMenuStrip")
        ClickPage(Middle(shapes(0)))
        For Each other In shapes.Skip(1)
            Page.Selection.Add(other)
        Next
        ClickPage(Middle(shapes(0)), MouseButtons.Right)
        Dim shown = menu.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Available).Select(Function(i) i.Name).ToList()
        menu.Close()
        Return shown
    End Function

    ''' <summary>Clicks the main window's menu item <paramref name="name"/>.</summary>
    ''' <summary>Drags the Central Controls tool box item of controller master key onto the middle of shape.</summary>
    Public Function DropController(masterKey As Integer, onto As Belnedex.DrawingObjects.SdoShape) As CentralControllerImage
        Dim list = Control(Of ListView)("_controllersListView")
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) CType(i.Tag, FixedCentralController).Key = masterKey)
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_controllersListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_mainWindow, {list, EventArgs.Empty})
        Dim screen = Page.WindowClient.PointToScreen(Middle(onto))
        Dim e As New DragEventArgs(New DataObject(item), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
        Raise(Page.WindowClient, "OnDragEnter", e)
        Raise(Page.WindowClient, "OnDragOver", e)
        Assert.Equal(DragDropEffects.Move, e.Effect)
        Raise(Page.WindowClient, "OnDragDrop", e)
        Control(Of SPGDSSdoWrapper)("_sdoWrapper").EndDragDropMode()
        Return CentralControl.GetInstance(_mainWindow.ActiveDocument.TubingSystems.ItemOfText("Central Controls")).ControllerImages.Last(Function(c) c.MasterKey = masterKey)
    End Function

    Public Sub MenuItem(name As String)
        Control(Of ToolStripMenuItem)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A new project: the start page's Drag &amp; Drop Mode link, OK in the New Project dialog (the first system type that
    ''' <paramref name="division"/> accepts chosen first, where given).
    ''' </summary>
    Public Function NewDragAndDropProject(Optional division As Func(Of FixedSystemDivision, Boolean) = Nothing) As Document
        WhenShown(Of FileProperty)(Sub(dialog)
                                       If division IsNot Nothing Then
                                           Dim type = Field(Of ComboBox)(dialog, "_typeComboBox")
                                           type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().First(division)
                                       End If
                                       Field(Of Button)(dialog, "_okButton").PerformClick()
                                   End Sub)
        Dim link = Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
        Return _mainWindow.ActiveDocument
    End Function

    ''' <summary>System properties as a user draws the active system per floor: separate drawings, floors 1F (0 m) and 2F (3.5 m) (and on up to <paramref name="floors"/>F, 3.5 m apart), OK.</summary>
    Public Sub SeparateDrawingsForTwoFloors(Optional floors As Integer = 2)
        WhenShown(Of FileProperty)(Sub(dialog)
                                       Field(Of RadioButton)(dialog, "_separateDrawing").Checked = True
                                       Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = Field(Of TabPage)(dialog, "_floorTabPage")
                                       Dim grid = Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_floorsGrid")
                                       For floor = 1 To floors
                                           Field(Of Button)(dialog, "_newFloorButton").PerformClick()
                                           grid(grid.Rows.Count - 1, 1) = floor & "F"
                                           grid(grid.Rows.Count - 1, 2) = (floor - 1) * 3.5D
                                       Next
                                       Field(Of Button)(dialog, "_okButton").PerformClick()
                                   End Sub)
        Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()
    End Sub

    ''' <summary>Clicks the floor's grid above the drawing, which makes that floor the one shown.</summary>
    Public Sub ShowFloor(name As String)
        Dim grid = Control(Of Panel)("_floorPanel").Controls.OfType(Of C1.Win.C1FlexGrid.C1FlexGrid)().First(Function(g) TypeOf g.GetUserData(0, 0) Is Floor AndAlso CType(g.GetUserData(0, 0), Floor).FloorName = name)
        Raise(grid, "OnGotFocus", EventArgs.Empty)
        Assert.Equal(name, Control(Of TubingSystem)("_activeSystem").ActiveFloor.FloorName)
    End Sub

    ''' <summary>On a system drawn per floor: the outdoor unit and an indoor unit on 1F, an indoor unit on 2F, Automatic Piping on each floor.</summary>
    Public Sub PipeTwoFloors()
        ShowFloor("1F")
        DropFromToolBox(0, 300, 100)
        DropFromToolBox(1, 150, 350)
        ShowFloor("2F")
        DropFromToolBox(1, 450, 350)
        For Each floor In {"1F", "2F"}
            ShowFloor(floor)
            WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
            Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            form.Dispose()
        Next
        _mainWindow.Dispose()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramUnderTest)
End Class
