Imports System.IO
Imports System.Reflection
Imports Belnedex.DrawingObjects

''' <summary>
''' The ComponentOne control families as the program joins them, each through a job of the main
''' window that rests on it (docking panels, the isometric item drop-down, the indoor unit dialog's
''' remote controller combo, the piping diagram's PDF pages, the report preview), and the
''' licence server's update check at start.
''' </summary>
<Collection("program")>
Public Class ControlFamilyTests
    Implements IDisposable

    Private Const Flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Closes the test's document through File, Close, answering No to saving it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _program.Window.ActiveDocument IsNot Nothing Then
            Dim handler = Answer("No")
            _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Close").PerformClick()
            RemoveHandler Application.Idle, handler
        End If
    End Sub

    ''' <summary>Answers the next message box with the button of the given text.</summary>
    Private Shared Function Answer(buttonText As String) As EventHandler
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().FullName.Contains("MessageBox"))
                      If form IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          form.Controls.OfType(Of Button)().First(Function(b) b.Text = buttonText).PerformClick()
                      End If
                  End Sub
        AddHandler Application.Idle, handler
        Return handler
    End Function

    ''' <summary>A new drawing: the start page's Drag & Drop Mode link, OK in the New Project dialog.</summary>
    Private Function NewDocument() As Document
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) Find(Of Button)(dialog, "_okButton").PerformClick())
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
        Return _program.Window.ActiveDocument
    End Function

    Private Shared Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>Double-clicks the caption of a docking tab (its top row) as the user does.</summary>
    Private Shared Sub DoubleClickCaption(tab As C1.Win.C1Command.C1DockingTab)
        ProgramUnderTest.Raise(tab, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 30, 8, 0))
    End Sub

    ''' <summary>
    ''' C1Command: double-clicking the tool box's caption floats it (the docking manager's Floating
    ''' handler lets a tab made in the designer float) and its dock folds away; double-clicking again
    ''' docks it back into its own dock (QueryAllowDrop), which opens to 145 again.
    ''' </summary>
    <Fact>
    Public Sub ToolBoxFloatsAndDocksBackIntoItsOwnDock()
        NewDocument()
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_toolBoxC1DockingTab")
        Dim dock = _program.Control(Of C1.Win.C1Command.C1CommandDock)("_toolBoxC1CommandDock")

        DoubleClickCaption(tab)
        Assert.True(tab.Floating)
        Assert.IsNotType(Of MainWindow)(tab.FindForm())
        Assert.Equal(0, dock.Width)

        DoubleClickCaption(tab)
        Assert.False(tab.Floating)
        Assert.Same(dock, tab.Parent)
        Assert.Equal(145, dock.Width)
    End Sub

    ''' <summary>
    ''' C1Input: on the 3D View tab the tool box's item drop-down opens the item list form named by
    ''' its DropDownFormClassName; unticking the system there and closing the list with Enter leaves
    ''' the system out of the output, and the drop-down counts no item.
    ''' </summary>
    <Fact>
    Public Sub IsometricItemListLeavesAnUntickedSystemOutOfTheOutput()
        Dim doc = NewDocument()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_isometricViewC1DockingTabPage")
        Dim toolBox = _program.Control(Of MainWindowIsometricViewToolBox)("_isometricToolBox")
        Dim dropDown = Find(Of C1.Win.C1Input.C1DropDownControl)(toolBox, "_selectedItemDropDownList")
        Dim listed As New List(Of String)
        ProgramUnderTest.WhenShown(Of IsometricSelectItemDialog)(
            Sub(list)
                Dim grid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(list, "_isometricDatasGrid")
                For row = grid.Rows.Fixed To grid.Rows.Count - 1
                    listed.Add(CStr(grid(row, 1)))
                    grid(row, 0) = False
                Next
                ProgramUnderTest.Raise(list, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            End Sub)
        dropDown.OpenDropDown()

        Assert.Equal({doc.ActiveSystem.Text}, listed)
        Assert.All(toolBox.IsometricDatas.Cast(Of IsometricData)(), Sub(d) Assert.False(d.IncludeInOutput))
        Assert.Equal(String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0076F0014"), 0), dropDown.Text)
    End Sub

    ''' <summary>
    ''' The update check when the main window is shown, with a registered user: the installed
    ''' versions are written for the licence server, which refuses, so there is nothing to update and
    ''' the updater is not shown.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckAtStartShowsNoUpdaterWhenTheServerRefuses()
        Dim config = Root.LicenseManager.UserConfig
        Dim regId = config.RegId
        Dim status = config.DataStatusFlg
        Dim versionFile = Path.Combine(Root.AppDeclare.UserDataDirectory, "VersionInfo.json")
        Dim shown = False
        Dim closeUpdater As EventHandler = Sub(sender, e)
                                               For Each updater In Application.OpenForms.OfType(Of SelectionToolUpdater)().ToList()
                                                   shown = True
                                                   updater.Close()
                                               Next
                                           End Sub
        AddHandler Application.Idle, closeUpdater
        Try
            config.RegId = "1"
            config.DataStatusFlg = 2
            File.Delete(versionFile)
            ProgramUnderTest.Raise(_program.Window, "OnShown", EventArgs.Empty)
            Application.DoEvents()
        Finally
            RemoveHandler Application.Idle, closeUpdater
            config.RegId = regId
            config.DataStatusFlg = status
        End Try

        Assert.False(shown)
        Dim version = String.Join(".", Application.ProductVersion.Split("."c).Take(3))
        Assert.Contains("""version"":""" & version & """", File.ReadAllText(versionFile))
    End Sub
End Class
