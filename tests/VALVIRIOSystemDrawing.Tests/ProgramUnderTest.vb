Imports System.IO

''' <summary>
''' Starts the program as Root.Run does once the licence checks are behind it: the shipped data put
''' where the readers look, the English texts, the master data, AppConfig, the dialogs and the main
''' window. The user data folder is a new temporary one. Tests begin behind the licence checks.
''' </summary>
Public Class ProgramUnderTest
    Inherits Root
    Implements IDisposable

    Public Sub New()
        MyBase.New(NewUserFolder())
        UserFolder = Environment.GetEnvironmentVariable("HOME")

        Dim startup As String = Application.StartupPath
        ST.Common.AppDeclare.UpgradeLanguageFile(startup)
        ST.Common.AppDeclare.UpgradeMasterDataFile(startup)
        ST.Common.AppDeclare.UpgradePictureFile(startup)
        _helpProvider = New HelpProvider()
        _temporaryFiles = New TemporaryFiles()
        _language = MultiLanguageUtility.ResourceUtility.LanguageResources.English
        MultiLanguageUtility.ResourceUtility.GetInstance.LoadLanguageResource(_language)
        FixedDatas.LoadFrst(startup)
        _appConfig = New AppConfig(New ST.Common.AppDeclare(ST.Common.AppDeclare.Applications.Tubing))
        FixedDatas.Load(startup, GlobalModule.LanguageKeys.English)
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

    ''' <summary>
    ''' Runs action once on the first visible open form of type T, from the message loop of the
    ''' dialog that shows it; drives modal dialogs as a user would.
    ''' </summary>
    Public Shared Sub WhenShown(Of T As Form)(action As Action(Of T))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim form As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                      If form IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          action(form)
                      End If
                  End Sub
        AddHandler Application.Idle, handler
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
