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
        MyBase.New(New String() {})
        UserFolder = Path.Combine(Path.GetTempPath(), "vsd-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(UserFolder)
        Environment.SetEnvironmentVariable("HOME", UserFolder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(UserFolder, ".local", "share"))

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

    Public ReadOnly Property Window As MainWindow
        Get
            Return _mainWindow
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _mainWindow.Dispose()
    End Sub
End Class

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramUnderTest)
End Class
