Imports System.IO
<Collection("program")>
Public Class StartTests
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsStartPage()
        Assert.True(_program.Window.Visible)
        Assert.True(FixedDatas.LoadEnd)
        Assert.True(_program.Control(Of LinkLabel)("_startQuotationModeLinkLabel").Visible)
        ' Without its master data folder the first load fails, and says so (it seemed to succeed).
        Dim master = Root.AppDeclare.MasterRegionDataRootPath
        Directory.Move(master, master & "-away")
        Try
            Assert.Throws(Of DirectoryNotFoundException)(Sub() FixedDatas.LoadFrst(Application.StartupPath))
        Finally
            Directory.Move(master & "-away", master)
        End Try
    End Sub

    ''' <summary>
    ''' A picture folder holding a branchy_left picture, one of the pictures the image table names,
    ''' still gives the start its image manager (as the main window's first activation makes it), and
    ''' the picture is served.
    ''' </summary>
    <Fact>
    Public Sub ImageManagerIsMadeWithABranchyLeftPictureInThePictureFolder()
        Dim folder = Path.Combine(_program.AppConfig.PicturePath, "Common")
        Dim picture = Path.Combine(folder, "branchy_left.png")
        File.Copy(Path.Combine(folder, "brancht_left.png"), picture)
        Try
            _program.InitializeImageManager()
            Assert.Equal("branchy_left", _program.ImageManager.GetImage("branchy_left").Tag)
        Finally
            File.Delete(picture)
            _program.InitializeImageManager()
        End Try
    End Sub
End Class

''' <summary>
''' The start as an unregistered user makes it, licence checks in force. The start ends the
''' process, so the test runs it in a process of its own and reads what it showed.
''' </summary>
Public Class UnregisteredStartTests
    Private Const ChildVariable As String = "VSD_UNREGISTERED_START"

    Private Shared Sub Press(form As Form, name As String)
        DirectCast(form.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Writes the text of a message box to the report and presses its OK (or closes it, as its title bar X does).</summary>
    Private Shared Sub ReportAndConfirm(box As Form, report As String, Optional close As Boolean = False)
        File.AppendAllText(report, CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)) & vbLf)
        If close Then box.Close() Else box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    ''' <summary>
    ''' The agreement, then the registration, which the licence server refuses; back to the
    ''' agreement, No, and the program says why and ends before any main window, also when that
    ''' message is closed with its title bar X.
    ''' </summary>
    <Fact>
    Public Sub UnregisteredUserIsRefusedAndTheStartEnds()
        Dim report = Environment.GetEnvironmentVariable(ChildVariable)
        If report IsNot Nothing Then
            StartAndAnswer(report)
            File.AppendAllText(report, "main window" & vbLf)
            Return
        End If

        Dim shown = RunInChild(GetType(UnregisteredStartTests).FullName & ".UnregisteredUserIsRefusedAndTheStartEnds", ChildVariable)
        Assert.Equal(2, shown.Length)
        Assert.NotEmpty(shown(0))
        Assert.EndsWith("(Code:002)", shown(1))
    End Sub

    ''' <summary>Runs test <paramref name="method"/> in a process of its own with a new user folder, <paramref name="variable"/> naming its report file, and returns the report's lines.</summary>
    Friend Shared Function RunInChild(method As String, variable As String) As String()
        Dim home = Path.Combine(Path.GetTempPath(), "vsd-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        Dim report = Path.Combine(home, "shown.txt")
        Dim here = AppDomain.CurrentDomain.BaseDirectory
        Dim child As New ProcessStartInfo("mono", "--debug xunit.console.exe VALVIRIOSystemDrawing.Tests.dll -noshadow -parallel none -method " & method) With {
            .WorkingDirectory = here, .UseShellExecute = False, .RedirectStandardOutput = True}
        child.EnvironmentVariables(variable) = report
        child.EnvironmentVariables("HOME") = home
        child.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(home, ".local", "share")
        Using started = Process.Start(child)
            started.StandardOutput.ReadToEnd()
            Assert.True(started.WaitForExit(120000))
            Assert.Equal(0, started.ExitCode)
        End Using
        Return File.ReadAllLines(report)
    End Function

    ''' <summary>In the child process: the program's start, each dialog answered as above.</summary>
    Private Shared Sub StartAndAnswer(report As String)
        ProgramUnderTest.WhenShown(Of MainWindow)(Sub(window) window.Close())
        ProgramUnderTest.WhenShown(Of UserRegistrationScalable)(
            Sub(agreement)
                ProgramUnderTest.WhenShown(Of UserRegistration)(
                    Sub(registration)
                        For Each entry In {"_firstNameTextBox", "_lastNameTextBox", "_companyTextBox", "_mailTextBox"}
                            registration.Controls.Find(entry, True)(0).Text = "x@y.z"
                        Next
                        ProgramUnderTest.WhenShown(AddressOf ProgramUnderTest.IsMessageBox,
                            Sub(refusal)
                                ProgramUnderTest.WhenShown(Of UserRegistrationScalable)(
                                    Sub(again)
                                        ProgramUnderTest.WhenShown(AddressOf ProgramUnderTest.IsMessageBox, Sub(ending) ReportAndConfirm(ending, report, True))
                                        Press(again, "cancel_Button")
                                    End Sub)
                                ReportAndConfirm(refusal, report)
                                Press(registration, "_previousButton")
                            End Sub)
                        Press(registration, "_registButton")
                    End Sub)
                Press(agreement, "ok_Button")
            End Sub)
        GetType(Root).GetMethod("Run", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New Root(New String() {}), Nothing)
    End Sub
End Class

''' <summary>
''' The start in Japanese, as Root.Run loads it when lang.txt names Japanese (Application Setting ▸ Language): the main
''' window opens with its 3-D view's tool box and shows the code's Japanese texts (the unit properties' [項目] column).
''' The language and the master data are the process's, so it runs in a process of its own.
''' </summary>
Public Class JapaneseStartTests
    Private Const ChildVariable As String = "VSD_JAPANESE_START"

    <Fact>
    Public Sub MainWindowOpensInJapaneseWithThe3DToolBox()
        Dim report = Environment.GetEnvironmentVariable(ChildVariable)
        If report IsNot Nothing Then
            Using program As New ProgramUnderTest(MultiLanguageUtility.ResourceUtility.LanguageResources.Japanese)
                File.WriteAllLines(report, {program.Window.Visible.ToString(), program.Control(Of MainWindowIsometricViewToolBox)("_isometricToolBox").Name,
                                            program.Control(Of C1.Win.C1FlexGrid.C1FlexGrid)("_unitPropertiesFlexGrid").Cols(1).Caption})
            End Using
            Return
        End If

        Assert.Equal({"True", "MainWindowIsometricViewToolBox", "[項目]"}, UnregisteredStartTests.RunInChild(GetType(JapaneseStartTests).FullName & ".MainWindowOpensInJapaneseWithThe3DToolBox", ChildVariable))
    End Sub
End Class
