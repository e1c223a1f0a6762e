Imports System.IO

''' <summary>
''' New project, open, save, close and the project's systems, run from the main window as a user
''' runs them. Each test starts its own project and closes it again without saving.
''' </summary>
<Collection("program")>
Public Class ProjectTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Private ReadOnly Property Window As MainWindow
        Get
            Return _program.Window
        End Get
    End Property

    Private Function SystemTabs() As List(Of String)
        Return _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().Where(Function(p) p.TabVisible).Select(Function(p) p.Text).ToList()
    End Function

#Region "driving"
    ''' <summary>Runs action once on the first visible open form that matches, from the loop of the dialog that shows it.</summary>
    Private Shared Sub WhenShown(match As Func(Of Form, Boolean), action As Action(Of Form))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                      If form IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          action(form)
                      End If
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            Dim found As T = If(TypeOf child Is T AndAlso match(DirectCast(child, T)), DirectCast(child, T), Find(child, match))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Presses a button of the next message box (or any dialog) with that caption.</summary>
    Private Shared Sub Answer(caption As String)
        WhenShown(Function(f) Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = caption) IsNot Nothing,
                  Sub(f) Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = caption).PerformClick())
    End Sub

    ''' <summary>Enters a path into the next open or save file dialog and confirms it.</summary>
    Private Shared Sub ChooseFile(filePath As String)
        WhenShown(Function(f) f.Text = "Save As" OrElse f.Text = "Open",
                  Sub(f)
                      Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = filePath
                      Find(Of Button)(f, Function(b) {"Save", "Open"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                  End Sub)
    End Sub

    Private Shared Sub OkOnFileProperty(Optional edit As Action(Of FileProperty) = Nothing)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        If edit IsNot Nothing Then edit(dialog)
                                                        Find(Of Button)(dialog, Function(b) b.Name = "_okButton").PerformClick()
                                                    End Sub)
    End Sub

    Private Sub ClickLink(name As String)
        Dim link = _program.Control(Of LinkLabel)(name)
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
    End Sub

    Private Sub Click(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
    End Sub

    Private Function NewDragAndDropProject() As Document
        OkOnFileProperty()
        ClickLink("_startDragAndDropModeLinkLabel")
        Return Window.ActiveDocument
    End Function

    Private Function TempProjectPath() As String
        Return Path.Combine(_program.UserFolder, Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
    End Function
#End Region

    ''' <summary>Closes whatever the test left open, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Window.ActiveDocument IsNot Nothing Then
            If Not Window.ActiveDocument.Saved Then Answer("No")
            Click("_appMenu_Close")
        End If
    End Sub

    <Fact>
    Public Sub NewDragAndDropProjectOpensItsSystemOnTheDrawingPage()
        Dim doc = NewDragAndDropProject()

        Assert.NotNull(doc)
        Assert.Equal(1, doc.TubingSystems.Cast(Of TubingSystem)().Count(Function(ts) ts.OperationMode = OperationModeKeys.DragAndDropMode))
        Assert.Contains(doc.ActiveSystem.Text, SystemTabs())
        Assert.True(_program.Control(Of Panel)("_mainPanel").Visible)
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenGivesBackTheProject()
        Dim doc = NewDragAndDropProject()
        doc.Properties.SubjectName = "Round trip"
        Dim target = TempProjectPath()
        Dim systems = doc.TubingSystems.Count

        ChooseFile(target)
        Click("_appMenu_SaveAs")
        Assert.True(File.Exists(target))
        Assert.Equal(target, doc.FilePath)
        Assert.True(doc.Saved)
        Click("_appMenu_Close")
        Assert.Null(Window.ActiveDocument)

        ChooseFile(target)
        Click("_appMenu_Open")
        Assert.NotNull(Window.ActiveDocument)
        Assert.Equal(target, Window.ActiveDocument.FilePath)
        Assert.Equal("Round trip", Window.ActiveDocument.Properties.SubjectName)
        Assert.Equal(systems, Window.ActiveDocument.TubingSystems.Count)
    End Sub
End Class
