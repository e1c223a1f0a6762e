' Runs CustomInstaller's Install and then Uninstall, with the user data folder and HKLM redirected
' into one temporary root, and checks which data Uninstall deletes. Each case seeds PrintDatas,
' Pictures\IndoorUnits and dataType.txt, and may create a registry key for another installed
' edition. One state Hashtable is passed to both Install and Uninstall, as installutil does.
Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32
Imports VALVIRIO.CustomInstaller

''' <summary>
''' Install and uninstall as installutil runs them, with the user folder (HOME, XDG_DATA_HOME)
''' and HKLM (MONO_REGISTRY_PATH) in a temporary folder.
''' </summary>
Public Class CustomInstallerTests

    ''' <summary>
    ''' One root folder serves the whole test run; the shared constructor points HOME, XDG_DATA_HOME
    ''' and MONO_REGISTRY_PATH under it.
    ''' </summary>
    Private Shared ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "cit-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Runs before any test in this class builds a user data path or opens the registry, so both
    ''' resolve inside the temporary root.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("HOME", _root)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_root, ".local", "share"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(_root, "registry"))
    End Sub

    Private Shared Function UserDatas() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Contoso Climate", "SelectionTool", "UserDatas")
    End Function

    Private Shared Function NewInstaller() As CustomInstaller
        ' InstallContext takes a log file path; the empty array means no command line parameters
        ' are passed.
        Return New CustomInstaller With {.Context = New InstallContext(Path.Combine(_root, "install.log"), New String() {})}
    End Function

    ''' <summary>
    ''' The cases are: no other edition, a Euro edition key, and a Japan edition key. Only the Euro
    ''' key makes Uninstall keep the shared pictures and dataType.txt.
    ''' </summary>
    <Theory>
    <InlineData("", False)>
    <InlineData("SOFTWARE\Solvimex Carrier Corporation\TCST\Carrier\Euro\1.2\SystemDrawing\Setup", True)>
    <InlineData("SOFTWARE\Solvimex Carrier Corporation\TCST\Japan\1.2\SystemDrawing\Setup", False)>
    Public Sub UninstallRemovesSharedDataUnlessAnotherEditionIsInstalled(installedKey As String, sharedKept As Boolean)
        Dim printDatas As String = Path.Combine(UserDatas(), "PrintDatas")
        Dim pictures As String = Path.Combine(UserDatas(), "Pictures", "IndoorUnits")
        Dim dataType As String = Path.Combine(UserDatas(), "dataType.txt")
        Directory.CreateDirectory(printDatas)
        Directory.CreateDirectory(pictures)
        File.WriteAllText(dataType, "Production")
        If installedKey.Length > 0 Then
            ' Creates the other edition's key with an InstallFolder value.
            Registry.LocalMachine.CreateSubKey(installedKey).SetValue("InstallFolder", "/opt/selectiontool")
        End If
        Try
            Dim state As New Hashtable
            NewInstaller().Install(state)
            Assert.True(Directory.Exists(printDatas))
            NewInstaller().Uninstall(state)
        Finally
            ' Deletes the whole top-level key so no registry state leaks into the next case.
            If installedKey.Length > 0 Then Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Solvimex Carrier Corporation")
        End Try

        ' PrintDatas is removed in every case, while the pictures folder and dataType.txt follow
        ' sharedKept.
        Assert.False(Directory.Exists(printDatas))
        Assert.Equal(sharedKept, Directory.Exists(pictures))
        Assert.Equal(sharedKept, File.Exists(dataType))
    End Sub
End Class
